' Settings dialog for an offset-3D-polyline-to-profile command that exchanges its option values
' with a caller through LISP-style TypedValue data. The caller fills qGL_Data before the form
' loads, and Load copies any matching keys into the controls. Pressing OK rebuilds qGL_RetVal as a
' list of (key value) sublists and closes the form. Cancel leaves the single nil added during
' Load. Dependent checkboxes are enabled only while their parent checkbox is ticked, both at load
' and when the parent changes.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime


Public Class frmO3P

    ''' <summary>
    ''' Input settings, searched by key during Load; it must be assigned before the form is shown,
    ''' because Load reads it immediately.
    ''' </summary>
    Public qGL_Data() As TypedValue
    ''' <summary>
    ''' Output read by the caller after the dialog closes; it holds only a nil until OK replaces it
    ''' with the full settings list.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Closing here skips cmdOK_Click, so the caller receives the nil-only buffer set up in
        ' Load.
        Me.Close()
    End Sub
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim acCurDb As Database = ceDatabase.GetCurDwg()
        Try
            ' The help file is located through the host's search paths for the current drawing; if
            ' lookup or ShowHelp throws, the empty Catch turns the click into a no-op.
            Dim helpPath$ = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", acCurDb, FindFileHint.Default)
            Help.ShowHelp(Me.cmdHelp, helpPath, "Offset_3d_Polyline_to_Profile.htm")
        Catch ex As System.Exception
        End Try
    End Sub
    Private Sub chkGrade_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGrade.CheckedChanged
        ' Disabling keeps each child's Checked value, and OK still writes those values even while
        ' the controls are greyed out.
        chkDist.Enabled = chkGrade.Checked
        chkG.Enabled = chkGrade.Checked
    End Sub
    Private Sub chkPI_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPI.CheckedChanged
        chkExt.Enabled = chkPI.Checked
    End Sub
    Private Sub frmO3P_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The default result is nil, so closing by Cancel or the window button reports that no
        ' settings were accepted.
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Nil)))
        Dim ArrayList As New ArrayList
        ArrayList.Clear()
        ' Every key follows this pattern: an empty result or a Nothing first element leaves the
        ' designer default, otherwise the first element is converted to the control's type.
        ArrayList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkGrade")
        If ArrayList.Count > 0 Then
            If ArrayList(0) IsNot Nothing Then
                chkGrade.Checked = CBool(ArrayList(0))
            End If
        End If

        ArrayList.Clear()
        ArrayList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkDist")
        If ArrayList.Count > 0 Then
            If ArrayList(0) IsNot Nothing Then
                chkDist.Checked = CBool(ArrayList(0))
            End If
        End If

        ArrayList.Clear()
        ArrayList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkG")
        If ArrayList.Count > 0 Then
            If ArrayList(0) IsNot Nothing Then
                chkG.Checked = CBool(ArrayList(0))
            End If
        End If

        ArrayList.Clear()
        ArrayList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkPI")
        If ArrayList.Count > 0 Then
            If ArrayList(0) IsNot Nothing Then
                chkPI.Checked = CBool(ArrayList(0))
            End If
        End If

        ArrayList.Clear()
        ArrayList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkLayer")
        If ArrayList.Count > 0 Then
            If ArrayList(0) IsNot Nothing Then
                chkLayer.Checked = CBool(ArrayList(0))
            End If
        End If


        ArrayList.Clear()
        ArrayList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkExt")
        If ArrayList.Count > 0 Then
            If ArrayList(0) IsNot Nothing Then
                chkExt.Checked = CBool(ArrayList(0))
            End If
        End If

        ArrayList.Clear()
        ArrayList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtLayer")
        If ArrayList.Count > 0 Then
            If ArrayList(0) IsNot Nothing Then
                txtLayer.Text = ArrayList(0).ToString
            End If
        End If

        ArrayList.Clear()
        ArrayList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtBlkLayer")
        If ArrayList.Count > 0 Then
            If ArrayList(0) IsNot Nothing Then
                txtBlkLayer.Text = ArrayList(0).ToString
            End If
        End If
        ArrayList.Clear()
        ArrayList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtOffset")
        If ArrayList.Count > 0 Then
            If ArrayList(0) IsNot Nothing Then
                ' The stored number is converted to Decimal to match the Value property it is
                ' assigned to.
                txtOffset.Value = CDec(ArrayList(0))
            End If
        End If


        ArrayList.Clear()
        ' The grade source is read from one numeric key: 0 selects the polyline option, 1 selects
        ' the centreline option, and any other value leaves the designer's choice. OK writes the
        ' two option states under their own keys rather than this one.
        ArrayList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "use-station")
        If ArrayList.Count > 0 Then
            If ArrayList(0) IsNot Nothing Then
                If CInt(ArrayList(0)) = 0 Then
                    optlUseGradePline.Checked = True
                ElseIf CInt(ArrayList(0)) = 1 Then
                    optlUseGradeCL.Checked = True
                End If

            End If
        End If

        ' These lines are needed because Checked only raises CheckedChanged when it actually
        ' changes. If a loaded value equals the designer default, the handlers never run, so the
        ' enable states are set explicitly here.
        Me.chkDist.Enabled = Me.chkGrade.Checked
        Me.chkG.Enabled = Me.chkGrade.Checked
        Me.chkExt.Enabled = Me.chkPI.Checked
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' The nil-only buffer from Load is disposed before a new one is built, so the result never
        ' starts with that nil.
        qGL_RetVal.Dispose()
        qGL_RetVal = New ResultBuffer

        ' The first ListBegin opens the outer list and the second opens the first pair. The
        ' finished shape is (("chkGrade" v) ("chkDist" v) … ("optlUseGradeCL" v)), with eleven
        ' sublists in all.
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "chkGrade"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(Me.chkGrade.Checked)))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))

        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "chkDist"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(Me.chkDist.Checked)))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))

        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "chkG"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(Me.chkG.Checked)))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))

        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "chkPI"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(Me.chkPI.Checked)))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))

        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "chkLayer"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(Me.chkLayer.Checked)))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))

        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "chkExt"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(Me.chkExt.Checked)))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))


        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "txtLayer"))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), Me.txtLayer.Text))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))

        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "txtBlkLayer"))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), Me.txtBlkLayer.Text))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))

        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "txtOffset"))
        ' The Decimal control value is stored as a LISP real so the caller gets a floating-point
        ' number.
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Double), CDbl(Me.txtOffset.Value)))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))


        ' The two option buttons are saved as separate boolean entries, so exactly one of them is
        ' written as checked when they share a group.
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "optlUseGradePline"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(Me.optlUseGradePline.Checked)))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))

        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "optlUseGradeCL"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(Me.optlUseGradeCL.Checked)))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))

        ' This closes the outer list opened at the first ListBegin; adding or removing a pair must
        ' keep every ListBegin balanced by a ListEnd.
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
        ' Closing ends the dialog with the rebuilt qGL_RetVal still on the form, ready for the
        ' caller to read.
        Me.Close()


    End Sub
End Class
