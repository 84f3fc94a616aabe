' Collects an input path and an output path in a dialog and returns them to the caller as a
' LISP-style list in a ResultBuffer. On load, the two path boxes are filled from the association
' data in qGL_Data, qGL_RetVal is seeded with nil, and several option controls are hidden. The
' browse buttons start from a path built from the drawing's folder and name. OK replaces
' qGL_RetVal with a list of fixed shape. qGL_Data is read only during Load, so it needs to be set
' before the form is shown.
Imports System
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.EditorInput

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Windows.Forms

Imports CivilEssentials.solleRen_FilterAndData

Public Class frmRiver
    ''' <summary>
    ''' Holds nil from Load until OK rebuilds it, so closing without OK leaves nil as the result.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer
    Public qGL_Data() As TypedValue
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim cDB As Database = ceDatabase.GetCurDwg
        Try
            ' Any exception here or in ShowHelp is swallowed by the Catch, so a missing help file
            ' just shows nothing.
            Dim sHelpFile As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", cDB, FindFileHint.Default)

            Help.ShowHelp(cmdHelp, sHelpFile, "process_sections.htm")
        Catch ex As System.Exception
            'do nothing
        End Try

    End Sub

    Private Sub frmRiver_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        qGL_RetVal.Add(New TypedValue(LispDataType.Nil))

        Dim vQ As New ArrayList
        vQ.Clear()
        ' Only the first value found for the key is used; if the list is empty or its first value
        ' is Nothing, the text box keeps its current text.
        vQ = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "InputF")
        If vQ.Count > 0 Then
            If vQ(0) IsNot Nothing Then txtInputF.Text = vQ(0).ToString()
        End If
        vQ.Clear()
        vQ = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "OutputF")
        If vQ.Count > 0 Then
            If vQ(0) IsNot Nothing Then txtOutputF.Text = vQ(0).ToString()
        End If
        vQ.Clear()

        ' OK reads none of these hidden controls and writes fixed values into the list instead.
        chkAddToDatabase.Visible = False
        Label1.Visible = False
        txtMaxSecRow.Visible = False
        chkAddHG.Visible = False
        Label2.Visible = False
        txtHG.Visible = False
        chkImpAln.Visible = False
    End Sub

    Private Sub cmdInputF_Click(sender As Object, e As EventArgs) Handles cmdInputF.Click
        Dim fileName As String
        fileName = txtInputF.Text

        ' With an empty box, the default is the drawing folder plus the drawing name with an .in
        ' extension. For example, C:\Jobs\ and Site.dwg give C:\Jobs\Site.in.
        If fileName = "" Then fileName = Core.Application.GetSystemVariable("DWGPREFIX").ToString & System.IO.Path.GetFileNameWithoutExtension(Core.Application.GetSystemVariable("DWGNAME").ToString) & ".in"

        Dim ofdOpenFileDialog As New OpenFileDialog
        ofdOpenFileDialog.InitialDirectory = fileName
        ofdOpenFileDialog.FileName = fileName
        ofdOpenFileDialog.Filter = "In files(in)|*.in"
        ofdOpenFileDialog.FilterIndex = 2
        ofdOpenFileDialog.RestoreDirectory = True

        If ofdOpenFileDialog.ShowDialog() = DialogResult.OK Then
            txtInputF.Text = ofdOpenFileDialog.FileName
        End If

        If ofdOpenFileDialog IsNot Nothing Then ofdOpenFileDialog.Dispose()

    End Sub

    Private Sub cmdOutputF_Click(sender As Object, e As EventArgs) Handles cmdOutputF.Click
        Dim fileName As String
        fileName = txtOutputF.Text

        Dim fileExt As String
        fileExt = ".csv"

        Dim fileName2 As String
        fileName2 = txtOutputF.Text
        ' Same default as the input browse, but with the .csv extension.
        If fileName2 = "" Then fileName2 = Core.Application.GetSystemVariable("DWGPREFIX").ToString & System.IO.Path.GetFileNameWithoutExtension(Core.Application.GetSystemVariable("DWGNAME").ToString) & fileExt

        Dim sfdSaveFileDialog As New SaveFileDialog
        sfdSaveFileDialog.InitialDirectory = fileName2
        sfdSaveFileDialog.FileName = fileName2
        sfdSaveFileDialog.Filter = fileExt & "  filess(in)|*" & fileExt
        sfdSaveFileDialog.FilterIndex = 2
        sfdSaveFileDialog.RestoreDirectory = True

        If sfdSaveFileDialog.ShowDialog() = DialogResult.OK Then
            txtOutputF.Text = sfdSaveFileDialog.FileName
        End If

        If sfdSaveFileDialog IsNot Nothing Then sfdSaveFileDialog.Dispose()
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' Frees the nil buffer from Load before the result list is built.
        qGL_RetVal.Dispose()
        qGL_RetVal = New ResultBuffer()

        ' The items carry no keys, so their order is the contract: input path, output path, T or
        ' nil from chkOutputF, then the fixed values nil, nil, 6.0, nil, "1.000" and T.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtInputF.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtOutputF.Text))
        If chkOutputF.Checked Then
            qGL_RetVal.Add(New TypedValue(LispDataType.T_atom, chkOutputF.Checked))
        Else
            qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        End If
        qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, 6))
        qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "1.000"))
        qGL_RetVal.Add(New TypedValue(LispDataType.T_atom))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        Return
    End Sub

End Class
