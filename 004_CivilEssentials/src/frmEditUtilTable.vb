' Dialog for editing a description, a width and a radii value, which swaps data with its caller
' through two public fields. The caller fills qGL_Data before the form loads, and the load handler
' copies keyed values from it into the controls. Each closing button then rebuilds qGL_RetVal as a
' nested keyed list. After the form closes, the caller reads qGL_RetVal to learn which button
' ended the dialog and what was entered.
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmEditUtilTable

    ''' <summary>
    ''' Reply read by the caller after the form closes. Load seeds it with a single 5019 entry, and
    ''' that is what remains if the form is closed by Cancel or the window's close box, since
    ''' neither of them rewrites it.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer
    ''' <summary>
    ''' Keyed input from the caller. It must be assigned before the form loads, because the load
    ''' handler reads it to fill the controls.
    ''' </summary>
    Public qGL_Data() As TypedValue

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Dim initCurDb = ceDatabase.GetCurDwg()
        ' Any failure while locating or opening the help file is swallowed, so a missing file just
        ' leaves the button without effect.
        Try
            Dim qGL_HelpFilePath As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", initCurDb, FindFileHint.Default)
            Help.ShowHelp(cmdHelp, qGL_HelpFilePath, "Pipes2Profile.htm")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmEditUtilTable_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        qGL_RetVal.Dispose()
        qGL_RetVal.Add(New TypedValue(5019))
        Dim qGL_CleanFilter As New ArrayList
        qGL_CleanFilter.Clear()
        ' Only the first item returned for a key is used. For lblMultiVisible, an empty result
        ' leaves the label's design-time visibility, while a Nothing first item hides it.
        qGL_CleanFilter = solleRen_FilterAndData.solleRen_CleanAssoc(Me.qGL_Data, "lblMultiVisible")
        If qGL_CleanFilter.Count > 0 Then
            If Not (qGL_CleanFilter.Item(0) Is Nothing) Then
                lblMulti.Visible = CBool(qGL_CleanFilter.Item(0))
            Else
                lblMulti.Visible = False
            End If
        End If
        qGL_CleanFilter.Clear()
        ' For the text and numeric fields, an empty result or a Nothing item keeps the control's
        ' design-time value. Width and radii go through CDec, so their stored values must convert
        ' to Decimal.
        qGL_CleanFilter = solleRen_FilterAndData.solleRen_CleanAssoc(Me.qGL_Data, "txtDescription")
        If qGL_CleanFilter.Count > 0 Then
            If Not (qGL_CleanFilter.Item(0) Is Nothing) Then
                txtDescription.Text = CStr(qGL_CleanFilter.Item(0))
            End If
        End If
        qGL_CleanFilter.Clear()
        qGL_CleanFilter = solleRen_FilterAndData.solleRen_CleanAssoc(Me.qGL_Data, "txtWidth")
        If qGL_CleanFilter.Count > 0 Then
            If Not (qGL_CleanFilter.Item(0) Is Nothing) Then
                txtWidth.Value = CDec(qGL_CleanFilter.Item(0))
            End If
        End If
        qGL_CleanFilter.Clear()
        qGL_CleanFilter = solleRen_FilterAndData.solleRen_CleanAssoc(Me.qGL_Data, "txtRadii")
        If qGL_CleanFilter.Count > 0 Then
            If Not (qGL_CleanFilter.Item(0) Is Nothing) Then
                txtRadii.Value = CDec(qGL_CleanFilter.Item(0))
            End If
        End If
        qGL_CleanFilter.Clear()

    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        qGL_RetVal.Dispose()
        ' The reply is one outer group, opened here and closed by the final 5017 entry. It holds
        ' four pairs, each wrapped in 5016 and 5017: the return tag with "OK", then the
        ' description, width and radii, each keyed by its control name.
        qGL_RetVal.Add(New TypedValue(5016, -1))
        qGL_RetVal.Add(New TypedValue(5016, -1))
        qGL_RetVal.Add(New TypedValue(5005, "frmEditUtilTable_var_Return"))
        qGL_RetVal.Add(New TypedValue(5005, "OK"))
        qGL_RetVal.Add(New TypedValue(5017, -1))
        qGL_RetVal.Add(New TypedValue(5016, -1))
        qGL_RetVal.Add(New TypedValue(5005, "txtDescription"))
        qGL_RetVal.Add(New TypedValue(5005, Me.txtDescription.Text))
        qGL_RetVal.Add(New TypedValue(5017, -1))
        qGL_RetVal.Add(New TypedValue(5016, -1))
        qGL_RetVal.Add(New TypedValue(5005, "txtWidth"))
        ' Numeric control values are converted with CDbl and tagged 5001, so the caller receives
        ' doubles rather than the controls' Decimal values.
        qGL_RetVal.Add(New TypedValue(5001, CDbl(txtWidth.Value)))
        qGL_RetVal.Add(New TypedValue(5017, -1))
        qGL_RetVal.Add(New TypedValue(5016, -1))
        qGL_RetVal.Add(New TypedValue(5005, "txtRadii"))
        qGL_RetVal.Add(New TypedValue(5001, CDbl(txtRadii.Value)))
        qGL_RetVal.Add(New TypedValue(5017, -1))
        qGL_RetVal.Add(New TypedValue(5017, -1))
        Me.Close()
    End Sub

    Private Sub cmdSelect_Click(sender As Object, e As EventArgs) Handles cmdSelect.Click
        qGL_RetVal.Dispose()
        ' The layout is the same as in cmdOK_Click, except that the return tag is "PICKAGAIN"
        ' instead of "OK". This lets the caller tell the two buttons apart, and the current
        ' entries are passed back in either case.
        qGL_RetVal.Add(New TypedValue(5016, -1))
        qGL_RetVal.Add(New TypedValue(5016, -1))
        qGL_RetVal.Add(New TypedValue(5005, "frmEditUtilTable_var_Return"))
        qGL_RetVal.Add(New TypedValue(5005, "PICKAGAIN"))
        qGL_RetVal.Add(New TypedValue(5017, -1))
        qGL_RetVal.Add(New TypedValue(5016, -1))
        qGL_RetVal.Add(New TypedValue(5005, "txtDescription"))
        qGL_RetVal.Add(New TypedValue(5005, Me.txtDescription.Text))
        qGL_RetVal.Add(New TypedValue(5017, -1))
        qGL_RetVal.Add(New TypedValue(5016, -1))
        qGL_RetVal.Add(New TypedValue(5005, "txtWidth"))
        qGL_RetVal.Add(New TypedValue(5001, CDbl(txtWidth.Value)))
        qGL_RetVal.Add(New TypedValue(5017, -1))
        qGL_RetVal.Add(New TypedValue(5016, -1))
        qGL_RetVal.Add(New TypedValue(5005, "txtRadii"))
        qGL_RetVal.Add(New TypedValue(5001, CDbl(txtRadii.Value)))
        qGL_RetVal.Add(New TypedValue(5017, -1))
        qGL_RetVal.Add(New TypedValue(5017, -1))
        Me.Close()

    End Sub

End Class
