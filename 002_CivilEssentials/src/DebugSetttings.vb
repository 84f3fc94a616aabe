' A settings dialog that copies the debug options kept in shared DebugProc fields into its
' controls on load and writes them back only when OK is pressed, so closing any other way leaves
' those settings unchanged. The path box, Browse button and Append option are usable only while
' file output is checked. OK also deletes an existing log at the chosen path when appending is
' off, so the next run starts a new file.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.IO

Partial Public Class DebugSetttings
    ''' <summary>
    ''' Runs only when the checked state actually changes, which is why the load handler disables
    ''' these controls itself when file output starts unchecked.
    ''' </summary>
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
        Dim key As String = DebugProc.solleRen_GetAKeyFromDwgName()
        cmbB_DebugLevel.Text = DebugProc.g_LevelGlobal
        chkB_toFile.Checked = DebugProc.g_FileWritePermit
        If DebugProc.g_FileFullPath <> "" Then
            txtB_PathAndFileName.Text = DebugProc.g_FileFullPath
        Else
            ' With no stored path, the default log name swaps the key's extension for "log"; for
            ' example, "plan.dwg" becomes "plan.log".
            Dim logName As String = Path.ChangeExtension(key, "log").ToString()
            txtB_PathAndFileName.Text = logName
        End If
        chkB_AppendToFile.Checked = DebugProc.g_AppendToFile
        chkB_CommndLine.Checked = DebugProc.g_ToCommandLine
        chkB_Immediate.Checked = DebugProc.g_ToImmediateWindow
        If chkB_toFile.Checked = False Then
            txtB_PathAndFileName.Enabled = False
            btnBrowse.Enabled = False
            chkB_AppendToFile.Enabled = False
        End If
    End Sub

    Private Sub btn_OK_Click(sender As Object, e As EventArgs) Handles btn_OK.Click
        ' The combo accepts typed text, so the level stored is not limited to 0–9. Text that is
        ' not a number cannot be stored as the level, so it keeps the dialog open.
        If Not IsNumeric(cmbB_DebugLevel.Text) Then Exit Sub
        DebugProc.g_LevelGlobal = cmbB_DebugLevel.Text
        DebugProc.g_FileWritePermit = chkB_toFile.Checked
        DebugProc.g_FileFullPath = txtB_PathAndFileName.Text
        DebugProc.g_AppendToFile = chkB_AppendToFile.Checked
        DebugProc.g_ToCommandLine = chkB_CommndLine.Checked
        DebugProc.g_ToImmediateWindow = chkB_Immediate.Checked
        ' The file is removed without asking, at the path as typed, after the new settings are
        ' saved.
        If chkB_AppendToFile.Checked = False Then
            If File.Exists(txtB_PathAndFileName.Text) Then
                File.Delete(txtB_PathAndFileName.Text)
            End If
        End If
        Me.Close()
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        Dim status As Boolean = True
        Dim saveDialog As New SaveFileDialog
        If txtB_PathAndFileName.Text <> "" Then
            Dim fpath As String = txtB_PathAndFileName.Text
            ' A bare file name such as "plan.log" gives an empty directory, which fails
            ' Directory.Exists and so takes the warning branch.
            Dim dirPath As String = Path.GetDirectoryName(fpath)
            Dim fname As String = Path.GetFileName(fpath)
            If (Directory.Exists(dirPath)) Then
                saveDialog.InitialDirectory = dirPath
            Else
                MsgBox("Directory doesn't exist")
                ' A missing directory stops the save dialog from opening at all.
                status = False
            End If
        Else
            saveDialog.InitialDirectory = "c:\"
        End If
        If status = True Then
            saveDialog.Filter = "Debug Log Files (*.log)|*.log|All Files (*.*)|*.*"
            If saveDialog.ShowDialog() = DialogResult.OK Then
                txtB_PathAndFileName.Text = saveDialog.FileName
            End If
        End If
    End Sub

    ''' <summary>
    ''' Nothing is copied back, so the shared settings keep their earlier values.
    ''' </summary>
    Private Sub btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click
        Me.Close()
    End Sub
End Class
