' Collects a point-selection choice and returns it as a LISP-style ResultBuffer in qGL_RetVal. On
' load it fills the group list from the drawing's point groups and prefills the point-number box
' from qGL_Data, and the option buttons switch which input is live. OK writes the chosen mode, the
' typed numbers and, in group mode, each selected group's name with its sorted point numbers, then
' the description flag. Text comparison makes the group-name match case-insensitive.
Option Compare Text
Imports System.Windows.Forms
Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Public Class frmP2L
    ''' <summary>
    ''' The caller reads this after the form closes; on cancel it still holds only the nil value
    ''' added at load.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer
    ''' <summary>
    ''' The caller sets this before the form loads; it is used only to prefill the point-number box.
    ''' </summary>
    Public qGL_Data() As TypedValue

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Dim curDwg As Database = ceDatabase.GetCurDwg()
        Try
            Dim filepath As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", curDwg, FindFileHint.Default)
            Help.ShowHelp(cmdHelp, filepath, "")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmP2L_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        qGL_RetVal.Dispose()
        qGL_RetVal.Add(New TypedValue(5019)) 'add For Point options

        Dim oAeccLandDoc As AeccPointGroups
        oAeccLandDoc = ceApp.AeccCOMApp.ActiveDocument.Database.PointGroups
        Dim I As Integer

        For I = 0 To oAeccLandDoc.Count - 1
            'Add name of point group to the list box
            lstPtGrp.Items.Add(oAeccLandDoc.Item(I).Name.ToString)
        Next

        Dim pntNoList As New ArrayList
        pntNoList.Clear()

        ' Only the first returned entry is used, and it goes straight into the text box.
        pntNoList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "GetAllCoGoPtNos")

        If pntNoList.Count > 0 Then
            If pntNoList(0) IsNot Nothing Then txtPtNo.Text = pntNoList(0)

        End If

    End Sub

    Private Sub optlOpt1_CheckedChanged(sender As Object, e As EventArgs) Handles optlOpt1.CheckedChanged
        txtPtNo.Enabled = optlOpt1.Checked
        lstPtGrp.Enabled = Not optlOpt1.Checked
    End Sub

    Private Sub optlOpt2_CheckedChanged(sender As Object, e As EventArgs) Handles optlOpt2.CheckedChanged
        txtPtNo.Enabled = Not optlOpt2.Checked
        lstPtGrp.Enabled = optlOpt2.Checked
    End Sub

    ''' <summary>
    ''' Mode 0 disables both inputs, while modes 1 and 2 each enable exactly one of them.
    ''' </summary>
    Private Sub optlOpt0_CheckedChanged(sender As Object, e As EventArgs) Handles optlOpt0.CheckedChanged
        If optlOpt0.Checked Then
            txtPtNo.Enabled = False
            lstPtGrp.Enabled = False
        End If
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Dim resVal As Integer = 0
        qGL_RetVal.Dispose()
        qGL_RetVal.Add(New TypedValue(5016, -1)) 'Point

        If optlOpt1.Checked Then
            resVal = 1
        ElseIf optlOpt2.Checked Then
            resVal = 2
        End If

        ' Mode code is 0 when neither option 1 nor 2 is checked, 1 for typed numbers and 2 for
        ' point groups.
        qGL_RetVal.Add(New TypedValue(5003, resVal))
        qGL_RetVal.Add(New TypedValue(5005, txtPtNo.Text))

        If optlOpt2.Checked Then
            Dim recID As String
            ' Group mode opens a list of sublists, each holding a group name and its comma-joined
            ' numbers, so points 3, 1, 2 become "1,2,3,".
            qGL_RetVal.Add(New TypedValue(5016, -1)) 'Point

            For i = 0 To lstPtGrp.SelectedItems.Count - 1
                recID = lstPtGrp.SelectedItems(i).ToString
                qGL_RetVal.Add(New TypedValue(5016, -1)) 'Point Group
                qGL_RetVal.Add(New TypedValue(5005, recID))

                Dim oAeccLandDoc As AeccPointGroups
                oAeccLandDoc = ceApp.AeccCOMApp.ActiveDocument.Database.PointGroups
                Dim ptGrp As AeccPointGroup
                ' resVal is reused as the loop index here and is reset to 0 before the description
                ' flag is written.
                For resVal = 0 To oAeccLandDoc.Count - 1
                    If oAeccLandDoc.Item(resVal).Name = recID Then
                        ptGrp = oAeccLandDoc.Item(resVal)
                    End If
                Next

                Dim PntArr As System.Array = ptGrp.Points
                PntArr.Sort(PntArr)
                Dim ptNoSt As String = ""
                For resVal = 0 To PntArr.Length - 1
                    ptNoSt = ptNoSt & PntArr(resVal).ToString & ","
                Next

                qGL_RetVal.Add(New TypedValue(5005, ptNoSt))
                qGL_RetVal.Add(New TypedValue(5017, -1)) 'ENDB
            Next

            qGL_RetVal.Add(New TypedValue(5017, -1)) 'ENDB

        Else 'for empty AME array
            ' Other modes put nil where the group list would go, which keeps later positions in
            ' the buffer the same.
            qGL_RetVal.Add(New TypedValue(5019)) 'add For Point options
        End If

        resVal = 0
        If optlDesc1.Checked Then resVal = 1

        ' The last element is 1 when the first description option is checked and 0 otherwise, and
        ' then the outer list is closed.
        qGL_RetVal.Add(New TypedValue(5003, resVal))
        qGL_RetVal.Add(New TypedValue(5017, -1)) 'ENDB

        Me.Close()
    End Sub
End Class
