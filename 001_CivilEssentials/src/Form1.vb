''' <summary>
''' Holds no code of its own: the class body declares no members or event handlers.
''' </summary>
Public Class Form1

End Class
