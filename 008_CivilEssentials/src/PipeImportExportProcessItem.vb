' Walks every pipe of every network in PipeDoc into a flat list of items, each holding its pipe
' and network names, its position within that network and an unloaded flag; HasIndex then searches
' that list by position.
Imports Autodesk.AECC.Interop.Pipe

Public Class PipeImportExportProcessItem
    Public Property PipeName As String
    Public Property NetworkName As String
    Public Property IsLoaded As Boolean
    Public Property Index As Integer
End Class

Public Class PipeImportExportProcessItems
    Public Property Items As New List(Of PipeImportExportProcessItem)

    Public Function HasIndex(indexToLookFor As Integer) As Boolean
        ' Positions restart at 0 per network, so two networks of three pipes each both yield Index
        ' 2, and either makes this true.
        Dim query = (From X In Items Where X.Index = indexToLookFor Select X.Index).ToList
        Return query.Count > 0
    End Function


    Public Shared Function Get_Array_of_Not_Loaded_Pipes() As PipeImportExportProcessItems

        Dim collection As New PipeImportExportProcessItems

        Dim index As Integer
        Dim i As Integer

        For index = 0 To PipeDoc.PipeNetworks.Count - 1
            Dim phn As AeccPipeNetwork = PipeDoc.PipeNetworks.Item(index)

            For i = 0 To phn.Pipes.Count - 1

                Dim item As New PipeImportExportProcessItem
                item.PipeName = phn.Pipes.Item(i).Name
                item.NetworkName = phn.Name
                item.IsLoaded = False
                item.Index = i

                collection.Items.Add(item)
            Next


        Next



        Return collection
    End Function


End Class
