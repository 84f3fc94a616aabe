Public Class ceProfileUserControl

    'usercontrol containing a listbox to select a ceprofileview: shows all ceprofileviews from a drawing
    'and offers the profileview name as datadisplay
    'this listbox can be set, be retrieving all profileviews from a drawing OR
    'via setting the profileviewcolleciton -> should be retrieved from a Ceprofileviews collection 
    'the userconrol contains a pickbutton : when pressed it shows the drawing via a 
    'ceprofileview method; pick_from_drawing the option of selecting a profileview 
    Public Property ProfileViews() As Autodesk.AECC.Interop.Land.AeccProfileViews
        Get
            Return _ProfileViews
        End Get
        Set(ByVal value As Autodesk.AECC.Interop.Land.AeccProfileViews)
            ' This fills the inner list with plain name strings, so the typed selection properties
            ' below do not apply to it.
            Me._ProfileViews = value
            Me.ProfileViewListBox.DataSource = Nothing
            Me.ProfileViewListBox.Items.Clear()
            If Not Me._ProfileViews Is Nothing Then
                If Me._ProfileViews.Count <> 0 Then
                    For Each _pview As Autodesk.AECC.Interop.Land.AeccProfileView In Me._ProfileViews
                        Me.ProfileViewListBox.Items.Add(_pview.Name)
                    Next
                End If
            End If
        End Set
    End Property

    Public Property ProfileViewCollection As ArrayList
        Get
            Return _ProfileViewCollection
        End Get
        Set(value As ArrayList)
            ' A null or empty list is ignored, and any earlier binding stays in place.
            If Not value Is Nothing Then
                If value.Count <> 0 Then
                    _ProfileViewCollection = value
                    Me.ProfileViewListBox.DataSource = _ProfileViewCollection
                    Me.ProfileViewListBox.DisplayMember = "Name"
                    ' Selection by COM object depends on this ValueMember, both in SelectedValue
                    ' and in the pick button.
                    Me.ProfileViewListBox.ValueMember = "COMProfileView"
                End If
            End If
        End Set
    End Property
    Public Property SelectedItem As ceProfileView
        Get
            ' The cast holds only when the list is bound through ProfileViewCollection with
            ' ceProfileView elements.
            Return CType(Me.ProfileViewListBox.SelectedItem, ceProfileView)
        End Get
        Set(value As ceProfileView)
            Me.ProfileViewListBox.SelectedItem = CObj(value)
        End Set
    End Property
    Public Property SelectedIndex As Int32
        Get
            Return Me.ProfileViewListBox.SelectedIndex
        End Get
        Set(value As Int32)
            Me.ProfileViewListBox.SelectedIndex = value
        End Set
    End Property
    Public Property SelectedValue As ceProfileView
        Get
            ' Each read wraps the selected COM view in a new ceProfileView, so two reads never
            ' return the same instance.
            If Me.ProfileViewListBox.SelectedValue Is Nothing Then
                Return Nothing
            End If
            Return New ceProfileView(CType(Me.ProfileViewListBox.SelectedValue, Autodesk.AECC.Interop.Land.AeccProfileView))
        End Get
        Set(value As ceProfileView)
            ' The list selects the row whose COMProfileView equals this object.
            Me.ProfileViewListBox.SelectedValue = value.COMProfileView
        End Set
    End Property
    Private _ProfileViews As Autodesk.AECC.Interop.Land.AeccProfileViews
    Private _ProfileViewCollection As ArrayList


    ''' <summary>
    ''' Nothing means no view was picked, and the current selection is then left unchanged.
    ''' </summary>
    Private Sub cmdPick_Click(sender As Object, e As EventArgs) Handles cmdPick.Click
        Dim _cepview As ceProfileView
        _cepview = ceProfileView.Pick_From_Drawing_Point()
        'above method shows the dwg and the user can pick a profileview
        If Not _cepview Is Nothing Then
            'select the aeccprofileview in the listbox 
            Me.ProfileViewListBox.SelectedValue = _cepview.COMProfileView
        End If
    End Sub
End Class
