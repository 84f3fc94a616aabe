''' <summary>
''' Shows profile views as a ListBox in the same two ways as the user control, as name strings from
''' a COM collection or bound to an ArrayList with Name shown and COMProfileView as the value.
''' </summary>
Public Class ceProfileViewListBox
    Inherits ListBox
    Private _ProfileViews As Autodesk.AECC.Interop.Land.AeccProfileViews
    Public Property ProfileViews As Autodesk.AECC.Interop.Land.AeccProfileViews
        Get
            Return _ProfileViews
        End Get
        Set(value As Autodesk.AECC.Interop.Land.AeccProfileViews)
            _ProfileViews = value
            ' Existing items are not cleared first, so setting this property again adds the new
            ' names after the old ones.
            If _ProfileViews Is Nothing Then Return
            If _ProfileViews.Count = 0 Then Return
            For Each pv As Autodesk.AECC.Interop.Land.AeccProfileView In _ProfileViews
                Items.Add(pv.Name)
            Next
        End Set
    End Property

    Private _ProfileViewCollection As ArrayList
    Public Property ProfileViewCollection As ArrayList
        Get
            Return _ProfileViewCollection
        End Get
        Set(value As ArrayList)
            ' A Nothing or empty list leaves the current binding unchanged.
            If value Is Nothing Then Return
            If value.Count = 0 Then Return
            _ProfileViewCollection = value
            Me.DataSource = _ProfileViewCollection
            Me.DisplayMember = "Name"
            Me.ValueMember = "COMProfileView"
        End Set
    End Property
End Class
