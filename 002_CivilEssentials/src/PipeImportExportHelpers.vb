''' <summary>
''' Create class for Optional Values, to keep the procedures dry when returning optional values.
''' </summary>
Public Class PipeImportExportOptionalValues
    Public Property AreaName As String
    Public Property People As Double
    Public Property Coeff As Double
    Public Property Ppha As Double

End Class
''' <summary>
''' Create class for dlg to know what pipes it has proccessed.
''' </summary>
Public Class PipeImportExportProcessItem
    Public Property PipeName As String
    Public Property NetworkName As String
    Public Property IsLoaded As Boolean
    Public Property Index As Integer
End Class
''' <summary>
''' Create class to hold number of PipeImportExportProcessItem
''' </summary>
Public Class PipeImportExportProcessItems
    Public Property Items As List(Of PipeImportExportProcessItem) = New List(Of PipeImportExportProcessItem)
    ''' <summary>
    ''' Matches on Index alone, so a hit can come from any network. Returns False when Items is
    ''' empty.
    ''' </summary>
    Public Function HasIndex(ByVal indexToLookFor As Integer) As Boolean
        Dim indexes As List(Of Integer) = (From i In Items
                                           Where i.Index = indexToLookFor
                                           Select i.Index).ToList
        Return indexes.Count > 0
    End Function
    ''' <summary>
    ''' Every pipe starts with IsLoaded False. With no networks or no pipes, Items stays empty.
    ''' </summary>
    Public Shared Function Get_Array_of_Not_Loaded_Pipes() As PipeImportExportProcessItems
        Dim PipeImportArray As New PipeImportExportProcessItems
        Dim n As Integer
        Dim p As Integer
        For n = 0 To qM_PickAndConvert.PipeDoc.PipeNetworks.Count - 1
            Dim pn As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork = qM_PickAndConvert.PipeDoc.PipeNetworks.Item(n)
            For p = 0 To pn.Pipes.Count - 1
                Dim pt As New PipeImportExportProcessItem
                pt.PipeName = (CType(pn.Pipes.Item(p), Autodesk.AECC.Interop.Pipe.AeccPipe)).Name
                pt.NetworkName = pn.Name
                pt.IsLoaded = False
                ' Index is the pipe's position within its own network and restarts at 0 for each
                ' network, so two networks with three pipes each give indexes 0, 1, 2 twice.
                pt.Index = p
                PipeImportArray.Items.Add(pt)
            Next
        Next
        Return PipeImportArray
    End Function
End Class
