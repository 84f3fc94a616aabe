''' <summary>
''' Holds one data shortcut found in a drawing: the referenced object's name and a type label.
''' </summary>
Public Class DataShortcutReference
    Public Property Name As String
    Public Property DataShortcutType As String

End Class
