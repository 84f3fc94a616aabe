' Layer helpers that each open the working database's layer table in a transaction of their own:
' clearing a layer's lock or off/frozen flags, getting or creating a layer with a color, an
' optional linetype and visibility flags, and checking a candidate layer name. Each database
' method commits on success, aborts on an AutoCAD runtime exception and disposes the transaction
' in Finally, so callers need no open transaction. Option Compare Text makes every = string
' comparison in the file case-insensitive.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.GraphicsSystem
Imports Autodesk.AutoCAD.Runtime

Imports System.Text.RegularExpressions

Public Class CELayer

    ''' <summary>
    ''' Clears the lock flag of the named layer if it exists; an unknown name leaves the table
    ''' untouched but the transaction is still committed. Nothing or an empty name throws
    ''' ArgumentNullException before any transaction starts.
    ''' </summary>
    Public Shared Sub IsLocked(ByVal lyrName As String)

        If lyrName Is Nothing OrElse lyrName.Length = 0 Then
            Throw New System.ArgumentNullException("Util.MIVOROLayer.IsLocked.lyrName")
        End If

        Dim database As Autodesk.AutoCAD.DatabaseServices.Database = HostApplicationServices.WorkingDatabase
        Dim transaction As Transaction = database.TransactionManager.StartTransaction()

        Try

            Dim layerTable As LayerTable = CType(transaction.GetObject(database.LayerTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite, False), LayerTable)

            If layerTable.Has(lyrName) Then

                Dim layerId As ObjectId
                layerId = layerTable.Item(lyrName)

                Dim LayRec As LayerTableRecord

                LayRec = CType(transaction.GetObject(layerTable.Item(lyrName), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite, False), LayerTableRecord)

                LayRec.IsLocked = False
            End If

            transaction.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            transaction.Abort()

        Finally
            transaction.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Makes the named layer usable for drawing and editing: if it exists it is unlocked, turned on
    ''' and thawed in one commit, and an unknown name changes nothing. Nothing or an empty name
    ''' throws ArgumentNullException.
    ''' </summary>
    Public Shared Sub IsOffFreezeLock(ByVal lyrName As String)

        If lyrName Is Nothing OrElse lyrName.Length = 0 Then
            Throw New System.ArgumentNullException("Util.MIVOROLayer.IsLocked.lyrName")
        End If

        Dim database As Autodesk.AutoCAD.DatabaseServices.Database = HostApplicationServices.WorkingDatabase
        Dim transaction As Transaction = database.TransactionManager.StartTransaction()

        Try

            Dim layerTable As LayerTable = CType(transaction.GetObject(database.LayerTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite, False), LayerTable)

            If layerTable.Has(lyrName) Then

                Dim layerId As ObjectId
                layerId = layerTable.Item(lyrName)

                Dim LayRec As LayerTableRecord

                LayRec = CType(transaction.GetObject(layerTable.Item(lyrName), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite, False), LayerTableRecord)

                LayRec.IsLocked = False
                LayRec.IsOff = False
                LayRec.IsFrozen = False

            End If

            transaction.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            transaction.Abort()

        Finally
            transaction.Dispose()
        End Try

    End Sub


    ''' <summary>
    ''' Returns the ObjectId of the named layer, creating it if needed. For an existing layer the
    ''' color is kept, IsOff and IsLocked come from the arguments, and it is frozen only when LayFr
    ''' is True and it is not the current layer, so passing False never thaws it. A new layer gets
    ''' the parsed ACI color and the given frozen and off flags, and is created unlocked whatever
    ''' LayLock says.
    ''' </summary>
    Public Shared Function IsExisted(ByVal lyrName As String, ByVal LayColor As String, ByVal LayFr As Boolean, ByVal LayOff As Boolean, ByVal LayLock As Boolean) As ObjectId

        If lyrName Is Nothing OrElse lyrName.Length = 0 Then
            Throw New System.ArgumentNullException("Util.MIVOROLayer.IsExisted.lyrName")
        End If

        If LayColor Is Nothing OrElse LayColor.Length = 0 Then
            Throw New System.ArgumentNullException("Util.MIVOROLayer.IsExisted.LayColor")
        End If

        Dim database As Autodesk.AutoCAD.DatabaseServices.Database = HostApplicationServices.WorkingDatabase
        Dim transaction As Transaction = database.TransactionManager.StartTransaction()

        Try

            Dim layerTable As LayerTable = CType(transaction.GetObject(database.LayerTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite, False), LayerTable)

            Dim LayRec As LayerTableRecord

            ' CLAYER holds the current layer's name, read so that the current layer is never
            ' frozen, which AutoCAD does not allow.
            Dim CurLay As String = CStr(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("CLAYER"))

            If layerTable.Has(lyrName) Then

                IsExisted = layerTable.Item(lyrName)

                LayRec = CType(transaction.GetObject(layerTable.Item(lyrName), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite, False), LayerTableRecord)

                ' Example: with CLAYER "C-ROAD" and lyrName "c-road" the names match, so even with
                ' LayFr True the frozen state stays as it is.
                If Not (lyrName.ToUpper = CurLay.ToUpper) And LayFr = True Then
                    LayRec.IsFrozen = LayFr
                End If

                LayRec.IsOff = LayOff
                LayRec.IsLocked = LayLock

            Else
                Dim NewlayerTableRecord As LayerTableRecord

                NewlayerTableRecord = New LayerTableRecord()

                NewlayerTableRecord.Name = lyrName
                ' LayColor must hold an integer color index, for example "3" gives ACI 3; a
                ' non-numeric value makes Short.Parse throw a FormatException, which the
                ' AutoCAD-only Catch does not handle, so it leaves the method after Finally
                ' disposes the uncommitted transaction.
                NewlayerTableRecord.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, Short.Parse(LayColor))
                NewlayerTableRecord.IsFrozen = LayFr
                NewlayerTableRecord.IsOff = LayOff
                NewlayerTableRecord.IsLocked = False

                ' Add the new layer to layer table
                IsExisted = layerTable.Add(NewlayerTableRecord)
                ' Registers the new record with the transaction so it is committed or rolled back
                ' with it; layerTable.Add only appends it and returns its id.
                transaction.AddNewlyCreatedDBObject(NewlayerTableRecord, True)

            End If

            transaction.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            transaction.Abort()

        Finally
            transaction.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Works like the overload above with a linetype added: its id is looked up once before the
    ''' branch and assigned whether the layer already existed or is created. LineType is checked for
    ''' emptiness before LayColor.
    ''' </summary>
    Public Shared Function IsExisted(ByVal lyrName As String, ByVal LayColor As String, ByVal LineType As String, ByVal LayFr As Boolean, ByVal LayOff As Boolean, ByVal LayLock As Boolean) As ObjectId

        If lyrName Is Nothing OrElse lyrName.Length = 0 Then
            Throw New System.ArgumentNullException("Util.MIVOROLayer.IsExisted.lyrName")
        End If

        If LineType Is Nothing OrElse LineType.Length = 0 Then
            Throw New System.ArgumentNullException("Util.MIVOROLayer.IsExisted.LineType")
        End If

        If LayColor Is Nothing OrElse LayColor.Length = 0 Then
            Throw New System.ArgumentNullException("Util.MIVOROLayer.IsExisted.LayColor")
        End If

        Dim database As Autodesk.AutoCAD.DatabaseServices.Database = HostApplicationServices.WorkingDatabase
        Dim transaction As Transaction = database.TransactionManager.StartTransaction()

        Try

            Dim layerTable As LayerTable = CType(transaction.GetObject(database.LayerTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite, False), LayerTable)

            Dim LayRec As LayerTableRecord

            Dim CurLay As String = CStr(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("CLAYER"))

            ' The id returned by Util.isLinetypeExisted for this name and the acad.lin file is
            ' used unchanged in both branches.
            Dim Litype As ObjectId = Util.isLinetypeExisted(LineType, "acad.lin")

            If layerTable.Has(lyrName) Then

                IsExisted = layerTable.Item(lyrName)

                LayRec = CType(transaction.GetObject(layerTable.Item(lyrName), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite, False), LayerTableRecord)

                If Not (lyrName.ToUpper = CurLay.ToUpper) And LayFr = True Then
                    LayRec.IsFrozen = LayFr
                End If

                LayRec.IsOff = LayOff
                LayRec.IsLocked = LayLock

                LayRec.LinetypeObjectId = Litype

            Else
                Dim NewlayerTableRecord As LayerTableRecord

                NewlayerTableRecord = New LayerTableRecord()

                NewlayerTableRecord.Name = lyrName
                NewlayerTableRecord.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, Short.Parse(LayColor))
                NewlayerTableRecord.IsFrozen = LayFr
                NewlayerTableRecord.IsOff = LayOff
                NewlayerTableRecord.IsLocked = False
                NewlayerTableRecord.LinetypeObjectId = Litype


                ' Add the new layer to layer table
                IsExisted = layerTable.Add(NewlayerTableRecord)
                transaction.AddNewlyCreatedDBObject(NewlayerTableRecord, True)

            End If

            transaction.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            transaction.Abort()

        Finally
            transaction.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Returns True only when str is not blank, has at most 255 characters, contains none of &lt;
    ''' &gt; " : ; ? * | , = ` / \ and is not a reserved name. str must not be Nothing, because
    ''' str.Trim is called on it without a check.
    ''' </summary>
    Public Shared Function IsValidLayerName(ByVal str As String) As Boolean

        'Init return value
        Dim IsValid As Boolean = True
        'Reserved words
        Dim alNotValid() As String = New String() {"0", "DEFPOINTS"}

        'If empty  - return false 
        If (str.Trim.Length = 0) Then
            IsValid = False
            Return IsValid
        End If

        'Check length
        If (str.Length > 255) Then
            IsValid = False
            Return IsValid
        End If

        'Check unallowed chars
        Dim regex As Regex = New Regex("^[^<>"":;?*|,=`/\\]*$")

        ' The pattern matches only strings made entirely of allowed characters; "ROAD-CL" passes
        ' and "A/B" fails on the slash.
        IsValid = regex.IsMatch(str)

        If (Not IsValid) Then
            Return IsValid
        End If

        'Check reserved wordss
        Dim strTmp As String
        ' Upper-casing makes the reserved check case-insensitive: "defpoints" becomes "DEFPOINTS"
        ' and returns False, while "0" is rejected only as the whole name, so "00" passes.
        strTmp = str.ToUpper
        For i As Integer = 0 To (alNotValid.Length - 1)

            If (strTmp = alNotValid(i)) Then
                IsValid = False
                Exit For
            End If

        Next

        Return IsValid
    End Function

End Class
