' Layer helpers that work on the layer table of HostApplicationServices.WorkingDatabase. Each
' database method opens, commits and disposes its own transaction, so calls are independent and
' can run in any order. Two methods clear flags on an existing layer and silently skip a name that
' is not in the table. The IsExisted overloads find or create a layer: an existing one gets its
' off, lock and possibly freeze flags rewritten, and in the second overload its linetype too,
' while a missing one is created with an ACI color parsed from a string. IsValidLayerName only
' inspects the string.
#Region "Namespaces"
Imports System.IO, System.Text, System.Runtime.InteropServices, System.Diagnostics
Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices.Entity
Imports Autodesk.AutoCAD.DatabaseServices.BlockTable
Imports Autodesk.AutoCAD.DatabaseServices.Intersect
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
#End Region

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
''' <summary>
''' Class providing utilities for Layers in Autocad and Civil 3D
''' </summary>
Public Class CELayer

    ''' <summary>
    ''' Clears only the lock flag of the named layer. A name that is not in the table is not an
    ''' error, and the transaction commits with no change. An AutoCAD runtime exception aborts the
    ''' transaction and is swallowed, so the caller sees no failure.
    ''' </summary>
    Public Shared Function IsLocked(ByVal lyrName As String) As Boolean
        If lyrName Is Nothing OrElse lyrName.Length = 0 Then
            Throw New ArgumentNullException("Util.IRRALayer.IsLocked.lyrName")
        End If
        Dim objId As ObjectId
        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Dim trans As Transaction = acCurDb.TransactionManager.StartTransaction()

        Try
            Dim acLyrTbl As LayerTable

            acLyrTbl = trans.GetObject(acCurDb.LayerTableId, OpenMode.ForWrite, False)

            If acLyrTbl.Has(lyrName) Then
                objId = acLyrTbl(lyrName)
                Dim layerTblRecord As LayerTableRecord
                layerTblRecord = CType(trans.GetObject(acLyrTbl(lyrName), OpenMode.ForWrite, False), LayerTableRecord)
                layerTblRecord.IsLocked = False

            End If
            trans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            trans.Abort()
        Finally
            trans.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Makes the named layer usable again by unlocking it, turning it on and thawing it in one
    ''' transaction. Unlike IsExisted, it needs no current-layer check, because it only clears
    ''' flags. Missing names are ignored, and AutoCAD runtime exceptions abort the transaction
    ''' without reaching the caller.
    ''' </summary>
    Public Shared Sub IsOffFreezeLock(ByVal lyrName As String)
        If lyrName Is Nothing OrElse lyrName.Length = 0 Then
            Throw New ArgumentNullException("Util.IRRALayer.IsLocked.lyrName")
        End If
        Dim objId As ObjectId
        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Dim trans As Transaction = acCurDb.TransactionManager.StartTransaction()

        Try
            Dim acLyrTbl As LayerTable

            acLyrTbl = trans.GetObject(acCurDb.LayerTableId, OpenMode.ForWrite, False)

            If acLyrTbl.Has(lyrName) Then
                objId = acLyrTbl(lyrName)
                Dim layerTblRecord As LayerTableRecord
                layerTblRecord = CType(trans.GetObject(acLyrTbl(lyrName), OpenMode.ForWrite, False), LayerTableRecord)
                layerTblRecord.IsLocked = False
                layerTblRecord.IsOff = False
                layerTblRecord.IsFrozen = False

            End If
            trans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            trans.Abort()
        Finally
            trans.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Check if Layer is exist in Layer table of database.
    ''' </summary>
    ''' <param name="lyrName">Name of Layer to be check if is existed in document.</param>
    ''' <returns>Return the ObjectId of the Layer, creating it if it does not exist.
    ''' </returns>
    ''' <remarks></remarks>
    Public Shared Function IsExisted(ByVal lyrName As String, ByVal LayColor As String, ByVal LayFr As Boolean, _
                              ByVal LayOff As Boolean, ByVal LayLock As Boolean) As ObjectId
        If lyrName Is Nothing OrElse lyrName.Length = 0 Then
            Throw New ArgumentNullException("Util.IRRALayer.IsExisted.lyrName")
        End If
        If LayColor Is Nothing OrElse LayColor.Length = 0 Then
            Throw New ArgumentNullException("Util.IRRALayer.IsExisted.LayColor")
        End If

        Dim objId As ObjectId
        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Dim trans As Transaction = acCurDb.TransactionManager.StartTransaction()
        Try
            Dim acLyrTbl As LayerTable
            ' ForWrite on the table is needed by the Add in the create branch.
            acLyrTbl = trans.GetObject(acCurDb.LayerTableId, OpenMode.ForWrite, False)
            'Get Documents current layer
            Dim cLayer As String = CStr(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("CLAYER"))

            If acLyrTbl.Has(lyrName) Then
                ' objId is assigned before the record is opened, so it is returned even if a later
                ' step aborts the transaction.
                objId = acLyrTbl(lyrName)
                Dim LayTblRecoed As LayerTableRecord

                'Check CLAYER Layer and prevent freeze the current layer
                LayTblRecoed = CType(trans.GetObject(acLyrTbl(lyrName), OpenMode.ForWrite, False), LayerTableRecord)

                ' Freeze is applied only when it is requested and the layer is not current,
                ' compared case-insensitively. For example, lyrName "road" with CLAYER "ROAD" is
                ' left unfrozen. A False LayFr never thaws an already frozen layer, and the color
                ' of an existing layer is not touched.
                If lyrName.ToUpper <> cLayer.ToUpper And LayFr = True Then
                    LayTblRecoed.IsFrozen = LayFr
                End If
                LayTblRecoed.IsOff = LayOff
                LayTblRecoed.IsLocked = LayLock

            Else
                Dim LayTblRecoed As LayerTableRecord = New LayerTableRecord()
                LayTblRecoed.Name = lyrName
                ' LayColor must parse as a Short ACI index; for example, "1" gives color index 1.
                ' A non-numeric string throws FormatException, which the Catch below does not
                ' handle, so it reaches the caller; Finally still disposes the uncommitted
                ' transaction.
                LayTblRecoed.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, Short.Parse(LayColor))

                LayTblRecoed.IsFrozen = LayFr
                LayTblRecoed.IsOff = LayOff
                ' New layers are always created unlocked, whatever LayLock says. Freezing is
                ' allowed here because a layer that is not yet in the table cannot be current.
                LayTblRecoed.IsLocked = False

                ' The record must be in the table before AddNewlyCreatedDBObject registers it. If
                ' Add throws, objId keeps its default ObjectId.Null, and that is what the method
                ' returns after the abort.
                objId = acLyrTbl.Add(LayTblRecoed)
                trans.AddNewlyCreatedDBObject(LayTblRecoed, True)
            End If
            trans.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            trans.Abort()
        Finally
            trans.Dispose()
        End Try

        Return objId

    End Function

    ''' <summary>
    ''' Follows the same find-or-create rules as the overload above and also applies a linetype in
    ''' both branches. Unlike the color, the linetype of an existing layer is overwritten.
    ''' </summary>
    Public Shared Function IsExisted(ByVal lyrName As String, ByVal LayColor As String, ByVal LineType As String, _
                                     ByVal LayFr As Boolean, ByVal LayOff As Boolean, ByVal LayLock As Boolean) As ObjectId
        If lyrName Is Nothing OrElse lyrName.Length = 0 Then
            Throw New ArgumentNullException("Util.IRRALayer.IsExisted.lyrName")
        End If
        If LineType Is Nothing OrElse LineType.Length = 0 Then
            Throw New ArgumentNullException("Util.IRRALayer.IsExisted.LineType")
        End If
        If LayColor Is Nothing OrElse LayColor.Length = 0 Then
            Throw New ArgumentNullException("Util.IRRALayer.IsExisted.LayColor")
        End If

        Dim objId As ObjectId
        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Dim trans As Transaction = acCurDb.TransactionManager.StartTransaction()
        Try
            Dim acLyrTbl As LayerTable
            acLyrTbl = trans.GetObject(acCurDb.LayerTableId, OpenMode.ForWrite, False)
            'Get Documents current layer
            Dim cLayer As String = CStr(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("CLAYER"))
            ' The id comes from Util.isLinetypeExisted with the name and acad.lin. It is resolved
            ' before the branch, so both paths assign the same id.
            Dim CureLInetypeId As ObjectId = Util.isLinetypeExisted(LineType, "acad.lin")

            If acLyrTbl.Has(lyrName) Then
                objId = acLyrTbl(lyrName)
                Dim LayTblRecoed As LayerTableRecord

                'Check CLAYER Layer and prevent freeze the current layer
                LayTblRecoed = CType(trans.GetObject(acLyrTbl(lyrName), OpenMode.ForWrite, False), LayerTableRecord)

                If lyrName.ToUpper <> cLayer.ToUpper And LayFr = True Then
                    LayTblRecoed.IsFrozen = LayFr
                End If
                LayTblRecoed.IsOff = LayOff
                LayTblRecoed.IsLocked = LayLock
                LayTblRecoed.LinetypeObjectId = CureLInetypeId

            Else
                Dim LayTblRecoed As LayerTableRecord = New LayerTableRecord()
                LayTblRecoed.Name = lyrName
                LayTblRecoed.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, Short.Parse(LayColor))

                LayTblRecoed.IsFrozen = LayFr
                LayTblRecoed.IsOff = LayOff
                LayTblRecoed.IsLocked = False
                LayTblRecoed.LinetypeObjectId = CureLInetypeId

                objId = acLyrTbl.Add(LayTblRecoed)
                trans.AddNewlyCreatedDBObject(LayTblRecoed, True)
            End If
            trans.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            trans.Abort()
        Finally
            trans.Dispose()
        End Try

        Return objId

    End Function


    ''' <summary>
    ''' Checks a proposed name without touching the database: it must not be blank, must be at most
    ''' 255 characters, must contain no reserved character and must not be a reserved name. A null
    ''' str throws NullReferenceException at Trim.
    ''' </summary>
    Public Shared Function IsValidLayerName(ByVal str As String) As Boolean

        If str.Trim().Length = 0 Then
            Return False
        End If
        ' Length is measured on the untrimmed string, so leading and trailing spaces count toward
        ' the 255 limit and are otherwise accepted.
        If str.Length > 255 Then
            Return False
        End If

        ' Matches only if none of < > " : ; ? * | , = ` / \ appears. The doubled quote is VB's
        ' escape for one quote, and \\ is a regex backslash. For example, "Road-Edge" passes and
        ' "A/B" fails.
        Dim re As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("^[^<>"":;?*|,=`/\\]*$")
        Dim flag As Boolean = re.IsMatch(str)
        If flag = False Then
            Return flag
        End If

        ' The names 0 and DEFPOINTS are rejected by comparing upper-case forms, so "defpoints"
        ' returns False.
        Dim array As String() = New String() {"0", "DEFPOINTS"}
        Dim upperName As String = str.ToUpper()
        For i As Integer = 0 To array.Length - 1
            If upperName = array(i) Then
                Return False
            End If
        Next
        Return flag
    End Function

End Class
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
