' Lets the user edit a description, width and radii value passed in from LISP, and returns the
' result to LISP as a nested list. The caller fills qGL_Data before the form loads. Load pulls
' each keyed value out with solleRen_CleanAssoc and copies it into the controls. OK and Select
' each rebuild qGL_RetVal with a status pair plus the three current values, then close the form.
' Cancel leaves the lone Nil that Load put in the buffer.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Application

Partial Public Class frmEditUtilTable

    ''' <summary>
    ''' Result read by the caller after the form closes; it holds Nil unless OK or Select has
    ''' refilled it.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer
    ''' <summary>
    ''' Input list from the caller; it must be set before Load runs, because Load searches it by the
    ''' key names used below.
    ''' </summary>
    Public qGL_Data() As TypedValue

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdHelp.Click
        Dim dbHandle As Autodesk.AutoCAD.DatabaseServices.Database
        dbHandle = ceDatabase.GetCurDwg()
        Try
            Dim strFilename As String
            ' If the help file cannot be found or shown, the empty Catch absorbs the failure and
            ' the button does nothing.
            strFilename = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", dbHandle, FindFileHint.Default)
            Help.ShowHelp(cmdHelp, strFilename, "Pipes2Profile.htm")
        Catch ex As System.Exception

        End Try
    End Sub

    Private Sub frmEditUtilTable_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Resets the buffer to a single Nil, so closing with Cancel or the window frame hands nil
        ' back to the caller.
        qGL_RetVal.Dispose()
        qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        Dim qV_Result As New ArrayList
        Dim qV_CleanName As String
        qV_Result.Clear()
        qV_CleanName = "lblMultiVisible"
        ' Only the first value found for the key is used; an empty result leaves the control at
        ' its designer default.
        qV_Result = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, qV_CleanName)
        If qV_Result.Count > 0 Then
            If qV_Result(0) IsNot Nothing Then
                ' A key present with a Nothing value hides the label instead of leaving it at its
                ' default.
                lblMulti.Visible = CBool(qV_Result(0))
            Else
                lblMulti.Visible = False
            End If
        End If
        qV_Result.Clear()
        qV_CleanName = "txtDescription"
        qV_Result = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, qV_CleanName)
        If qV_Result.Count > 0 Then
            If qV_Result(0) IsNot Nothing Then
                Me.txtDescription.Text = CStr(qV_Result(0))
            End If
        End If
        qV_Result.Clear()
        qV_CleanName = "txtWidth"
        qV_Result = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, qV_CleanName)
        If qV_Result.Count > 0 Then
            If qV_Result(0) IsNot Nothing Then
                ' The value is set as Decimal here and converted to Double again when the list is
                ' built for return.
                Me.txtWidth.Value = CDec(qV_Result(0))
            End If
        End If
        qV_Result.Clear()
        qV_CleanName = "txtRadii"
        qV_Result = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, qV_CleanName)
        If qV_Result.Count > 0 Then
            If qV_Result(0) IsNot Nothing Then
                Me.txtRadii.Value = CDec(qV_Result(0))
            End If
        End If
        qV_Result.Clear()
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        qGL_RetVal.Dispose()
        ' Builds (("frmEditUtilTable_var_Return" "OK") ("txtDescription" text) ("txtWidth" w)
        ' ("txtRadii" r)); this outer ListBegin is closed by the final ListEnd, and each pair has
        ' its own begin and end.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "frmEditUtilTable_var_Return"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "OK"))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtDescription"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, Me.txtDescription.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtWidth"))
        ' LISP reals are doubles, so the control's Decimal value is converted before being stored.
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(Me.txtWidth.Value)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtRadii"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(Me.txtRadii.Value)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        Me.Close()
    End Sub

    Private Sub cmdSelect_Click(sender As Object, e As EventArgs) Handles cmdSelect.Click
        ' Same layout as OK, with only the status text "PICKAGAIN" differing, so any change to the
        ' keys or order must be made in both handlers.
        qGL_RetVal.Dispose()
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "frmEditUtilTable_var_Return"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "PICKAGAIN"))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtDescription"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, Me.txtDescription.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtWidth"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(Me.txtWidth.Value)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtRadii"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(Me.txtRadii.Value)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        ' The edited values are returned along with the status, so the caller can restore them
        ' when the form is shown again.
        Me.Close()
    End Sub
End Class
