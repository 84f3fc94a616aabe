' Shows a dialog that gathers grade, elevation-change, labelling and placement options and hands
' them back as a nested LISP-style list in a ResultBuffer. On Load the buffer is seeded with a
' return code of nil, so closing the form any way other than OK reports a cancel. OK checks the
' block name when block placement is active, then rebuilds the buffer with a return code of T and
' one name/value pair for each control. The check-box and radio handlers enable the block file,
' browse button and scale only while placement is on and block is the chosen option. The caller
' reads qGL_RetVal after the form has closed.
Imports System
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports System.Windows.Forms
Imports Microsoft.Win32

Public Class frmZfromCL
    'Instantiate an AutoCAD resultbuffer
    Public qGL_RetVal As New ResultBuffer
    ''' <summary>
    ''' Point placement has no use for a block file or scale, so those controls are switched off.
    ''' </summary>
    Private Sub rbPlacePoint_CheckedChanged(sender As Object, e As EventArgs) Handles rbPlacePoint.CheckedChanged
        ' Disable everything related to block selection
        txtBlockFile.Enabled = False
        cmdFileSelect.Enabled = False
        txtScaleFactor.Enabled = False
    End Sub
    Private Sub rbPlaceBlock_CheckedChanged(sender As Object, e As EventArgs) Handles rbPlaceBlock.CheckedChanged
        ' Enable everything related to block selection
        txtBlockFile.Enabled = True
        cmdFileSelect.Enabled = True
        txtScaleFactor.Enabled = True
    End Sub

    ''' <summary>
    ''' The block controls come back only if block is the chosen radio, so ticking placement again
    ''' while point is selected leaves them disabled.
    ''' </summary>
    Private Sub chkPlace_CheckedChanged(sender As Object, e As EventArgs) Handles chkPlace.CheckedChanged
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
    ''' True if the name matches a block definition already in the working drawing, or if the host's
    ''' file search can locate it; either source is enough.
    ''' </summary>
    Private Function BlockExists(BlockName As String) As Boolean
        Dim qGL_acDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim qGL_acCurDb As Database
        qGL_acCurDb = HostApplicationServices.WorkingDatabase
        Using qGL_acTrans As Transaction = qGL_acCurDb.TransactionManager.StartTransaction()
            ' Open the Block table record Properties table for read
            Dim qGL_acBlkTbl As BlockTable
            qGL_acBlkTbl = DirectCast(qGL_acTrans.GetObject(qGL_acCurDb.BlockTableId, OpenMode.ForRead), BlockTable)
            ' Has matches definition names only, so a full path picked with the browse button can
            ' pass only through the file search below.
            Dim qGL_BlockDefRecord = qGL_acBlkTbl.Has(BlockName)
            Dim qGL_FileExists As Boolean
            Try
                Dim qGL_FoundFile As String
                ' FindFile raises an exception when nothing is found, so reaching the next line is
                ' what marks the file as present; the returned path itself is not kept.
                qGL_FoundFile = HostApplicationServices.Current.FindFile(BlockName, qGL_acDoc.Database, FindFileHint.Default)
                qGL_FileExists = True
            Catch
                qGL_FileExists = False
            End Try
            ' The transaction only reads, so committing it changes nothing in the drawing.
            qGL_acTrans.Commit()
            BlockExists = qGL_FileExists Or qGL_BlockDefRecord
        End Using
    End Function
    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ' VB And does not short-circuit, so BlockExists runs on every click, but its result
        ' matters only when block placement is enabled and selected.
        If txtBlockFile.Enabled And rbPlaceBlock.Checked And rbPlaceBlock.Enabled And Not BlockExists(txtBlockFile.Text) Then
            MsgBox("Block doesn't exists." + vbLf + "Please check the blockname ")
        Else
            ' The buffer built in Load is released and replaced, so the caller receives only one
            ' top-level list.
            qGL_RetVal.Dispose()
            qGL_RetVal = New ResultBuffer
            ' With a grade of 2 and an elevation change of 0.5 the result reads
            ' (("frmZFromC_Return_Code" T) ("txtPercentGrade" 2.0) ("txtDeltaElevation" 0.5) ...
            ' ("txtScaleFactor" 1.0)), each setting being a two-element list.
            qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1)) 'Top Level
            qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1)) 'Dialogbox Return Value
            qGL_RetVal.Add(New TypedValue(LispDataType.Text, "frmZFromC_Return_Code"))
            qGL_RetVal.Add(New TypedValue(LispDataType.T_atom)) 'Return Code
            qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1)) 'txtPercentGrade
            qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtPercentGrade"))
            ' CDbl converts the control's value so that it is stored as a LISP real.
            qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(txtPercentGrade.Value)))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1)) 'txtDeltaElevation
            qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtDeltaElevation"))
            qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(txtDeltaElevation.Value)))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1)) 'txtAddDescriptor
            qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtAddDescriptor"))
            ' The result of solleRen_DxfBool is the TypedValue's only argument, so the check state
            ' travels as the type code itself, just as the T and Nil atoms do for the return code.
            qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkAddDescriptor.Checked)))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1)) 'txtAddOffset
            qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtAddOffset"))
            qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkAddOffset.Checked)))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1)) 'txtAddElevation
            qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtAddElevation"))
            qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkAddElevation.Checked)))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1)) 'txtPlace
            qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtPlace"))
            qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkPlace.Checked)))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1)) 'txtPlacePoint
            qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtPlacePoint"))
            qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(rbPlacePoint.Checked)))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1)) 'txtPlaceBlock
            qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtPlaceBlock"))
            qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(rbPlaceBlock.Checked)))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1)) 'txtBlockFile
            qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtBlockFile"))
            ' The block text is passed as typed, even when point placement is chosen.
            qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtBlockFile.Text))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1)) 'txtScaleFactor
            qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtScaleFactor"))
            qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(txtScaleFactor.Value)))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
            ' This closes the top-level list; every ListBegin above needs a matching ListEnd, or
            ' the list the caller receives is malformed.
            qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1)) 'Control Returns
            ' The form closes only after the buffer is complete, so the caller never reads a
            ' half-built list.
            Close()
        End If
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' Cancel leaves the buffer as Load built it, so the caller receives a return code of nil.
        Close()
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        MsgBox("Under construction")
    End Sub

    Private Sub cmdFileSelect_Click(sender As Object, e As EventArgs) Handles cmdFileSelect.Click
        ' Any existing entry is used as the starting folder; if the box is empty, the folder of
        ' the current drawing from DWGPREFIX is used instead.
        Dim dir As String = txtBlockFile.Text
        If dir = "" Then
            dir = acadApp.GetSystemVariable("DWGPREFIX").ToString()
        End If
        Using OpenFileDialog1 As New System.Windows.Forms.OpenFileDialog
            OpenFileDialog1.InitialDirectory = dir
            OpenFileDialog1.Filter = "AutoCAD Drawing files(dwg)|*.dwg"
            OpenFileDialog1.FilterIndex = 2
            OpenFileDialog1.RestoreDirectory = True
            ' The text box is overwritten only on OK; cancelling the file dialog keeps the
            ' previous entry.
            If (OpenFileDialog1.ShowDialog() = DialogResult.OK) Then
                txtBlockFile.Text = OpenFileDialog1.FileName
            End If
        End Using
    End Sub

    Private Sub frmZfromCL_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' This seeds the default answer: a top-level list holding only the return-code pair with
        ' nil, which stays in place unless OK rebuilds it.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1)) 'Top Level
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1)) 'Dialogbox Return Value
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "frmZFromC_Return_Code"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Nil)) 'Return Code
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1)) 'Control Values and Menu Tier Values returned OUTSIDE of lists
    End Sub
End Class
