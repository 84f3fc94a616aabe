' Info reads a ResultBuffer in order: each loose 5005 value becomes one list line, and each
' 5016…5017 run becomes one row, with its first 5005 value as the label and later ones as
' sub-items. A final row gives the running assembly's path and write time. CopyText keeps the same
' entries as text, which the button puts on the clipboard.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmAboutDealer
    ''' <summary>
    ''' Grows with each Info call and is not reset here, so a second call appends to the first
    ''' call's text.
    ''' </summary>
    Dim CopyText As String
    Private Sub frmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim AsmName As System.Reflection.AssemblyName
        Dim FileName, FullName As String
        'version info
        AsmName = System.Reflection.Assembly.GetExecutingAssembly().GetName
        FullName = AsmName.CodeBase
        FileName = New System.Uri(FullName).LocalPath

        Dim verstr As String = "Filename: " & FileName & vbCrLf & _
        "Version:" & AsmName.Version.ToString & vbCrLf & _
        "Modified: " & System.IO.File.GetLastWriteTime(FileName)


    End Sub

    Public Sub Info(ByVal args As ResultBuffer)
        Dim Item1 As System.Windows.Forms.ListViewItem = Nothing, Data1 As TypedValue, j2 As Integer

        ' With an empty buffer nothing is added, not even the assembly row.
        If args.AsArray.Length >= 1 Then
            For j2 = 0 To args.AsArray.Length - 1
                Data1 = args.AsArray()(j2)
                If Data1.TypeCode = 5005 Then
                    CopyText = CopyText & Data1.Value & vbCrLf
                    cboDetails.Items.Add(Data1.Value.ToString)
                End If
                If Data1.TypeCode = 5016 Then
                    Item1 = Nothing
                    ' This loop moves the shared index j2, so it stops on the 5017 entry and the
                    ' For then steps past it. Example: 5016, "A", "B", 5017 makes row "A" with
                    ' sub-item "B" and adds "A B" to CopyText.
                    Do While Not (Data1.TypeCode = 5017) And j2 < args.AsArray.Length - 1
                        j2 = j2 + 1
                        Data1 = args.AsArray()(j2)
                        If Item1 Is Nothing And Data1.TypeCode = 5005 Then
                            Item1 = New System.Windows.Forms.ListViewItem(Data1.Value.ToString, 0)
                            CopyText = CopyText & Data1.Value.ToString & " "
                        ElseIf Data1.TypeCode = 5005 Then
                            Item1.SubItems.Add(Data1.Value.ToString)
                            CopyText = CopyText & Data1.Value.ToString & vbCrLf
                        End If
                    Loop
                    If Item1 IsNot Nothing Then
                        cboDetails.Items.Add(Item1)
                    End If
                End If
            Next
            Dim AsmName As System.Reflection.AssemblyName
            Dim FileName, FullName As String
            'version info
            AsmName = System.Reflection.Assembly.GetExecutingAssembly().GetName
            FullName = AsmName.CodeBase
            ' CodeBase is a file URI, and LocalPath turns it into a path that
            ' File.GetLastWriteTime can read.
            FileName = New System.Uri(FullName).LocalPath
            Item1 = New System.Windows.Forms.ListViewItem(FileName, 0)
            CopyText = CopyText & FileName & " "
            Item1.SubItems.Add(System.IO.File.GetLastWriteTime(FileName))
            CopyText = CopyText & System.IO.File.GetLastWriteTime(FileName) & vbCrLf
            cboDetails.Items.Add(Item1)
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' When Info has added nothing, the clipboard is not changed.
        If Not String.IsNullOrEmpty(CopyText) Then System.Windows.Forms.Clipboard.SetText(CopyText)
    End Sub
End Class
