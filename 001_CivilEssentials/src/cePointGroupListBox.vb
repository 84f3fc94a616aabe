''' <summary>
''' A list box that shows point groups in one of two ways. Assigning an AeccPointGroups collection
''' copies each group's name into Items. Assigning an ArrayList data-binds the box instead,
''' displaying each item's Name and returning its COMPointGroup as the selected value.
''' </summary>
Public Class cePointGroupListBox
    Inherits ListBox

    Public Property PointGroups() As Autodesk.AECC.Interop.Land.AeccPointGroups
        Get
            Return _PointGroups
        End Get
        Set(ByVal value As Autodesk.AECC.Interop.Land.AeccPointGroups)
            ' Items are cleared first, so each assignment lists the names once.
            Me._PointGroups = value
            If Not Me._PointGroups Is Nothing Then
                ' Items are cleared only when the new collection has entries, so assigning Nothing
                ' or an empty collection leaves the earlier names showing.
                If Me._PointGroups.Count <> 0 Then
                    Me.Items.Clear()
                    For Each _CivilDocumentPointGroup As Autodesk.AECC.Interop.Land.AeccPointGroup In Me._PointGroups
                        Me.Items.Add(_CivilDocumentPointGroup.Name)
                    Next
                End If
            End If
        End Set
    End Property
    Public Property PointGroupCollection As ArrayList
        Get
            Return _PointGroupCollection
        End Get
        Set(value As ArrayList)
            If Not value Is Nothing Then
                ' A null or empty list is ignored, so the previous binding and stored collection
                ' stay in place.
                If value.Count <> 0 Then
                    _PointGroupCollection = value
                    Me.DataSource = _PointGroupCollection
                    Me.DisplayMember = "Name"
                    Me.ValueMember = "COMPointGroup"
                End If
            End If
        End Set
    End Property


    Private _PointGroups As Autodesk.AECC.Interop.Land.AeccPointGroups
    Private _PointGroupCollection As ArrayList

End Class
