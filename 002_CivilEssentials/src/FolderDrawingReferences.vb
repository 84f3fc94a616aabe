' Scans the .dwg files in a folder and returns one DrawingReferenceContent per file, listing its
' xrefs and its data shortcut references. Each file is read into a side database with no document,
' so nothing is opened in the editor. Xrefs come from the direct children of the xref graph's root
' node. Data shortcuts come from model space through GetDataShortcutsFromDWG, which runs inside
' the caller's transaction and appends to the same object the caller then adds to the result. This
' code is compiled only when the AutoCAD symbol equals "2019".
#If AutoCAD = "2019" Then
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.Civil.DataShortcuts
Imports System.IO
Public Class FolderDrawingReferences
    ''' <summary>
    ''' Gets a list of the xrefs and data shortcuts of all drawings in a folder
    ''' </summary>
    Shared Function GetDrawingXrefsAndDataShortcuts(folderPath As String) As List(Of DrawingReferenceContent)
        Dim references As New List(Of DrawingReferenceContent)
        Dim di As New DirectoryInfo(folderPath)
        ' Only files directly in the folder match the pattern; subfolders are not searched.
        Dim aryFi As FileInfo() = di.GetFiles("*.dwg")

        For Each fi In aryFi
            ' The database is built empty with no document so ReadDwgFile can fill it; Using
            ' disposes it before the next file is read.
            Using sourceDb As New Database(False, True)
                sourceDb.ReadDwgFile(fi.FullName, FileShare.Read, True, "")
                ' Reads the whole file into memory and releases the file, so the later reads work
                ' on the loaded copy.
                sourceDb.CloseInput(True)
                ' Only the file name is kept, without its folder.
                Dim reference As New DrawingReferenceContent(System.IO.Path.GetFileName(sourceDb.Filename))
                ' No exception is caught here, so an error while reading any drawing ends the
                ' whole scan with no result.
                Using tr As Transaction = sourceDb.TransactionManager.StartTransaction()
                    ' Resolve xrefs to be sure that the graph exists
                    sourceDb.ResolveXrefs(True, False)
                    ' Get Xref Graph
                    Dim graph As XrefGraph = sourceDb.GetHostDwgXrefGraph(True)
                    ' Get root node of the graph
                    Dim root As GraphNode = graph.RootNode
                    ' Only direct children of the root node are visited, so xrefs nested inside
                    ' other xrefs are not listed.
                    For i As Integer = 0 To root.NumOut - 1
                        Dim xRefNode As XrefGraphNode = TryCast(root.Out(i), XrefGraphNode)
                        ' A resolved xref is listed by the full file name of its loaded database,
                        ' and an unresolved one by the path stored in its block record.
                        If xRefNode.XrefStatus = Autodesk.AutoCAD.DatabaseServices.XrefStatus.Resolved Then
                            reference.XrefList.Add(xRefNode.Database.Filename)
                        Else
                            'Add the unresolved xref path from the blockTableRecord when there is one, otherwise the name of the xref node
                            Dim btr As BlockTableRecord = xRefNode.BlockTableRecordId.GetObject(OpenMode.ForRead)
                            If btr IsNot Nothing Then
                                reference.XrefList.Add(btr.PathName)
                            Else
                                reference.XrefList.Add(xRefNode.Name)
                            End If
                        End If
                    Next

                    ' Runs in the same transaction, so its reads share tr; a drawing is added to
                    ' the result only after both its xrefs and its shortcuts are gathered.
                    GetDataShortcutsFromDWG(sourceDb, reference, tr)
                    references.Add(reference)

                End Using
            End Using
        Next
        Return references
    End Function

    ''' <summary>
    ''' Looks only at model space, so objects kept elsewhere are not listed; every match is appended
    ''' to dwgRefContent's shortcut list, with repeats kept.
    ''' </summary>
    Private Shared Sub GetDataShortcutsFromDWG(destDb As Database, dwgRefContent As DrawingReferenceContent, tr As Transaction)
        Dim bt As BlockTable = DirectCast(tr.GetObject(destDb.BlockTableId, OpenMode.ForRead), BlockTable)
        Dim btr As BlockTableRecord = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)

        ' Cycle through the ModelSpace block record to find read the DataShortcuts
        For Each objId As ObjectId In btr
            ' Invalid and erased ids are skipped before their class is read.
            If objId.IsValid AndAlso Not objId.IsErased() Then
                ' The DXF class name is upper-cased and matched against four Civil object kinds;
                ' every other kind is ignored.
                Select Case objId.ObjectClass.DxfName.ToUpper()
                    Case "AECC_ALIGNMENT"
                        Dim objAlignment As Autodesk.Civil.DatabaseServices.Alignment = DirectCast(objId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Alignment)
                        If objAlignment.IsReferenceObject Then
                            Dim reference As New DataShortcutReference()
                            reference.DataShortcutType = "Alignment"
                            reference.Name = objAlignment.Name
                            dwgRefContent.DataShortcutList.Add(reference)
                        End If

                        'Check for DS profiles
                        For Each profileId As ObjectId In objAlignment.GetProfileIds()
                            Dim profId As Autodesk.AutoCAD.DatabaseServices.ObjectId = profileId
                            Dim objProfile As Autodesk.Civil.DatabaseServices.Profile = DirectCast(profId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Profile)
                            If objProfile.IsReferenceObject Then
                                Dim reference As New DataShortcutReference()
                                reference.DataShortcutType = "Profile"
                                reference.Name = objProfile.Name
                                dwgRefContent.DataShortcutList.Add(reference)
                            End If
                        Next
                    ' Only objects with this DXF name are listed as surfaces.
                    Case "AECC_TIN_SURFACE"
                        Dim objTinSurface As Autodesk.Civil.DatabaseServices.Surface = DirectCast(objId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Surface)
                        If objTinSurface.IsReferenceObject Then
                            Dim reference As New DataShortcutReference()
                            reference.DataShortcutType = "Surface"
                            reference.Name = objTinSurface.Name
                            dwgRefContent.DataShortcutList.Add(reference)
                        End If

                    ' Pipe networks and view frames are listed when they are references, in the
                    ' same way as alignments.
                    Case "AECC_NETWORK"
                        Dim objNetwork As Autodesk.Civil.DatabaseServices.Network = DirectCast(objId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Network)
                        If objNetwork.IsReferenceObject Then
                            Dim reference As New DataShortcutReference()
                            reference.DataShortcutType = "Pipe Network"
                            reference.Name = objNetwork.Name
                            dwgRefContent.DataShortcutList.Add(reference)
                        End If

                    Case "AECC_VIEWFRAME"
                        Dim objViewFrame As Autodesk.Civil.DatabaseServices.ViewFrame = DirectCast(objId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.ViewFrame)
                        If objViewFrame.IsReferenceObject Then
                            Dim reference As New DataShortcutReference()
                            reference.DataShortcutType = "View Frame"
                            reference.Name = objViewFrame.Name
                            dwgRefContent.DataShortcutList.Add(reference)
                        End If

                End Select

            End If


        Next
    End Sub
End Class
#End If
