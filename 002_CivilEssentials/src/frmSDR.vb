'#Region "Command Summary - To SDR"

'qSummary Name="Translates from the .IN file format to a .SDR format"
'qSummary Category="Field Mate"
'qSummary Keywords="ptno Desc files to sdr"
'10.0

'#End Region

Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
''' <summary>
''' Dialog that collects the input and output file paths, a point number and three check box
''' options, and hands them back as a nested LISP list. The caller fills qGL_Data with an
''' association list before showing the form; the Load handler reads defaults from it with
''' solleRen_CleanAssoc. OK replaces qGL_RetVal with the collected values, while Cancel leaves the
''' Nil placed there at load, so the caller can tell the two exits apart by reading qGL_RetVal after
''' the form closes.
''' </summary>
Public Class frmSDR

    ''' <summary>
    ''' Result handed back to the caller after the form closes: Nil from Load onward, replaced by
    ''' the nested list only when OK is pressed.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer
    ''' <summary>
    ''' Input association data that the caller must set before Load runs; keys read are ext, ext2,
    ''' PtNo, chkZ, chkMetric and chkUSFeet.
    ''' </summary>
    Public qGL_Data() As TypedValue
    ''' <summary>
    ''' Extensions taken from the ext and ext2 keys, kept so the browse buttons can rebuild default
    ''' names and filters later.
    ''' </summary>
    Private qGL_ExtIn, qGL_ExtOut As String

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Dim thisDwg As Database
        thisDwg = ceDatabase.GetCurDwg
        Try
            ' FindFile searches the host's support paths; when the help file is absent the
            ' exception falls to the empty Catch, so the button then does nothing.
            Dim HelpPath As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", thisDwg, FindFileHint.Default)
            'there was a .net 2.0 framework bug preventing us from hitting F1 on context sensative help for Assoc3d in acade
            'http://forums.autodesk.com/t5/NET/C-F1-does-not-work-in-context/td-p/2891645
            Help.ShowHelp(cmdHelp, HelpPath, "to_sdr")
        Catch ex As Exception
            'fail quietly - no helpfile found or whatever.
        End Try
    End Sub

    Private Sub frmSDR_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Starts the result as Nil so closing by Cancel or the window box returns nil rather than
        ' stale data.
        qGL_RetVal.Add(New TypedValue(CType(Autodesk.AutoCAD.Runtime.LispDataType.Nil, Integer)))

        Dim retval As New ArrayList
        retval.Clear()

        ' Item 0 of the returned list is used as the value; an empty list or a Nothing item leaves
        ' the control at its designer default.
        retval = solleRen_CleanAssoc(qGL_Data, "ext")
        If retval.Count > 0 Then
            If retval.Item(0) Is Nothing = False Then
                ' Default path is the drawing folder plus the drawing name with its extension
                ' swapped, e.g. C:\Jobs\Site.dwg with ext "in" gives C:\Jobs\Site.in.
                Dim strName As String = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX").ToString() & Path.GetFileNameWithoutExtension(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME").ToString()) & "." & CStr(retval.Item(0))
                txtFile.Text = strName
                qGL_ExtIn = retval.Item(0)
            End If
        End If

        retval.Clear()
        retval = solleRen_CleanAssoc(qGL_Data, "ext2")
        If retval.Count > 0 Then
            If retval.Item(0) Is Nothing = False Then
                Dim strName As String = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX").ToString() & Path.GetFileNameWithoutExtension(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME").ToString()) & "." & CStr(retval.Item(0))
                txtOutFile.Text = strName
                qGL_ExtOut = retval.Item(0)
            End If
        End If

        retval.Clear()
        retval = solleRen_CleanAssoc(qGL_Data, "PtNo")
        If retval.Count > 0 Then
            If retval.Item(0) Is Nothing = False Then
                txtPtNo.Text = retval.Item(0)
            End If
        End If

        retval.Clear()
        retval = solleRen_CleanAssoc(qGL_Data, "chkZ")
        If retval.Count > 0 Then
            If retval.Item(0) Is Nothing = False Then
                ' Setting Checked raises CheckedChanged only when the value actually changes.
                chkZ.Checked = retval.Item(0)
            End If
        End If

        retval.Clear()
        retval = solleRen_CleanAssoc(qGL_Data, "chkMetric")
        If retval.Count > 0 Then
            If retval.Item(0) Is Nothing = False Then
                ' When this turns chkMetric on, its CheckedChanged handler disables chkUSFeet, so
                ' the two stay consistent from load.
                chkMetric.Checked = retval.Item(0)
            End If
        End If

        retval.Clear()
        retval = solleRen_CleanAssoc(qGL_Data, "chkUSFeet")
        If retval.Count > 0 Then
            If retval.Item(0) Is Nothing = False Then
                chkUSFeet.Checked = retval.Item(0)
            End If
        End If

    End Sub

    Private Sub chkMetric_CheckedChanged(sender As Object, e As EventArgs) Handles chkMetric.CheckedChanged
        ' Unchecking metric re-enables chkUSFeet with whatever value it held before.
        chkUSFeet.Enabled = Not chkMetric.Checked
    End Sub

    Private Sub cmdFile_Click(sender As Object, e As EventArgs) Handles cmdFile.Click

        'set initial dir
        Dim strName As String = txtFile.Text
        If strName = "" Then
            ' An empty box falls back to the same drawing-based default name that Load builds.
            strName = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX").ToString() & Path.GetFileNameWithoutExtension(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME").ToString()) & "." & qGL_ExtIn
        End If

        Dim dlg As New OpenFileDialog

        dlg.InitialDirectory = strName
        dlg.FileName = strName
        dlg.Filter = "In files(in)|*.in"
        dlg.FilterIndex = 2
        dlg.RestoreDirectory = True
        ' This later assignment replaces the earlier Filter, so the dialog offers only the
        ' qGL_ExtIn pattern.
        dlg.Filter = "Fle In(" & qGL_ExtIn & ")|*." & qGL_ExtIn

        ' Cancelling the dialog leaves txtFile unchanged.
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtFile.Text = dlg.FileName
        End If
        If dlg IsNot Nothing Then
            dlg.Dispose()
        End If

    End Sub

    Private Sub cmdOutFile_Click(sender As Object, e As EventArgs) Handles cmdOutFile.Click

        Dim dlg As New SaveFileDialog
        Dim onGo As Boolean = True
        Dim fname As String = txtOutFile.Text
        ' A name with no folder part gives an empty directory, which Directory.Exists rejects, so
        ' the message appears and no dialog opens.
        If txtOutFile.Text <> "" Then
            Dim fPath As String = Path.GetDirectoryName(fname)
            Dim fBase As String = Path.GetFileName(fname)

            If Directory.Exists(fPath) = False Then
                MsgBox("Directory doesn't exist")
                onGo = False
            Else
                dlg.InitialDirectory = fPath
            End If
        Else
            dlg.InitialDirectory = "c:\"
        End If

        If onGo = True Then
            dlg.Filter = "File Out(" & qGL_ExtOut & ")|*." & qGL_ExtOut
            dlg.FileName = fname
            ' The dialog result isn't checked, so the box takes whatever FileName holds once the
            ' dialog closes.
            dlg.ShowDialog()
            txtOutFile.Text = dlg.FileName
        End If
        If dlg IsNot Nothing Then
            dlg.Dispose()
        End If
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click

        ' Disposes the Nil buffer from Load before building the real result.
        qGL_RetVal.Dispose()
        qGL_RetVal = New ResultBuffer
        ' Outer list opener; the matching closer is the final ListEnd, giving a list of
        ' two-element lists such as (("txtFile" "C:\Jobs\Site.in") ... ("chkUSFeet" flag)).
        qGL_RetVal.Add(New TypedValue(CType(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin, Integer), -1))
        ' Each setting is written as its own sublist: opener, control name as Text, value, closer.
        qGL_RetVal.Add(New TypedValue(CType(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin, Integer), -1))
        qGL_RetVal.Add(New TypedValue(CType(Autodesk.AutoCAD.Runtime.LispDataType.Text, Integer), "txtFile"))
        qGL_RetVal.Add(New TypedValue(CType(Autodesk.AutoCAD.Runtime.LispDataType.Text, Integer), txtFile.Text))
        qGL_RetVal.Add(New TypedValue(CType(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd, Integer), -1))
        qGL_RetVal.Add(New TypedValue(CType(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin, Integer), -1))
        qGL_RetVal.Add(New TypedValue(CType(Autodesk.AutoCAD.Runtime.LispDataType.Text, Integer), "txtOutFile"))
        qGL_RetVal.Add(New TypedValue(CType(Autodesk.AutoCAD.Runtime.LispDataType.Text, Integer), txtOutFile.Text))
        qGL_RetVal.Add(New TypedValue(CType(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd, Integer), -1))
        qGL_RetVal.Add(New TypedValue(CType(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin, Integer), -1))
        qGL_RetVal.Add(New TypedValue(CType(Autodesk.AutoCAD.Runtime.LispDataType.Text, Integer), "txtPtNo"))
        qGL_RetVal.Add(New TypedValue(CType(Autodesk.AutoCAD.Runtime.LispDataType.Text, Integer), txtPtNo.Text))
        qGL_RetVal.Add(New TypedValue(CType(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd, Integer), -1))
        qGL_RetVal.Add(New TypedValue(CType(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin, Integer), -1))
        qGL_RetVal.Add(New TypedValue(CType(Autodesk.AutoCAD.Runtime.LispDataType.Text, Integer), "chkZ"))
        ' The check boxes go through solleRen_DxfBool rather than as Text, so their pairs hold a
        ' different value type from the path and point number pairs.
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkZ.Checked)))
        qGL_RetVal.Add(New TypedValue(CType(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd, Integer), -1))
        qGL_RetVal.Add(New TypedValue(CType(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin, Integer), -1))
        qGL_RetVal.Add(New TypedValue(CType(Autodesk.AutoCAD.Runtime.LispDataType.Text, Integer), "chkMetric"))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkMetric.Checked)))
        qGL_RetVal.Add(New TypedValue(CType(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd, Integer), -1))
        qGL_RetVal.Add(New TypedValue(CType(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin, Integer), -1))
        qGL_RetVal.Add(New TypedValue(CType(Autodesk.AutoCAD.Runtime.LispDataType.Text, Integer), "chkUSFeet"))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkUSFeet.Checked)))
        qGL_RetVal.Add(New TypedValue(CType(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd, Integer), -1))

        ' Closes the outer list; without it the LISP caller would receive an unbalanced list.
        qGL_RetVal.Add(New TypedValue(CType(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd, Integer), -1))
        ' The form closes only after qGL_RetVal is complete, so the caller reads the finished
        ' list.
        Me.Close()


    End Sub

End Class
