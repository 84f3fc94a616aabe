' Loads the shared debug-output settings held in DebugProc fields into this dialog's controls, and
' writes them back only when OK is clicked with a numeric level. The path box, browse button and
' append box are enabled only while writing to a file is checked, both on load and on every
' toggle. Cancel closes without touching DebugProc.
Option Compare Text

Public Class DebugSetttings

    Private Sub chkB_toFile_CheckedChanged(sender As Object, e As EventArgs) Handles chkB_toFile.CheckedChanged

        If chkB_toFile.Checked Then
            txtB_PathAndFileName.Enabled = True
            btnBrowse.Enabled = True
            chkB_AppendToFile.Enabled = True
        Else

            txtB_PathAndFileName.Enabled = False
            btnBrowse.Enabled = False
            chkB_AppendToFile.Enabled = False
        End If


    End Sub

    Private Sub DebugSetttings_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim retKey = DebugProc.solleRen_GetAKeyFromDwgName()

        cmbB_DebugLevel.Text = CStr(DebugProc.g_LevelGlobal)

        chkB_toFile.Checked = DebugProc.g_FileWritePermit


        If DebugProc.g_FileFullPath <> "" Then

            txtB_PathAndFileName.Text = DebugProc.g_FileFullPath
        Else


            ' ChangeExtension replaces the text after the last dot, or appends ".log" if there is
            ' none; "plan.dwg" gives "plan.log".
            Dim strBuild = System.IO.Path.ChangeExtension(retKey, "log").ToString
            txtB_PathAndFileName.Text = strBuild
        End If
        chkB_AppendToFile.Checked = DebugProc.g_AppendToFile
        chkB_CommndLine.Checked = DebugProc.g_ToCommandLine
        chkB_Immediate.Checked = DebugProc.g_ToImmediateWindow

        ' Assigning the value Checked already holds raises no CheckedChanged, so the dependent
        ' controls are disabled here too.
        If chkB_toFile.Checked = False Then
            txtB_PathAndFileName.Enabled = False
            btnBrowse.Enabled = False
            chkB_AppendToFile.Enabled = False
        End If


    End Sub

    Private Sub btn_OK_Click(sender As Object, e As EventArgs) Handles btn_OK.Click

        ' The combo also accepts typed text besides the listed 0 to 9. Text that isn't a number,
        ' on which CInt would throw, keeps the dialog open.
        If Not IsNumeric(Me.cmbB_DebugLevel.Text) Then Exit Sub
        DebugProc.g_LevelGlobal = CInt(Me.cmbB_DebugLevel.Text)

        DebugProc.g_FileWritePermit = Me.chkB_toFile.Checked
        DebugProc.g_FileFullPath = Me.txtB_PathAndFileName.Text

        DebugProc.g_AppendToFile = Me.chkB_AppendToFile.Checked
        DebugProc.g_ToCommandLine = Me.chkB_CommndLine.Checked
        DebugProc.g_ToImmediateWindow = Me.chkB_Immediate.Checked

        ' Without append, an existing file at the entered path is deleted at once, even when
        ' writing to a file is unchecked.
        If Me.chkB_AppendToFile.Checked = False Then
            If System.IO.File.Exists(Me.txtB_PathAndFileName.Text) Then
                System.IO.File.Delete(Me.txtB_PathAndFileName.Text)

            End If
        End If

        Me.Close()

    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click

        ' Stays True unless a typed path's directory is missing; then only the message shows and
        ' no save dialog opens.
        Dim dialogBool As Boolean = True
        Dim fileDialog As New SaveFileDialog

        Dim fullPath As String

        If Me.txtB_PathAndFileName.Text <> "" Then
            fullPath = Me.txtB_PathAndFileName.Text

            Dim directoryPart As String = System.IO.Path.GetDirectoryName(fullPath)
            Dim fileNamePart = System.IO.Path.GetFileName(fullPath)

            If System.IO.Directory.Exists(directoryPart) = False Then
                MsgBox("Directory doesn't exist")
                dialogBool = False
            Else

                fileDialog.InitialDirectory = directoryPart
            End If

        Else
            ' An empty path box starts browsing at the root of drive C.
            fileDialog.InitialDirectory = "c:\"

        End If

        If dialogBool = True Then
            fileDialog.Filter = "Debug Log Files (*.log)|*.log|All Files (*.*)|*.*"
            If fileDialog.ShowDialog() = DialogResult.OK Then
                ' The chosen name only fills the box; DebugProc receives it when OK is clicked.
                Me.txtB_PathAndFileName.Text = fileDialog.FileName
            End If
        End If

    End Sub

    ''' <summary>
    ''' Closes without writing back, so DebugProc keeps the values it had before the dialog opened.
    ''' </summary>
    Private Sub btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click
        Me.Close()
    End Sub


End Class
