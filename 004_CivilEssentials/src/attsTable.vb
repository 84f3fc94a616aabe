''' <summary>
''' Plain record of fourteen public String fields with no behavior, so every value is kept as text
''' and any numeric use needs parsing by the caller.
''' </summary>
Class attsTable
    Public DELTA As String
    Public a As String
    Public LS As String
    Public ST As String
    Public LT As String
    Public sta1 As String
    Public sta2 As String
    Public R As String
    Public T As String
    Public L As String
    Public C As String
    Public BC As String
    Public PI As String
    Public EC As String
End Class
