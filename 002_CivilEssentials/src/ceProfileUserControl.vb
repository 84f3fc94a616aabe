''' <summary>
''' Shows a list of profile views that can be filled in one of two ways, as plain name strings from
''' a COM profile view collection or by binding to an ArrayList of wrapper objects shown by Name.
''' The selection properties read and write the inner list box directly. The pick button asks the
''' user to pick a profile view in the drawing and tries to select it by its COM object, which only
''' works in the bound mode.
''' </summary>
Public Class ceProfileUserControl
    Private _ProfileViews As Autodesk.AECC.Interop.Land.AeccProfileViews
    Public Property ProfileViews As Autodesk.AECC.Interop.Land.AeccProfileViews
        Get
            Return _ProfileViews
        End Get
        Set(value As Autodesk.AECC.Interop.Land.AeccProfileViews)
            _ProfileViews = value
            ' The binding is dropped before clearing because a data-bound list box does not allow
            ' direct item changes, so any earlier binding is lost even when the new value is
            ' Nothing.
            ProfileViewListBox.DataSource = Nothing
            ProfileViewListBox.Items.Clear()
            If _ProfileViews Is Nothing Then Return
            If _ProfileViews.Count = 0 Then Return
            ' In this mode the items are strings, so the selection properties that expect
            ' ceProfileView objects only make sense after ProfileViewCollection is set.
            For Each pv As Autodesk.AECC.Interop.Land.AeccProfileView In _ProfileViews
                ProfileViewListBox.Items.Add(pv.Name)
            Next
        End Set
    End Property

    Private _ProfileViewCollection As ArrayList
    Public Property ProfileViewCollection As ArrayList
        Get
            Return _ProfileViewCollection
        End Get
        Set(value As ArrayList)
            ' A Nothing or empty list is ignored, so the earlier stored collection and binding
            ' stay in place.
            If value Is Nothing Then Return
            If value.Count = 0 Then Return
            _ProfileViewCollection = value
            ProfileViewListBox.DataSource = _ProfileViewCollection
            ProfileViewListBox.DisplayMember = "Name"
            ' With ValueMember set, SelectedValue holds each item's COMProfileView, and the
            ' SelectedValue property wraps that object or matches against it.
            ProfileViewListBox.ValueMember = "COMProfileView"
        End Set
    End Property
    Public Property SelectedItem As ceProfileView
        Get
            Return CType(ProfileViewListBox.SelectedItem, ceProfileView)
        End Get
        Set(value As ceProfileView)
            ProfileViewListBox.SelectedItem = value
        End Set
    End Property
    Public Property SelectedIndex As Integer
        Get
            Return ProfileViewListBox.SelectedIndex
        End Get
        Set(value As Integer)
            ProfileViewListBox.SelectedIndex = value
        End Set
    End Property
    Public Property SelectedValue As ceProfileView
        Get
            If ProfileViewListBox.SelectedValue Is Nothing Then Return Nothing
            ' Each call builds a new wrapper around the COM object rather than returning the bound
            ' list item.
            Return New ceProfileView(CType(ProfileViewListBox.SelectedValue, Autodesk.AECC.Interop.Land.AeccProfileView))
        End Get
        Set(value As ceProfileView)
            ' The value must not be Nothing, since its COMProfileView is read.
            ProfileViewListBox.SelectedValue = value.COMProfileView
        End Set
    End Property

    Private Sub cmdPick_Click(sender As Object, e As EventArgs) Handles cmdPick.Click
        Dim opv As ceProfileView = ceProfileView.Pick_From_Drawing_Point()
        If opv IsNot Nothing Then
            ProfileViewListBox.SelectedValue = opv.COMProfileView
        End If
        If opv IsNot Nothing Then
            MessageBox.Show(opv.Name)
        Else
            MessageBox.Show("found nothing")
        End If

    End Sub
End Class
