' Scans the .dwg files in one folder and, for each, records the xrefs it attaches and the Civil
' objects in its model space that are data-shortcut references. Each drawing is read into a side
' database without opening it in the editor. Its xrefs are resolved, the root node's direct
' children are listed, and then GetDataShortcutsFromDWG fills the same DrawingReferenceContent
' inside the same transaction. The result holds one entry per drawing in the order GetFiles
' returns them.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.DatabaseServices
Imports System.IO

Public Class FolderDrawingReferences

    ''' <summary>
    ''' Nothing here catches errors, so one unreadable drawing ends the whole scan.
    ''' </summary>
    Public Shared Function GetDrawingXrefsAndDataShortcuts(folderPath As String) As List(Of DrawingReferenceContent)

        Dim dwgsInProject As New List(Of DrawingReferenceContent)

        Dim di As New DirectoryInfo(folderPath)

        For Each fi As FileInfo In di.GetFiles("*.dwg")

            ' The database is built without default contents and without a document, and Using
            ' disposes it after each file.
            Using db As New Database(False, True)

                ' CloseInput(True) loads the whole drawing into memory before the file is
                ' released.
                db.ReadDwgFile(fi.FullName, FileShare.Read, True, "")
                db.CloseInput(True)

                ' The entry holds the file name only, without its folder.
                Dim dwgRefContent As New DrawingReferenceContent(Path.GetFileName(db.Filename))

                Using tr As Transaction = db.TransactionManager.StartTransaction()

                    ' doNewOnly is False, so every xref is resolved and its status is set before
                    ' the graph is read.
                    db.ResolveXrefs(True, False)

                    ' Only the root node's direct children are read, so nested xrefs are not
                    ' listed.
                    Dim node = db.GetHostDwgXrefGraph(True).RootNode

                    For i As Integer = 0 To node.NumOut - 1

                        Dim xrefNode = TryCast(node.Out(i), XrefGraphNode)

                        ' A resolved xref gives its loaded file's full name; otherwise the block's
                        ' stored path is used, and the node name is used if there is no block.
                        If xrefNode.XrefStatus = XrefStatus.Resolved Then
                            dwgRefContent.XrefList.Add(xrefNode.Database.Filename)
                        Else
                            Dim btr As BlockTableRecord = xrefNode.BlockTableRecordId.GetObject(OpenMode.ForRead)
                            If btr IsNot Nothing Then
                                dwgRefContent.XrefList.Add(btr.PathName)
                            Else
                                dwgRefContent.XrefList.Add(xrefNode.Name)
                            End If
                        End If
                    Next

                    ' The entry is added only after both its xref and shortcut lists are filled.
                    GetDataShortcutsFromDWG(db, dwgRefContent, tr)
                    dwgsInProject.Add(dwgRefContent)

                End Using
            End Using
        Next
        Return dwgsInProject
    End Function

    ''' <summary>
    ''' Only model space is scanned. Each matched object is added with a type label only when
    ''' IsReferenceObject is True.
    ''' </summary>
    Private Shared Sub GetDataShortcutsFromDWG(
                            destDb As Database,
                            ByVal dwgRefContent As DrawingReferenceContent,
                            tr As Transaction
        )

        'get DS from dwg file just drop the entire block table records into the
        'current dwg we are prepping for copying

        Dim bt As BlockTable = DirectCast(tr.GetObject(destDb.BlockTableId, OpenMode.ForRead), BlockTable)
        Dim btr As BlockTableRecord = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)

        For Each objId As ObjectId In btr
            If objId.IsValid AndAlso objId.IsErased = False Then
                ' Matching is case-insensitive, only TIN surfaces match the surface case, and any
                ' other class is skipped.
                Select Case objId.ObjectClass.DxfName.ToUpper
                    Case "AECC_ALIGNMENT"
                        Dim align As Alignment = objId.GetObject(OpenMode.ForRead)
                        If align.IsReferenceObject = True Then
                            Dim dsRef As New DataShortcutReference
                            dsRef.DataShortcutType = "Alignment"
                            dsRef.Name = align.Name
                            dwgRefContent.DataShortcutList.Add(dsRef)
                        End If
                        ' Profiles are checked whether or not their alignment is itself a
                        ' reference, so a referenced profile under a local alignment is still
                        ' listed.
                        For Each obj In align.GetProfileIds
                            Dim profId As ObjectId = obj
                            Dim prof As Profile = profId.GetObject(OpenMode.ForRead)
                            If prof.IsReferenceObject = True Then
                                Dim dsRef As New DataShortcutReference
                                dsRef.DataShortcutType = "Profile"
                                dsRef.Name = prof.Name
                                dwgRefContent.DataShortcutList.Add(dsRef)
                            End If
                        Next
                    Case "AECC_TIN_SURFACE"
                        Dim surf As Autodesk.Civil.DatabaseServices.Surface = objId.GetObject(OpenMode.ForRead)
                        If surf.IsReferenceObject = True Then
                            Dim dsRef As New DataShortcutReference
                            dsRef.DataShortcutType = "Surface"
                            dsRef.Name = surf.Name
                            dwgRefContent.DataShortcutList.Add(dsRef)
                        End If
                    Case "AECC_NETWORK"
                        Dim net As Network = objId.GetObject(OpenMode.ForRead)
                        If net.IsReferenceObject = True Then
                            Dim dsRef As New DataShortcutReference
                            dsRef.DataShortcutType = "Pipe Network"
                            dsRef.Name = net.Name
                            dwgRefContent.DataShortcutList.Add(dsRef)
                        End If
                    Case "AECC_VIEWFRAME"
                        Dim obj As ViewFrame = objId.GetObject(OpenMode.ForRead)
                        If obj.IsReferenceObject = True Then
                            Dim dsRef As New DataShortcutReference
                            dsRef.DataShortcutType = "View Frame"
                            dsRef.Name = obj.Name
                            dwgRefContent.DataShortcutList.Add(dsRef)
                        End If
                End Select
            End If
        Next

    End Sub

End Class
