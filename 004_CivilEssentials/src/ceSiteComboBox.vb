' A combo box filled with the names of the sites it is given. Setting Sites adds names without
' clearing existing items, so a second assignment appends. Nothing or an empty collection leaves
' the items unchanged.
Imports Autodesk.AECC.Interop.Base

Imports Autodesk.AECC.Interop.Land


Public Class ceSiteComboBox
    Inherits System.Windows.Forms.ComboBox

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
    Dim _Sites As AeccSites
End Class
