Imports System.Windows
Partial Public Class GoogleMapsWindow


    ''' <summary>
    ''' InitializeComponent must run before any named XAML element is used.
    ''' </summary>
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub

End Class
