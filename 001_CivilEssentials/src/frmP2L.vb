' Dialog that asks how points are chosen and whether the description flag is set, then packs the
' answer into qGL_RetVal as a LISP-style list for the caller to read after the form closes. The
' choices are option 0, a typed point-number string, or selected point groups. Load fills the
' group list from the Civil 3D COM point groups and prefills the number box from qGL_Data, so the
' caller must set qGL_Data before showing the form. Cancel leaves the nil set at load, and OK
' replaces it with the full list.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports System.Collections

Public Class frmP2L
    ''' <summary>
    ''' Result returned to the caller, built from Autodesk LispDataType codes: 5016 list begin, 5017
    ''' list end, 5019 nil, 5003 short, 5005 text.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer

    ''' <summary>
    ''' Input data passed in by the caller and read only in Load, to prefill the point-number box.
    ''' </summary>
    Public qGL_Data() As Autodesk.AutoCAD.DatabaseServices.TypedValue

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click

        Dim quackDoc As Database = ceDatabase.GetCurDwg
        Try
            ' Any failure to find or open the help file is swallowed, so Help then simply does
            ' nothing.
            Dim chmFileName As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", quackDoc, FindFileHint.Default)
            Help.ShowHelp(Me.cmdHelp, chmFileName, "")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmP2L_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        qGL_RetVal.Dispose()
        ' Seeds a nil result so that closing by Cancel or the window box returns nil.
        qGL_RetVal.Add(New TypedValue(5019))


        ' Read the point groups
        Dim quackGroups As Autodesk.AECC.Interop.Land.AeccPointGroups
        quackGroups = CType(ceApp.AeccCOMApp.ActiveDocument.Database.PointGroups, Autodesk.AECC.Interop.Land.AeccPointGroups)

        Dim quackCount As Integer

        For quackCount = 0 To quackGroups.Count - 1
            Me.lstPtGrp.Items.Add(quackGroups.Item(quackCount).Name.ToString)
        Next

        Dim collResutl As New System.Collections.ArrayList
        collResutl.Clear()
        ' Only the first returned entry is used, and only when it is not Nothing; an empty result
        ' leaves the box blank.
        collResutl = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "GetAllCoGoPtNos")

        If collResutl.Count > 0 Then
            If Not collResutl(0) Is Nothing Then Me.txtPtNo.Text = collResutl(0)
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

    Private Sub optlOpt0_CheckedChanged(sender As Object, e As EventArgs) Handles optlOpt0.CheckedChanged
        If Me.optlOpt0.Checked Then
            Me.txtPtNo.Enabled = False
            Me.lstPtGrp.Enabled = False
        End If
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Dim quackCount As Integer = 0

        qGL_RetVal.Dispose()
        ' Opens the outer list, which closes at the final 5017 as (option ptNoText groups-or-nil
        ' descFlag).
        qGL_RetVal.Add(New TypedValue(5016, -1))

        ' Option selection
        ' ================
        If Me.optlOpt1.Checked Then
            quackCount = 1
        ElseIf Me.optlOpt2.Checked Then
            quackCount = 2
        End If
        ' Option 0 stays 0 when neither optlOpt1 nor optlOpt2 is checked.
        qGL_RetVal.Add(New TypedValue(5003, quackCount))

        'Version to allow multiple pt nos
        qGL_RetVal.Add(New TypedValue(5005, Me.txtPtNo.Text))

        ' Point group selection
        ' =====================
        Dim qGrpCount As Integer
        Dim qPtGrp As String

        ' Groups are sent only for option 2; otherwise a nil stands in their place so the list
        ' keeps four items.
        If Me.optlOpt2.Checked Then

            'MUst call with 0,-1 twice so that it returns as  a list of lists
            qGL_RetVal.Add(New TypedValue(5016, -1))

            ' Each selected group becomes a pair (name "numbers"), all wrapped in one extra list
            ' so the caller always gets a list of lists.
            For qGrpCount = 0 To Me.lstPtGrp.SelectedItems.Count - 1

                qPtGrp = Me.lstPtGrp.SelectedItems.Item(qGrpCount).ToString

                qGL_RetVal.Add(New TypedValue(5016, -1))
                qGL_RetVal.Add(New TypedValue(5005, qPtGrp))

                Dim quackGroups As Autodesk.AECC.Interop.Land.AeccPointGroups
                quackGroups = CType(ceApp.AeccCOMApp.ActiveDocument.Database.PointGroups, Autodesk.AECC.Interop.Land.AeccPointGroups)

                Dim qPlpt As Autodesk.AECC.Interop.Land.AeccPointGroup

                For quackCount = 0 To quackGroups.Count - 1
                    ' The loop does not stop at a match, so if two groups share a name the last
                    ' one wins.
                    If quackGroups.Item(quackCount).Name = qPtGrp Then qPlpt = quackGroups.Item(quackCount)
                Next

                ' Get the Points in the Point Group
                Dim qPts As Array = qPlpt.Points
                ' Point numbers are sorted ascending before joining: points 7, 2, 5 give "2,5,7,"
                ' with a trailing comma.
                Array.Sort(qPts)

                qPtGrp = ""
                For quackCount = 0 To qPts.Length - 1
                    qPtGrp = qPtGrp & qPts(quackCount).ToString & ","
                Next
                ' Add the Point List in the Point Group
                qGL_RetVal.Add(New TypedValue(5005, qPtGrp))

                ' Closes this group's pair.
                qGL_RetVal.Add(New TypedValue(5017, -1))
            Next

            ' Closes the list of group pairs opened before the loop.
            qGL_RetVal.Add(New TypedValue(5017, -1))

        Else

            qGL_RetVal.Add(New TypedValue(5019))

        End If

        ' Description selection
        ' =====================
        quackCount = 0
        If Me.optlDesc1.Checked Then quackCount = 1
        ' Description flag is 1 only when optlDesc1 is checked, else 0.
        qGL_RetVal.Add(New TypedValue(5003, quackCount))

        qGL_RetVal.Add(New TypedValue(5017, -1))

        Me.Close()
    End Sub

End Class
