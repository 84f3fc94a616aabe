''' <summary>
''' One referenced object found in a drawing, where DataShortcutType is a label such as "Alignment"
''' or "Pipe Network".
''' </summary>
Public Class DataShortcutReference
    Public Property Name As String
    Public Property DataShortcutType As String

End Class
