' Builds a Civil 3D pipe network from lists of structure and pipe records inside one transaction
' on the active drawing. The user first picks families, sizes and an optional reference surface in
' the frmCatchBasin dialog; cancelling returns before anything is created. Structures are then
' added and indexed by name. Each pipe is drawn between the structures named by its MH_Start and
' MH_End, sized, connected at both ends, and given its roughness by SetMannings. Nothing is kept
' unless both loops finish and the transaction commits.
Option Explicit On

Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application

Public Class CreateNetworks
    Public Shared Sub CreateNetwork(ByRef networkName As String, ByRef structureInfos As List(Of StructureInformation), ByRef pipeInfos As List(Of PipeInformation), hlpTopic As String)
        Dim civDoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        Using activeTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acDoc.TransactionManager.StartTransaction

            Dim partsLists As List(Of PartsListItem) = civDoc.GetPartsLists
            Using pipeNetworkDlg As New frmCatchBasin(partsLists, hlpTopic)
            ' Returning here disposes the transaction without Commit, so the drawing is left
            ' unchanged.
            If acApp.ShowModalDialog(pipeNetworkDlg) <> DialogResult.OK Then Return
            Dim pipeNtwkPartValues As PipeNetworkPartValues = pipeNetworkDlg.pipeNtwkPartValues

            Dim newNetwork As Autodesk.Civil.DatabaseServices.Network
            Dim newNetworkId As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.Civil.DatabaseServices.Network.Create(Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument, networkName)
            newNetwork = newNetworkId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

            ' Maps structure names to the new structures so pipes can find their ends. A repeated
            ' structure name makes Add throw, which leaves the sub before Commit and aborts the
            ' whole network.
            Dim structureList As New Dictionary(Of String, Autodesk.Civil.DatabaseServices.Structure)
            For Each structInfo As StructureInformation In structureInfos
                Dim strObjId As Autodesk.AutoCAD.DatabaseServices.ObjectId
                ' Placed at dX, dY with the rim as elevation and zero rotation; rim and sump are
                ' then set on the opened structure.
                newNetwork.AddStructure(pipeNtwkPartValues.StructureFamilyId, pipeNtwkPartValues.StructureSizeId, New Autodesk.AutoCAD.Geometry.Point3d(structInfo.dX, structInfo.dY, structInfo.Rim), 0.0, strObjId, False)

                Dim newStruct As Autodesk.Civil.DatabaseServices.Structure
                newStruct = strObjId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                newStruct.Name = structInfo.Name
                newStruct.RimElevation = structInfo.Rim
                newStruct.SumpElevation = structInfo.Sump

                If Not pipeNetworkDlg.SurfaceObjId.IsNull Then newStruct.RefSurfaceId = pipeNetworkDlg.SurfaceObjId

                structureList.Add(newStruct.Name, newStruct)
            Next

            For Each pipeInfo As PipeInformation In pipeInfos
                Dim startStruct As Autodesk.Civil.DatabaseServices.Structure = Nothing
                Dim endStruct As Autodesk.Civil.DatabaseServices.Structure = Nothing
                ' A pipe whose start or end name has no matching structure is skipped without
                ' notice.
                If structureList.TryGetValue(pipeInfo.MH_Start, startStruct) And structureList.TryGetValue(pipeInfo.MH_End, endStruct) Then
                    Dim linePipeObjId As Autodesk.AutoCAD.DatabaseServices.ObjectId
                    Dim nPipeDiameter As Double = pipeInfo.PipeSize
                    ' In a metric drawing a size below 1 is taken as metres and scaled to
                    ' millimetres for the size lookup, e.g. 0.3 becomes 300. The raw PipeSize is
                    ' still used for the pipe's elevations below.
                    If civDoc.IsMetricDrawing And pipeInfo.PipeSize < 1 Then nPipeDiameter = pipeInfo.PipeSize * 1000.0
                    Dim partSizeId As Autodesk.AutoCAD.DatabaseServices.ObjectId = pipeNtwkPartValues.GetPartSizeIdByInnerDiameter(pipeNtwkPartValues.PipeFamilyId, nPipeDiameter, "CLOSE")
                    ' Both ends sit at the structures' plan locations with Z at invert plus half
                    ' the size, the pipe centre; e.g. invert 100.00 and size 0.3 give 100.15.
                    newNetwork.AddLinePipe(pipeNtwkPartValues.PipeFamilyId, partSizeId, New Autodesk.AutoCAD.Geometry.LineSegment3d(New Autodesk.AutoCAD.Geometry.Point3d(startStruct.Location.X, startStruct.Location.Y, pipeInfo.InvStart + pipeInfo.PipeSize / 2), New Autodesk.AutoCAD.Geometry.Point3d(endStruct.Location.X, endStruct.Location.Y, pipeInfo.InvEnd + pipeInfo.PipeSize / 2)), linePipeObjId, False)
                    Dim newPipe As Autodesk.Civil.DatabaseServices.Pipe
                    newPipe = linePipeObjId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                    newPipe.ConnectToStructure(Autodesk.Civil.DatabaseServices.ConnectorPositionType.Start, startStruct.ObjectId, True)
                    newPipe.ConnectToStructure(Autodesk.Civil.DatabaseServices.ConnectorPositionType.End, endStruct.ObjectId, True)
                    newPipe.Name = pipeInfo.Name
                    SetMannings(newPipe, pipeInfo.Roughness)

                    If Not pipeNetworkDlg.SurfaceObjId.IsNull Then newPipe.RefSurfaceId = pipeNetworkDlg.SurfaceObjId
                End If
            Next

            activeTrans.Commit()
            End Using

        End Using
    End Sub

    ''' <summary>
    ''' Writes the roughness into the pipe's Roughness part data field and assigns the record back
    ''' to the pipe. Any exception is swallowed, so the pipe is kept without the value.
    ''' </summary>
    Private Shared Sub SetMannings(ByRef newPipe As Autodesk.Civil.DatabaseServices.Pipe, roughness As Double)

        Try
            Dim partDataRecord As Autodesk.Civil.DatabaseServices.PartDataRecord = newPipe.PartData
            Dim partDataField As Autodesk.Civil.DatabaseServices.PartDataField = partDataRecord.GetDataFieldBy(Autodesk.Civil.DatabaseServices.PartContextType.Roughness)
            partDataField.Value = roughness
            newPipe.PartData = partDataRecord

        Catch ex As Exception

        End Try


    End Sub
End Class
