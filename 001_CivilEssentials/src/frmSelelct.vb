Public Class frmSelelct
    ''' <summary>
    ''' Only designer setup runs here; the form has no controls.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
End Class
