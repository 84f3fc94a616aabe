Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices

Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry

Public Class frmCalcArea
    ' create a resultbuffer to return
    Public qGL_Data() As TypedValue
    ''' <summary>
    ''' Load adds a single Nil entry, so after Cancel or closing the form without OK this holds only
    ''' that Nil.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Dim curDwg As Database = ceDatabase.GetCurDwg()
        'declare new helpfile to be called
        Dim helpFile As String
        Try
            'Look for AutoCADs help path
            helpFile = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", curDwg, FindFileHint.Default)
            ' Any failure finding or opening the help file is ignored, so the dialog stays open.
            Call Help.ShowHelp(cmdHelp, helpFile, "pipe_intersect")
        Catch ex As Exception
            'hopefully this never runs...
        End Try
    End Sub

    Private Sub cmdBrowse_Click(sender As Object, e As EventArgs) Handles cmdBrowse.Click
        Dim strNewPath As String = txtHydraFlowFile.Text
        Dim strExt As String = ".stm"

        ' Same drawing-based default as in Load, used when the box is empty or names a file that
        ' does not exist.
        If (txtHydraFlowFile.Text = "") Or (File.Exists(txtHydraFlowFile.Text) = False) Then
            strNewPath = Application.GetSystemVariable("DWGPREFIX").ToString &
                    Path.GetFileNameWithoutExtension(Application.GetSystemVariable("DWGNAME").ToString) & ".stm"
        End If

        'Since ACAD2021, .NETFRAMEWORK SaveFileDialog is compatibility with Microsoft Windows XP or later.
        Dim saveFileDialog1 As New OpenFileDialog
        saveFileDialog1.InitialDirectory = strNewPath
        saveFileDialog1.FileName = strNewPath
        saveFileDialog1.Filter = strExt & " files(asc)|*" & strExt
        saveFileDialog1.FilterIndex = 2
        saveFileDialog1.RestoreDirectory = True

        If saveFileDialog1.ShowDialog() = DialogResult.OK Then
            txtHydraFlowFile.Text = saveFileDialog1.FileName
            strNewPath = saveFileDialog1.FileName
        End If
        saveFileDialog1.Dispose()
    End Sub

    Private Sub chkUpdateHydraFlow_CheckedChanged(sender As Object, e As EventArgs) Handles chkUpdateHydraFlow.CheckedChanged
        ' Both controls start disabled and follow the checkbox.
        txtHydraFlowFile.Enabled = chkUpdateHydraFlow.Checked()
        cmdBrowse.Enabled = chkUpdateHydraFlow.Checked()
    End Sub

    Private Sub frmCalcArea_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Build a resultbuffer to use for returned data
        qGL_RetVal.Add(New TypedValue(LispDataType.Nil))

        ' this takes the array and puts the KEY normally the "Description" into
        ' an arraylist. This is usually used for comboboxes where keys are
        ' pulled from xData, and are listed by the key, but valued by the text
        ' string. Example - dimension style or layer color where you might want them
        ' listed alphabetically
        Dim lst As New ArrayList
        ' clear our list
        lst.Clear()

        ' filter the data
        lst = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "frmCalcArea_Starting_Area_Number")
        If lst.Count > 0 Then
            ' NumericUpDown throws if the stored value is outside 0 to 1000000.
            If Not lst(0) Is Nothing Then txtStartingArea.Value = lst(0)
        End If

        ' clear our list
        lst.Clear()
        ' filter the data
        lst = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "frmCalcArea_Enter_Number_of_People")
        If lst.Count > 0 Then
            If Not lst(0) Is Nothing Then
                ' A missing or Nothing value falls through to No, so exactly one radio button ends
                ' up checked.
                If lst(0) Then
                    rbYes.Checked = True
                Else
                    rbNo.Checked = True
                End If
            Else
                rbNo.Checked = True
            End If
        Else
            rbNo.Checked = True
        End If

        ' clear our list
        lst.Clear()
        ' filter the data
        lst = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "frmCalcArea_Update_HydraFlow")
        If lst.Count > 0 Then
            If Not lst(0) Is Nothing Then chkUpdateHydraFlow.Checked = lst(0)
        End If

        ' clear our list
        lst.Clear()
        ' filter the data
        lst = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "frmCalcArea_HydraFlow_File")
        If lst.Count > 0 Then
            If Not lst(0) Is Nothing Then txtHydraFlowFile.Text = lst(0)
        End If

        ' clear our list
        lst.Clear()
        ' filter the data
        lst = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "frmCalcArea_Sanitary_or_Storm")
        ' Only "SA", in any case, shows the people question; other values hide it, and a missing
        ' key leaves the controls visible.
        If lst.Count > 0 Then
            If Not lst(0) Is Nothing Then
                If CStr(lst(0)).ToUpper() = "SA" Then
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

        ' clear our list
        lst.Clear()
        ' Default file name comes from the drawing, e.g. prefix C:\Jobs\ and name Site.dwg give
        ' C:\Jobs\Site.stm; DWGPREFIX already ends with a separator.
        If (txtHydraFlowFile.Text = "") Or (File.Exists(txtHydraFlowFile.Text) = False) Then
            Dim strNewPath As String
            strNewPath = Application.GetSystemVariable("DWGPREFIX").ToString &
                    Path.GetFileNameWithoutExtension(Application.GetSystemVariable("DWGNAME").ToString) & ".stm"
            txtHydraFlowFile.Text = strNewPath
        End If
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ' The file must exist only when updating is checked; with the box clear any text is
        ' accepted and not returned.
        If File.Exists(txtHydraFlowFile.Text) = False And chkUpdateHydraFlow.Checked = True Then
            MsgBox("The Hydraflow file you selected does not exist. " & vbNewLine &
                   "Please enter an existing Hydraflow File" & vbNewLine &
                   " or Uncheck 'Update Hydraflow File' check box")
            Exit Sub
        End If

        ' Clean the resultbuffer if used
        qGL_RetVal.Dispose()
        qGL_RetVal = New ResultBuffer
        ' AutoCAD requires that data be sent back TYPED in resultbuffers
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        ' The result is one outer list of (key value) pairs; every ListBegin here must be matched
        ' by a ListEnd, or the list handed back is malformed. Keys must match the names Load reads
        ' so saved settings reload.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        ' the name of our variable "MyVariable" this can be anything and can be
        ' used in more than one dialog form. It is just a named placeholder for
        ' the returned values
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "frmCalcArea_Starting_Area_Number"))
        ' this would return a number
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(txtStartingArea.Value)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "frmCalcArea_Enter_Number_of_People"))
        ' Sent even when the people question is hidden for non-sanitary networks.
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(rbYes.Checked)))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        ' The file pair is written only when updating is checked; otherwise no file key appears in
        ' the result.
        If chkUpdateHydraFlow.Checked = True Then

            qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
            ' the name of our variable "MyVariable" this can be anything and can be
            ' used in more than one dialog form. It is just a named placeholder for
            ' the returned values
            qGL_RetVal.Add(New TypedValue(LispDataType.Text, "frmCalcArea_HydraFlow_File"))
            ' this would return a text
            qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtHydraFlowFile.Text))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        End If
        ' End our Result buffer
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        ' exit the form
        Me.Close()
    End Sub ' cmd OK

End Class
