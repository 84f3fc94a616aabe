' Holds the references found in one drawing: its file name, its xref paths and its data shortcuts.
' It also turns them into one text line for display. FolderDrawingReferences fills one instance
' per drawing. This code is compiled only when the AutoCAD symbol equals "2019".
#If AutoCAD = "2019" Then
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.Civil.DataShortcuts
Public Class DrawingReferenceContent
    'Name of the dwg linked into an STDS
    Property DWGName As String
    'Xref externally linked into the dwg
    Property XrefList As List(Of String)
    'Data shortcuts referenced from within this dwg
    Property DataShortcutList As List(Of DataShortcutReference)

    Public Sub New(ByRef dwgNameToUse As String)
        DWGName = dwgNameToUse
        XrefList = New List(Of String)
        DataShortcutList = New List(Of DataShortcutReference)
    End Sub
    ''' <summary>
    ''' Each entry is prefixed with a space, so a non-empty list gives a string that starts with a
    ''' space, and an empty list gives an empty string.
    ''' </summary>
    Overloads Shared Function ListToString(references As List(Of DrawingReferenceContent)) As String
        Dim myString As String = ""
        For Each ref As DrawingReferenceContent In references
            myString = myString & " " & ref.ToString()
        Next
        Return myString
    End Function
    Overloads Overrides Function ToString() As String
        Dim ds As String = ""
        For Each dataShortcut As DataShortcutReference In DataShortcutList
            ds = ds & " " & dataShortcut.DataShortcutType & ": " & dataShortcut.Name
        Next
        ' For A.dwg with xrefs B and C and one surface shortcut S, the shortcut loop gives "
        ' Surface: S", and the result is "(A.dwg XREF: B,C, DS: Surface: S)".
        Return "(" & DWGName & " XREF: " & String.Join(",", XrefList.ToArray()) & ", DS:" & ds & ")"
    End Function
End Class
Public Class DataShortcutReference
    Property Name As String
    Property DataShortcutType As String
End Class
#End If
