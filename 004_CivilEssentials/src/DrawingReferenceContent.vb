''' <summary>
''' Collects, for one drawing name, the xref names and data shortcut references found for it, with
''' the constructor starting both lists empty. ToString renders one drawing as (name XREF: a,b, DS:
''' type: name ...), and ListToString joins several such strings, each preceded by a space.
''' </summary>
Public Class DrawingReferenceContent
    Property DWGName As String
    Property XrefList As List(Of String)
    Property DataShortcutList As List(Of DataShortcutReference)
    Public Sub New(ByRef dwgNameToUse As String)
        DWGName = dwgNameToUse
        XrefList = New List(Of String)
        DataShortcutList = New List(Of DataShortcutReference)
    End Sub
    Shared Function ListToString(references As List(Of DrawingReferenceContent)) As String
        Dim result As String = ""
        For Each reference As DrawingReferenceContent In references
            result &= " " & reference.ToString
        Next
        Return result
    End Function
    Public Overrides Function ToString() As String
        Dim dataShortcutStr As String = ""
        For Each ds As DataShortcutReference In DataShortcutList
            dataShortcutStr &= " " & ds.DataShortcutType & ": " & ds.Name
        Next
        Return "(" & DWGName & " XREF: " & String.Join(",", XrefList.ToArray) & ", DS:" & dataShortcutStr & ")"
    End Function
End Class
