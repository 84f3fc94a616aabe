' Edits the settings for an area calculation, exchanged with the caller as LISP-style TypedValue
' data. The caller assigns qGL_Data, which Load searches by key through solleRen_CleanAssoc to
' fill the controls. OK checks the Hydraflow file and then replaces qGL_RetVal with a nested list
' of key/value pairs for the caller to read after the form closes. Option Compare Text makes the
' string comparisons in this file case-insensitive.
Option Compare Text

Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Public Class frmCalcArea
    ''' <summary>
    ''' Input association data; it is only read in Load, so it must be assigned before the form
    ''' loads.
    ''' </summary>
    Public qGL_Data() As TypedValue
    ''' <summary>
    ''' Result for the caller; Load seeds it with nil and OK replaces it with the settings list.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim qHM_Db As Database
        qHM_Db = ceDatabase.GetCurDwg
        Try
            ' Any failure here, including a help file that cannot be found, is swallowed by the
            ' empty Catch, so the Help button then does nothing.
            Dim strHelpFile As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", qHM_Db, FindFileHint.Default)
            Help.ShowHelp(cmdHelp, strHelpFile, "pipe_intersect")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Dim initialDirectory As String
        initialDirectory = txtHydraFlowFile.Text
        ' Or evaluates both tests, so File.Exists also runs on an empty string. The fallback is
        ' the drawing folder plus the drawing name with .stm, e.g. DWGPREFIX "C:\Jobs\" and
        ' DWGNAME "Site.dwg" give "C:\Jobs\Site.stm".
        If (txtHydraFlowFile.Text = "") Or (File.Exists(txtHydraFlowFile.Text) = False) Then
            initialDirectory = Application.GetSystemVariable("DWGPREFIX").ToString + _
                               Path.GetFileNameWithoutExtension(Application.GetSystemVariable("DWGNAME").ToString) + ".stm"
        End If
        Dim fileExt As String
        fileExt = ".stm"

        Using openFileDialog1 As New OpenFileDialog()
            openFileDialog1.InitialDirectory = initialDirectory
            openFileDialog1.FileName = initialDirectory
            openFileDialog1.Filter = fileExt & " files(asc)|*" & fileExt
            openFileDialog1.FilterIndex = 2
            openFileDialog1.RestoreDirectory = True

            ' Only an OK result updates the text box; cancelling the dialog keeps the previous
            ' path.
            If openFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                txtHydraFlowFile.Text = openFileDialog1.FileName
                initialDirectory = openFileDialog1.FileName
            End If
        End Using
    End Sub

    Private Sub chkUpdateHydraFlow_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUpdateHydraFlow.CheckedChanged
        ' Path entry and Browse are usable only while Hydraflow updating is checked. This also
        ' runs when Load changes the check box value.
        txtHydraFlowFile.Enabled = chkUpdateHydraFlow.Checked
        cmdBrowse.Enabled = chkUpdateHydraFlow.Checked
    End Sub

    Private Sub frmCalcArea_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Until OK rebuilds the buffer, it holds only nil, so Cancel or closing the window returns
        ' nil.
        qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        Dim qGL_CleanData As New ArrayList
        'Starting Area  
        qGL_CleanData.Clear()
        ' Only the first value found for each key is used. An empty result leaves the control at
        ' its designer default.
        qGL_CleanData = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "frmCalcArea_Starting_Area_Number")
        If qGL_CleanData.Count > 0 Then
            If qGL_CleanData(0) IsNot Nothing Then txtStartingArea.Value = qGL_CleanData(0)
        End If

        'Number of People
        qGL_CleanData.Clear()
        qGL_CleanData = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "frmCalcArea_Enter_Number_of_People")
        If qGL_CleanData.Count > 0 Then
            If qGL_CleanData(0) IsNot Nothing Then
                ' The stored value is converted to Boolean through late binding to choose Yes or
                ' No.
                If qGL_CleanData(0) Then
                    rbYes.Checked = True
                Else
                    rbNo.Checked = True
                End If
            Else
                rbNo.Checked = True
            End If
        Else
            ' A missing key or a Nothing value defaults the people option to No.
            rbNo.Checked = True
        End If

        'HydraFlow Update 
        qGL_CleanData.Clear()
        qGL_CleanData = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "frmCalcArea_Update_HydraFlow")
        If qGL_CleanData.Count > 0 Then
            If qGL_CleanData(0) IsNot Nothing Then chkUpdateHydraFlow.Checked = qGL_CleanData(0)
        End If

        'HydraFlow File
        qGL_CleanData.Clear()
        qGL_CleanData = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "frmCalcArea_HydraFlow_File")
        If qGL_CleanData.Count > 0 Then
            If qGL_CleanData(0) IsNot Nothing Then txtHydraFlowFile.Text = qGL_CleanData(0)
        End If

        'Storm or Sanitary
        qGL_CleanData.Clear()
        qGL_CleanData = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "frmCalcArea_Sanitary_or_Storm")
        If qGL_CleanData.Count > 0 Then
            If qGL_CleanData(0) IsNot Nothing Then
                ' "sa" in any case shows the people controls and any other value hides them; a
                ' missing key leaves them as designed.
                If CStr(qGL_CleanData(0)).ToUpper = "SA" Then
                    rbYes.Visible = True
                    rbNo.Visible = True
                    lblPeople.Visible = True
                Else
                    rbYes.Visible = False
                    rbNo.Visible = False
                    lblPeople.Visible = False
                End If
            End If
        End If

        'the following code will default the stm file to the drawing's name if one was not selected.
        qGL_CleanData.Clear()
        ' Applies the same drawing-based default as Browse, so the box is never left empty. That
        ' default may still not exist, and OK will then reject it while updating is checked.
        If (txtHydraFlowFile.Text = "") Or (File.Exists(txtHydraFlowFile.Text) = False) Then
            Dim fileLoc As String = Application.GetSystemVariable("DWGPREFIX").ToString + _
                                   Path.GetFileNameWithoutExtension(Application.GetSystemVariable("DWGNAME").ToString) + ".stm"
            txtHydraFlowFile.Text = fileLoc
        End If
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ' The file must exist only when updating is checked; otherwise any path text is accepted.
        If File.Exists(txtHydraFlowFile.Text) = False And chkUpdateHydraFlow.Checked Then
            MsgBox("The Hydraflow file you selected does not exist. " & vbNewLine & _
                   "Please enter an existing Hydraflow File" & vbNewLine & _
                   " or Uncheck 'Update Hydraflow File' check box")
            Exit Sub
        End If
        'dispose of return variable from previous usage
        qGL_RetVal.Dispose()
        qGL_RetVal = New ResultBuffer
        'build the return list for Area
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "frmCalcArea_Starting_Area_Number"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(txtStartingArea.Value)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "frmCalcArea_Enter_Number_of_People"))
        ' The yes/no choice is stored in whatever form solleRen_DxfBool produces for
        ' rbYes.Checked.
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(rbYes.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        ' The file pair is added only while updating is checked. The update flag and the
        ' storm/sanitary value are never written back.
        If chkUpdateHydraFlow.Checked Then
            qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
            qGL_RetVal.Add(New TypedValue(LispDataType.Text, "frmCalcArea_HydraFlow_File"))
            qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtHydraFlowFile.Text))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        End If

        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        ' Closes only after the buffer is complete, so the caller reads a finished list.
        Me.Close()
    End Sub
End Class
