Imports Autodesk
Public Class cePointGroupListBox
#Region "Properties"
    Private _PointGroups As AECC.Interop.Land.AeccPointGroups
    Private _PointGroupCollection As ArrayList
#End Region 'Properties

#Region "Methods"

    ''' <summary>
    ''' Retrieves or assigns all of the AeccPointGroups in the Drawing
    ''' </summary>
    ''' <remarks>Used to Add the PointGroup Names to the ListBox when assigned</remarks>
    Public Property PointGroups() As AECC.Interop.Land.AeccPointGroups
        Get
            Return _PointGroups
        End Get
        Set(ByVal Value As AECC.Interop.Land.AeccPointGroups)
            Dim objPointGroup As AECC.Interop.Land.AeccPointGroup  'Object Variable to Hold Current Point Group
            _PointGroups = Value 'set the internal collection to assigned value
            If _PointGroups Is Nothing Then Exit Property 'Exit Property if no Assignment is made
            If _PointGroups.Count = 0 Then Exit Property 'Exit Property if no Point Groups in DWG
            'Add the names of the Point Groups to the ListBox
            Me.Items.Clear()
            For Each objPointGroup In _PointGroups
                Me.Items.Add(objPointGroup.Name)
            Next objPointGroup
        End Set
    End Property
    Public Property PointGroupCollection() As ArrayList
        Get
            Return _PointGroupCollection
        End Get
        Set(value As ArrayList)
            If value Is Nothing Then Exit Property
            If value.Count = 0 Then Exit Property
            _PointGroupCollection = value
            Me.DataSource = _PointGroupCollection
            Me.DisplayMember = "Name"
            Me.ValueMember = "COMPointGroup"
        End Set
    End Property
#End Region 'Methods
End Class
