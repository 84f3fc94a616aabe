' Groups a Handle string with Integer fields Ref and Upd; assignment copies the structure.
Option Explicit On

Friend Structure RefElement
  Public Handle As String
  Public Ref As Integer
  Public Upd As Integer
End Structure
