' Option Compare Text makes string comparisons such as basePath = "" case-insensitive for the
' whole form. The form gathers an input path, an output path, a point number and three options.
' When it loads, it reads starting values by key from qGL_Data, an array of LISP TypedValues,
' through solleRen_CleanAssoc, so the caller must fill qGL_Data before showing it. OK packs every
' control value into qGL_RetVal as a nested LISP list. Cancel closes without changing qGL_RetVal,
' so it still holds the single Nil added at load.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmSDR

    ''' <summary>
    ''' Return value the caller reads after the form closes: Nil unless OK rebuilt it.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer
    ''' <summary>
    ''' Input association data that the caller supplies; Load reads it and nothing else writes it.
    ''' </summary>
    Public qGL_Data() As TypedValue
    ''' <summary>
    ''' Extensions for the input and output files, taken from the "ext" and "ext2" keys; the browse
    ''' dialogs use them for their filters, and cmdFile_Click uses the input one for its default
    ''' path.
    ''' </summary>
    Private qGL_ExtIn As String
    Private qGL_ExtOut As String

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim oDwg As Database
        ' The current drawing's database lets FindFile search with that drawing's context.
        oDwg = ceDatabase.GetCurDwg

        ' The empty Catch ignores any failure to find or open the help file, so Help does nothing
        ' rather than raising an error.
        Try
            Dim solleRen_pathName As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", oDwg, FindFileHint.Default)

            Help.ShowHelp(cmdHelp, solleRen_pathName, "to_sdr")
        Catch ex As System.Exception

        End Try

    End Sub

    Private Sub frmSDR_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Seeds the result with Nil so that closing by Cancel or the window box returns nil to the
        ' caller.
        qGL_RetVal.Add(New TypedValue(LispDataType.Nil))

        Dim alCleaner As New ArrayList
        alCleaner.Clear()
        ' Only the first element of the returned list is used as the key's value; if it is missing
        ' or Nothing, the control keeps its designer default.
        alCleaner = solleRen_CleanAssoc(qGL_Data, "ext")

        If alCleaner.Count > 0 AndAlso alCleaner(0) IsNot Nothing Then
            ' The default path is the drawing folder plus the drawing name without its extension
            ' plus the stored extension, for example a drawing Site.dwg with ext "in" gives that
            ' folder's Site.in.
            Dim qGL_ExtStr As String = Application.GetSystemVariable("DWGPREFIX").ToString & IO.Path.GetFileNameWithoutExtension(Application.GetSystemVariable("DWGNAME").ToString) & "." & CStr(alCleaner(0))
            txtFile.Text = qGL_ExtStr
            qGL_ExtIn = CStr(alCleaner(0))
        End If


        alCleaner.Clear()
        alCleaner = solleRen_CleanAssoc(qGL_Data, "ext2")

        If alCleaner.Count > 0 AndAlso alCleaner(0) IsNot Nothing Then
            Dim qGL_ExtStr As String = Application.GetSystemVariable("DWGPREFIX").ToString & IO.Path.GetFileNameWithoutExtension(Application.GetSystemVariable("DWGNAME").ToString) & "." & CStr(alCleaner(0))
            txtOutFile.Text = qGL_ExtStr
            qGL_ExtOut = CStr(alCleaner(0))
        End If

        alCleaner.Clear()
        alCleaner = solleRen_CleanAssoc(qGL_Data, "PtNo")

        If alCleaner.Count > 0 AndAlso alCleaner(0) IsNot Nothing Then
            txtPtNo.Text = CStr(alCleaner(0))
        End If

        alCleaner.Clear()
        alCleaner = solleRen_CleanAssoc(qGL_Data, "chkZ")

        If alCleaner.Count > 0 AndAlso alCleaner(0) IsNot Nothing Then
            ' Setting chkMetric below raises chkMetric_CheckedChanged, so chkUSFeet's enabled
            ' state follows the loaded value.
            chkZ.Checked = CBool(alCleaner(0))
        End If

        alCleaner.Clear()
        alCleaner = solleRen_CleanAssoc(qGL_Data, "chkMetric")

        If alCleaner.Count > 0 AndAlso alCleaner(0) IsNot Nothing Then
            chkMetric.Checked = CBool(alCleaner(0))
        End If

        alCleaner.Clear()
        alCleaner = solleRen_CleanAssoc(qGL_Data, "chkUSFeet")

        If alCleaner.Count > 0 AndAlso alCleaner(0) IsNot Nothing Then
            chkUSFeet.Checked = CBool(alCleaner(0))
        End If

    End Sub

    Private Sub chkMetric_CheckedChanged(sender As Object, e As EventArgs) Handles chkMetric.CheckedChanged
        ' US feet applies only when metric is off, so checking metric disables it without clearing
        ' its checked state.
        chkUSFeet.Enabled = Not chkMetric.Checked
    End Sub

    Private Sub cmdFile_Click(sender As Object, e As EventArgs) Handles cmdFile.Click
        Dim basePath As String

        basePath = txtFile.Text
        If basePath = "" Then
            ' An empty box falls back to the same drawing-based path that Load builds from
            ' qGL_ExtIn.
            basePath = Application.GetSystemVariable("DWGPREFIX").ToString & IO.Path.GetFileNameWithoutExtension(Application.GetSystemVariable("DWGNAME").ToString) & "." & qGL_ExtIn
        End If

        Using ofd As New OpenFileDialog
            With ofd

                .InitialDirectory = basePath
                .FileName = basePath

                .Filter = "In files(in)|*.in"

                .FilterIndex = 2
                .RestoreDirectory = True
                ' This assignment replaces the earlier filter, so the dialog lists only files with
                ' the "ext" extension.
                .Filter = "Fle In(" & qGL_ExtIn & ")" & "|*." & qGL_ExtIn

                ' The text box changes only when the user confirms; Cancel keeps the previous
                ' path.
                If .ShowDialog = Windows.Forms.DialogResult.OK Then

                    Me.txtFile.Text = .FileName
                End If
            End With
        End Using


    End Sub

    Private Sub cmdOutFile_Click(sender As Object, e As EventArgs) Handles cmdOutFile.Click
        Dim lb_true As Boolean = True

        Using dr As New SaveFileDialog

            Dim outFileStr As String = txtOutFile.Text

            If txtOutFile.Text <> "" Then
                Dim outFile As String = IO.Path.GetDirectoryName(outFileStr)
                Dim filename As String = System.IO.Path.GetFileName(outFileStr)
                ' If a typed path names a folder that does not exist, the user gets a message and
                ' no dialog opens.
                If IO.Directory.Exists(outFile) = False Then
                    MsgBox("Directory doesn't exist")
                    lb_true = False
                Else
                    dr.InitialDirectory = outFile
                End If

            Else
                ' With no path typed, browsing starts at the C: drive root.
                dr.InitialDirectory = "c:\"
            End If

            ' If statement added to test if the folder exists.
            If lb_true = True Then
                dr.Filter = "File Out(" & qGL_ExtOut & ")" & "|*." & qGL_ExtOut
                dr.FileName = outFileStr
                dr.ShowDialog()

                Me.txtOutFile.Text = dr.FileName

            End If
        End Using

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' The Nil buffer from Load is disposed and replaced, so the caller receives only the list
        ' built here.
        qGL_RetVal.Dispose()
        qGL_RetVal = New ResultBuffer
        ' The result has the shape (("txtFile" path) ("txtOutFile" path) ("txtPtNo" text) ("chkZ"
        ' flag) ("chkMetric" flag) ("chkUSFeet" flag)), with each pair held as a two-item list
        ' rather than a dotted pair.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

        'Inputs
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtFile"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtFile.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtOutFile"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtOutFile.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtPtNo"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtPtNo.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkZ"))
        ' Check boxes are passed through solleRen_DxfBool rather than as Text values.
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkZ.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkMetric"))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkMetric.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkUSFeet"))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkUSFeet.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        ' Closes the outer list opened first; every ListBegin above has a matching ListEnd.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        Me.Close()
    End Sub

End Class
