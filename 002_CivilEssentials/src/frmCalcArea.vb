' Collects settings for an area calculation and passes them between AutoLISP and the dialog as
' lists of keyed pairs. The caller must assign qGL_Data before the form loads. Load reads each key
' back into the controls through solleRen_CleanAssoc. qGL_RetVal holds nil from Load onward, so
' any close other than a successful OK returns nil. OK replaces it with a nested list of (key
' value) lists that the caller reads after the form closes.
Imports System.IO
Imports Autodesk.AutoCAD.Runtime


Public Class frmCalcArea

    ''' <summary>
    ''' Input association data; it is read only during Load, so assigning it afterwards has no
    ''' effect.
    ''' </summary>
    Public qGL_Data() As Autodesk.AutoCAD.DatabaseServices.TypedValue
    ''' <summary>
    ''' Result handed back to the caller; it stays nil unless cmdOk_Click completes its validation.
    ''' </summary>
    Public qGL_RetVal As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Dim l_doc As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg()
        Try

            Dim hFileName As String
            hFileName = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", l_doc, Autodesk.AutoCAD.DatabaseServices.FindFileHint.Default)

            ' The help file is located through AutoCAD's file search for the current drawing; any
            ' failure in lookup or display is caught and ignored.
            Help.ShowHelp(cmdHelp, hFileName, "pipe_intersect")

        Catch ex As System.Exception

        End Try
    End Sub

    Private Sub cmdBrowse_Click(sender As Object, e As EventArgs) Handles cmdBrowse.Click

        Dim strFileName As String = Me.txtHydraFlowFile.Text
        If Me.txtHydraFlowFile.Text = "" Or Not IO.File.Exists(Me.txtHydraFlowFile.Text) Then
            ' The default path is built from the drawing's folder and base name; for example,
            ' prefix D:\Proj\ and name Lot4.dwg give D:\Proj\Lot4.stm.
            strFileName = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX").ToString & Path.GetFileNameWithoutExtension(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME").ToString) & ".stm"

        End If
        Dim strExtension As String = ".stm"

        Dim dlg As New OpenFileDialog()
        dlg.InitialDirectory = strFileName
        dlg.FileName = strFileName
        dlg.Filter = strExtension & " files(asc)|*" & strExtension
        dlg.FilterIndex = 2
        dlg.RestoreDirectory = True
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.txtHydraFlowFile.Text = dlg.FileName
            strFileName = dlg.FileName
        End If

        If dlg IsNot Nothing Then dlg.Dispose()

    End Sub

    Private Sub chkUpdateHydraFlow_CheckedChanged(sender As Object, e As EventArgs) Handles chkUpdateHydraFlow.CheckedChanged
        ' The file path can only be edited or browsed while the update box is checked.
        Me.txtHydraFlowFile.Enabled = Me.chkUpdateHydraFlow.Checked
        Me.cmdBrowse.Enabled = Me.chkUpdateHydraFlow.Checked
    End Sub


    Private Sub frmCalcArea_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Seeding nil here is what lets Cancel or the close box return nil.
        qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Nil))


        Dim l_Data As ArrayList = New ArrayList
        l_Data.Clear()
        ' Only the first returned item is used, and an empty result leaves the control at its
        ' designer default.
        l_Data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "frmCalcArea_Starting_Area_Number")
        If l_Data.Count > 0 Then
            If l_Data.Item(0) IsNot Nothing Then Me.txtStartingArea.Value = CDec(l_Data.Item(0))
        End If

        l_Data.Clear()
        l_Data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "frmCalcArea_Enter_Number_of_People")
        If l_Data.Count > 0 Then
            If l_Data.Item(0) IsNot Nothing Then
                Dim PpInArea As Boolean = CBool(l_Data.Item(0))
                If PpInArea = True Then
                    Me.rbYes.Checked = True
                Else
                    Me.rbNo.Checked = True
                End If

            Else
                ' A missing or null stored value falls back to No, so one radio button is always
                ' selected.
                Me.rbNo.Checked = True
            End If
        Else
            Me.rbNo.Checked = True
        End If

        l_Data.Clear()
        l_Data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "frmCalcArea_Update_HydraFlow")
        If l_Data.Count > 0 Then
            If l_Data.Item(0) IsNot Nothing Then
                Me.chkUpdateHydraFlow.Checked = CBool(l_Data.Item(0))
            End If
        End If

        l_Data.Clear()
        l_Data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "frmCalcArea_HydraFlow_File")
        If l_Data.Count > 0 Then
            If l_Data.Item(0) IsNot Nothing Then
                Me.txtHydraFlowFile.Text = CStr(l_Data.Item(0))
            End If
        End If

        l_Data.Clear()
        l_Data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "frmCalcArea_Sanitary_or_Storm")
        If l_Data.Count > 0 Then
            If l_Data.Item(0) IsNot Nothing Then
                Dim SanitaryOrStorm As String = CStr(l_Data.Item(0))
                ' The comparison ignores case. Only SA shows the people question, and any other
                ' stored text hides it.
                If SanitaryOrStorm.ToUpper = "SA" Then
                    Me.rbYes.Visible = True
                    Me.rbNo.Visible = True
                    Me.lblPeople.Visible = True
                Else
                    Me.rbYes.Visible = False
                    Me.rbNo.Visible = False
                    Me.lblPeople.Visible = False
                End If


            End If
        End If


        l_Data.Clear()
        ' This runs after the stored file key is applied, so a saved path that no longer exists is
        ' replaced by the drawing-based default. It runs whether or not updating is checked.
        If Me.txtHydraFlowFile.Text = "" Or Not IO.File.Exists(Me.txtHydraFlowFile.Text) Then
            Dim strFileName As String = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX").ToString & Path.GetFileNameWithoutExtension(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME").ToString) & ".stm"
            Me.txtHydraFlowFile.Text = strFileName
        End If

    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ' A missing file blocks OK only when updating is checked, and the form stays open for
        ' correction.
        If Not IO.File.Exists(Me.txtHydraFlowFile.Text) And Me.chkUpdateHydraFlow.Checked = True Then
            MsgBox("The Hydraflow file you selected does not exist. " & vbCrLf &
                   "Please enter an existing Hydraflow File" & vbCrLf &
                   " or Uncheck 'Update Hydraflow File' check box")
            Exit Sub
        End If

        ' The nil buffer seeded in Load is discarded so the result starts empty.
        qGL_RetVal.Dispose()
        qGL_RetVal = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer


        ' The first ListBegin opens the outer list and the second opens the starting-area pair,
        ' giving a shape like ((key 3.0) (key T) (key path)).
        qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))

        qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, "frmCalcArea_Starting_Area_Number"))
        qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Double, CDbl(Me.txtStartingArea.Value)))
        qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, "frmCalcArea_Enter_Number_of_People"))
        ' The Lisp boolean for the people choice comes from solleRen_DxfBool applied to rbYes; it
        ' is written even when the question is hidden.
        qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(solleRen_FilterAndData.solleRen_DxfBool(Me.rbYes.Checked)))
        qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))

        ' The file pair is added only when updating is checked. The Update_HydraFlow and
        ' Sanitary_or_Storm keys are never written back, so the caller can tell an update was
        ' requested only by whether the file pair is present.
        If Me.chkUpdateHydraFlow.Checked = True Then

            qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
            qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, "frmCalcArea_HydraFlow_File"))
            qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, Me.txtHydraFlowFile.Text))
            qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))
        End If

        ' Closes the outer list opened at the start of the result.
        qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))

        Me.Close()


    End Sub
End Class
