' Lists point groups in a Windows Forms list box in one of two ways. PointGroups adds the group
' names as plain items. PointGroupCollection binds an ArrayList as the data source, shown by each
' element's Name with COMPointGroup as the value. Use only one of the two, because Items cannot be
' changed while DataSource is set.
Imports Autodesk.AECC.Interop.Land

Public Class cePointGroupListBox
    Inherits System.Windows.Forms.ListBox

    Private _PointGroups As AeccPointGroups
    Private _PointGroupCollection As ArrayList

    Public Property PointGroups As AeccPointGroups
        Get
            Return _PointGroups
        End Get
        Set(value As AeccPointGroups)
            ' Items are cleared first, so assigning twice lists each name once.
            ' Null or empty leaves the items unchanged.
            _PointGroups = value
            If Not _PointGroups Is Nothing AndAlso _PointGroups.Count <> 0 Then
                Me.Items.Clear()
                For Each pg As AeccPointGroup In _PointGroups
                    Me.Items.Add(pg.Name)
                Next
            End If
        End Set
    End Property

    Public Property PointGroupCollection As ArrayList
        Get
            Return _PointGroupCollection
        End Get
        Set(value As ArrayList)
            ' Null or empty input is ignored, which keeps any earlier binding.
            If Not value Is Nothing AndAlso value.Count <> 0 Then
                _PointGroupCollection = value
                Me.DataSource = _PointGroupCollection
                Me.DisplayMember = "Name"
                Me.ValueMember = "COMPointGroup"
            End If
        End Set
    End Property
End Class
