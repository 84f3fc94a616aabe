' A Windows Forms dialog for editing the global debug-logging settings: the debug level and the
' file, command-line and immediate-window output. On load it copies the g_ globals into the
' controls. When no path is stored, it proposes a .log path built from the drawing key. The file
' checkbox enables or disables the path, browse and append controls. OK writes the controls back
' into the globals only when the level is numeric, while Cancel closes without writing.
Imports System.IO
Public Class DebugSetttings

    ''' <summary>
    ''' Keeps the path, browse and append controls usable only while file output is on.
    ''' </summary>
    Private Sub chkB_toFile_CheckedChanged(sender As Object, e As EventArgs) Handles chkB_toFile.CheckedChanged

        If chkB_toFile.Checked = True Then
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


        Dim FMkey As String = DebugProc.solleRen_GetAKeyFromDwgName()

        cmbB_DebugLevel.Text = g_LevelGlobal


        chkB_toFile.Checked = g_FileWritePermit
        If g_FileFullPath <> "" Then
            txtB_PathAndFileName.Text = g_FileFullPath


        Else

            ' Only the extension of the key is replaced, so a key such as C:\x\plan.dwg becomes
            ' C:\x\plan.log.
            Dim qFA_FM_LogFilePath = System.IO.Path.ChangeExtension(FMkey, "log").ToString

            txtB_PathAndFileName.Text = qFA_FM_LogFilePath

        End If

        chkB_AppendToFile.Checked = g_AppendToFile
        chkB_CommndLine.Checked = g_ToCommandLine
        chkB_Immediate.Checked = g_ToImmediateWindow
        ' Setting Checked to False may raise no CheckedChanged event if it was already False, so
        ' the dependent controls are disabled here explicitly.
        If chkB_toFile.Checked = False Then
            txtB_PathAndFileName.Enabled = False
            btnBrowse.Enabled = False
            chkB_AppendToFile.Enabled = False

        End If

    End Sub

    Private Sub btn_OK_Click(sender As Object, e As EventArgs) Handles btn_OK.Click

        ' Text that is not a number cannot be stored as the level, so it keeps the dialog open.
        If Not IsNumeric(cmbB_DebugLevel.Text) Then Exit Sub
        'For debugging
        g_LevelGlobal = cmbB_DebugLevel.Text


        ' The globals are written only after the level check has passed, so a rejected OK leaves
        ' them unchanged.
        g_FileWritePermit = chkB_toFile.Checked
        g_FileFullPath = txtB_PathAndFileName.Text
        g_AppendToFile = chkB_AppendToFile.Checked
        g_ToCommandLine = chkB_CommndLine.Checked
        g_ToImmediateWindow = chkB_Immediate.Checked

        ' If Append to File is not checked and the file exists - Delete the file. This deletion of theexisting log file happens once when the dialog for Declaring new
        ' Debug settings is Accepted and records are no longer appended to the new log file.
        If chkB_AppendToFile.Checked = False Then
            ' The path checked is the textbox value just stored, and deletion happens even when
            ' file output is off.
            If IO.File.Exists(txtB_PathAndFileName.Text) Then
                IO.File.Delete(txtB_PathAndFileName.Text)
            End If
        End If

        Me.Close()
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        Dim Check_IniDirectory_Exists As Boolean = True
        Dim SFD As New SaveFileDialog
        If txtB_PathAndFileName.Text <> "" Then
            Dim InitialPathandFileName As String = txtB_PathAndFileName.Text
            Dim InitialDirectory As String = Path.GetDirectoryName(InitialPathandFileName)
            Dim IniDirectory_FileName = Path.GetFileName(InitialPathandFileName)

            ' A missing directory shows a message and skips the save dialog entirely.
            If Not System.IO.Directory.Exists(InitialDirectory) Then
                MsgBox("Directory doesn't exist", MsgBoxStyle.ApplicationModal)
                Check_IniDirectory_Exists = False
            Else
                SFD.InitialDirectory = InitialDirectory
            End If
        Else
            ' An empty path starts the save dialog at the root of drive C.
            SFD.InitialDirectory = "c:\"
        End If

        If Check_IniDirectory_Exists = True Then
            SFD.Filter = "Debug Log Files (*.log)|*.log|All Files (*.*)|*.*"
            If SFD.ShowDialog() = DialogResult.OK Then
                txtB_PathAndFileName.Text = SFD.FileName
            End If

        End If

    End Sub

    ''' <summary>
    ''' Closing here leaves every global as it was loaded.
    ''' </summary>
    Private Sub btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click

        Me.Close()
    End Sub

End Class
