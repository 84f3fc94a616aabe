' Shows a dialog that edits the options of a 3D-polyline offset command and hands them back as a
' nested list in a ResultBuffer. The caller must fill qGL_Data before the form loads. Load looks
' up each key there with solleRen_CleanAssoc and copies the value into its control. OK rebuilds
' qGL_RetVal as a list of name/value pairs. Any other way of closing leaves qGL_RetVal holding the
' single Nil that Load put in it.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Public Class frmO3P

    ''' <summary>
    ''' Incoming name/value data from the caller. It is read only during Load, so it must be
    ''' assigned before the form is shown.
    ''' </summary>
    Public qGL_Data() As TypedValue
    ''' <summary>
    ''' Result that the caller reads after the dialog closes. Load seeds it with Nil, and
    ''' cmdOK_Click replaces it with the option list.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' Looks up the compiled help file on the host's support search paths and opens its topic page.
    ''' Any exception raised while locating or showing the file is swallowed, so a missing file
    ''' simply shows no help.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim dwg As Database = ceDatabase.GetCurDwg
        Try
            Dim sPath As String
            sPath = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", dwg, FindFileHint.Default)
            Help.ShowHelp(cmdHelp, sPath, "Offset_3d_Polyline_to_Profile.htm")
        Catch ex As System.Exception

        End Try

    End Sub

    ''' <summary>
    ''' The distance and G options depend on the grade option, so they are usable only while
    ''' chkGrade is checked.
    ''' </summary>
    Private Sub chkGrade_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGrade.CheckedChanged
        chkDist.Enabled = chkGrade.Checked
        chkG.Enabled = chkGrade.Checked
    End Sub

    ''' <summary>
    ''' chkExt is usable only while chkPI is checked.
    ''' </summary>
    Private Sub chkPI_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPI.CheckedChanged
        chkExt.Enabled = chkPI.Checked
    End Sub

    Private Sub frmO3P_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Nil is added first so that Cancel, or closing the window, returns nil to the caller
        ' instead of an empty buffer.
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Nil)))
        Dim qGL_TempArray As New ArrayList
        qGL_TempArray.Clear()
        ' Only the first element of the lookup result is used. An empty list or a Nothing first
        ' element leaves the control at its designer default, and the same pattern repeats for
        ' every key below.
        qGL_TempArray = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkGrade")
        If qGL_TempArray.Count > 0 Then
            If qGL_TempArray(0) IsNot Nothing Then
                chkGrade.Checked = CBool(qGL_TempArray(0))
            End If
        End If
        qGL_TempArray.Clear()
        qGL_TempArray = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkDist")
        If qGL_TempArray.Count > 0 Then
            If qGL_TempArray(0) IsNot Nothing Then
                chkDist.Checked = CBool(qGL_TempArray(0))
            End If
        End If
        qGL_TempArray.Clear()
        qGL_TempArray = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkG")
        If qGL_TempArray.Count > 0 Then
            If qGL_TempArray(0) IsNot Nothing Then
                chkG.Checked = CBool(qGL_TempArray(0))
            End If
        End If
        qGL_TempArray.Clear()
        qGL_TempArray = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkPI")
        If qGL_TempArray.Count > 0 Then
            If qGL_TempArray(0) IsNot Nothing Then
                chkPI.Checked = CBool(qGL_TempArray(0))
            End If
        End If
        qGL_TempArray.Clear()
        qGL_TempArray = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkLayer")
        If qGL_TempArray.Count > 0 Then
            If qGL_TempArray(0) IsNot Nothing Then
                chkLayer.Checked = CBool(qGL_TempArray(0))
            End If
        End If
        qGL_TempArray.Clear()
        qGL_TempArray = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkExt")
        If qGL_TempArray.Count > 0 Then
            If qGL_TempArray(0) IsNot Nothing Then
                chkExt.Checked = CBool(qGL_TempArray(0))
            End If
        End If
        qGL_TempArray.Clear()
        qGL_TempArray = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtLayer")
        If qGL_TempArray.Count > 0 Then
            If qGL_TempArray(0) IsNot Nothing Then
                txtLayer.Text = qGL_TempArray(0).ToString
            End If
        End If
        qGL_TempArray.Clear()
        qGL_TempArray = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtBlkLayer")
        If qGL_TempArray.Count > 0 Then
            If qGL_TempArray(0) IsNot Nothing Then
                txtBlkLayer.Text = qGL_TempArray(0).ToString
            End If
        End If
        qGL_TempArray.Clear()
        qGL_TempArray = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtOffset")
        If qGL_TempArray.Count > 0 Then
            If qGL_TempArray(0) IsNot Nothing Then
                ' The control's Value is a Decimal, so the stored number is converted with CDec; a
                ' value the control cannot accept raises an error here.
                txtOffset.Value = CDec(qGL_TempArray(0))
            End If
        End If
        qGL_TempArray.Clear()
        ' The radio choice arrives as one integer under "use-station". For example, 0 checks
        ' optlUseGradePline and 1 checks optlUseGradeCL, while any other number leaves both
        ' buttons as designed.
        qGL_TempArray = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "use-station")
        If qGL_TempArray.Count > 0 Then
            If qGL_TempArray(0) IsNot Nothing Then
                If CInt(qGL_TempArray(0)) = 0 Then
                    optlUseGradePline.Checked = True
                ElseIf CInt(qGL_TempArray(0)) = 1 Then
                    optlUseGradeCL.Checked = True
                End If
            End If
        End If
        ' CheckedChanged fires only when a value actually changes. A loaded value equal to the
        ' default would not trigger the handlers above, so the enabled states are synced
        ' explicitly here.
        chkDist.Enabled = chkGrade.Checked
        chkG.Enabled = chkGrade.Checked
        chkExt.Enabled = chkPI.Checked
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Releases the buffer that held the Nil placeholder before building the real result.
        qGL_RetVal.Dispose()
        qGL_RetVal = New ResultBuffer

        ' The first ListBegin opens the outer list and the second opens the first pair. The
        ' finished buffer reads ("chkGrade" flag) ("chkDist" flag) ... ("optlUseGradeCL" flag),
        ' all wrapped in one outer list.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkGrade"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkGrade.Checked)))

        ' Each pair is closed and the next one opened in the same step. This keeps 12 ListBegin
        ' entries balanced against 12 ListEnd entries across the 11 pairs.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkDist"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkDist.Checked)))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkG"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkG.Checked)))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkPI"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkPI.Checked)))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkLayer"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkLayer.Checked)))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkExt"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkExt.Checked)))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtLayer"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtLayer.Text))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtBlkLayer"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtBlkLayer.Text))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtOffset"))
        ' The Decimal from the control goes back to Double because the entry is tagged
        ' LispDataType.Double.
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(txtOffset.Value)))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

        ' Each radio button is written as its own flag pair, rather than as the single integer
        ' that Load reads.
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "optlUseGradePline"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(optlUseGradePline.Checked)))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "optlUseGradeCL"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(optlUseGradeCL.Checked)))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        ' The last pair's ListEnd is followed by the one that closes the outer list. Removing
        ' either one leaves the list unbalanced for whoever parses it.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        ' Closes the form with qGL_RetVal filled, so the caller reads the edited options after the
        ' dialog returns.
        Me.Close()
    End Sub
End Class
