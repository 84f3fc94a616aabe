' A dialog gathers a percent grade, a delta elevation, three "add" flags, a place option and block
' file and scale settings, then hands them back to AutoLISP in the public ResultBuffer qGL_RetVal.
' On Load the buffer is seeded with a list whose return code is nil, so closing or cancelling
' still returns a well-formed list. Clicking OK discards that seed and rebuilds the buffer as a
' list of name/value pairs led by a T return code. The check box and radio handlers keep the block
' file, browse and scale inputs enabled only while block placement is active. Option Compare Text
' makes string comparisons here, such as the empty-path test, case-insensitive.
Option Compare Text
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Public Class frmZfromCL
    ''' <summary>
    ''' Read by the caller after the form closes: it holds either the nil-coded list from Load or
    ''' the full list from OK.
    ''' </summary>
    Public qGL_RetVal As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer

    ''' <summary>
    ''' Point placement needs no block file or scale, so those inputs are switched off.
    ''' </summary>
    Private Sub rbPlacePoint_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPlacePoint.CheckedChanged
        txtBlockFile.Enabled = False
        cmdFileSelect.Enabled = False
        txtScaleFactor.Enabled = False
    End Sub

    ''' <summary>
    ''' Only block placement uses the file and scale inputs.
    ''' </summary>
    Private Sub rbPlaceBlock_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPlaceBlock.CheckedChanged
        txtBlockFile.Enabled = True
        cmdFileSelect.Enabled = True
        txtScaleFactor.Enabled = True
    End Sub

    ''' <summary>
    ''' When Place is turned back on, the block inputs return only if the block option is selected.
    ''' With point selected they stay disabled, as the point handler or the Else branch left them.
    ''' </summary>
    Private Sub chkPlace_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPlace.CheckedChanged
        'enable or disable
        If chkPlace.Checked = True Then
            rbPlacePoint.Enabled = True
            rbPlaceBlock.Enabled = True
            If rbPlaceBlock.Checked = True Then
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
    'check blockname
    Private Function BlockExists(ByVal BlockName As String) As Boolean
        ' Returns True if the name is already a block definition in the working database or if the
        ' host can resolve it as a file on its search path.
        Dim CurrentDB As Database = HostApplicationServices.WorkingDatabase
        Using tmpTrans As Transaction = CurrentDB.TransactionManager.StartTransaction

            Dim InDatabase As Boolean = CType(tmpTrans.GetObject _
               (CurrentDB.BlockTableId, OpenMode.ForRead), _
               BlockTable).Has(BlockName)

            Dim InPath As Boolean
            Dim ThisDrawing As Document = Core.Application.DocumentManager.MdiActiveDocument

            Try
                ' A failed lookup surfaces as an exception, which the Catch turns into False
                ' rather than letting it escape the click handler.
                HostApplicationServices.Current.FindFile(BlockName, ThisDrawing.Database, FindFileHint.Default)
                InPath = True
            Catch
                InPath = False
            End Try
            ' Only reads were made, so committing changes nothing in the drawing.
            tmpTrans.Commit()
            Return InPath Or InDatabase
        End Using
    End Function
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        'check if the blockname exsists
        If txtBlockFile.Enabled And rbPlaceBlock.Checked And rbPlaceBlock.Enabled And Not BlockExists(txtBlockFile.Text) Then
            MsgBox("Block doesn't exists." + vbLf + "Please check the blockname ")
            Exit Sub
        End If
        ' Drops the nil-coded seed from Load so the result carries a single return code.
        qGL_RetVal.Dispose()
        qGL_RetVal = New ResultBuffer
        'Place command name on stack
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListBegin, Integer), -1))
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListBegin, Integer), -1)) 'flag this retbuf as multiple item type
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.Text, Integer), "frmZFromC_Return_Code"))
        ' T, where the Load seed has nil, tells the caller that OK was pressed.
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.T_atom, Integer)))
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListEnd, Integer), -1))
        'Percent Grade
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListBegin, Integer), -1)) 'flag this retbuf as multiple item type
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.Text, Integer), "txtPercentGrade"))
        ' The control's Value is sent as a LISP real.
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.Double, Integer), txtPercentGrade.Value))
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListEnd, Integer), -1))
        'Delta Elevation
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListBegin, Integer), -1)) 'flag this retbuf as multiple item type
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.Text, Integer), "txtDeltaElevation"))
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.Double, Integer), txtDeltaElevation.Value))
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListEnd, Integer), -1))

        'Add descriptor
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListBegin, Integer), -1)) 'flag this retbuf as multiple item type
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.Text, Integer), "txtAddDescriptor"))
        ' Unlike the Double entries, the check state goes through solleRen_DxfBool, which supplies
        ' the whole TypedValue.
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkAddDescriptor.Checked)))
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListEnd, Integer), -1))
        'Add Offset
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListBegin, Integer), -1)) 'flag this retbuf as multiple item type
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.Text, Integer), "txtAddOffset"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkAddOffset.Checked)))
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListEnd, Integer), -1))
        'Add Elevation
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListBegin, Integer), -1)) 'flag this retbuf as multiple item type
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.Text, Integer), "txtAddElevation"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkAddElevation.Checked)))
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListEnd, Integer), -1))
        'Place
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListBegin, Integer), -1)) 'flag this retbuf as multiple item type
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.Text, Integer), "txtPlace"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkPlace.Checked)))
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListEnd, Integer), -1))
        'Place Point
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListBegin, Integer), -1)) 'flag this retbuf as multiple item type
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.Text, Integer), "txtPlacePoint"))
        ' Both radio states are sent, so the caller must test these flags together with txtPlace.
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(rbPlacePoint.Checked)))
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListEnd, Integer), -1))
        'Place Block
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListBegin, Integer), -1)) 'flag this retbuf as multiple item type
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.Text, Integer), "txtPlaceBlock"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(rbPlaceBlock.Checked)))
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListEnd, Integer), -1))
        'Block file
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListBegin, Integer), -1)) 'flag this retbuf as multiple item type
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.Text, Integer), "txtBlockFile"))
        ' The path is sent even when points are placed or Place is off.
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.Text, Integer), CStr(txtBlockFile.Text)))
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListEnd, Integer), -1))
        'Scale Factor
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListBegin, Integer), -1)) 'flag this retbuf as multiple item type
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.Text, Integer), "txtScaleFactor"))
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.Double, Integer), txtScaleFactor.Value))
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListEnd, Integer), -1))

        ' Closes the outer list; without it the ListBegin from the start of the method would be
        ' unbalanced.
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListEnd, Integer), -1)) 'FLAG END OF RESBUF

        ' Closing leaves the rebuilt buffer in place for the caller to read.
        Me.Close()
    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Cancel leaves the Load seed untouched, so the caller receives a nil return code.
        Me.Close()
    End Sub
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        MsgBox("Under construction")
    End Sub
    Private Sub cmdFileSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFileSelect.Click
        Dim Bfile As String = txtBlockFile.Text
        ' With no path typed, the dialog starts in the current drawing's folder, taken from
        ' DWGPREFIX.
        If Bfile = "" Then Bfile = Core.Application.GetSystemVariable("DWGPREFIX").ToString()
        Dim fileDialog As OpenFileDialog = New OpenFileDialog
        fileDialog.InitialDirectory = Bfile
        fileDialog.Filter = "AutoCAD Drawing files(dwg)|*.dwg"
        fileDialog.FilterIndex = 2
        fileDialog.RestoreDirectory = True
        If fileDialog.ShowDialog() = DialogResult.OK Then
            ' The full chosen path replaces the text, and BlockExists later resolves that path
            ' through FindFile.
            txtBlockFile.Text = fileDialog.FileName
        End If
        If Not fileDialog Is Nothing Then fileDialog.Dispose()
    End Sub

    ''' <summary>
    ''' This seed is what a caller gets if the form is closed without OK.
    ''' </summary>
    Private Sub frmZfromCL_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' set the return code in the set variables
        'This puts information on the stack so that when the form is canceled or closed,
        'the result buffer is in the correct form to pass back to AUTOLISP.
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListBegin, Integer), -1))
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListBegin, Integer), -1))            'flag this retbuf as multiple item type
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.Text, Integer), "frmZFromC_Return_Code"))
        ' Nil marks the dialog as not confirmed; cmdOk_Click replaces it with T.
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.Nil, Integer)))
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListEnd, Integer), -1))
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListEnd, Integer), -1))            'FLAG END OF RESBUF

    End Sub
End Class
