' Collects an input ".in" path and an output ".csv" path in a dialog and returns them to Lisp as a
' result buffer. Load reads qGL_Data, so it must be set before the form is shown; Load prefills
' the two path boxes from it and hides the unused options. The browse buttons only change the text
' boxes. OK rebuilds qGL_RetVal as a fixed-order list; otherwise it keeps the single nil added in
' Load.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Public Class frmRiver
    ''' <summary>
    ''' Only cmdOK replaces this buffer, so closing the dialog any other way leaves it holding just
    ''' nil.
    ''' </summary>
    Public qGL_RetVal As ResultBuffer = New ResultBuffer()
    Public qGL_Data() As TypedValue

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click

        Dim curDb As Database = ceDatabase.GetCurDwg         'get the current drawing
        Dim s As String
        Try
            ' If FindFile or ShowHelp throws, the empty Catch swallows it and no help window
            ' appears.
            s = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", curDb, FindFileHint.Default)
            Help.ShowHelp(cmdHelp, s, "process_sections.htm")
        Catch ex As System.Exception
        End Try

    End Sub

    Private Sub frmRiver_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Seeding nil means a cancelled dialog still hands the caller a valid result.
        qGL_RetVal.Add(New TypedValue(LispDataType.Nil))

        Dim aList As New ArrayList
        aList.Clear()
        ' The first value found for the "InputF" key fills the box; if the result is empty or its
        ' first item is Nothing, the box keeps its designer text.
        aList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "InputF")
        If aList.Count > 0 = True Then
            If aList(0) Is Nothing Then
            Else
                txtInputF.Text = aList(0).ToString
            End If
        End If

        aList.Clear()
        aList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "OutputF")
        If aList.Count > 0 = True Then
            If aList(0) Is Nothing Then
            Else
                txtOutputF.Text = aList(0).ToString
            End If
        End If
        aList.Clear()

        ' These options are never read; cmdOK writes fixed nils in their slots instead.
        chkAddToDatabase.Visible = False
        Label1.Visible = False
        txtMaxSecRow.Visible = False
        chkAddHG.Visible = False
        Label2.Visible = False
        txtHG.Visible = False
        chkImpAln.Visible = False


    End Sub

    Private Sub cmdInputF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInputF.Click

        Dim strDXFExt As String = ".in"
        Dim strDWGName As String = txtInputF.Text

        ' Builds the default from the drawing's folder and name, so "site.dwg" in "C:\Jobs\"
        ' suggests "C:\Jobs\site.in".
        If strDWGName = "" Then
            strDWGName = CStr(Application.GetSystemVariable("DWGPREFIX")) & _
            System.IO.Path.GetFileNameWithoutExtension(CStr(Application.GetSystemVariable("DWGNAME"))) & strDXFExt
        End If

        ' Displays an OpenFileDialog so the user can select a file.
        Using openFileDialog1 As New OpenFileDialog()
            ' Both properties receive the full file path, not just its folder.
            openFileDialog1.InitialDirectory = strDWGName
            openFileDialog1.FileName = strDWGName
            openFileDialog1.Filter = "In files(in)|*.in"
            openFileDialog1.FilterIndex = 2
            openFileDialog1.RestoreDirectory = True

            If openFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                txtInputF.Text = openFileDialog1.FileName
            End If
        End Using

    End Sub

    Private Sub cmdOutputF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOutputF.Click
        ' ******************************************************************************
        Dim strIn As String = txtOutputF.Text
        ' ******************************************************************************
        Dim strDXFExt As String = ".csv"
        Dim strDWGName As String = txtOutputF.Text
        ' ******************************************************************************

        If strDWGName = "" Then
            ' Same default as the input browser but with ".csv", e.g. "C:\Jobs\site.csv".
            strDWGName = CStr(Application.GetSystemVariable("DWGPREFIX")) & _
            System.IO.Path.GetFileNameWithoutExtension(CStr(Application.GetSystemVariable("DWGNAME"))) & strDXFExt
        End If

        ' ******************************************************************************
        ' Displays a SaveFileDialog so the user can select a file.
        Using SaveFileDialog1 As New SaveFileDialog()
            SaveFileDialog1.InitialDirectory = strDWGName
            SaveFileDialog1.FileName = strDWGName
            SaveFileDialog1.Filter = strDXFExt & "  filess(in)|*" & strDXFExt
            SaveFileDialog1.FilterIndex = 2
            SaveFileDialog1.RestoreDirectory = True

            If SaveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                txtOutputF.Text = SaveFileDialog1.FileName
            End If
        End Using

    End Sub
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Frees the nil-only buffer from Load before the full result replaces it.
        qGL_RetVal.Dispose()
        qGL_RetVal = New ResultBuffer()
        ' The Lisp caller reads these entries by position, so their order must not change. With
        ' output unchecked, the list reads (input output nil nil nil 6.0 nil "1.000" T).
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))      'Add or Update ?
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtInputF.Text))        'Input File Name
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtOutputF.Text))       'Output File Name
        If chkOutputF.Checked = True Then                          'Output to File
            ' Emits T when the box is checked; the Checked value passed here is always True at
            ' this point.
            qGL_RetVal.Add(New TypedValue(LispDataType.T_atom, chkOutputF.Checked))
        Else
            qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        End If
        '' *********************************************************************************************************************************

        qGL_RetVal.Add(New TypedValue(LispDataType.Nil))                     'Add to LDD File Database
        qGL_RetVal.Add(New TypedValue(LispDataType.Nil))                     'Text String for Horizontal Grid

        '' *********************************************************************************************************************************
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, 6))        'Units display in Feet-Inches
        qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "1.000"))   'Vertical Exaggeration ***
        qGL_RetVal.Add(New TypedValue(LispDataType.T_atom))          'Absolute Elevations
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))    'Profile View Overrides
    End Sub
End Class
