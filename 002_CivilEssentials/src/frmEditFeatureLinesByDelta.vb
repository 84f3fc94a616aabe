' Presents a dialog that gathers three offset/height pairs for curb, gutter and back edges, two
' surface choices and two options, then hands them back as a ResultBuffer. A caller can set
' Arguments to prefill the controls, show the form, and then read Arguments, whose getter rebuilds
' the buffer from the controls. Only a validated OK click sets ReturnCode to "OK", so every other
' exit yields a cancel buffer. Load fills both surface lists from the active Civil document. The
' six offset and delta values can be saved to or loaded from the "parkingisland" section of an INI
' file.
Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.EditorInput
Public Class frmEditFeatureLinesByDelta
    Inherits System.Windows.Forms.Form
    Public Doc As Autodesk.AECC.Interop.UiLand.AeccDocument
    ''' <summary>
    ''' Holds the buffer given to the setter until the getter replaces it with a freshly built one,
    ''' so the incoming buffer is never returned.
    ''' </summary>
    Dim _Arguments As ResultBuffer
    ''' <summary>
    ''' Stays Nothing unless cmdOk passes validation, which is what makes a cancelled or closed
    ''' dialog report CANCEL.
    ''' </summary>
    Dim ReturnCode As String

    Private Sub frmParkingIslands_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Doc = ceApp.AeccCOMApp.ActiveDocument
        lstSurfs.Items.Clear()
        ' Both lists receive the same surface names in the document's order, so an index means the
        ' same surface in each.
        For Each Surf As AeccSurface In Doc.Surfaces
            lstSurfs.Items.Add(Surf.Name)
            lstSurfs2.Items.Add(Surf.Name)
        Next
        ' By default the first surface is picked for lstSurfs and the second for lstSurfs2; with a
        ' single surface, lstSurfs2 is left without a selection.
        If lstSurfs.Items.Count > 0 Then
            lstSurfs.SelectedIndex = 0
        End If
        If lstSurfs2.Items.Count > 1 Then
            lstSurfs2.SelectedIndex = 1
        End If

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ' Fields are checked in order and only the first failure is reported; the form stays open
        ' so the user can correct it.
        If Not IsNumeric(txtGutterOffset.Text) Then
            MsgBox("Gutter Offset must be numeric")
        ElseIf Not IsNumeric(txtGutterDelta.Text) Then
            MsgBox("Gutter height must be numeric")
        ElseIf Not IsNumeric(txtFaceOffset.Text) Then
            MsgBox("Curb Face Offset must be numeric")
        ElseIf Not IsNumeric(txtFaceDelta.Text) Then
            MsgBox("Curb Face Height must be numeric")
        ElseIf Not IsNumeric(txtBackOffset.Text) Then
            MsgBox("Back of Gutter Offset must be numeric")
        ElseIf Not IsNumeric(txtBackDelta.Text) Then
            MsgBox("Back of Curb Height must be numeric")
        ElseIf (lstSurfs.Text = lstSurfs2.Text) And (chkAddFeatureLineToSurface.Checked = True) Then
            MsgBox("The surface for Front property line cannot be the same surface that you selected to add the featurelines too. ")
        Else
            ReturnCode = "OK"
            ' Hiding instead of closing keeps the form and its control values alive for the
            ' Arguments getter to read afterwards.
            Me.Hide()
        End If

    End Sub

    Private Sub MakeReturnArguments()
        ' Each call starts a new buffer, so any earlier contents of _Arguments are dropped.
        _Arguments = New ResultBuffer()
        If ReturnCode = "OK" Then
            'so we need to add stuff to the _Arguments result buffer.
            ceResultBuffer.AddStringToResult(_Arguments, "returncode", "OK")
            If chkAddFeatureLineToSurface.Checked Then
                ceResultBuffer.AddBooleanToResult(_Arguments, "addtosurface", True)
            Else
                ceResultBuffer.AddBooleanToResult(_Arguments, "addtosurface", False)
            End If
            If chkAddSurfaceElevLabel.Checked Then
                ceResultBuffer.AddBooleanToResult(_Arguments, "elevfromsurface", True)
            Else
                ceResultBuffer.AddBooleanToResult(_Arguments, "elevfromsurface", False)
            End If

            ' CDec depends on the IsNumeric checks in cmdOk having passed; for example, the text
            ' "0.5" is stored as the decimal 0.5.
            ceResultBuffer.AddDecimalToResult(_Arguments, "gutteroffset", CDec(txtGutterOffset.Text))
            ceResultBuffer.AddDecimalToResult(_Arguments, "gutterdelta", CDec(txtGutterDelta.Text))
            ceResultBuffer.AddDecimalToResult(_Arguments, "faceoffset", CDec(txtFaceOffset.Text))
            ceResultBuffer.AddDecimalToResult(_Arguments, "facedelta", CDec(txtFaceDelta.Text))
            ceResultBuffer.AddDecimalToResult(_Arguments, "backoffset", CDec(txtBackOffset.Text))
            ceResultBuffer.AddDecimalToResult(_Arguments, "backdelta", CDec(txtBackDelta.Text))

            ' Surfaces are passed by name, taken from the list text, so no selection sends an
            ' empty string.
            ceResultBuffer.AddStringToResult(_Arguments, "surface", lstSurfs.Text)
            ceResultBuffer.AddStringToResult(_Arguments, "surfaceforfrontpl", lstSurfs2.Text)
        Else
            ' A cancel buffer carries only the return code and no values.
            ceResultBuffer.AddStringToResult(_Arguments, "returncode", "CANCEL")
        End If
    End Sub
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Hide()
    End Sub

    Private Sub cmdLoad_Click(sender As Object, e As EventArgs) Handles cmdLoad.Click

        Dim code_str As String = Reflection.Assembly.GetExecutingAssembly.GetName().CodeBase
        code_str = code_str.Substring(8)   ' Remove 'file:///'.
        code_str = code_str.Replace("/", "\")
        Dim execDir As String = GetDirFromPath(code_str)
        Dim fullPath As String = System.IO.Path.GetFullPath(code_str)
        Dim assemblyFolder As String = System.IO.Path.GetDirectoryName(code_str)

        Dim OpenFileDialog1 As New OpenFileDialog()
        OpenFileDialog1.InitialDirectory = execDir
        ' The dialog opens in the assembly's folder and suggests this file name.
        OpenFileDialog1.FileName = "IslandSettings.INI"
        OpenFileDialog1.Filter = "INI files (*.ini)|*.ini|All files (*.*)|*.*"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.RestoreDirectory = True

        If (OpenFileDialog1.ShowDialog() = DialogResult.OK) Then
            Dim filename As String = OpenFileDialog1.FileName

            ' Any other extension gets ".ini" appended only when no file exists under the chosen
            ' name, so an existing "x.txt" is read as is.
            If System.IO.Path.GetExtension(filename).ToLower <> ".ini" AndAlso Not System.IO.File.Exists(filename) Then filename = filename & ".ini"
            ' Loaded values are copied into the text boxes unchecked; they are validated only when
            ' OK is clicked.
            Dim INI As New Org.Mentalis.Files.IniReader(filename)

            ' read strings
            txtGutterOffset.Text = INI.ReadString("parkingisland", "gutter_offset")
            txtGutterDelta.Text = INI.ReadString("parkingisland", "gutter_delta")
            txtFaceOffset.Text = INI.ReadString("parkingisland", "face_offset")
            txtFaceDelta.Text = INI.ReadString("parkingisland", "face_delta")
            txtBackOffset.Text = INI.ReadString("parkingisland", "back_offset")
            txtBackDelta.Text = INI.ReadString("parkingisland", "back_delta")

        End If
        OpenFileDialog1.Dispose()

    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click

        Dim code_str As String = Reflection.Assembly.GetExecutingAssembly.GetName().CodeBase
        code_str = code_str.Substring(8)   ' Remove 'file:///'.
        code_str = code_str.Replace("/", "\")
        Dim execDir As String = GetDirFromPath(code_str)
        Dim fullPath As String = System.IO.Path.GetFullPath(code_str)
        Dim assemblyFolder As String = System.IO.Path.GetDirectoryName(code_str)

        Dim SaveFileDialog1 As New SaveFileDialog()
        SaveFileDialog1.InitialDirectory = execDir
        SaveFileDialog1.FileName = "IslandSettings.INI"
        SaveFileDialog1.Filter = "INI files (*.ini)|*.ini|All files (*.*)|*.*"
        SaveFileDialog1.FilterIndex = 1
        SaveFileDialog1.RestoreDirectory = True

        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim filename As String = SaveFileDialog1.FileName
            ' Unlike loading, saving always appends ".ini" unless that is already the extension,
            ' so "a.txt" becomes "a.txt.ini".
            If System.IO.Path.GetExtension(filename).ToLower <> ".ini" Then filename = filename & ".ini"
            ' The same IniReader class is used for writing; the keys match those read in
            ' cmdLoad_Click, so a saved file can be loaded back.
            Dim INI As New Org.Mentalis.Files.IniReader(filename)

            ' write strings
            INI.Write("parkingisland", "gutter_offset", txtGutterOffset.Text)
            INI.Write("parkingisland", "gutter_delta", txtGutterDelta.Text)
            INI.Write("parkingisland", "face_offset", txtFaceOffset.Text)
            INI.Write("parkingisland", "face_delta", txtFaceDelta.Text)
            INI.Write("parkingisland", "back_offset", txtBackOffset.Text)
            INI.Write("parkingisland", "back_delta", txtBackDelta.Text)

        End If
        SaveFileDialog1.Dispose()

    End Sub

    ''' <summary>
    ''' Returns the folder of the file or link
    ''' </summary>
    ''' <param name="path">File or link</param>
    ''' <returns>The path without file or link name</returns>
    Public Function GetDirFromPath(ByVal path As String) As String
        Try
            ' Everything up to and including the last backslash is kept, so "C:\x\y.dll" gives
            ' "C:\x\"; with no backslash LastIndexOf returns -1 and the result is an empty string.
            GetDirFromPath = path.Substring(0, path.LastIndexOf("\") + 1)
        Catch ex As Exception
            ' A Nothing path throws inside the Try and also yields an empty string.
            GetDirFromPath = ""
        End Try
    End Function

    Private Sub chkElevFromSurface_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddSurfaceElevLabel.CheckedChanged
        ' lstSurfs matters only when at least one of the two options uses a surface, so its
        ' enabled state follows both check boxes; the handler below does the same.
        lstSurfs.Enabled = chkAddSurfaceElevLabel.Checked Or chkAddFeatureLineToSurface.Checked
    End Sub

    Private Sub chkAddFeatureLineToSurface_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddFeatureLineToSurface.CheckedChanged
        lstSurfs.Enabled = chkAddSurfaceElevLabel.Checked Or chkAddFeatureLineToSurface.Checked
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim acCurDb As Database = ceDatabase.GetCurDwg()
        Try
            Dim helpFile As String
            ' The help file is looked up through the host's file search for the current drawing,
            ' and any failure there or in ShowHelp is ignored so the dialog keeps working.
            helpFile = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", acCurDb, FindFileHint.Default)
            Help.ShowHelp(Me.cmdHelp, helpFile, "featurelinebydelta.htm")
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' The setter copies each group it finds into its control, and a missing key leaves that
    ''' control unchanged; "returncode" and "surfaceforfrontpl" are not read back.
    ''' </summary>
    Public Property Arguments As ResultBuffer
        Set(Value As ResultBuffer)
            _Arguments = Value
            Dim ptrRb As ResultBuffer

            ptrRb = ceResultBuffer.GetGroup(_Arguments, "elevfromsurface")
            If ptrRb IsNot Nothing Then
                ' Only the first value of each group is used, converted with CBool or CStr.
                chkAddSurfaceElevLabel.Checked = CBool(ptrRb.AsArray(0).Value)
            End If

            ptrRb = ceResultBuffer.GetGroup(_Arguments, "addtosurface")
            If ptrRb IsNot Nothing Then
                chkAddFeatureLineToSurface.Checked = CBool(ptrRb.AsArray(0).Value)
            End If

            ptrRb = ceResultBuffer.GetGroup(_Arguments, "gutteroffset")
            If ptrRb IsNot Nothing Then
                txtGutterOffset.Text = CStr(ptrRb.AsArray(0).Value)
            End If


            ptrRb = ceResultBuffer.GetGroup(_Arguments, "gutterdelta")
            If ptrRb IsNot Nothing Then
                txtGutterDelta.Text = CStr(ptrRb.AsArray(0).Value)
            End If

            ptrRb = ceResultBuffer.GetGroup(_Arguments, "faceoffset")
            If ptrRb IsNot Nothing Then
                txtFaceOffset.Text = CStr(ptrRb.AsArray(0).Value)
            End If

            ptrRb = ceResultBuffer.GetGroup(_Arguments, "facedelta")
            If ptrRb IsNot Nothing Then
                txtFaceDelta.Text = CStr(ptrRb.AsArray(0).Value)
            End If

            ptrRb = ceResultBuffer.GetGroup(_Arguments, "backoffset")
            If ptrRb IsNot Nothing Then
                txtBackOffset.Text = CStr(ptrRb.AsArray(0).Value)
            End If

            ptrRb = ceResultBuffer.GetGroup(_Arguments, "backdelta")
            If ptrRb IsNot Nothing Then
                txtBackDelta.Text = CStr(ptrRb.AsArray(0).Value)
            End If

            ptrRb = ceResultBuffer.GetGroup(_Arguments, "surface")
            If ptrRb IsNot Nothing Then
                ' Only lstSurfs is restored from the buffer; lstSurfs2 keeps whatever selection it
                ' already has.
                lstSurfs.Text = CStr(ptrRb.AsArray(0).Value)
            End If
        End Set
        Get
            ' Every read rebuilds the buffer from the current control values and ReturnCode, so
            ' reading it twice gives two equal but separate buffers.
            Call MakeReturnArguments()
            Return _Arguments
        End Get
    End Property

End Class
