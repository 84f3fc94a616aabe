' Scans the .dwg files in one folder and, for each, returns a DrawingReferenceContent with its
' xref paths and its data shortcut references. Each drawing is loaded into a side database with no
' editor document, and its xrefs are resolved so the host xref graph can be read. Model space is
' then walked by GetDataShortcutsFromDWG under the same transaction. Entries come back one per
' file, in the order GetFiles returns them.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.DatabaseServices
Imports System.IO

Public Class FolderDrawingReferences

    Public Shared Function GetDrawingXrefsAndDataShortcuts(ByVal folderPath As String) As List(Of DrawingReferenceContent)

        Dim mdrXrefList As New List(Of DrawingReferenceContent)

        ' All the DWGs in the current directory.
        Dim dirInfo As New System.IO.DirectoryInfo(folderPath)
        ' Only the top directory is searched; a folder with no drawings yields an empty list.
        Dim FileList() As System.IO.FileInfo = dirInfo.GetFiles("*.dwg")

        For Each file As System.IO.FileInfo In FileList


            ' A document-less database that is disposed after each file, so one drawing is held in
            ' memory at a time.
            Using _db As Database = New Database(False, True)
                _db.ReadDwgFile(file.FullName, FileShare.Read, True, "")
                ' Loads the whole drawing and releases the file before the graph and objects are
                ' read.
                _db.CloseInput(True)

                ' Stores the bare file name, without the folder.
                Dim dwgRefContent As New DrawingReferenceContent(Path.GetFileName(_db.Filename))

                'XREF:
                Using tr As Transaction = _db.TransactionManager.StartTransaction()

                    ' Xrefs must be resolved before the graph is built so each node has a status
                    ' and, when resolved, a loaded database.
                    _db.ResolveXrefs(True, False) ' Now do the XREf graph
                    Dim xGraph As Graph = _db.GetHostDwgXrefGraph(True)
                    ' Only the root's direct out nodes are visited, so xrefs attached beneath
                    ' those are not listed.
                    Dim gn As GraphNode = xGraph.RootNode

                    For i As Integer = 0 To gn.NumOut - 1
                        Dim xg As XrefGraphNode = TryCast(gn.Out(i), XrefGraphNode)
                        ' A resolved xref reports the full file name of its loaded database.
                        ' Otherwise the path saved in its block record is used, and the xref name
                        ' as a last resort.
                        If xg.XrefStatus = Autodesk.AutoCAD.DatabaseServices.XrefStatus.Resolved Then
                            dwgRefContent.XrefList.Add(xg.Database.Filename)
                        Else
                            'the PATH of a nested Xref will not be found in the xg object:
                            Dim nestedBtr As BlockTableRecord = xg.BlockTableRecordId.GetObject(OpenMode.ForRead)
                            If nestedBtr <> Nothing Then
                                dwgRefContent.XrefList.Add(nestedBtr.PathName)
                            Else

                                dwgRefContent.XrefList.Add(xg.Name)
                            End If

                        End If
                    Next i

                    'DATA SHORTCUTS:
                    GetDataShortcutsFromDWG(_db, dwgRefContent, tr)

                    ' A drawing with no xrefs or shortcuts is still added, with empty lists.
                    mdrXrefList.Add(dwgRefContent)

                End Using 'tr

            End Using 'db

        Next 'file

        Return mdrXrefList

    End Function

    ''' <summary>
    ''' Lists model-space objects of four Civil classes that are reference objects, with a type
    ''' label for each. Objects are opened by id; the block table comes through the caller's
    ''' transaction.
    ''' </summary>
    Private Shared Sub GetDataShortcutsFromDWG(ByVal destDb As Database, ByVal dwgRefContent As DrawingReferenceContent, ByVal tr As Transaction)

        Dim dtShortReference As DataShortcutReference

        Dim destBt As BlockTable = tr.GetObject(destDb.BlockTableId, OpenMode.ForRead)
        Dim destMs As BlockTableRecord = tr.GetObject(destBt(BlockTableRecord.ModelSpace), OpenMode.ForRead)

        For Each id As ObjectId In destMs

            If id.IsValid AndAlso Not id.IsErased Then
                ' Upper-casing makes the class-name match case-insensitive.
                Dim className As String = id.ObjectClass.DxfName.ToUpper

                Select Case className

                    Case "AECC_ALIGNMENT"
                        Dim oAlignment As Alignment = CType(id.GetObject(OpenMode.ForRead), Alignment)

                        ' Profiles below are checked even when the alignment itself is not a
                        ' reference. Profiles are reached only through the alignments in model
                        ' space.
                        If oAlignment.IsReferenceObject Then
                            dtShortReference = New DataShortcutReference
                            dtShortReference.DataShortcutType = "Alignment"
                            dtShortReference.Name = oAlignment.Name
                            dwgRefContent.DataShortcutList.Add(dtShortReference)
                        End If

                        'PROFILE:
                        For Each profId As ObjectId In oAlignment.GetProfileIds
                            Dim oProfile As Profile = CType(profId.GetObject(OpenMode.ForRead), Profile)
                            If oProfile.IsReferenceObject Then
                                dtShortReference = New DataShortcutReference
                                dtShortReference.DataShortcutType = "Profile"
                                dtShortReference.Name = oProfile.Name
                                dwgRefContent.DataShortcutList.Add(dtShortReference)
                            End If
                        Next

                    ' Only TIN surfaces are matched; any other surface class falls through
                    ' unrecorded.
                    Case "AECC_TIN_SURFACE"
                        Dim oSurface As Autodesk.Civil.DatabaseServices.Surface = CType(id.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Surface)
                        If oSurface.IsReferenceObject Then
                            dtShortReference = New DataShortcutReference
                            dtShortReference.DataShortcutType = "Surface"
                            dtShortReference.Name = oSurface.Name
                            dwgRefContent.DataShortcutList.Add(dtShortReference)
                        End If

                    Case "AECC_NETWORK" 'Pipe networks
                        Dim oPipeNetwork As Network = CType(id.GetObject(OpenMode.ForRead), Network)
                        If oPipeNetwork.IsReferenceObject Then
                            dtShortReference = New DataShortcutReference
                            dtShortReference.DataShortcutType = "Pipe Network"
                            dtShortReference.Name = oPipeNetwork.Name
                            dwgRefContent.DataShortcutList.Add(dtShortReference)
                        End If

                    ' Classes not named in these cases are skipped.
                    Case "AECC_VIEWFRAME"       'View frame
                        Dim oFrameView As Autodesk.Civil.DatabaseServices.ViewFrame = CType(id.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.ViewFrame)
                        If oFrameView.IsReferenceObject Then
                            dtShortReference = New DataShortcutReference
                            dtShortReference.DataShortcutType = "View Frame"
                            dtShortReference.Name = oFrameView.Name
                            dwgRefContent.DataShortcutList.Add(dtShortReference)
                        End If


                End Select

            End If
        Next
    End Sub

End Class
