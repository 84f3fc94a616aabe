''' <summary>
''' Holds a named sub-area's flowpaths and finds one by name. The constructor sets the inherited
''' type tag, attributes and default name, and creates empty lists. Lookups therefore see a list
''' unless Flowpaths is later set to Nothing. GetFlowpaths returns the same list that the Flowpaths
''' property exposes.
''' </summary>
Public Class SubArea
    Inherits WatershedObject

    Private _FlowPaths As List(Of Flowpath)
    Private _FlowPathNames As List(Of String)

    Public Property Flowpaths() As List(Of Flowpath)
        Get
            Return _FlowPaths
        End Get
        Set(ByVal value As List(Of Flowpath))
            _FlowPaths = value
        End Set
    End Property

    Private Property FlowpathNames As List(Of String)
        Get
            Return _FlowPathNames
        End Get
        Set(value As List(Of String))
            _FlowPathNames = value
        End Set
    End Property

    Public Sub New()
        WatershedObjType = WatershedObjectType.SubArea
        Attributes = New List(Of WatershedAttribute)
        Flowpaths = New List(Of Flowpath)
        FlowpathNames = New List(Of String)
        Name = "SubArea"
    End Sub

    ''' <summary>
    ''' Scans in list order and returns the first flowpath whose Name matches, or Nothing when none
    ''' does, so with duplicate names the earlier entry wins.
    ''' </summary>
    Public Function GetFlowpathByName(flowPathByName As String) As Flowpath
        For Each flowPath As Flowpath In Flowpaths
            If flowPath.Name = flowPathByName Then
                Return flowPath
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the backing list itself, so changes a caller makes to it also show up through
    ''' Flowpaths.
    ''' </summary>
    Public Function GetFlowpaths() As List(Of Flowpath)
        Return _FlowPaths

    End Function
End Class
