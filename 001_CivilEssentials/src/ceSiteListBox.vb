' ListBox that shows sites in one of two ways: by appending the names from a COM site collection,
' or by data-binding to a list of site objects.
Imports Autodesk.AECC.Interop.Land

Public Class ceSiteListBox
    Inherits ListBox

    Private _Sites As AeccSites
    Public Property Sites As AeccSites
        Get
            Return _Sites
        End Get
        Set(ByVal value As AeccSites)
            _Sites = value

            ' As in the combo box, names are appended to any existing items, and Nothing adds
            ' none.
            If Not _Sites Is Nothing Then
                If _Sites.Count <> 0 Then
                    For Each site As AeccSite In _Sites
                        Items.Add(site.Name)
                    Next
                End If
            End If
        End Set
    End Property


    ' Create a private data member SiteCollection of type ArrayList. 
    Private _SiteCollection As ArrayList

    ' Define the SiteCollection property.
    Public Property SiteCollection As ArrayList

        Get
            Return _SiteCollection
        End Get

        Set(ByVal value As ArrayList)
            ' A null or empty list is ignored and keeps any earlier binding. Bound items need Name
            ' and COMSite properties, which supply the shown text and the selected value.
            If Not value Is Nothing Then
                If value.Count <> 0 Then
                    _SiteCollection = value
                    Me.DataSource = _SiteCollection
                    Me.DisplayMember = "Name"
                    Me.ValueMember = "COMSite"
                End If
            End If
        End Set

    End Property

End Class
