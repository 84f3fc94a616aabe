''' <summary>
''' Holds the metadata of one user-defined property for pipe network parts: its description,
''' context, data type, units, visibility and flags saying whether it applies to pipes, structures,
''' junction structures or inlet/outlet structures; ToString returns Desc so lists show the
''' description.
''' </summary>
Public Class PipeNetworkUDP
    Public Property Name As String

    Public Property Desc As String
    Public Property Context As String
    Public Property Index As String
    Public Property DataType As String
    Public Property Usage As String
    Public Property Unit As String
    Public Property Visible As Boolean
    Public Property Internal As Boolean
    Public Property IsPipeUDP As Boolean
    Public Property IsStructureUDP As Boolean
    Public Property IsJunctionStructure As Boolean
    Public Property IsInletOutletStructure As Boolean
    Public Property SortGroupName As String

    Public Overrides Function ToString() As String
        Return Desc
    End Function

End Class
