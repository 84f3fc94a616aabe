' Runs a dialog that collects curb and gutter offsets and height deltas, plus surface choices, for
' editing feature lines by delta, and hands them back as a ResultBuffer. A caller can set
' Arguments to prefill the controls, show the form, and then read Arguments. OK validates the
' fields and hides the form with ReturnCode "OK". Cancel only hides it. Reading Arguments builds
' the buffer from ReturnCode and the current control values. Load and Save copy the six numeric
' fields to and from the "parkingisland" section of an INI file. Option Compare Text makes the
' string "=" tests here ignore case.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports CivilEssentials.Base
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop
Imports CivilEssentials.Org.Mentalis.Files
Imports System.Windows.Forms.DialogResult

Public Class frmEditFeatureLinesByDelta

    ''' <summary>
    ''' Filled from the active Civil document on Load and used to list its surfaces.
    ''' </summary>
    Public Doc As UiLand.AeccDocument
    Private _Arguments As ResultBuffer
    ''' <summary>
    ''' Set only by cmdOk after every check passes, and read by MakeReturnArguments to choose
    ''' between the OK and CANCEL buffers.
    ''' </summary>
    Private ReturnCode As String

    ''' <summary>
    ''' Fills both surface lists with the same names in document order, so an index means the same
    ''' surface in either list.
    ''' </summary>
    Private Sub frmParkingIslands_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Doc = ceApp.AeccCOMApp.ActiveDocument

        Dim surf As AeccSurface
        lstSurfs.Items.Clear()
        For Each surf In Doc.Surfaces
            lstSurfs.Items.Add(surf.Name)
            lstSurfs2.Items.Add(surf.Name)
        Next

        'make default selection the first surface in the list
        If lstSurfs.Items.Count > 0 Then
            lstSurfs.SelectedIndex = 0
        End If

        'make default selection the second surface in the list
        If lstSurfs2.Items.Count > 1 Then
            ' With exactly one surface, lstSurfs2 is left without a default selection.
            lstSurfs2.SelectedIndex = 1
        End If

    End Sub
    ''' <summary>
    ''' The checks run in order, and the first failure shows its message and leaves the form open
    ''' with ReturnCode unchanged.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles cmdOk.Click

        'first make sure all textboxes are numeric
        If Not IsNumeric(txtGutterOffset.Text) Then
            MsgBox("Gutter Offset must be numeric")
            Exit Sub
        End If
        If Not IsNumeric(txtGutterDelta.Text) Then
            MsgBox("Gutter height must be numeric")
            Exit Sub
        End If
        If Not IsNumeric(txtFaceOffset.Text) Then
            MsgBox("Curb Face Offset must be numeric")
            Exit Sub
        End If
        If Not IsNumeric(txtFaceDelta.Text) Then
            MsgBox("Curb Face Height must be numeric")
            Exit Sub
        End If
        If Not IsNumeric(txtBackOffset.Text) Then
            MsgBox("Back of Gutter Offset must be numeric")
            Exit Sub
        End If
        If Not IsNumeric(txtBackDelta.Text) Then
            MsgBox("Back of Curb Height must be numeric")
            Exit Sub
        End If


        'make sure the surface for front lot line is not the same as the one we're adding points to
        If lstSurfs.Text = lstSurfs2.Text And chkAddFeatureLineToSurface.Checked = True Then
            MsgBox("The surface for Front property line cannot be the same surface that you selected to add the featurelines too. ")
            Exit Sub
        End If

        ReturnCode = "OK"
        ' Hiding rather than closing keeps the controls available, so the Arguments getter can
        ' still read them afterwards.
        Me.Hide()

    End Sub
    ''' <summary>
    ''' Builds a new buffer on every call. On OK the groups go in this order: returncode,
    ''' addtosurface, elevfromsurface, the six decimal values, surface, surfaceforfrontpl.
    ''' </summary>
    Private Sub MakeReturnArguments()

        'all
        _Arguments = New ResultBuffer

        'Now add command specific arguments.
        If ReturnCode = "OK" Then

            ceResultBuffer.AddStringToResult(_Arguments, "returncode", "OK")

            'do we add the featurelines to the surface?
            If chkAddFeatureLineToSurface.Checked = True Then
                ' The CDec conversions below depend on cmdOk having already passed IsNumeric for
                ' each text box, and this branch is reached only after that.
                ceResultBuffer.AddBooleanToResult(_Arguments, "addtosurface", True)
            Else
                ceResultBuffer.AddBooleanToResult(_Arguments, "addtosurface", False)
            End If

            'do we add surface elev label from surface?
            If chkAddSurfaceElevLabel.Checked = True Then
                ceResultBuffer.AddBooleanToResult(_Arguments, "elevfromsurface", True)
            Else
                ceResultBuffer.AddBooleanToResult(_Arguments, "elevfromsurface", False)
            End If

            'add the gutter offset
            ceResultBuffer.AddDecimalToResult(_Arguments, "gutteroffset", CDec(txtGutterOffset.Text))

            'add the gutter delta
            ceResultBuffer.AddDecimalToResult(_Arguments, "gutterdelta", CDec(txtGutterDelta.Text))

            'add the face offset
            ceResultBuffer.AddDecimalToResult(_Arguments, "faceoffset", CDec(txtFaceOffset.Text))

            'add the face delta
            ceResultBuffer.AddDecimalToResult(_Arguments, "facedelta", CDec(txtFaceDelta.Text))

            'add the back offset
            ceResultBuffer.AddDecimalToResult(_Arguments, "backoffset", CDec(txtBackOffset.Text))

            'add the back delta
            ceResultBuffer.AddDecimalToResult(_Arguments, "backdelta", CDec(txtBackDelta.Text))

            ' lstSurfs.Text is sent even when lstSurfs is disabled because neither checkbox is
            ' ticked.
            ceResultBuffer.AddStringToResult(_Arguments, "surface", lstSurfs.Text)

            ' The Arguments setter does not read this group back, so lstSurfs2 keeps its Load
            ' default when the form is prefilled.
            ceResultBuffer.AddStringToResult(_Arguments, "surfaceforfrontpl", lstSurfs2.Text)

        Else

            ' Both Cancel and a validation failure followed by closing the form end up here, with
            ' only returncode in the buffer.
            ceResultBuffer.AddStringToResult(_Arguments, "returncode", "CANCEL")

        End If

    End Sub
    ''' <summary>
    ''' ReturnCode is left as it is, so the buffer reports OK only if cmdOk earlier finished its
    ''' checks.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Hide()
    End Sub
    Private Sub cmdLoad_Click(sender As Object, e As EventArgs) Handles cmdLoad.Click

        Dim assemblyPath As String = System.Reflection.Assembly.GetExecutingAssembly.GetName.CodeBase
        assemblyPath = assemblyPath.Substring(8)
        assemblyPath = assemblyPath.Replace("/", "\")

        ' Gives the assembly's folder, for example "C:\Tools\", which the dialog opens in.
        Dim dir As String = Me.GetDirFromPath(assemblyPath)

        Dim Path1 As String = System.IO.Path.GetFullPath(assemblyPath)
        Dim Path2 As String = System.IO.Path.GetDirectoryName(assemblyPath)


        Dim OpenFileDialog1 As New OpenFileDialog()

        With OpenFileDialog1
            .InitialDirectory = dir
            .FileName = "IslandSettings.INI"
            .Filter = "INI files (*.ini)|*.ini|All files (*.*)|*.*"
            .FilterIndex = 1
            ' Restores the process's current directory after the dialog closes, so picking a file
            ' does not change later relative paths.
            .RestoreDirectory = True
            If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Dim FileName As String = .FileName
                ' A name with any other extension gets ".ini" appended only when no file exists
                ' under the chosen name, so an existing "set.txt" is read as is.
                If Not System.IO.Path.GetExtension(FileName).ToLower = ".ini" AndAlso Not System.IO.File.Exists(FileName) Then
                    FileName = FileName & ".ini"
                End If
                Dim ini As New IniReader(FileName)

                ' The section and key names match those written by cmdSave, so a saved file loads
                ' back into the same fields. Checkboxes and surfaces are not stored.
                txtGutterOffset.Text = ini.ReadString("parkingisland", "gutter_offset")
                txtGutterDelta.Text = ini.ReadString("parkingisland", "gutter_delta")
                txtFaceOffset.Text = ini.ReadString("parkingisland", "face_offset")
                txtFaceDelta.Text = ini.ReadString("parkingisland", "face_delta")
                txtBackOffset.Text = ini.ReadString("parkingisland", "back_offset")
                txtBackDelta.Text = ini.ReadString("parkingisland", "back_delta")

            End If
        End With

        If OpenFileDialog1 IsNot Nothing Then
            OpenFileDialog1.Dispose()
        End If

    End Sub
    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click

        Dim assemblyPath As String = System.Reflection.Assembly.GetExecutingAssembly.GetName.CodeBase
        assemblyPath = assemblyPath.Substring(8)
        assemblyPath = assemblyPath.Replace("/", "\")

        Dim dir As String = Me.GetDirFromPath(assemblyPath)

        Dim Path1 As String = System.IO.Path.GetFullPath(assemblyPath)
        Dim Path2 As String = System.IO.Path.GetDirectoryName(assemblyPath)


        Dim SaveFileDialog1 As New SaveFileDialog()

        With SaveFileDialog1
            .InitialDirectory = dir
            .FileName = "IslandSettings.INI"
            .Filter = "INI files (*.ini)|*.ini|All files (*.*)|*.*"
            .FilterIndex = 1
            .RestoreDirectory = True
            If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Dim FileName As String = .FileName
                ' Save appends ".ini" to any other extension whether or not the file exists. For
                ' example, "set.txt" becomes "set.txt.ini", unlike the Load path.
                If Not System.IO.Path.GetExtension(FileName).ToLower = ".ini" Then
                    FileName = FileName & ".ini"
                End If
                ' Writes through the same IniReader type that Load uses, one key per text box,
                ' using the raw text without validation.
                Dim ini As New IniReader(FileName)
                ini.Write("parkingisland", "gutter_offset", txtGutterOffset.Text)
                ini.Write("parkingisland", "gutter_delta", txtGutterDelta.Text)
                ini.Write("parkingisland", "face_offset", txtFaceOffset.Text)
                ini.Write("parkingisland", "face_delta", txtFaceDelta.Text)
                ini.Write("parkingisland", "back_offset", txtBackOffset.Text)
                ini.Write("parkingisland", "back_delta", txtBackDelta.Text)

            End If
        End With


        If SaveFileDialog1 IsNot Nothing Then
            SaveFileDialog1.Dispose()
        End If

    End Sub
    ''' <summary>
    ''' Returns the path up to and including its last backslash. For example, "C:\a\b.dll" gives
    ''' "C:\a\". With no backslash, LastIndexOf returns -1, the length is 0 and the result is "". An
    ''' exception, such as a null path, also returns "".
    ''' </summary>
    Public Function GetDirFromPath(ByVal path As String) As String
        Try
            Dim length As Integer = path.LastIndexOf("\") + 1
            Return path.Substring(0, length)
        Catch ex As Exception
            Return ""
        End Try
    End Function
    Private Sub chkElevFromSurface_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddSurfaceElevLabel.CheckedChanged
        ' The surface list is needed whenever either option uses a surface, so it is enabled if
        ' either checkbox is ticked. Both checkbox handlers share this rule.
        lstSurfs.Enabled = chkAddSurfaceElevLabel.Checked Or chkAddFeatureLineToSurface.Checked
    End Sub
    Private Sub chkAddFeatureLineToSurface_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddFeatureLineToSurface.CheckedChanged
        lstSurfs.Enabled = chkAddSurfaceElevLabel.Checked Or chkAddFeatureLineToSurface.Checked
    End Sub
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Dim CurDwg As Database
        CurDwg = ceDatabase.GetCurDwg
        Try
            ' FindFile searches the host application's support paths. Any exception from the
            ' lookup or from ShowHelp is swallowed, so a missing help file does nothing visible.
            Dim filename As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", CurDwg, FindFileHint.Default)
            Help.ShowHelp(cmdHelp, filename, "featurelinebydelta.htm")

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Get rebuilds the buffer from the controls on every read. Set stores the given buffer and
    ''' prefills the controls from it.
    ''' </summary>
    Public Property Arguments As ResultBuffer
        Get
            MakeReturnArguments()
            Return (_Arguments)
        End Get
        Set(value As ResultBuffer)

            ' The stored buffer is kept only until the next Get, which replaces it with a freshly
            ' built one.
            _Arguments = value

            Dim TmpResultBuffer As ResultBuffer

            'get the AddSurfaceElevLabel value if found
            TmpResultBuffer = ceResultBuffer.GetGroup(_Arguments, "elevfromsurface")
            ' For each key, a missing group leaves that control at its current value. A group that
            ' is found supplies its first value.
            If Not TmpResultBuffer Is Nothing Then
                chkAddSurfaceElevLabel.Checked = CBool(TmpResultBuffer.AsArray(0).Value)
            End If

            TmpResultBuffer = ceResultBuffer.GetGroup(_Arguments, "addtosurface")
            If Not TmpResultBuffer Is Nothing Then
                chkAddFeatureLineToSurface.Checked = CBool(TmpResultBuffer.AsArray(0).Value)
            End If

            'gutteroffset
            TmpResultBuffer = ceResultBuffer.GetGroup(_Arguments, "gutteroffset")
            If Not TmpResultBuffer Is Nothing Then
                ' Stored decimals are turned back into text, so they pass the IsNumeric checks
                ' again on OK.
                txtGutterOffset.Text = CStr(TmpResultBuffer.AsArray(0).Value)
            End If

            'gutterdelta
            TmpResultBuffer = ceResultBuffer.GetGroup(_Arguments, "gutterdelta")
            If Not TmpResultBuffer Is Nothing Then
                txtGutterDelta.Text = CStr(TmpResultBuffer.AsArray(0).Value)
            End If

            'faceoffset
            TmpResultBuffer = ceResultBuffer.GetGroup(_Arguments, "faceoffset")
            If Not TmpResultBuffer Is Nothing Then
                txtFaceOffset.Text = CStr(TmpResultBuffer.AsArray(0).Value)
            End If

            'facedelta
            TmpResultBuffer = ceResultBuffer.GetGroup(_Arguments, "facedelta")
            If Not TmpResultBuffer Is Nothing Then
                txtFaceDelta.Text = CStr(TmpResultBuffer.AsArray(0).Value)
            End If

            'backoffset
            TmpResultBuffer = ceResultBuffer.GetGroup(_Arguments, "backoffset")
            If Not TmpResultBuffer Is Nothing Then
                txtBackOffset.Text = CStr(TmpResultBuffer.AsArray(0).Value)
            End If

            'backdelta
            TmpResultBuffer = ceResultBuffer.GetGroup(_Arguments, "backdelta")
            If Not TmpResultBuffer Is Nothing Then
                txtBackDelta.Text = CStr(TmpResultBuffer.AsArray(0).Value)
            End If

            'surface
            TmpResultBuffer = ceResultBuffer.GetGroup(_Arguments, "surface")
            If Not TmpResultBuffer Is Nothing Then
                ' Only the main surface list is restored from the buffer.
                lstSurfs.Text = CStr(TmpResultBuffer.AsArray(0).Value)
            End If


        End Set
    End Property

End Class
