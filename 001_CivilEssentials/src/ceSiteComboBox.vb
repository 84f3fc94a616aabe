' ComboBox that lists the names of the sites assigned to its Sites property.
Imports Autodesk.AECC.Interop.Land

Public Class ceSiteComboBox
    Inherits ComboBox

    Private _Sites As AeccSites
    Public Property Sites As AeccSites
        Get
            Return _Sites
        End Get
        Set(ByVal value As AeccSites)
            _Sites = value

            ' Names are appended without clearing existing items, so assigning twice shows both
            ' sets; Nothing is stored but adds no items.
            If Not _Sites Is Nothing Then
                If _Sites.Count <> 0 Then
                    For Each site As AeccSite In _Sites
                        Items.Add(site.Name)
                    Next
                End If
            End If
        End Set
    End Property


End Class
