''' <summary>
''' Holds four pipe and four structure property names as plain strings, with no defaults or checks.
''' </summary>
Public Class UDPNames
    Public Property PipeUDPName1 As String
    Public Property PipeUDPName2 As String
    Public Property PipeUDPName3 As String
    Public Property PipeUDPName4 As String
    Public Property StructureUDPName1 As String
    Public Property StructureUDPName2 As String
    Public Property StructureUDPName3 As String
    Public Property StructureUDPName4 As String


End Class
