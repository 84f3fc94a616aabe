''' <summary>
''' A list box that shows profile views either as names copied from an AeccProfileViews collection,
''' or bound to an ArrayList whose items display Name and return COMProfileView as the selected
''' value.
''' </summary>
Public Class ceProfileViewListBox
    Inherits ListBox

    Public Property ProfileViews() As Autodesk.AECC.Interop.Land.AeccProfileViews
        Get
            Return _ProfileViews
        End Get
        Set(ByVal value As Autodesk.AECC.Interop.Land.AeccProfileViews)
            Me._ProfileViews = value
            If Not Me._ProfileViews Is Nothing Then
                ' Items is never cleared here, so a second assignment appends its names after
                ' those already listed.
                If Me._ProfileViews.Count <> 0 Then
                    For Each _pview As Autodesk.AECC.Interop.Land.AeccProfileView In Me._ProfileViews
                        Me.Items.Add(_pview.Name)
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
            If Not value Is Nothing Then
                ' Nothing and empty lists are skipped, leaving any earlier DataSource and stored
                ' list unchanged.
                If value.Count <> 0 Then
                    _ProfileViewCollection = value
                    Me.DataSource = _ProfileViewCollection
                    Me.DisplayMember = "Name"
                    Me.ValueMember = "COMProfileView"
                End If
            End If
        End Set
    End Property
    Private _ProfileViews As Autodesk.AECC.Interop.Land.AeccProfileViews
    Private _ProfileViewCollection As ArrayList
End Class
