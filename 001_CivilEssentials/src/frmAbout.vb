' Fills an About dialog with details of the running assembly. On load it shows the file path,
' version and last write time in lblAbout, but only while that label is empty. Info fills lblAbout
' and the cboDetails list from an AutoCAD ResultBuffer and builds the same text in CopyText. The
' copy button places that text on the clipboard, so it does nothing until Info has run.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Public Class frmAbout

    ''' <summary>
    ''' Only Info builds this, so it stays Nothing until then.
    ''' </summary>
    Private CopyText As String
    Private Sub linkRseldador_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkRseldador.LinkClicked
        Process.Start(New ProcessStartInfo("http://www.vendor.example") With {.UseShellExecute = True})
    End Sub

    Private Sub linksupport_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linksupport.LinkClicked
        Process.Start(New ProcessStartInfo("mailto:support@vendor.example") With {.UseShellExecute = True})
    End Sub
    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim asm As Reflection.AssemblyName
        Dim strFile As String
        Dim strDetails As String

        asm = System.Reflection.Assembly.GetExecutingAssembly.GetName
        strFile = asm.CodeBase
        ' CodeBase is a file URI, and LocalPath turns it into a filesystem path that
        ' File.GetLastWriteTime accepts.
        strFile = New System.Uri(strFile).LocalPath

        strDetails = "Filename: " & strFile & vbCrLf & _
        "Version:" & asm.Version.ToString & vbCrLf & _
        "Modified: " & System.IO.File.GetLastWriteTime(strFile)
        ' ToolsVersion reads lblAbout.Text, so any text set through the designer, ToolsVersion or
        ' an earlier Info call is kept.
        If ToolsVersion.Length = 0 Then lblAbout.Text = strDetails  'dont change what is typed in the properties box Useful for OEM 
    End Sub

    Public Property ToolsVersion() As String
        Get
            Dim s As String = lblAbout.Text
            Return s
        End Get
        Set(ByVal Value As String)
            lblAbout.Text = Value
        End Set
    End Property

    Public Sub Info(ByVal args As ResultBuffer)
        Dim lnCount, I As Integer
        Dim asm As Reflection.AssemblyName
        Dim strFile As String
        Dim lvNew As ListViewItem
        Dim TV As TypedValue
        ' An empty buffer leaves the form unchanged, and even the assembly row is not added.
        If args.AsArray.Length >= 1 Then
            lnCount = args.AsArray.Length - 1
            I = 0
            ' A leading 5005 value is taken as the title, and I = 1 keeps the loop from reading it
            ' again.
            If args.AsArray(0).TypeCode = 5005 Then
                TV = args.AsArray(0)
                lblAbout.Text = TV.Value
                CopyText = TV.Value & vbCrLf
                I = 1
            End If
            ' Also accepts a title wrapped as 5016 then 5005. For example, [5016, 5005 "Title",
            ' ...] with at least three entries sets I = 2.
            If lnCount > 1 AndAlso (args.AsArray(0).TypeCode = 5016 And args.AsArray(1).TypeCode = 5005) Then
                TV = args.AsArray(1)
                lblAbout.Text = TV.Value
                CopyText = TV.Value & vbCrLf
                I = 2
            End If
            ' Each 5016…5017 group becomes one list row, and values outside groups are skipped.
            While I <= lnCount
                TV = args.AsArray(I)
                If TV.TypeCode = 5016 Then
                    lvNew = Nothing
                    ' Stops at 5017 or at the last entry, so an unclosed group ends at the end of
                    ' the buffer.
                    Do While TV.TypeCode <> 5017 And I < lnCount
                        I = I + 1
                        TV = args.AsArray(I)

                        ' The first string in a group starts the row and is followed by a space in
                        ' CopyText. Later strings become subitems, and each one ends a line.
                        If lvNew Is Nothing And TV.TypeCode = 5005 Then

                            lvNew = New ListViewItem(TV.Value.ToString, 0)
                            CopyText = CopyText & TV.Value.ToString & " "
                        ElseIf TV.TypeCode = 5005 Then

                            lvNew.SubItems.Add(TV.Value.ToString)
                            CopyText = CopyText & TV.Value.ToString & vbCrLf
                        End If
                    Loop
                    ' A group with no 5005 string adds no row.
                    If lvNew IsNot Nothing Then cboDetails.Items.Add(lvNew)
                End If
                I = I + 1
            End While
            asm = System.Reflection.Assembly.GetExecutingAssembly.GetName()
            strFile = asm.CodeBase
            strFile = New System.Uri(strFile).LocalPath
            ' The assembly's own path and write time are always added as the last row.
            lvNew = New ListViewItem(strFile, 0)
            CopyText = CopyText & strFile & " "
            lvNew.SubItems.Add(System.IO.File.GetLastWriteTime(strFile))
            CopyText = CopyText & System.IO.File.GetLastWriteTime(strFile) & vbCrLf
            cboDetails.Items.Add(lvNew)
            cboDetails.AutoResizeColumn(0, ColumnHeaderAutoResizeStyle.ColumnContent)
        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Not String.IsNullOrEmpty(CopyText) Then Clipboard.SetText(CopyText)
    End Sub

    Private Sub cmdDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDownload.Click
        Process.Start(New ProcessStartInfo("http://www.vendor.example/content/downloads/setup.exe") With {.UseShellExecute = True})
    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click

    End Sub
End Class
