' Fills the form's list from an AutoCAD ResultBuffer of typed values and builds a matching
' plain-text copy that the button puts on the clipboard. Info reads type-code 5005 values,
' treating codes 5016 to 5017 as a group, then adds an entry for the running assembly's file.
' CopyText is only ever appended to, so each call to Info adds to the earlier text.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmAboutDealer
    Dim CopyText As String
    Private Sub frmAbout_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        Dim myAsm As System.Reflection.AssemblyName = System.Reflection.Assembly.GetExecutingAssembly().GetName
        Dim fileLocation As String
        fileLocation = myAsm.CodeBase
        ' CodeBase is a file URI, so it is turned into a local path before the file-time lookup.
        fileLocation = New System.Uri(fileLocation).LocalPath
        Dim veByVession As String
        Dim modDate As String
        veByVession = myAsm.Version.ToString
        modDate = CStr(IO.File.GetLastWriteTime(fileLocation))
        Dim summary As String = "Filename: " & fileLocation & vbCrLf & "Version:" & veByVession & vbCrLf & "Modified: " & modDate

    End Sub

    Public Sub Info(ByVal args As ResultBuffer)

        Dim modulename As ListViewItem = Nothing
        Dim i As Integer

        ' An empty buffer leaves before the assembly entry is added.
        If args.AsArray.Length < 1 Then
            'no args
            Exit Sub
        End If
        For i = 0 To args.AsArray.Length - 1
            Dim tv As TypedValue = args.AsArray(i)
            If tv.TypeCode = 5005 Then
                CopyText = CopyText & tv.Value & vbCrLf
                Me.cboDetails.Items.Add(tv.Value.ToString)
            End If
            If tv.TypeCode = 5016 Then
                modulename = Nothing
                ' This loop moves i forward until a 5017 or the last element, and Next then skips
                ' past that marker; codes 5016, 5005 "A", 5005 "1.0", 5017 give item "A" with
                ' subitem "1.0" and the text "A 1.0".
                While Not tv.TypeCode = 5017 And i < args.AsArray.Length - 1
                    i += 1
                    tv = args.AsArray(i)
                    If modulename Is Nothing And tv.TypeCode = 5005 Then
                        modulename = New ListViewItem(tv.Value.ToString, 0)
                        CopyText = CopyText & tv.Value.ToString & " "
                    ElseIf tv.TypeCode = 5005 Then
                        modulename.SubItems.Add(tv.Value.ToString)
                        CopyText = CopyText & tv.Value.ToString & vbCrLf
                    End If
                End While
                ' A group holding no 5005 value adds no entry.
                If Not modulename Is Nothing Then Me.cboDetails.Items.Add(modulename)
            End If
        Next i
        Dim myAsm As System.Reflection.AssemblyName = System.Reflection.Assembly.GetExecutingAssembly().GetName
        Dim fileLocation As String
        fileLocation = myAsm.CodeBase
        fileLocation = New System.Uri(fileLocation).LocalPath
        modulename = New ListViewItem(fileLocation, 0)
        CopyText = CopyText + fileLocation + " "
        modulename.SubItems.Add(IO.File.GetLastWriteTime(fileLocation).ToString)
        CopyText = CopyText + IO.File.GetLastWriteTime(fileLocation).ToString & vbCrLf
        Me.cboDetails.Items.Add(modulename)

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If Not String.IsNullOrEmpty(CopyText) Then Clipboard.SetText(CopyText)
    End Sub
End Class
