' Wraps a Civil 3D point group, turns its member point numbers into cePoint objects, and finds a
' point group in the active document by name.
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand

Public Class cePointGroup
    Inherits Object
    Private _Name As String : Public ReadOnly Property Name As String
        Get
            Return _Name
        End Get
    End Property
    Private _COMPointGroup As AeccPointGroup
    Public ReadOnly Property COMPointGroup As AeccPointGroup
        Get
            Return _COMPointGroup
        End Get
    End Property
    ''' <summary>
    ''' Builds a new list on each read by looking up every member number through the cePoint number
    ''' constructor, so a failed lookup surfaces as that constructor's exception. Throws when no
    ''' group is wrapped or the group has no points; assigning to the property name sets the
    ''' returned value.
    ''' </summary>
    Public ReadOnly Property COMPointCollection As ArrayList
        Get
            If _COMPointGroup Is Nothing Then _
              Throw New ArgumentException("cePointGroup.COMPointCollection._COMPointGroup")
            Dim PointNumberArray As Integer() = _COMPointGroup.Points
            If PointNumberArray.Length = 0 Then _
              Throw New Autodesk.AutoCAD.Runtime.Exception(Autodesk.AutoCAD.Runtime.ErrorStatus.InvalidInput, "cePointGroup.COMPointCollection.Points empty")
            Dim CollectionOfcePoint As New ArrayList

            For Each PointNumber As Integer In PointNumberArray
                Dim newcePoint As New cePoint(PointNumber)
                CollectionOfcePoint.Add(newcePoint)
            Next

            COMPointCollection = CollectionOfcePoint
        End Get

    End Property

    Public Sub New(ByVal myPointGroup As AeccPointGroup)
        _COMPointGroup = myPointGroup
        _Name = _COMPointGroup.Name

    End Sub

    ''' <summary>
    ''' Walks the active document's groups and returns the first one whose name matches exactly;
    ''' returns Nothing when no groups exist or none match.
    ''' </summary>
    Public Shared Function IsExisted(ByVal comPointGroupName As String) As AeccPointGroup
        Dim PointGroups As AeccPointGroups = CType(ceApp.AeccCOMApp.ActiveDocument, AeccDocument).PointGroups
        If PointGroups.Count = 0 Then Return Nothing
        For Each comPointGroup As AeccPointGroup In PointGroups
            If comPointGroup.Name = comPointGroupName Then
                Return comPointGroup
            End If
        Next
        PointGroups = Nothing
        IsExisted = Nothing
    End Function

End Class
