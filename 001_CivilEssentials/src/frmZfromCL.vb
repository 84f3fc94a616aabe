' Collects a percent grade, an elevation delta, three add flags and point-or-block placement
' options, and hands them back to an AutoLISP caller through the public ResultBuffer qGL_RetVal.
' On Load the buffer is seeded with a return-code entry of nil, so closing by Cancel or the window
' leaves a result the caller can tell apart from acceptance. OK first checks that a chosen block
' can be found, then replaces the buffer with the return code set to T followed by one tag/value
' sublist per control. The place checkbox and radio buttons control which block inputs are
' enabled.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Public Class frmZfromCL
    ''' <summary>
    ''' Read by the caller after the form closes; Load seeds it and only a successful OK rebuilds
    ''' it.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer
    Private Sub rbPlacePoint_CheckedChanged(sender As Object, e As EventArgs) Handles rbPlacePoint.CheckedChanged
        ' Point placement needs neither a block file nor a scale factor.
        txtBlockFile.Enabled = False
        cmdFileSelect.Enabled = False
        txtScaleFactor.Enabled = False
    End Sub

    Private Sub rbPlaceBlock_CheckedChanged(sender As Object, e As EventArgs) Handles rbPlaceBlock.CheckedChanged
        txtBlockFile.Enabled = True
        cmdFileSelect.Enabled = True
        txtScaleFactor.Enabled = True


    End Sub

    Private Sub chkPlace_CheckedChanged(sender As Object, e As EventArgs) Handles chkPlace.CheckedChanged

        ' Re-enabling restores the block inputs only when block placement is selected; otherwise
        ' they stay disabled from an earlier uncheck.
        If chkPlace.Checked Then
            rbPlacePoint.Enabled = True
            rbPlaceBlock.Enabled = True
            If rbPlaceBlock.Checked Then
                txtBlockFile.Enabled = True
                cmdFileSelect.Enabled = True
                txtScaleFactor.Enabled = True
            End If
        Else
            rbPlacePoint.Enabled = False
            rbPlaceBlock.Enabled = False
            txtBlockFile.Enabled = False
            cmdFileSelect.Enabled = False
            txtScaleFactor.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' True if the name is a block definition in the working drawing or a file FindFile can locate;
    ''' either source is enough.
    ''' </summary>
    Private Function BlockExists(BlockName As String) As Boolean
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim InDwg As Boolean = bt.Has(BlockName)
            Dim InSupportPath As Boolean
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document
            doc = Application.DocumentManager.MdiActiveDocument
            Try
                ' FindFile throws when the file cannot be found, and the Catch turns that into
                ' False instead of an error.
                HostApplicationServices.Current.FindFile(BlockName, doc.Database, FindFileHint.Default)
                InSupportPath = True
            Catch
                InSupportPath = False
            Finally
                ' The transaction only reads, and committing in Finally ends it on both the found
                ' and not-found paths.
                tr.Commit()
            End Try
            Return InSupportPath Or InDwg
        End Using
    End Function

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click

        ' VB's And does not short-circuit, so BlockExists runs on every OK click, but its result
        ' only blocks closing when block placement is checked and enabled.
        If txtBlockFile.Enabled And rbPlaceBlock.Checked And rbPlaceBlock.Enabled = True And BlockExists(txtBlockFile.Text) = False Then
            MsgBox("Block doesn't exists." & vbLf &
                                    "Please check the blockname ")
            Exit Sub
        End If


        ' Frees the Load-time buffer before building the accepted result in a new one.
        qGL_RetVal.Dispose()
        qGL_RetVal = New ResultBuffer
        ' Outer list opened here and closed at the last ListEnd, giving (("frmZFromC_Return_Code"
        ' T) ("txtPercentGrade" value) ... ("txtScaleFactor" value)).
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1)) '<FilterStart>
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1)) '<DialogBox   SubFilterStart>
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "frmZFromC_Return_Code")) '<SubFilterKeyTag>
        ' T marks the dialog as accepted, as opposed to the nil written on Load.
        qGL_RetVal.Add(New TypedValue(LispDataType.T_atom)) '<SubFilterDatatype>
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1)) '<SubFilterEnd>
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1)) '<Entryname     ParameterStart>
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtPercentGrade")) '<ParameterKeyTag>
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, txtPercentGrade.Value)) '<ParameterReturnValue>
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1)) '<ParameterEnd>
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1)) '<EntryName     ParameterStart>
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtDeltaElevation")) '<ParameterKeyTag>
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, txtDeltaElevation.Value)) '<ParameterReturnValue>
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1)) '<ParameterEnd>
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1)) '<EntryName     ParameterStart>
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtAddDescriptor")) '<ParameterKeyTag>
        ' This TypedValue carries only a type code, taken from solleRen_DxfBool for the checkbox
        ' state, with no separate value.
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkAddDescriptor.Checked))) '<ParameterReturnValue>
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1)) '<ParameterEnd>
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1)) '<EntryName     ParameterStart>
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtAddOffset")) '<ParameterKeyTag>
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkAddOffset.Checked))) '<ParameterReturnValue>
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1)) '<ParameterEnd>
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1)) '<EntryName     ParameterStart>
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtAddElevation")) '<ParameterKeyTag>
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkAddElevation.Checked))) '<ParameterReturnValue>
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1)) '<ParameterEnd>
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1)) '<EntryName     ParameterStart>
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtPlace")) '<ParameterKeyTag>
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkPlace.Checked))) '<ParameterReturnValue>
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1)) '<ParameterEnd>
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1)) '<EntryName     ParameterStart>
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtPlacePoint")) '<ParameterKeyTag>
        ' Both radio states are sent, so the caller receives two flags rather than one choice.
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(rbPlacePoint.Checked))) '<ParameterReturnValue>
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1)) '<ParameterEnd>
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1)) '<EntryName     ParameterStart>
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtPlaceBlock")) '<ParameterKeyTag>
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(rbPlaceBlock.Checked))) '<ParameterReturnValue>
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1)) '<ParameterEnd>
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1)) '<EntryName     ParameterStart>
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtBlockFile")) '<ParameterKeyTag>
        ' Sent even when placement is off or a point is chosen; the caller must use the place
        ' flags to know whether it applies.
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtBlockFile.Text)) '<ParameterReturnValue>
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1)) '<ParameterEnd>
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1)) '<EntryName     ParameterStart>
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtScaleFactor")) '<ParameterKeyTag>
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, txtScaleFactor.Value)) '<ParameterReturnValue>
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1)) '<ParameterEnd>
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1)) '<DialogBox     SubFilterEnd>

        ' Closing here keeps the rebuilt buffer; a failed block check above exits early and the
        ' form stays open.
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' Leaves qGL_RetVal as seeded on Load, so the caller sees the nil return code.
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        MsgBox("Under construction")
    End Sub

    Private Sub cmdFileSelect_Click(sender As Object, e As EventArgs) Handles cmdFileSelect.Click
        Dim dir = txtBlockFile.Text
        ' An empty box falls back to DWGPREFIX, the folder of the current drawing; otherwise the
        ' box text is used as the starting location.
        If dir = "" Then
            dir = Application.GetSystemVariable("DWGPREFIX").ToString()
        End If

        Using fd As OpenFileDialog = New OpenFileDialog
            fd.InitialDirectory = dir
            fd.Filter = "AutoCAD Drawing files(dwg)|*.dwg"
            fd.FilterIndex = 2
            ' Restores the process's current directory after the dialog closes.
            fd.RestoreDirectory = True
            If fd.ShowDialog() = DialogResult.OK Then
                ' Stores the full path, which is then what BlockExists checks on OK.
                txtBlockFile.Text = fd.FileName
            End If
        End Using

    End Sub

    Private Sub frmZfromCL_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Seed result for a dialog that is not accepted: (("frmZFromC_Return_Code" nil)).
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1)) '<DialogBox   SubFilterStart>
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1)) '<SubFilterStart>
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "frmZFromC_Return_Code")) '<SubFilterKeyTag>
        ' nil here is what Cancel or closing the window returns to the caller.
        qGL_RetVal.Add(New TypedValue(LispDataType.Nil)) '<SubFilterDatatype>
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1)) '<SubFilterEnd>
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1)) '<DialogBox     SubFilterEnd>
    End Sub

End Class
