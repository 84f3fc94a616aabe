' Shows a settings dialog that is filled from a keyed array and returns the settings as a nested
' Lisp list. The caller assigns qGL_Data before the form loads. The Load handler looks up each
' control's saved value by key and seeds qGL_RetVal with nil. Cancel keeps that nil as the result.
' OK discards it and builds a list with one (key value) sublist per control, which the caller
' reads from qGL_RetVal after the form closes.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Public Class frmO3P
    ''' <summary>
    ''' Must be set before the form is shown, because Load reads every control's starting value from
    ''' it.
    ''' </summary>
    Public qGL_Data As TypedValue()
    ''' <summary>
    ''' Holds a single Lisp nil unless OK was pressed, so the caller can tell a cancelled dialog
    ''' from an accepted one.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' Closes without touching qGL_RetVal, so the caller receives the nil added during Load.
        Me.Close()
    End Sub
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Dim qGL_Db As Database = ceDatabase.GetCurDwg()
        ' Any failure while finding or opening the help file is swallowed, so a missing file just
        ' does nothing.
        Try
            ' The file is searched for through the host's search paths, with the current drawing's
            ' database as context.
            Dim helpFilePath As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", qGL_Db, FindFileHint.Default)
            Help.ShowHelp(cmdHelp, helpFilePath, "Offset_3d_Polyline_to_Profile.htm")
        Catch ex As Exception
        End Try
    End Sub
    Private Sub chkGrade_CheckedChanged(sender As Object, e As EventArgs) Handles chkGrade.CheckedChanged
        ' The distance and G options only take effect while chkGrade is checked, so they are
        ' greyed out otherwise.
        chkDist.Enabled = chkGrade.Checked
        chkG.Enabled = chkGrade.Checked
    End Sub
    Private Sub chkPI_CheckedChanged(sender As Object, e As EventArgs) Handles chkPI.CheckedChanged
        chkExt.Enabled = chkPI.Checked
    End Sub
    Private Sub frmO3P_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The seeded nil is the result for every way of closing except OK.
        qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        Dim qGL_ArrRes As New ArrayList()

        qGL_ArrRes.Clear()
        ' Each block below has the same shape. Look up a key, and assign the converted value only
        ' when the first returned item is not Nothing. An absent key keeps the designer default.
        qGL_ArrRes = solleRen_CleanAssoc(qGL_Data, "chkGrade")
        If qGL_ArrRes.Count > 0 Then
            If Not qGL_ArrRes(0) Is Nothing Then
                chkGrade.Checked = CType(qGL_ArrRes(0), Boolean)
            End If
        End If
        qGL_ArrRes.Clear()
        qGL_ArrRes = solleRen_CleanAssoc(qGL_Data, "chkDist")
        If qGL_ArrRes.Count > 0 Then
            If Not qGL_ArrRes(0) Is Nothing Then
                chkDist.Checked = CType(qGL_ArrRes(0), Boolean)
            End If
        End If
        qGL_ArrRes.Clear()
        qGL_ArrRes = solleRen_CleanAssoc(qGL_Data, "chkG")
        If qGL_ArrRes.Count > 0 Then
            If Not qGL_ArrRes(0) Is Nothing Then
                chkG.Checked = CType(qGL_ArrRes(0), Boolean)
            End If
        End If
        qGL_ArrRes.Clear()
        qGL_ArrRes = solleRen_CleanAssoc(qGL_Data, "chkPI")
        If qGL_ArrRes.Count > 0 Then
            If Not qGL_ArrRes(0) Is Nothing Then
                chkPI.Checked = CType(qGL_ArrRes(0), Boolean)
            End If
        End If
        qGL_ArrRes.Clear()
        qGL_ArrRes = solleRen_CleanAssoc(qGL_Data, "chkLayer")
        If qGL_ArrRes.Count > 0 Then
            If Not qGL_ArrRes(0) Is Nothing Then
                chkLayer.Checked = CType(qGL_ArrRes(0), Boolean)
            End If
        End If
        qGL_ArrRes.Clear()
        qGL_ArrRes = solleRen_CleanAssoc(qGL_Data, "chkExt")
        If qGL_ArrRes.Count > 0 Then
            If Not qGL_ArrRes(0) Is Nothing Then
                chkExt.Checked = CType(qGL_ArrRes(0), Boolean)
            End If
        End If
        qGL_ArrRes.Clear()
        qGL_ArrRes = solleRen_CleanAssoc(qGL_Data, "txtLayer")
        If qGL_ArrRes.Count > 0 Then
            If Not qGL_ArrRes(0) Is Nothing Then
                txtLayer.Text = qGL_ArrRes(0).ToString
            End If
        End If
        qGL_ArrRes.Clear()
        qGL_ArrRes = solleRen_CleanAssoc(qGL_Data, "txtBlkLayer")
        If qGL_ArrRes.Count > 0 Then
            If Not qGL_ArrRes(0) Is Nothing Then
                txtBlkLayer.Text = qGL_ArrRes(0).ToString
            End If
        End If
        qGL_ArrRes.Clear()
        qGL_ArrRes = solleRen_CleanAssoc(qGL_Data, "txtOffset")
        If qGL_ArrRes.Count > 0 Then
            If Not qGL_ArrRes(0) Is Nothing Then
                ' The stored value is converted to Decimal because that is the type of this
                ' control's Value.
                txtOffset.Value = CType(qGL_ArrRes(0), Decimal)
            End If
        End If
        qGL_ArrRes.Clear()
        qGL_ArrRes = solleRen_CleanAssoc(qGL_Data, "use-station")
        If qGL_ArrRes.Count > 0 Then
            If Not qGL_ArrRes(0) Is Nothing Then
                ' For example, a stored 0 selects optlUseGradePline and a stored 1 selects
                ' optlUseGradeCL. Any other integer leaves both option buttons as designed.
                If CType(qGL_ArrRes(0), Integer) = 0 Then
                    optlUseGradePline.Checked = True
                ElseIf CType(qGL_ArrRes(0), Integer) = 1 Then
                    optlUseGradeCL.Checked = True
                End If
            End If
        End If

        ' CheckedChanged fires only when a value actually changes, so a loaded value equal to the
        ' default would leave enablement stale. This re-applies it directly.
        chkDist.Enabled = chkGrade.Checked
        chkG.Enabled = chkGrade.Checked
        chkExt.Enabled = chkPI.Checked
    End Sub
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' The seeded nil buffer is released and replaced, so the returned list does not start with
        ' that nil.
        qGL_RetVal.Dispose()
        qGL_RetVal = New ResultBuffer
        ' Opens the outer list, and each following ListBegin opens one pair, giving a shape such
        ' as (("chkGrade" b) ... ("txtOffset" 2.5)).
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkGrade"))
        ' The Boolean state is handed to solleRen_DxfBool, and its result alone builds the value
        ' entry.
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkGrade.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkDist"))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkDist.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkG"))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkG.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkPI"))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkPI.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkLayer"))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkLayer.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkExt"))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkExt.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtLayer"))
        ' Layer names are passed through unchanged, including an empty string.
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtLayer.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtBlkLayer"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtBlkLayer.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtOffset"))
        ' Lisp has no Decimal type, so the offset goes out as a Double, for example 1.50 becoming
        ' 1.5.
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(txtOffset.Value)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        ' The choice is written as two separate keys, one per option button, while Load reads it
        ' back from the single integer key "use-station".
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "optlUseGradePline"))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(optlUseGradePline.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "optlUseGradeCL"))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(optlUseGradeCL.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        ' Closes the outer list, and the caller reads the finished buffer after Close returns.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        Me.Close()
    End Sub
End Class
