' A settings dialog that exchanges values with a LISP-style caller. The caller fills qGL_Data
' before the form loads. Load then finds each control's saved value by key name and applies it. OK
' packs the tolerance and three checkbox states into qGL_RetVal as a nested list under those same
' key names, so the result can be passed back in next time. Cancel, or any other close, leaves
' qGL_RetVal holding only nil.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports CivilEssentials.Common
Imports LispDataType = Autodesk.AutoCAD.Runtime.LispDataType
Public Class frm2D3D
    ''' <summary>
    ''' Must be set before the form is shown, because Load reads it.
    ''' </summary>
    Public qGL_Data() As TypedValue
    ''' <summary>
    ''' The caller reads this after the form closes. It starts as nil and is rebuilt only by OK.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        ' The help file is located through the host's file search against the current drawing. Any
        ' exception from the lookup or from opening help is caught and discarded, so the button
        ' then simply does nothing.
        Dim qGL_Db = ceDatabase.GetCurDwg
        Try
            Dim FoundFilePath As String = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.
            FindFile("Civil3dEssentials.chm", qGL_Db, Autodesk.AutoCAD.DatabaseServices.FindFileHint.Default)
            Help.ShowHelp(Me.cmdHelp, FoundFilePath, "3d_from_2D_poly_.htm")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frm2D3D_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Seeding nil here is what makes Cancel return nil.
        qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        Dim qGL_Ary As New ArrayList
        qGL_Ary.Clear()
        ' Only the first element of the returned list is used. An empty list or a Nothing element
        ' leaves the control at its designer default.
        qGL_Ary = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtTolerance")
        If qGL_Ary.Count > 0 Then
            If qGL_Ary(0) IsNot Nothing Then
                txtTolerance.Value = qGL_Ary(0)
            End If
        End If
        qGL_Ary.Clear()
        qGL_Ary = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkErasePt")
        If qGL_Ary.Count > 0 Then
            If qGL_Ary(0) IsNot Nothing Then
                ' The stored value is converted implicitly to Boolean.
                chkErasePt.Checked = qGL_Ary(0)
            End If
        End If
        qGL_Ary.Clear()
        qGL_Ary = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkMovePlPt")
        If qGL_Ary.Count > 0 Then
            If qGL_Ary(0) IsNot Nothing Then
                chkMovePlPt.Checked = qGL_Ary(0)
            End If
        End If
        qGL_Ary.Clear()
        qGL_Ary = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkDelOrg")
        If qGL_Ary.Count > 0 Then
            If qGL_Ary(0) IsNot Nothing Then
                chkDelOrg.Checked = qGL_Ary(0)
            End If
        End If

    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        qGL_RetVal.Dispose()
        qGL_RetVal = New ResultBuffer
        ' The list this builds looks like (("txtTolerance" 0.5) ("chkErasePt" T) ...). The outer
        ' list opened here is closed at the end.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtTolerance"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(txtTolerance.Value)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkErasePt"))
        ' solleRen_DxfBool turns the checkbox state into the type code of this element.
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkErasePt.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkMovePlPt"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkMovePlPt.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkDelOrg"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkDelOrg.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        ' Closing after the list is complete guarantees the caller never sees a partial result.
        Me.Close()
    End Sub
End Class
