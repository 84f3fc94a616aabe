' Collects the inputs for a slice volume run between two surfaces: both surface names, a From and
' To elevation, an increment, a grid spacing and a report file path. On load it fills both combo
' boxes with the same sorted list of surface names from the active drawing. It then restores
' earlier values from qGL_Data, which the caller must set before showing the form. Choosing a
' surface seeds From or To from that surface's bounding box. OK packs every value into qGL_RetVal
' as a Lisp association list for the caller to read after the form closes, while Cancel leaves the
' single Nil that was put there on load.
Option Compare Text

Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AECC.Interop.Land

Public Class frmVolumeBySlice

    ''' <summary>
    ''' Result read by the caller after the form closes. It holds only Nil from Load until OK
    ''' rebuilds it as a list of key and value pairs.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer
    ''' <summary>
    ''' Input from the caller, keyed by control name. Load treats the first element returned by
    ''' solleRen_CleanAssoc for a key as that control's saved value.
    ''' </summary>
    Public qGL_Data() As TypedValue
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        '........................................................................................HelpContextId 

        Dim ceDoc As Database
        Dim localfile As String
        ceDoc = ceDatabase.GetCurDwg

        Try
            ' Any failure to locate or open the help file is swallowed by the empty Catch, so the
            ' button then does nothing.
            localfile = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", ceDoc, FindFileHint.Default)
            Help.ShowHelp(cmdHelp, localfile, "")
        Catch ex As Exception

        End Try
    End Sub
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub frmVolumeBySlice_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '........................................................................................Populate Combo box with surface list of Method "by surface rows 
        Dim locSurfColl As AeccSurfaces = ceApp.AeccCOMApp.ActiveDocument.Database.Surfaces
        ' With zero surfaces the upper bound is -1, so the array is empty, the loop never runs and
        ' both combo boxes stay empty.
        Dim SurfNames(locSurfColl.Count - 1) As String
        For INDEX_SURFACE As Integer = 0 To locSurfColl.Count - 1
            SurfNames(INDEX_SURFACE) = locSurfColl.Item(INDEX_SURFACE).Name
        Next
        ' Both combo boxes get this one sorted array, so a given index names the same surface in
        ' either list. The restore and OK code below rely on this.
        Array.Sort(SurfNames)
        cboFirstSurface.Items.AddRange(SurfNames)
        cboSecondSurface.Items.AddRange(SurfNames)
        '........................................................................................ 
        '........................................................................................Populate values from fmlist/ define the buffers
        qGL_RetVal.Dispose()
        ' This Nil is what the caller receives if the form closes without OK.
        qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        Dim fmlist As ArrayList
        fmlist = New ArrayList
        fmlist.Clear()
        ' The surfaces are restored before txtFrom and txtTo. Setting SelectedIndex fires the
        ' change handlers, which overwrite From and To with bounding-box elevations, and the saved
        ' values loaded afterwards then replace those defaults.
        fmlist = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "cboFirstSurface")
        If fmlist.Count > 0 Then
            If fmlist(0) IsNot Nothing Then
                ' FindString matches by prefix and returns -1 when no item matches, which leaves
                ' nothing selected.
                cboFirstSurface.SelectedIndex = cboFirstSurface.FindString(CStr(fmlist(0)))
            End If
        End If
        fmlist.Clear()
        fmlist = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "cboSecondSurface")
        If fmlist.Count > 0 Then
            If fmlist(0) IsNot Nothing Then
                ' Searching cboFirstSurface yields a valid index for cboSecondSurface because both
                ' hold the same sorted list.
                cboSecondSurface.SelectedIndex = cboFirstSurface.FindString(CStr(fmlist(0)))
            End If
        End If
        fmlist.Clear()
        fmlist = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtFrom")
        If fmlist.Count > 0 Then
            If fmlist(0) IsNot Nothing Then
                txtFrom.Value = CDec(fmlist(0))
            End If
        End If
        fmlist.Clear()
        fmlist = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtTo")
        If fmlist.Count > 0 Then
            If fmlist(0) IsNot Nothing Then
                txtTo.Value = CDec(fmlist(0))
            End If
        End If
        fmlist.Clear()
        fmlist = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtIncrement")
        If fmlist.Count > 0 Then
            If fmlist(0) IsNot Nothing Then
                txtIncrement.Value = CDec(fmlist(0))
            End If
        End If
        fmlist.Clear()
        fmlist = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtGridSpacing")
        If fmlist.Count > 0 Then
            If fmlist(0) IsNot Nothing Then
                txtGridSpacing.Value = CDec(fmlist(0))
            End If
        End If
        fmlist.Clear()
        fmlist = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtReportFile")
        If fmlist.Count > 0 Then
            If fmlist(0) IsNot Nothing Then
                txtReportFile.Text = CStr(fmlist(0))
            End If
        End If

        ' Option Compare Text makes this comparison case-insensitive. DWGPREFIX holds the
        ' drawing's folder with a trailing separator, so the default report sits beside the
        ' drawing.
        If txtReportFile.Text = "" Then
            txtReportFile.Text = Core.Application.GetSystemVariable("DWGPREFIX").ToString() & "slice-volumes.csv"
        End If

        fmlist.Clear()

    End Sub

    Private Sub cmdBrowse_Click(sender As Object, e As EventArgs) Handles cmdBrowse.Click
        ' Displays a SaveFileDialog so the user can save the report
        Dim myReportFile As String = txtReportFile.Text
        Dim fileExtension As String = Path.GetExtension(myReportFile)

        If myReportFile = "" Then
            ' With an empty path, the fallback is the drawing folder plus the drawing name. It
            ' carries the extension taken from the empty text, so the extension is read again on
            ' the next line.
            myReportFile = Core.Application.GetSystemVariable("DWGPREFIX").ToString() & Path.GetFileNameWithoutExtension(Core.Application.GetSystemVariable("DWGNAME").ToString()) & fileExtension
        End If
        fileExtension = Path.GetExtension(myReportFile)

        Dim dialog As New SaveFileDialog ' Creates a new save file dialog
        dialog.InitialDirectory = myReportFile ' Sets the current directory
        dialog.FileName = myReportFile  ' Loads the current report file path in the dialog
        dialog.Title = "Report File" ' Sets the save file dialog title
        ' For ".csv" this builds ".csv  file|*.csv", so the dialog lists only files with the
        ' current extension.
        dialog.Filter = fileExtension & "  file|*" & fileExtension ' Makes the dialog display only files with the report's extension
        If dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then ' If the user clicks on "Save" the report path is updated
            txtReportFile.Text = dialog.FileName
        End If
        ' The dialog is disposed only after FileName has been copied into the text box.
        dialog.Dispose()
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        '........................................................................................Populate Returm as a result buffer
        qGL_RetVal.Dispose()
        ' Opens the outer list. Each entry below is ListBegin, key text, value, ListEnd, so Lisp
        ' receives a list of (key value) pairs.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        ' Surface pairs are written only when a surface is selected. The numeric and report-file
        ' pairs are always written.
        If cboFirstSurface.SelectedItem IsNot Nothing Then
            qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
            qGL_RetVal.Add(New TypedValue(LispDataType.Text, "cboFirstSurface"))
            qGL_RetVal.Add(New TypedValue(LispDataType.Text, cboFirstSurface.Items(cboFirstSurface.SelectedIndex)))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        End If
        If cboSecondSurface.SelectedItem IsNot Nothing Then
            qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
            qGL_RetVal.Add(New TypedValue(LispDataType.Text, "cboSecondSurface"))
            ' Indexing cboFirstSurface with the second box's index returns the same name, since
            ' both lists are identical.
            qGL_RetVal.Add(New TypedValue(LispDataType.Text, cboFirstSurface.Items(cboSecondSurface.SelectedIndex)))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        End If

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtFrom"))
        ' CDbl turns the control's Decimal value into the Double that a Real typed value carries.
        qGL_RetVal.Add(New TypedValue(LispDataType.Real, CDbl(txtFrom.Value)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtTo"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Real, CDbl(txtTo.Value)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtIncrement"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Real, CDbl(txtIncrement.Value)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtGridSpacing"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Real, CDbl(txtGridSpacing.Value)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtReportFile"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtReportFile.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        ' Closes the outer list opened before the surface entries.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        ' Closing hands control back to the caller, which then reads qGL_RetVal.
        Me.Close()

        '........................................................................................ 
    End Sub


    Private Sub cboFirstSurface_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboFirstSurface.SelectedIndexChanged
        '........................................................................................ 
        Dim oFirstSurface As AeccSurface = qM_PickAndConvert.solleRen_GetSurfaceByName(cboFirstSurface.SelectedItem.ToString())
        Dim dblBoundMin As Double() = New Double(2) {}
        Dim dblBoundMax As Double() = New Double(2) {}
        oFirstSurface.GetBoundingBox(dblBoundMin, dblBoundMax)
        ' From gets the first surface's lowest elevation. If that surface spans 100 to 120, From
        ' becomes 100.
        txtFrom.Value = dblBoundMin(2)
    End Sub

    Private Sub cboSecondSurface_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSecondSurface.SelectedIndexChanged
        '........................................................................................ 
        Dim osecondSurface As AeccSurface = qM_PickAndConvert.solleRen_GetSurfaceByName(cboSecondSurface.SelectedItem.ToString())
        Dim dblBoundMin As Double() = New Double(2) {}
        Dim dblBoundMax As Double() = New Double(2) {}
        osecondSurface.GetBoundingBox(dblBoundMin, dblBoundMax)
        ' To gets the second surface's highest elevation. If that surface spans 95 to 130, To
        ' becomes 130, so the range 100 to 130 covers both surfaces in this example.
        txtTo.Value = dblBoundMax(2)
    End Sub

End Class
