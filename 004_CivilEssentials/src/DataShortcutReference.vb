''' <summary>
''' Pairs a referenced object's name with its type label, such as "Alignment".
''' </summary>
Public Class DataShortcutReference
    Public Property Name As String
    Public Property DataShortcutType As String
End Class
