Option Compare Text

Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
''' <summary>
''' Lists, for each drawing in one folder, its direct external references and the data shortcut
''' objects found in its model space.
''' </summary>
Public Class FolderDrawingReferences

    ''' <summary>
    ''' Gets the Xref and DataShortcut drawing reference for a given folder.
    ''' If no Dwg files are found, then the list will be empty.
    ''' </summary>
    ''' <param name="folderPath">folder path to evaluate</param>
    ''' <returns>list of Xref and data shortcut references per drawing</returns>
    Public Shared Function GetDrawingXrefsAndDataShortcuts(ByVal folderPath As String) _
    As List(Of DrawingReferenceContent)

        ' Gets one entry per drawing, even when the drawing has no references.
        Dim xrefList As New List(Of DrawingReferenceContent)

        Dim d As New DirectoryInfo(folderPath)

        ' Only the folder itself is searched, not its subfolders. A three-letter extension pattern
        ' also matches longer extensions that begin with dwg.
        For Each f As FileInfo In d.GetFiles("*.dwg")
            ' Built empty and with no document, so the file can be read into it without opening it
            ' in the editor.
            Using db As New Database(False, True)

                'Read in the drawing
                db.ReadDwgFile(f.FullName, FileShare.Read, True, "")
                ' Loads the whole drawing and releases the file before it is walked.
                db.CloseInput(True)

                ' Keeps the file name only, not the folder.
                Dim dwgRefContent As New DrawingReferenceContent(Path.GetFileName(db.Filename))
                ' Xrefs are resolved first so each node's XrefStatus is current. The transaction
                ' must stay open for everything below, because ObjectId.GetObject works through
                ' the database's top transaction.
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    'Resolve the Xrefs
                    db.ResolveXrefs(True, False)


                    'Get the Graph for the drawing
                    Dim gn As GraphNode = db.GetHostDwgXrefGraph(True).RootNode

                    'Loop through all the xrefs in the database
                    Dim idx As Integer
                    ' The root's out edges are the host's direct xrefs only, so nested xrefs are
                    ' not listed.
                    For idx = 0 To gn.NumOut - 1
                        Dim xgn As XrefGraphNode = TryCast(gn.Out(idx), XrefGraphNode)
                        'If the Xref is resolved, use its database file name,
                        'otherwise use the block's path or the node name
                        If xgn.XrefStatus = XrefStatus.Resolved Then
                            dwgRefContent.XrefList.Add(xgn.Database.Filename)
                        Else
                            Dim btr As BlockTableRecord = xgn.BlockTableRecordId.GetObject(
                                OpenMode.ForRead)
                            If btr <> Nothing Then
                                dwgRefContent.XrefList.Add(btr.PathName)
                            Else
                                dwgRefContent.XrefList.Add(xgn.Name)
                            End If
                        End If
                    Next

                    ' Must run while tr is still open, because the GetObject calls inside it rely
                    ' on it.
                    GetDataShortcutsFromDWG(db, dwgRefContent, tr)
                    xrefList.Add(dwgRefContent)
                End Using
            End Using
        Next

        Return xrefList

    End Function

    ''' <summary>
    ''' Only model space is scanned, so referenced objects elsewhere are not listed. Profiles are
    ''' found only through alignments that lie in model space.
    ''' </summary>
    Private Shared Sub GetDataShortcutsFromDWG(destDb As Database, dwgRefContent As DrawingReferenceContent, tr As Transaction)
        'Open the Block table
        Dim bt As BlockTable = tr.GetObject(destDb.BlockTableId, OpenMode.ForRead)

        'Open the Block table record Model space
        Dim btr As BlockTableRecord =
            tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead)

        'Look for data shortcut references among the Civil 3D objects in model space
        For Each id As ObjectId In btr
            'Collect referenced surfaces, alignments, networks, profiles and view frames
            If id.IsValid AndAlso Not id.IsErased Then
                ' Of the surface types, only TIN surfaces match here.
                Select Case id.ObjectClass.DxfName.ToUpper()
                    Case "AECC_ALIGNMENT"
                        Dim alignment As Alignment = id.GetObject(OpenMode.ForRead)
                        If alignment.IsReferenceObject Then
                            Dim effc As New DataShortcutReference
                            effc.DataShortcutType = "Alignment"
                            effc.Name = alignment.Name
                            dwgRefContent.DataShortcutList.Add(effc)
                        End If

                        ' Profiles are checked for every alignment, whether or not the alignment
                        ' itself is a reference.
                        For Each profileId As ObjectId In alignment.GetProfileIds
                            Dim entity As Profile = profileId.GetObject(OpenMode.ForRead)
                            If entity.IsReferenceObject Then
                                Dim effc As New DataShortcutReference
                                effc.DataShortcutType = "Profile"
                                effc.Name = entity.Name
                                dwgRefContent.DataShortcutList.Add(effc)
                            End If
                        Next
                    Case "AECC_TIN_SURFACE"
                        Dim entity As Autodesk.Civil.DatabaseServices.Surface = id.GetObject(OpenMode.ForRead)
                        If entity.IsReferenceObject Then
                            Dim effc As New DataShortcutReference
                            effc.DataShortcutType = "Surface"
                            effc.Name = entity.Name
                            dwgRefContent.DataShortcutList.Add(effc)
                        End If
                    Case "AECC_NETWORK"
                        Dim entity As Network = id.GetObject(OpenMode.ForRead)
                        If entity.IsReferenceObject Then
                            Dim effc As New DataShortcutReference
                            effc.DataShortcutType = "Pipe Network"
                            effc.Name = entity.Name
                            dwgRefContent.DataShortcutList.Add(effc)
                        End If
                    Case "AECC_VIEWFRAME"
                        Dim entity As ViewFrame = id.GetObject(OpenMode.ForRead)
                        If entity.IsReferenceObject Then
                            Dim effc As New DataShortcutReference
                            effc.DataShortcutType = "View Frame"
                            effc.Name = entity.Name
                            dwgRefContent.DataShortcutList.Add(effc)
                        End If

                End Select
            End If
        Next

    End Sub

End Class
