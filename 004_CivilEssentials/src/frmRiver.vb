' Collects an input .in path, an output .csv path and a checkbox choice, and hands them back to
' AutoLISP as a ResultBuffer. On load it fills the two path boxes from association data in
' qGL_Data and hides several controls. The browse buttons update the boxes through file dialogs.
' OK rebuilds qGL_RetVal as a LISP list, so qGL_Data is read only when the form loads and
' qGL_RetVal is meaningful after OK.
Option Compare Text
Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Public Class frmRiver

    ''' <summary>
    ''' Set to a single nil on load, so a caller that closes the form without OK receives nil.
    ''' </summary>
    Public qGL_RetVal As ResultBuffer = New ResultBuffer()
    Public qGL_Data() As TypedValue
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Dim acCurDb As Database
        acCurDb = ceDatabase.GetCurDwg
        Try
            ' FindFile searches AutoCAD's support paths; any failure, including a missing help
            ' file, is caught and ignored, so help then does nothing.
            Dim ans As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", acCurDb, FindFileHint.Default)
            Help.ShowHelp(cmdHelp, ans, "process_sections.htm")
        Catch ex As System.Exception
        End Try
    End Sub
    Private Sub frmRiver_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        Dim myArrayList As New ArrayList

        'unpack assoc data to arraylist
        myArrayList.Clear()
        ' Only the first value of the "InputF" entry is used; an empty result or a Nothing first
        ' item leaves the text box unchanged.
        myArrayList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "InputF")
        If myArrayList.Count > 0 Then
            If Not myArrayList(0) Is Nothing Then
                Me.txtInputF.Text = myArrayList(0).ToString
            End If
        End If
        myArrayList.Clear()

        'unpack assoc data to arraylist
        myArrayList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "OutputF")
        If myArrayList.Count > 0 Then
            If Not myArrayList(0) Is Nothing Then
                Me.txtOutputF.Text = myArrayList(0).ToString
            End If
        End If
        myArrayList.Clear()

        ' The hidden controls never reach the result, because cmdOK writes fixed values in their
        ' list positions.
        chkAddToDatabase.Visible = False
        Label1.Visible = False
        txtMaxSecRow.Visible = False
        chkAddHG.Visible = False
        Label2.Visible = False
        txtHG.Visible = False
        chkImpAln.Visible = False


    End Sub
    Private Sub cmdInputF_Click(sender As Object, e As System.EventArgs) Handles cmdInputF.Click
        Dim ffname As String = Me.txtInputF.Text

        ' With an empty box the default comes from the drawing folder plus the drawing name
        ' without its extension, e.g. folder D:\jobs\ and site.dwg give D:\jobs\site.in.
        If ffname = "" Then
            ffname = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX").ToString() + Path.GetFileNameWithoutExtension(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME").ToString()) + ".in"
        End If

        Dim findfile As OpenFileDialog
        findfile = New OpenFileDialog
        findfile.InitialDirectory = ffname
        findfile.FileName = ffname
        findfile.Filter = "In files(in)|*.in"
        findfile.FilterIndex = 2
        findfile.RestoreDirectory = True

        If findfile.ShowDialog() = DialogResult.OK Then
            Me.txtInputF.Text = findfile.FileName
        End If

        If Not (findfile Is Nothing) Then
            findfile.Dispose()
        End If
    End Sub
    Private Sub cmdOutputF_Click(sender As Object, e As EventArgs) Handles cmdOutputF.Click
        Dim ffname As String = Me.txtOutputF.Text
        Dim what As String = ".csv"
        ffname = Me.txtOutputF.Text

        ' Same default as the input browser, but with the .csv extension held in what.
        If ffname = "" Then
            ffname = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX").ToString() + Path.GetFileNameWithoutExtension(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME").ToString()) + what
        End If

        Dim findfile As SaveFileDialog
        findfile = New SaveFileDialog
        findfile.InitialDirectory = ffname
        findfile.FileName = ffname
        findfile.Filter = what + "  filess(in)|*" + what
        findfile.FilterIndex = 2
        findfile.RestoreDirectory = True

        If findfile.ShowDialog() = DialogResult.OK Then
            Me.txtOutputF.Text = findfile.FileName
        End If

        If Not (findfile Is Nothing) Then
            findfile.Dispose()
        End If

    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' The old buffer is released and replaced, so repeated OK clicks do not append to an
        ' earlier list.
        qGL_RetVal.Dispose()
        qGL_RetVal = New ResultBuffer()
        ' The list is read by position: input path, output path, T or nil from chkOutputF, then
        ' the fixed nil, nil, 6.0, nil, "1.000" and T.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtInputF.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtOutputF.Text))
        If chkOutputF.Checked = True Then
            qGL_RetVal.Add(New TypedValue(LispDataType.T_atom, chkOutputF.Checked))
        Else
            qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        End If
        qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, 6))
        qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "1.000"))
        qGL_RetVal.Add(New TypedValue(LispDataType.T_atom))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
    End Sub
End Class
