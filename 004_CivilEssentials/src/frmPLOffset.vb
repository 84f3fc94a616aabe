' Shows a dialog of polyline offset settings and passes them to and from a LISP caller as
' association data. The caller sets qGL_Data before the form loads. The Load handler then copies
' each keyed value it finds into the matching control. OK rebuilds qGL_RetVal as one nested list
' of (key value) pairs and closes the form. Cancel closes the form and leaves qGL_RetVal holding
' only the nil that Load put there. The caller should read qGL_RetVal after the form has closed.
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.EditorInput
Imports System.Collections
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime


Public Class frmPLOffset
    ''' <summary>
    ''' Return buffer for the caller: nil after Load, or the settings list after OK.
    ''' </summary>
    Public qGL_RetVal As ResultBuffer = New ResultBuffer
    ''' <summary>
    ''' Input association data, which must be assigned before the form is shown because Load reads
    ''' it.
    ''' </summary>
    Public qGL_Data() As TypedValue

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        ' The current drawing's database is passed to FindFile so the help file is searched for on
        ' the host application's search paths.
        Dim CurrentDB = ceDatabase.GetCurDwg()
        Try
            Dim strHHFSPath As String
            strHHFSPath = HostApplicationServices.Current.FindFile _
                ("Civil3dEssentials.chm", CurrentDB, FindFileHint.Default)

            Help.ShowHelp(cmdHelp, strHHFSPath, "PLine_Offset.htm")

        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the index of the first checked location option, so the value fits the optlLoc key in
    ''' the result list, and falls back to 0 when no option is checked.
    ''' </summary>
    Private Function qF_GetOptlLoc() As Integer
        If optlLoc0.Checked = True Then qF_GetOptlLoc = 0 : Exit Function
        If optlLoc1.Checked = True Then qF_GetOptlLoc = 1 : Exit Function
        If optlLoc2.Checked = True Then qF_GetOptlLoc = 2 : Exit Function
        If optlLoc3.Checked = True Then qF_GetOptlLoc = 3 : Exit Function
        qF_GetOptlLoc = 0
    End Function

    Private Sub optlLoc0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optlLoc0.CheckedChanged
        If optlLoc0.Checked = True Then
            txtDist.Enabled = True
        End If
    End Sub

    Private Sub optlLoc1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optlLoc1.CheckedChanged
        If optlLoc1.Checked = True Then
            txtDist.Enabled = True
        End If
    End Sub

    Private Sub optlLoc2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optlLoc2.CheckedChanged
        If optlLoc2.Checked = True Then
            txtDist.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Option 3 is the only option that disables the distance field, and leaving it re-enables the
    ''' field; options 0 to 2 only re-enable it.
    ''' </summary>
    Private Sub optlLoc3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optlLoc3.CheckedChanged
        If optlLoc3.Checked = True Then
            txtDist.Enabled = False
        Else
            txtDist.Enabled = True
        End If
    End Sub

    Private Sub frmPLOffset_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim qAL_Temp As ArrayList

        ' Seeds the return buffer with nil, so a dialog closed without OK hands nil back to the
        ' caller.
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.Nil, Integer)))
        qAL_Temp = New ArrayList
        qAL_Temp.Clear()

        ' Each setting is looked up by key in qGL_Data; a missing key or a Nothing first value
        ' leaves the control at its designer default.
        qAL_Temp = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtMAXDIST")
        ' The value is converted to Decimal because the control's Value takes that type; a value
        ' that can't be converted throws here.
        If qAL_Temp.Count > 0 Then If qAL_Temp(0) IsNot Nothing Then txtMAXDIST.Value = CDec(qAL_Temp(0))

        qAL_Temp.Clear()
        qAL_Temp = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtDist")
        If qAL_Temp.Count > 0 Then If qAL_Temp(0) IsNot Nothing Then txtDist.Value = CDec(qAL_Temp(0))

        qAL_Temp.Clear()
        qAL_Temp = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtDelta")
        If qAL_Temp.Count > 0 Then If qAL_Temp(0) IsNot Nothing Then txtDelta.Value = CDec(qAL_Temp(0))

        qAL_Temp.Clear()
        qAL_Temp = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "optlLoc")
        If qAL_Temp.Count > 0 Then
            If qAL_Temp(0) IsNot Nothing Then
                ' An index outside 0 to 3 matches no case, so the designer's checked option stays
                ' selected.
                Select Case CInt(qAL_Temp(0))
                    Case 0
                        optlLoc0.Checked = True
                    Case 1
                        optlLoc1.Checked = True
                    Case 2
                        optlLoc2.Checked = True
                    Case 3
                        optlLoc3.Checked = True
                End Select
            End If
        End If
        qAL_Temp.Clear()
        qAL_Temp = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkIgnoreVertices")
        If qAL_Temp.Count > 0 Then If qAL_Temp(0) IsNot Nothing Then chkIgnoreVertices.Checked = CBool(qAL_Temp(0))

        qAL_Temp.Clear()
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' Releases the buffer holding Load's nil before building the real result.
        qGL_RetVal.Dispose()
        qGL_RetVal = New ResultBuffer
        ' Two list openers: the first starts the outer list, and the second starts the first pair.
        ' The result reads (("txtMAXDIST" v) ("txtDist" v) ("txtDelta" v) ("optlLoc" n)
        ' ("chkIgnoreVertices" b)).
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListBegin, Integer), -1))
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListBegin, Integer), -1))

        qGL_RetVal.Add(New TypedValue(CType(LispDataType.Text, Integer), "txtMAXDIST"))
        ' Decimal control values are sent to LISP as doubles.
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.Double, Integer), CDbl(txtMAXDIST.Value)))
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListEnd, Integer), -1))
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListBegin, Integer), -1))
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.Text, Integer), "txtDist"))
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.Double, Integer), CDbl(txtDist.Value)))
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListEnd, Integer), -1))
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListBegin, Integer), -1))
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.Text, Integer), "txtDelta"))
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.Double, Integer), CDbl(txtDelta.Value)))
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListEnd, Integer), -1))
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListBegin, Integer), -1))
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.Text, Integer), "optlLoc"))
        ' The option index is sent as a 16-bit integer; for example, with optlLoc2 checked this is
        ' 2.
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.Int16, Integer), qF_GetOptlLoc))
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListEnd, Integer), -1))
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListBegin, Integer), -1))
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.Text, Integer), "chkIgnoreVertices"))
        ' The checkbox value's type code comes from solleRen_DxfBool, not from a fixed
        ' LispDataType.
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkIgnoreVertices.Checked)))
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListEnd, Integer), -1))
        ' Closes the outer list; without it, the pair lists would be left unterminated.
        qGL_RetVal.Add(New TypedValue(CType(LispDataType.ListEnd, Integer), -1))

        Me.Close()

    End Sub
End Class
