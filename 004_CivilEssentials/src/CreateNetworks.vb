' Builds a Civil 3D pipe network from lists of structure and pipe records inside one transaction.
' A modal dialog supplies the parts-list values and an optional reference surface, and cancelling
' it leaves before the network is created. Structures are added first and indexed by name. Each
' pipe is then drawn between the two structures its record names, connected, sized, and given its
' roughness by SetMannings. An exception before the single final Commit aborts the transaction.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices

Imports Autodesk

Public Class CreateNetworks
    Public Shared Sub CreateNetwork(ByRef networkName As String, ByRef structureInfos As List(Of StructureInformation), ByRef pipeInfos As List(Of PipeInformation), ByVal hlpTopic As String)
        Dim cDoc As CivilDocument = CivilApplication.ActiveDocument
        Using tr As Transaction = Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction()
            Dim pls As List(Of PartsListItem) = cDoc.GetPartsLists
            Using dlgFrmCB As New frmCatchBasin(pls, hlpTopic)
            Dim retinit As System.Windows.Forms.DialogResult = Application.ShowModalDialog(dlgFrmCB)

            If retinit <> System.Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If
            Dim pipeNtwkPartValues As PipeNetworkPartValues = dlgFrmCB.pipeNtwkPartValues
            Dim objid_Network As ObjectId = Network.Create(CivilApplication.ActiveDocument, networkName)
            Dim pipeNetwork As Network = TryCast(objid_Network.GetObject(OpenMode.ForWrite), Network)
            Dim dictStructure As New Dictionary(Of String, [Structure])

            For Each structInfo As StructureInformation In structureInfos
                '<-- Add structures to the network and store in a dictionary
                Dim newStruct_objId As ObjectId
                pipeNetwork.AddStructure(pipeNtwkPartValues.StructureFamilyId, pipeNtwkPartValues.StructureSizeId, New Point3d(structInfo.dX, structInfo.dY, structInfo.Rim), 0, newStruct_objId, False)
                Dim newStruct As [Structure] = TryCast(newStruct_objId.GetObject(OpenMode.ForWrite), [Structure])
                newStruct.Name = structInfo.Name
                newStruct.RimElevation = structInfo.Rim
                newStruct.SumpElevation = structInfo.Sump
                Dim surfaceObjId As ObjectId = dlgFrmCB.SurfaceObjId
                If Not surfaceObjId.IsNull Then
                    newStruct.RefSurfaceId = dlgFrmCB.SurfaceObjId
                End If
                ' Names key the lookup for pipes; Dictionary.Add throws on a name already present,
                ' which ends the sub before Commit.
                dictStructure.Add(newStruct.Name, newStruct)
            Next

            For Each pipeInfo As PipeInformation In pipeInfos
                '<-- Add pipes to the network
                Dim mh1, mh2 As [Structure]
                ' A pipe whose start or end name matches no added structure is skipped without
                ' notice.
                If dictStructure.TryGetValue(pipeInfo.MH_Start, mh1) And dictStructure.TryGetValue(pipeInfo.MH_End, mh2) Then
                    Dim pipeSize As Double = pipeInfo.PipeSize
                    ' In a metric drawing, a size under 1 is read as metres and turned into
                    ' millimetres for the size lookup, e.g. 0.3 becomes 300.
                    If cDoc.IsMetricDrawing And pipeInfo.PipeSize < 1 Then
                        pipeSize = pipeInfo.PipeSize * 1000
                    End If
                    Dim pipeSizeId As ObjectId = pipeNtwkPartValues.GetPartSizeIdByInnerDiameter(pipeNtwkPartValues.PipeFamilyId, pipeSize, "CLOSE")
                    Dim newPipe_objId As ObjectId
                    ' End heights are the invert plus half the unscaled size, e.g. InvStart 100
                    ' and PipeSize 0.3 put the start at 100.15.
                    pipeNetwork.AddLinePipe(pipeNtwkPartValues.PipeFamilyId, pipeSizeId, New LineSegment3d(New Point3d(mh1.Location.X, mh1.Location.Y, pipeInfo.InvStart + pipeInfo.PipeSize / 2), New Point3d(mh2.Location.X, mh2.Location.Y, pipeInfo.InvEnd + pipeInfo.PipeSize / 2)), newPipe_objId, False)
                    Dim newPipe As Pipe = TryCast(newPipe_objId.GetObject(OpenMode.ForWrite), Pipe)
                    newPipe.ConnectToStructure(ConnectorPositionType.Start, mh1.ObjectId, True)
                    newPipe.ConnectToStructure(ConnectorPositionType.End, mh2.ObjectId, True)
                    newPipe.Name = pipeInfo.Name

                    SetMannings(newPipe, pipeInfo.Roughness)
                    ' A null surface id from the dialog leaves the pipe's reference surface unset,
                    ' as for structures.
                    Dim surfaceObjId As ObjectId = dlgFrmCB.SurfaceObjId
                    If Not surfaceObjId.IsNull Then
                        newPipe.RefSurfaceId = dlgFrmCB.SurfaceObjId
                    End If
                End If
            Next
            tr.Commit()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Writes the roughness into the part data field fetched by GetDataFieldBy(406), then assigns
    ''' the record back to PartData; any failure is swallowed and leaves the pipe unchanged.
    ''' </summary>
    Private Shared Sub SetMannings(ByRef newPipe As Pipe, ByVal roughness As Double)
        Try
            Dim partData As PartDataRecord = newPipe.PartData
            partData.GetDataFieldBy(406).Value = roughness
            newPipe.PartData = partData
        Catch ex As Exception
        End Try
    End Sub
End Class
