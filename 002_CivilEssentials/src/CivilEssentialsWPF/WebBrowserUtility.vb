' Provides an attached string property, BindableSource, that can be data-bound and then drives a
' WPF WebBrowser's Source. Whenever the attached value changes, the change callback turns the
' string into a Uri and assigns it to the browser.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports System.ComponentModel

Namespace CivilEssentialsWPF
    Public Class WebBrowserUtility
        Public Shared ReadOnly BindableSourceProperty As DependencyProperty = DependencyProperty.RegisterAttached("BindableSource", GetType(String), GetType(WebBrowserUtility), New UIPropertyMetadata(Nothing, AddressOf BindableSourcePropertyChanged))

        Public Shared Function GetBindableSource(obj As DependencyObject) As String
            Return CStr(obj.GetValue(BindableSourceProperty))
        End Function

        Public Shared Sub SetBindableSource(obj As DependencyObject, value As String)
            obj.SetValue(BindableSourceProperty, value)
        End Sub

        Public Shared Sub BindableSourcePropertyChanged(o As DependencyObject, e As DependencyPropertyChangedEventArgs)
            ' If the property is attached to any element that is not a WebBrowser, the change has
            ' no effect.
            Dim browser As WebBrowser = TryCast(o, WebBrowser)
            If browser IsNot Nothing Then
                Dim sourceText As String = TryCast(e.NewValue, String)
                Dim uristr As String = sourceText

                ' A null or empty string sets Source to Nothing. Any other text is passed to the
                ' Uri constructor, which throws if the text is not a valid absolute URI.
                browser.Source = If(Not String.IsNullOrEmpty(sourceText), New Uri(uristr), Nothing)
            End If
        End Sub
    End Class
End Namespace
