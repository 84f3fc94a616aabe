' Lists Civil 3D profile views in a list box in one of two ways: as plain names read from a COM
' profile view collection, or by binding an ArrayList of ceProfileView objects so that each row
' shows Name and carries its COM profile view as the value. The selection properties pass straight
' through to that list box. The pick button selects whichever view the user picks in the drawing.
' ceProfileViewListBox offers the same two loading paths as a ListBox subclass.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports ACADAPP = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AECC.Interop.Land
Imports Civil = Autodesk.Civil
Imports System.Windows.Forms

Public Class ceProfileUserControl

    Dim _ProfileViews As AeccProfileViews
    Dim _ProfileViewCollection As ArrayList
    Public Property ProfileViews As AeccProfileViews
        Set(ByVal value As AeccProfileViews)

            _ProfileViews = value
            ' The list is emptied and unbound first, so it holds only these names.
            Me.ProfileViewListBox.DataSource = Nothing
            Me.ProfileViewListBox.Items.Clear()
            If Not (_ProfileViews Is Nothing) Then
                If Not (_ProfileViews.Count = 0) Then
                    Dim pv As AeccProfileView
                    For Each pv In _ProfileViews
                        Me.ProfileViewListBox.Items.Add(pv.Name)
                    Next
                End If
            End If

        End Set
        Get
            Return _ProfileViews
        End Get
    End Property

    Public Property ProfileViewCollection As ArrayList
        Set(ByVal value As ArrayList)
            'If it is nothing, assume the lister is empty so it is no problem
            If Not (value Is Nothing) Then
                ' A Nothing or empty list returns early, so the earlier binding and field stay as
                ' they were.
                If Not (value.Count = 0) Then
                    _ProfileViewCollection = value

                    ' DisplayMember and ValueMember are property names looked up on each item, so
                    ' every item must expose Name and COMProfileView.
                    Me.ProfileViewListBox.DataSource = _ProfileViewCollection
                    Me.ProfileViewListBox.DisplayMember = "Name"
                    Me.ProfileViewListBox.ValueMember = "COMProfileView"


                End If

            End If
        End Set
        Get
            Return _ProfileViewCollection
        End Get
    End Property

    Public Property SelectedItem As ceProfileView
        Set(ByVal value As ceProfileView)
            Me.ProfileViewListBox.SelectedItem = value

        End Set
        Get
            ' Returns the list item itself, which is a ceProfileView only when the list was filled
            ' through ProfileViewCollection.
            SelectedItem = Me.ProfileViewListBox.SelectedItem
        End Get
    End Property

    Public Property SelectedIndex As Integer
        Set(ByVal value As Integer)
            Me.ProfileViewListBox.SelectedIndex = value

        End Set
        Get
            SelectedIndex = Me.ProfileViewListBox.SelectedIndex
        End Get
    End Property

    Public Property SelectedValue As ceProfileView
        Set(ByVal value As ceProfileView)
            ' The row is matched by its COM profile view rather than by the wrapper, so a new
            ' ceProfileView built for the same view still selects the bound row.
            Me.ProfileViewListBox.SelectedValue = value.COMProfileView

        End Set
        Get
            If Me.ProfileViewListBox.SelectedValue Is Nothing Then Return Nothing
            ' Each read wraps the value in a new ceProfileView, so two reads never return the same
            ' object.
            SelectedValue = New ceProfileView(Me.ProfileViewListBox.SelectedValue)
        End Get
    End Property


    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub cmdPick_Click(sender As Object, e As EventArgs) Handles cmdPick.Click
        ' A Nothing result leaves the current selection unchanged.
        Dim pv As ceProfileView = ceProfileView.Pick_From_Drawing_Point
        If Not pv Is Nothing Then
            ' Selecting by value only takes effect when the list is bound through
            ' ProfileViewCollection, because only that path sets a ValueMember.
            Me.ProfileViewListBox.SelectedValue = pv.COMProfileView
        End If
    End Sub
End Class

Public Class ceProfileViewListBox
    Inherits ListBox

    Dim _ProfileViews As AeccProfileViews
    Dim _ProfileViewCollection As ArrayList
    Public Property ProfileViews As AeccProfileViews
        Set(ByVal value As AeccProfileViews)

            _ProfileViews = value
            ' Unlike the control's setter, Items is not cleared first, so names are appended to
            ' any rows already present.
            If Not (_ProfileViews Is Nothing) Then
                If Not (_ProfileViews.Count = 0) Then
                    Dim pv As AeccProfileView
                    For Each pv In _ProfileViews
                        Items.Add(pv.Name)
                    Next
                End If
            End If

        End Set
        Get
            Return _ProfileViews
        End Get
    End Property

    Public Property ProfileViewCollection As ArrayList
        Set(ByVal value As ArrayList)
            'If it is nothing, assume the lister is empty so it is no problem
            If Not (value Is Nothing) Then
                If Not (value.Count = 0) Then
                    _ProfileViewCollection = value

                    Me.DataSource = _ProfileViewCollection
                    Me.DisplayMember = "Name"
                    Me.ValueMember = "COMProfileView"


                End If

            End If
        End Set
        Get
            Return _ProfileViewCollection
        End Get
    End Property


End Class
