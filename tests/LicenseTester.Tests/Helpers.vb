''' <summary>
''' Drives the modal windows (message boxes, input boxes, dialogs) that a click opens: a WinForms timer hands each new
''' window, in order, to the next answer.
''' </summary>
Friend Module Dialogs

    Sub WithDialogs(ByVal act As Action, ByVal ParamArray answers() As Action(Of Form))
        Dim known = Application.OpenForms.Cast(Of Form).ToList()
        Dim i As Integer = 0
        Dim seen As Form = Nothing
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim f = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Visible AndAlso Not known.Contains(x))
                               ' a window is answered on the tick after it is first seen, once it is fully shown
                               If f Is Nothing OrElse f IsNot seen OrElse i >= answers.Length Then seen = f : Return
                               known.Add(f)
                               i += 1
                               answers(i - 1)(f)
                           End Sub
        t.Start()
        Try
            act()
        Finally
            t.Dispose()
        End Try
        Assert.Equal(answers.Length, i)
    End Sub

    ''' <summary>The text of a message box (Mono keeps it in a field of its form).</summary>
    Function MessageText(ByVal f As Form) As String
        Return CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
    End Function

    ''' <summary>Closes a message box, keeping its text in seen.</summary>
    Function CloseBox(ByVal seen As List(Of String)) As Action(Of Form)
        Return Sub(f)
                   seen.Add(MessageText(f))
                   f.Close()
               End Sub
    End Function

End Module

''' <summary>Sets a registry value for a test and puts the old one back (or removes it) afterwards.</summary>
Friend Class RegistryValue
    Implements IDisposable
    Public Const FlexKey As String = "Software\FLEXlm License Manager"
    Private ReadOnly key As Microsoft.Win32.RegistryKey
    Private ReadOnly name As String
    Private ReadOnly old As Object

    Public Sub New(ByVal root As Microsoft.Win32.RegistryKey, ByVal path As String, ByVal name As String, ByVal value As Object)
        key = root.CreateSubKey(path)
        Me.name = name
        old = key.GetValue(name)
        If value Is Nothing Then key.DeleteValue(name, False) Else key.SetValue(name, value)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If old Is Nothing Then key.DeleteValue(name, False) Else key.SetValue(name, old)
    End Sub
End Class
