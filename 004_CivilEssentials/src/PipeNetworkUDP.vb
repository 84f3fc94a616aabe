' Holds the descriptive settings of one pipe network user-defined property in plain read-write
' properties, with flags saying whether it applies to pipes, structures, junction structures or
' inlet/outlet structures; no member here checks or links these values.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.UIAnonymous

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

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Returns Desc rather than Name, so list controls and string conversions show the description,
    ''' or nothing when Desc is Nothing.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Desc
    End Function


End Class 'PipeNetworkUDP
