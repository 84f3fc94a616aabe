' Manages layers in the working drawing's layer table. Each method opens its own transaction,
' commits on success, aborts on an AutoCAD runtime exception and disposes the transaction in
' Finally. Two routines clear the lock flag, and optionally the off and frozen flags, on an
' existing layer. The IsExisted overloads get or create a layer and apply freeze, off and lock
' settings; the second overload also assigns a linetype id obtained from Util.isLinetypeExisted.
' IsValidLayerName is a string check only and never touches the database.
Option Strict Off
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.Colors
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports AcDb = Autodesk.AutoCAD.DatabaseServices
Public Class CELayer

    Public Shared Sub IsLocked(ByVal lyrName As String)
        ' An empty name is rejected with the same ArgumentNullException as Nothing; a name not in
        ' the table is ignored and the transaction commits with no change.
        If lyrName Is Nothing OrElse lyrName.Length = 0 Then Throw New ArgumentNullException("Util.IRRALayer.IsLocked.lyrName")

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase

        Dim objTransAction As Transaction = acCurDb.TransactionManager.StartTransaction

        Try
            Dim objLayerTable As LayerTable = objTransAction.GetObject(acCurDb.LayerTableId, OpenMode.ForWrite, False)

            If objLayerTable.Has(lyrName) Then
                Dim LayerId As ObjectId = objLayerTable.Item(lyrName)
                Dim objLayerTableRecord As LayerTableRecord

                objLayerTableRecord = objTransAction.GetObject(objLayerTable.Item(lyrName), OpenMode.ForWrite, False)
                ' Only the lock flag is cleared; the off and frozen states are left as they are.
                objLayerTableRecord.IsLocked = False

            End If

            objTransAction.Commit()

        Catch Excep As Autodesk.AutoCAD.Runtime.Exception
            objTransAction.Abort()
        Finally
            objTransAction.Dispose()
        End Try

    End Sub

    Public Shared Sub IsOffFreezeLock(ByVal lyrName As String)

        If lyrName Is Nothing OrElse lyrName.Length = 0 Then Throw New ArgumentNullException("Util.IRRALayer.IsLocked.lyrName")

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase

        Dim objTransAction As Transaction = acCurDb.TransactionManager.StartTransaction

        Try
            Dim objLayerTable As LayerTable = objTransAction.GetObject(acCurDb.LayerTableId, OpenMode.ForWrite, False)

            If objLayerTable.Has(lyrName) Then
                Dim LayerId As ObjectId = objLayerTable.Item(lyrName)
                Dim objLayerTableRecord As LayerTableRecord

                ' Lock, off and frozen are cleared together, so the layer's objects become visible
                ' and editable.
                objLayerTableRecord = objTransAction.GetObject(objLayerTable.Item(lyrName), OpenMode.ForWrite, False)
                objLayerTableRecord.IsLocked = False
                objLayerTableRecord.IsOff = False
                objLayerTableRecord.IsFrozen = False

            End If

            objTransAction.Commit()

        Catch Excep As Autodesk.AutoCAD.Runtime.Exception
            objTransAction.Abort()
        Finally
            objTransAction.Dispose()
        End Try

    End Sub


    ''' <summary>
    ''' Checks for the layer name existence
    ''' </summary>
    ''' <param name="lyrName">layer name to check the existence</param>
    ''' 
    Public Shared Function IsExisted(ByVal lyrName As String, ByVal LayColor As String, ByVal LayFr As Boolean, ByVal LayOff As Boolean, ByVal LayLock As Boolean) As ObjectId
        If lyrName Is Nothing OrElse lyrName.Length = 0 Then Throw New ArgumentNullException("Util.IRRALayer.IsExisted.lyrName")
        If LayColor Is Nothing OrElse LayColor.Length = 0 Then Throw New ArgumentNullException("Util.IRRALayer.IsExisted.LayColor")

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Dim LayerId As ObjectId

        Dim objTransAction As Transaction = acCurDb.TransactionManager.StartTransaction
        Dim objLayerTableRecord As LayerTableRecord

        Try
            Dim objLayerTable As LayerTable = objTransAction.GetObject(acCurDb.LayerTableId, OpenMode.ForWrite, False)
            ' CLAYER holds the current layer's name, read so the freeze step below can skip that
            ' layer.
            Dim NameCurLayer As String = CStr(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("CLAYER"))

            If objLayerTable.Has(lyrName) Then
                LayerId = objLayerTable.Item(lyrName)


                ' An existing layer keeps its colour; only its freeze, off and lock flags are
                ' updated.
                objLayerTableRecord = objTransAction.GetObject(objLayerTable.Item(lyrName), OpenMode.ForWrite, False)
                ' AutoCAD cannot freeze the current layer, so freezing happens only when LayFr is
                ' True and the names differ ignoring case; e.g. with current layer "C-ROAD" and
                ' lyrName "c-road" the freeze is skipped. LayFr False never thaws an existing
                ' layer.
                If lyrName.ToUpper <> NameCurLayer.ToUpper And LayFr = True Then
                    objLayerTableRecord.IsFrozen = LayFr
                End If

                objLayerTableRecord.IsOff = LayOff
                objLayerTableRecord.IsLocked = LayLock
            Else
                objLayerTableRecord = New LayerTableRecord()

                objLayerTableRecord.Name = lyrName
                ' LayColor must parse as a Short ACI number, e.g. "7" gives ACI 7; a non-numeric
                ' value throws FormatException, which this Catch does not handle, so it propagates
                ' after Finally disposes the uncommitted transaction.
                objLayerTableRecord.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, Short.Parse(LayColor))
                objLayerTableRecord.IsFrozen = LayFr
                objLayerTableRecord.IsOff = LayOff
                ' A new layer is always created unlocked, whatever LayLock says.
                objLayerTableRecord.IsLocked = False

                LayerId = objLayerTable.Add(objLayerTableRecord)
                ' Registering the new record with the transaction lets the commit keep it in the
                ' database.
                objTransAction.AddNewlyCreatedDBObject(objLayerTableRecord, True)
            End If

            objTransAction.Commit()
        Catch Excep As Autodesk.AutoCAD.Runtime.Exception
            objTransAction.Abort()
        Finally
            objTransAction.Dispose()
        End Try

        ' After an aborted transaction this may be ObjectId.Null or an id whose changes were
        ' rolled back.
        Return LayerId
    End Function


    Public Shared Function IsExisted(ByVal lyrName As String, ByVal LayColor As String, ByVal LineType As String, ByVal LayFr As Boolean, ByVal LayOff As Boolean, ByVal LayLock As Boolean) As ObjectId
        If lyrName Is Nothing OrElse lyrName.Length = 0 Then Throw New ArgumentNullException("Util.IRRALayer.IsExisted.lyrName")
        If LineType Is Nothing OrElse LineType.Length = 0 Then Throw New ArgumentNullException("Util.IRRALayer.IsExisted.LineType")
        If LayColor Is Nothing OrElse LayColor.Length = 0 Then Throw New ArgumentNullException("Util.IRRALayer.IsExisted.LayColor")

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Dim LayerId As ObjectId

        Dim objTransAction As Transaction = acCurDb.TransactionManager.StartTransaction
        Dim objLayerTableRecord As LayerTableRecord

        Try
            Dim objLayerTable As LayerTable = objTransAction.GetObject(acCurDb.LayerTableId, OpenMode.ForWrite, False)
            Dim NameCurLayer As String = CStr(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("CLAYER"))
            ' The linetype id comes from Util.isLinetypeExisted with "acad.lin" as its file
            ' argument and is assigned to both existing and new layers below.
            Dim LinetypeId As ObjectId = Util.isLinetypeExisted(LineType, "acad.lin")

            If objLayerTable.Has(lyrName) Then
                LayerId = objLayerTable.Item(lyrName)

                objLayerTableRecord = objTransAction.GetObject(objLayerTable.Item(lyrName), OpenMode.ForWrite, False)
                If lyrName.ToUpper <> NameCurLayer.ToUpper And LayFr = True Then
                    objLayerTableRecord.IsFrozen = LayFr
                End If

                objLayerTableRecord.IsOff = LayOff
                objLayerTableRecord.IsLocked = LayLock
                ' The colour of an existing layer is kept, but its linetype is overwritten.
                objLayerTableRecord.LinetypeObjectId = LinetypeId
            Else
                objLayerTableRecord = New LayerTableRecord()

                objLayerTableRecord.Name = lyrName
                objLayerTableRecord.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, Short.Parse(LayColor))
                objLayerTableRecord.IsFrozen = LayFr
                objLayerTableRecord.IsOff = LayOff
                objLayerTableRecord.IsLocked = False
                objLayerTableRecord.LinetypeObjectId = LinetypeId

                LayerId = objLayerTable.Add(objLayerTableRecord)
                objTransAction.AddNewlyCreatedDBObject(objLayerTableRecord, True)
            End If

            objTransAction.Commit()
        Catch Excep As Autodesk.AutoCAD.Runtime.Exception
            objTransAction.Abort()
        Finally
            objTransAction.Dispose()
        End Try

        Return LayerId
    End Function


    ''' <summary>
    ''' str must not be Nothing, since Trim is called on it directly.
    ''' </summary>
    Public Shared Function IsValidLayerName(ByVal str As String) As Boolean
        If (str.Trim.Length = 0) Then Return False
        If (str.Length > 255) Then Return False

        ' Matches only when no character is one of < > " : ; ? * | , = ` / \ (the doubled quote is
        ' one quote in VB, \\ is one backslash); e.g. "Road-1" passes and "A/B" fails.
        Dim regex As New Regex("^[^<>"":;?*|,=`/\\]*$")
        Dim bIsValidStr As Boolean = regex.IsMatch(str)
        If bIsValidStr = False Then Return bIsValidStr

        ' check to see if entry is 0 or DEFPOINTS
        For Each systemValue As String In {"0", "DEFPOINTS"}
            ' comparision is case-insensitive
            If (str.ToUpper() = systemValue) Then Return False
        Next

        ' Reached only when the regex matched and the name is neither "0" nor "DEFPOINTS" in any
        ' case, so this is always True; e.g. "defpoints" already returned False above.
        Return bIsValidStr
    End Function

End Class 'CELayer
