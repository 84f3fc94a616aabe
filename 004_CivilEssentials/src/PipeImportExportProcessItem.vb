''' <summary>
''' Builds and queries a flat list of pipe records drawn from every pipe network in
''' QM_PickAndConvert.PipeDoc. Get_Array_of_Not_Loaded_Pipes walks each network and each pipe within
''' it, adding one item per pipe marked not loaded; HasIndex then checks whether any item carries a
''' given index.
''' </summary>
Public Class PipeImportExportProcessItems
    Public Property Items As New List(Of PipeImportExportProcessItem)

    Public Function HasIndex(indexToLookFor As Integer) As Boolean
        ' Matches on Index alone, ignoring NetworkName; an empty list gives False.
        Return (From i As PipeImportExportProcessItem In Items Where i.Index = indexToLookFor Select i.Index).ToList.Count > 0
    End Function

    Public Shared Function Get_Array_of_Not_Loaded_Pipes() As PipeImportExportProcessItems
        Dim i As Integer
        Dim j As Integer
        Dim pneti As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork

        Dim listOfPipesToProcess As New PipeImportExportProcessItems

        For i = 0 To QM_PickAndConvert.PipeDoc.PipeNetworks.Count - 1

            pneti = QM_PickAndConvert.PipeDoc.PipeNetworks.Item(i)

            For j = 0 To pneti.Pipes.Count - 1

                Dim process As New PipeImportExportProcessItem
                process.PipeName = pneti.Pipes.Item(j).Name
                process.NetworkName = pneti.Name
                process.IsLoaded = False
                ' Index restarts at zero for each network, so it is unique only together with
                ' NetworkName.
                process.Index = j

                listOfPipesToProcess.Items.Add(process)
            Next
        Next

        Return listOfPipesToProcess
    End Function
End Class

Public Class PipeImportExportProcessItem
    Public Property PipeName As String
    Public Property NetworkName As String
    Public Property IsLoaded As Boolean
    Public Property Index As Integer
End Class
