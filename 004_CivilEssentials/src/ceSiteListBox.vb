' A list box that shows sites either as appended names from Sites or by binding to SiteCollection.
' Sites adds names without clearing existing items, like ceSiteComboBox. SiteCollection elements
' must expose Name and COMSite properties, which serve as display text and value.
Imports Autodesk.AECC.Interop.Base

Imports Autodesk.AECC.Interop.Land


Public Class ceSiteListBox
    Inherits System.Windows.Forms.ListBox

    Dim _Sites As AeccSites
    Public Property Sites() As AeccSites
        Get
            Return _Sites
        End Get
        Set(ByVal Value As AeccSites)
            _Sites = Value
            If Not _Sites Is Nothing Then
                If _Sites.Count = 0 Then
                    Exit Property
                Else
                    Dim CurrentSite As AeccSite
                    For Each CurrentSite In _Sites
                        Me.Items.Add(CurrentSite.Name)
                    Next

                End If
            End If
        End Set
    End Property
    Dim _SiteCollection As ArrayList

    Public Property SiteCollection() As ArrayList
        Get
            Return _SiteCollection
        End Get
        Set(ByVal value As ArrayList)
            ' Nothing or an empty list is ignored, so the previous binding and stored list stay in
            ' place.
            If Not value Is Nothing Then
                If value.Count > 0 Then
                    _SiteCollection = value
                    Me.DataSource = _SiteCollection
                    Me.DisplayMember = "Name"
                    Me.ValueMember = "COMSite"
                End If
            End If
        End Set
    End Property
End Class
