' A dialog that collects two surface names, an elevation range, an increment, a grid spacing and a
' report file path, and hands them back to its caller as an AutoCAD LISP-style ResultBuffer. On
' load it fills both surface lists and restores earlier values from qGL_Data, which is looked up
' key by key through solleRen_CleanAssoc. Picking a surface seeds the From or To elevation from
' that surface's bounding box. OK replaces qGL_RetVal with a nested list of (key value) pairs,
' while Cancel leaves the Nil result that Load put there.
Imports System.IO
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Microsoft.VisualBasic.FileIO

Public Class frmVolumeBySlice
    ''' <summary>
    ''' Read by the caller after the form closes: Nil unless OK was pressed.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer
    ''' <summary>
    ''' Expected to be set before the form loads, since Load reads it to restore the previous
    ''' entries.
    ''' </summary>
    Public qGL_Data() As TypedValue
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Dim qL_curDB As Database = ceDatabase.GetCurDwg
        Try
            ' Any failure to find or show the help file is ignored, so the button then does
            ' nothing.
            Dim qL_chmFile As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", qL_curDB, FindFileHint.Default)
            Help.ShowHelp(Me.cmdHelp, qL_chmFile, "")
        Catch ex As System.Exception

        End Try
    End Sub
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
    Private Sub frmVolumeBySlice_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim qL_Srfs As AeccSurfaces = ceApp.AeccCOMApp.ActiveDocument.Database.Surfaces

        ' With no surfaces, Count - 1 is -1, which gives an empty array and empty lists.
        Dim arrSrfsFullName(qL_Srfs.Count - 1) As String

        For counter = 0 To qL_Srfs.Count - 1
            arrSrfsFullName(counter) = qL_Srfs.Item(counter).Name
        Next counter

        ' Both combo boxes get the same sorted array, so a name has the same index in each list.
        Array.Sort(arrSrfsFullName)

        cboFirstSurface.Items.AddRange(arrSrfsFullName)
        cboSecondSurface.Items.AddRange(arrSrfsFullName)

        qGL_RetVal.Dispose()
        ' 5019 is LispDataType.Nil, the result a caller sees when the form is closed without OK.
        qGL_RetVal.Add(New TypedValue(5019))

        Dim qL_Tmp As New ArrayList
        qL_Tmp.Clear()

        ' The surfaces are restored before the elevations on purpose: setting SelectedIndex raises
        ' SelectedIndexChanged, which overwrites txtFrom or txtTo, and the saved values restored
        ' next then take precedence. FindString returns -1 for an unknown name, which leaves
        ' nothing selected.
        qL_Tmp = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "cboFirstSurface")
        If qL_Tmp.Count > 0 AndAlso qL_Tmp(0) IsNot Nothing Then
            cboFirstSurface.SelectedIndex = cboFirstSurface.FindString(CStr(qL_Tmp(0)))
        End If

        qL_Tmp.Clear()

        qL_Tmp = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "cboSecondSurface")
        If qL_Tmp.Count > 0 AndAlso qL_Tmp(0) IsNot Nothing Then
            cboSecondSurface.SelectedIndex = cboFirstSurface.FindString(CStr(qL_Tmp(0)))
        End If

        qL_Tmp.Clear()

        qL_Tmp = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtFrom")
        If qL_Tmp.Count > 0 AndAlso qL_Tmp(0) IsNot Nothing Then
            txtFrom.Value = CDec(qL_Tmp(0))
        End If

        qL_Tmp.Clear()

        qL_Tmp = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtTo")
        If qL_Tmp.Count > 0 AndAlso qL_Tmp(0) IsNot Nothing Then
            txtTo.Value = CDec(qL_Tmp(0))
        End If

        qL_Tmp.Clear()

        qL_Tmp = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtIncrement")
        If qL_Tmp.Count > 0 AndAlso qL_Tmp(0) IsNot Nothing Then
            txtIncrement.Value = CDec(qL_Tmp(0))
        End If

        qL_Tmp.Clear()

        qL_Tmp = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtGridSpacing")
        If qL_Tmp.Count > 0 AndAlso qL_Tmp(0) IsNot Nothing Then
            txtGridSpacing.Value = CDec(qL_Tmp(0))
        End If

        qL_Tmp.Clear()

        qL_Tmp = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtReportFile")
        If qL_Tmp.Count > 0 AndAlso qL_Tmp(0) IsNot Nothing Then
            txtReportFile.Text = CStr(qL_Tmp(0))
        End If

        ' Without a saved path, the default is slice-volumes.csv in the drawing's folder.
        If txtReportFile.Text = "" Then
            txtReportFile.Text = Application.GetSystemVariable("DWGPREFIX").ToString & "slice-volumes.csv"
        End If

        qL_Tmp.Clear()

    End Sub
    Private Sub cmdBrowse_Click(sender As Object, e As EventArgs) Handles cmdBrowse.Click
        Dim qL_OpenFile As String = txtReportFile.Text
        Dim qL_FileTypes As String = Path.GetExtension(qL_OpenFile)

        If qL_OpenFile = "" Then
            qL_OpenFile = Application.GetSystemVariable("DWGPREFIX").ToString & Path.GetFileNameWithoutExtension(Application.GetSystemVariable("DWGNAME").ToString) & qL_FileTypes
        End If

        ' The filter is built from the current extension, so "C:\x\out.csv" gives ".csv
        ' file|*.csv".
        qL_FileTypes = Path.GetExtension(qL_OpenFile)
        Dim ofd As New SaveFileDialog With {
            .InitialDirectory = qL_OpenFile,
            .FileName = qL_OpenFile,
            .Title = "Report File",
            .Filter = qL_FileTypes & "  file|*" & qL_FileTypes}

        If ofd.ShowDialog() = DialogResult.OK Then
            txtReportFile.Text = ofd.FileName
        End If

        ofd.Dispose()
    End Sub
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        qGL_RetVal.Dispose()
        ' 5016 and 5017 are LispDataType ListBegin and ListEnd, 5005 is Text and 5001 is Double.
        ' The result is one outer list of (key value) sublists, such as (("txtFrom" 120.0) ...).
        qGL_RetVal.Add(New TypedValue(5016, -1))

        ' The surface pairs are added only when a surface is chosen, so a reader of the result
        ' must treat those keys as optional.
        If cboFirstSurface.SelectedItem IsNot Nothing Then
            qGL_RetVal.Add(New TypedValue(5016, -1))
            qGL_RetVal.Add(New TypedValue(5005, "cboFirstSurface"))
            qGL_RetVal.Add(New TypedValue(5005, cboFirstSurface.Items(cboFirstSurface.SelectedIndex)))
            qGL_RetVal.Add(New TypedValue(5017, -1))
        End If

        If cboSecondSurface.SelectedItem IsNot Nothing Then
            qGL_RetVal.Add(New TypedValue(5016, -1))
            qGL_RetVal.Add(New TypedValue(5005, "cboSecondSurface"))
            qGL_RetVal.Add(New TypedValue(5005, cboFirstSurface.Items(cboSecondSurface.SelectedIndex)))
            qGL_RetVal.Add(New TypedValue(5017, -1))
        End If

        qGL_RetVal.Add(New TypedValue(5016, -1))
        qGL_RetVal.Add(New TypedValue(5005, "txtFrom"))
        qGL_RetVal.Add(New TypedValue(5001, CDbl(txtFrom.Value)))
        qGL_RetVal.Add(New TypedValue(5017, -1))

        qGL_RetVal.Add(New TypedValue(5016, -1))
        qGL_RetVal.Add(New TypedValue(5005, "txtTo"))
        qGL_RetVal.Add(New TypedValue(5001, CDbl(txtTo.Value)))
        qGL_RetVal.Add(New TypedValue(5017, -1))

        qGL_RetVal.Add(New TypedValue(5016, -1))
        qGL_RetVal.Add(New TypedValue(5005, "txtIncrement"))
        qGL_RetVal.Add(New TypedValue(5001, CDbl(txtIncrement.Value)))
        qGL_RetVal.Add(New TypedValue(5017, -1))

        qGL_RetVal.Add(New TypedValue(5016, -1))
        qGL_RetVal.Add(New TypedValue(5005, "txtGridSpacing"))
        qGL_RetVal.Add(New TypedValue(5001, CDbl(txtGridSpacing.Value)))
        qGL_RetVal.Add(New TypedValue(5017, -1))

        qGL_RetVal.Add(New TypedValue(5016, -1))
        qGL_RetVal.Add(New TypedValue(5005, "txtReportFile"))
        qGL_RetVal.Add(New TypedValue(5005, txtReportFile.Text))
        qGL_RetVal.Add(New TypedValue(5017, -1))

        qGL_RetVal.Add(New TypedValue(5017, -1))

        Me.Close()
    End Sub
    Private Sub cboFirstSurface_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboFirstSurface.SelectedIndexChanged
        Dim qL_Srf As AeccSurface = qM_PickAndConvert.solleRen_GetSurfaceByName(cboFirstSurface.SelectedItem.ToString)
        Dim qL_MaxPt(2) As Double
        Dim qL_MinPt(2) As Double

        ' txtFrom takes the third (Z) element of the first array that GetBoundingBox fills.
        qL_Srf.GetBoundingBox(qL_MaxPt, qL_MinPt)
        txtFrom.Value = CDec(qL_MaxPt(2))

    End Sub
    Private Sub cboSecondSurface_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSecondSurface.SelectedIndexChanged

        Dim qL_Srf As AeccSurface = qM_PickAndConvert.solleRen_GetSurfaceByName(cboSecondSurface.SelectedItem.ToString)
        Dim qL_MaxPt(2) As Double
        Dim qL_MinPt(2) As Double

        qL_Srf.GetBoundingBox(qL_MaxPt, qL_MinPt)
        ' txtTo takes the Z element of the second array, the reverse of the first-surface handler.
        txtTo.Value = CDec(qL_MinPt(2))

    End Sub

End Class
