' Collects point-selection options in a dialog and returns them to a LISP caller as a nested list
' in qGL_RetVal. The caller sets qGL_Data before the form loads, and Load uses it to prefill the
' point-number box. Load also fills the group list from the drawing's point groups. The three
' option buttons decide which input is enabled. Only OK builds the full list; Cancel and Load
' leave a Nil entry.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Public Class frmP2L
    Public qGL_RetVal As New ResultBuffer
    Public qGL_Data() As TypedValue
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        ' Looks the help file up on the drawing's search paths. Any failure is swallowed, so the
        ' button then does nothing.
        Dim gDb As Database = GetCurDwg()
        Try
            Dim helppath As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", gDb, FindFileHint.Default)
            Help.ShowHelp(Me.cmdHelp, helppath, "")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmP2L_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        qGL_RetVal.Dispose()
        ' If OK is never pressed, this Nil is the result the caller sees.
        qGL_RetVal.Add(New TypedValue(LispDataType.Nil))

        Dim grps As Autodesk.AECC.Interop.Land.AeccPointGroups = ceApp.AeccCOMApp.ActiveDocument.Database.PointGroups
        For i As Integer = 0 To grps.Count - 1
            Me.lstPtGrp.Items.Add(grps.Item(i).Name.ToString)
        Next
        Dim c As New ArrayList : c.Clear()
        ' Only the first returned entry is used, and only if it is not Nothing.
        c = solleRen_CleanAssoc(qGL_Data, "GetAllCoGoPtNos")
        If c.Count > 0 Then
            If c(0) IsNot Nothing Then Me.txtPtNo.Text = c(0)
        End If

    End Sub
    Private Sub optlOpt1_CheckedChanged(sender As Object, e As EventArgs) Handles optlOpt1.CheckedChanged
        Me.txtPtNo.Enabled = Me.optlOpt1.Checked
        Me.lstPtGrp.Enabled = Not Me.optlOpt1.Checked
    End Sub
    Private Sub optlOpt2_CheckedChanged(sender As Object, e As EventArgs) Handles optlOpt2.CheckedChanged
        Me.txtPtNo.Enabled = Not Me.optlOpt2.Checked
        Me.lstPtGrp.Enabled = Me.optlOpt2.Checked
    End Sub

    ''' <summary>
    ''' Option 0 disables both inputs, while options 1 and 2 each enable one of them.
    ''' </summary>
    Private Sub optlOpt0_CheckedChanged(sender As Object, e As EventArgs) Handles optlOpt0.CheckedChanged
        If Me.optlOpt0.Checked Then
            Me.txtPtNo.Enabled = False
            Me.lstPtGrp.Enabled = False
        End If
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Dim S As Integer = 0
        qGL_RetVal.Dispose()
        ' Builds (option pointText groups descFlag), where groups is ((name "sorted numbers,")
        ' ...) or nil.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        'add option
        If Me.optlOpt1.Checked Then S = 1 Else If Me.optlOpt2.Checked = True Then S = 2
        qGL_RetVal.Add(New TypedValue(LispDataType.Int16, S))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, Me.txtPtNo.Text))

        If Me.optlOpt2.Checked = True Then
            qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

            For i As Integer = 0 To Me.lstPtGrp.SelectedItems.Count - 1
                Dim n As String = Me.lstPtGrp.SelectedItems(i).ToString
                qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
                qGL_RetVal.Add(New TypedValue(LispDataType.Text, n))


                Dim grps As Autodesk.AECC.Interop.Land.AeccPointGroups = ceApp.AeccCOMApp.ActiveDocument.Database.PointGroups
                Dim gp As Autodesk.AECC.Interop.Land.AeccPointGroup
                ' S is reused as a loop counter here after the option was already written.
                For S = 0 To grps.Count - 1
                    If grps.Item(S).Name = n Then gp = grps.Item(S)
                Next

                'sort point numbers
                Dim ary As Array = gp.Points
                Array.Sort(ary)
                Dim ptnos As String = ""
                ' Each number keeps a trailing comma, so points 5, 1, 2 give "1,2,5,".
                For S = 0 To ary.Length - 1
                    ptnos = ptnos & ary(S).ToString & ","
                Next

                qGL_RetVal.Add(New TypedValue(LispDataType.Text, ptnos))

                qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

            Next

            'closing pointgroup bracket
            qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        Else
            'add blank pointgroup (skip everything)
            qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        End If

        ' S must be reset because the group loops above overwrote it.
        S = 0
        If Me.optlDesc1.Checked Then S = 1
        qGL_RetVal.Add(New TypedValue(LispDataType.Int16, S))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        Me.Close()
    End Sub

End Class
