' Lets XAML bind a string to a WebBrowser's Source through an attached property, since the change
' callback turns each new string into the browser's Uri.
Imports System.Windows
Imports System.Windows.Controls
Namespace CivilEssentialsWPF
Public Class WebBrowserUtility
    ''' <summary>
    ''' Registered with a Nothing default and BindableSourcePropertyChanged as its callback, so
    ''' every change of the attached value reaches the browser.
    ''' </summary>
    Public Shared ReadOnly BindableSourceProperty As DependencyProperty =
          DependencyProperty.RegisterAttached(
             "BindableSource", GetType(String), GetType(WebBrowserUtility), New UIPropertyMetadata(Nothing, AddressOf BindableSourcePropertyChanged))

    Public Shared Function GetBindableSource(obj As DependencyObject) As String
        Return CStr(obj.GetValue(BindableSourceProperty))
    End Function

    Public Shared Sub SetBindableSource(obj As DependencyObject, value As String)
        obj.SetValue(BindableSourceProperty, value)
    End Sub

    Public Shared Sub BindableSourcePropertyChanged(o As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim webBrowser As WebBrowser = TryCast(o, WebBrowser)
        If webBrowser IsNot Nothing Then
            Dim uri As String = TryCast(e.NewValue, String)
            Dim myUri As String = uri
            ' An empty or Nothing string sets Source to Nothing instead of building a Uri, which
            ' would fail on empty text.
            webBrowser.Source = If(Not String.IsNullOrEmpty(uri), New Uri(myUri), Nothing)
        End If
    End Sub

End Class
End Namespace
