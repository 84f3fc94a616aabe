' Collects parking island curb settings: an offset and height for the gutter, curb face and back
' of curb, a layer for each, two check boxes and a surface. A caller passes a ResultBuffer to
' Arguments, and its setter copies named groups into the controls. Load then fills the surface and
' layer lists from the active drawing and applies the arguments again. OK checks the six numeric
' boxes, records "OK" and hides the form, and reading Arguments afterward rebuilds the buffer from
' the controls. Load and Save move the same values to and from the "parkingisland" section of an
' INI file.
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop
Imports Autodesk.AUTOCAD.Interop
Imports Autodesk.AutoCad.Interop.Common
Imports Autodesk.AutoCAD.DatabaseServices
Imports CivilEssentials.Org.Mentalis.Files
Imports system.reflection

Public Class frmParkingIslands

    ''' <summary>
    ''' Set in Load from the active document and used only to list its surfaces.
    ''' </summary>
    Public Doc As Autodesk.AECC.Interop.UiLand.AeccDocument
    ''' <summary>
    ''' Holds the caller's buffer until the Arguments getter replaces it with the outgoing one.
    ''' </summary>
    Private _Arguments As ResultBuffer
    ''' <summary>
    ''' Set to "OK" only by the OK button once every numeric box has passed; any other value,
    ''' including Nothing, makes the getter build a CANCEL result.
    ''' </summary>
    Private ReturnCode As String

    ''' <summary>
    ''' Name of the drawing's current layer when the form loaded, used to preselect all three layer
    ''' lists and as the INI fallback for missing layer keys.
    ''' </summary>
    Private Layer_CurSelection As String

    Public Sub New()

        ' Initialize UI Elements
        InitializeComponent()

    End Sub


    ''' <summary>
    ''' Accepts and Returns the dynamic arguments passed to/from the form
    ''' </summary>
    Public Property Arguments() As ResultBuffer
        Get
            ' Reading the property has a side effect: it discards the incoming buffer and rebuilds
            ' it from the controls, so it should be read once the form has been hidden.
            MakeReturnArguments()
            Return _Arguments
        End Get
        Set(ByVal value As ResultBuffer)

            ' The buffer is kept so Load can pass it through this setter again after the lists are
            ' filled.
            _Arguments = value

            Dim trb As ResultBuffer ' temp result buffer to hold the return args
            ' Each group is optional and only its first value is used; a missing group leaves the
            ' control as it is, so defaults come from the designer or from Load.
            trb = ceResultBuffer.GetGroup(_Arguments, "elevfromsurface")
            If Not trb Is Nothing Then Me.chkElevFromSurface.Checked = CBool(trb.AsArray(0).Value)

            trb = ceResultBuffer.GetGroup(_Arguments, "addtosurface")
            If Not trb Is Nothing Then Me.chkAddFeatureLineToSurface.Checked = CBool(trb.AsArray(0).Value)

            trb = ceResultBuffer.GetGroup(_Arguments, "gutteroffset")
            If Not trb Is Nothing Then Me.txtGutterOffset.Text = CStr(trb.AsArray(0).Value)

            trb = ceResultBuffer.GetGroup(_Arguments, "gutterdelta")
            If Not trb Is Nothing Then Me.txtGutterDelta.Text = CStr(trb.AsArray(0).Value)

            trb = ceResultBuffer.GetGroup(_Arguments, "gutterlayer")
            If Not trb Is Nothing Then Me.lstGutterLayers.Text = CStr(trb.AsArray(0).Value)

            trb = ceResultBuffer.GetGroup(_Arguments, "faceoffset")
            If Not trb Is Nothing Then Me.txtFaceOffset.Text = CStr(trb.AsArray(0).Value)

            trb = ceResultBuffer.GetGroup(_Arguments, "facedelta")
            If Not trb Is Nothing Then Me.txtFaceDelta.Text = CStr(trb.AsArray(0).Value)

            trb = ceResultBuffer.GetGroup(_Arguments, "facelayer")
            If Not trb Is Nothing Then Me.lstFaceLayers.Text = CStr(trb.AsArray(0).Value)

            trb = ceResultBuffer.GetGroup(_Arguments, "backoffset")
            If Not trb Is Nothing Then Me.txtBackOffset.Text = CStr(trb.AsArray(0).Value)

            trb = ceResultBuffer.GetGroup(_Arguments, "backdelta")
            If Not trb Is Nothing Then Me.txtBackDelta.Text = CStr(trb.AsArray(0).Value)

            trb = ceResultBuffer.GetGroup(_Arguments, "backlayer")
            If Not trb Is Nothing Then Me.lstBackLayers.Text = CStr(trb.AsArray(0).Value)

            trb = ceResultBuffer.GetGroup(_Arguments, "surface")
            If Not trb Is Nothing Then Me.lstSurfs.Text = CStr(trb.AsArray(0).Value)

            ' Check Min-sized
            If Width < MinimumSize.Width Then
                Width = MinimumSize.Width
            End If

            If Height < MinimumSize.Height Then
                Height = MinimumSize.Height
            End If

        End Set
    End Property


    Private Sub frmParkingIslands_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Doc = ceApp.AeccCOMApp.ActiveDocument()

        Dim acadApplication As AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        Dim acadDocument As Autodesk.AutoCAD.Interop.AcadDocument = acadApplication.ActiveDocument

        'Populate surfaces
        Me.lstSurfs.Items.Clear()
        For Each lsurf As AeccSurface In Doc.Surfaces
            Me.lstSurfs.Items.Add(lsurf.Name)
        Next
        ' With no surfaces in the drawing, nothing is selected and the "surface" value sent back
        ' is empty unless text was typed or passed in.
        If Me.lstSurfs.Items.Count() > 0 Then Me.lstSurfs.SelectedIndex = 0

        ' get list of layers from autocad
        Dim allLayers As List(Of String) = qM_AutoCADcommands.solleRen_GetAllLayers()

        ' get current layer from autocad
        Dim currentLayerName As String = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("CLAYER").ToString()
        Layer_CurSelection = currentLayerName

        Dim allLayersArr() As String
        allLayersArr = allLayers.ToArray
        ' The array copy is sorted once and shared by all three pickers, so they list layers in
        ' the same alphabetical order.
        Array.Sort(allLayersArr)

        ' populate picker for gutter layer
        Call Me.lstGutterLayers.Items.AddRange(allLayersArr)
        ' IndexOf gives -1 when the current layer is not in the list, and setting -1 leaves
        ' nothing selected.
        Me.lstGutterLayers.SelectedIndex = Me.lstGutterLayers.Items.IndexOf(Layer_CurSelection)

        ' populate picker for face layer
        Call Me.lstFaceLayers.Items.AddRange(allLayersArr)
        Me.lstFaceLayers.SelectedIndex = Me.lstFaceLayers.Items.IndexOf(Layer_CurSelection)

        ' populate picker for back layer
        Call Me.lstBackLayers.Items.AddRange(allLayersArr)
        Me.lstBackLayers.SelectedIndex = Me.lstBackLayers.Items.IndexOf(Layer_CurSelection)
        ' The lists are filled only now, so the passed surface and layers are set again.
        If _Arguments IsNot Nothing Then Me.Arguments = _Arguments


    End Sub

    ''' <summary>
    ''' Boxes are checked in screen order; the first non-numeric one shows its message and returns
    ''' with the form still open and ReturnCode unchanged.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click

        If Not IsNumeric(txtGutterOffset.Text) Then
            MsgBox("Gutter Offset must be numeric") : Exit Sub
        End If

        If Not IsNumeric(txtGutterDelta.Text) Then
            MsgBox("Gutter height must be numeric") : Exit Sub
        End If

        If Not IsNumeric(txtFaceOffset.Text) Then
            MsgBox("Curb Face Offset must be numeric") : Exit Sub
        End If

        If Not IsNumeric(txtFaceDelta.Text) Then
            MsgBox("Curb Face Height must be numeric") : Exit Sub
        End If

        If Not IsNumeric(txtBackOffset.Text) Then
            MsgBox("Back of Gutter Offset must be numeric") : Exit Sub
        End If

        If Not IsNumeric(txtBackDelta.Text) Then
            MsgBox("Back of Curb Height must be numeric") : Exit Sub
        End If

        ReturnCode = "OK"
        ' Hiding rather than closing keeps the controls alive, so the caller can still read
        ' Arguments.
        Me.Hide()

    End Sub


    Private Sub MakeReturnArguments()


        ' A fresh buffer is built on every read, so groups from the incoming arguments are never
        ' carried over.
        Me._Arguments = New ResultBuffer


        If ReturnCode = "OK" Then


            ceResultBuffer.AddStringToResult(Me._Arguments, "returncode", "OK")

            ' Both flags are always written under OK, as True or False, so the caller always finds
            ' these groups.
            If Me.chkAddFeatureLineToSurface.Checked = True Then
                ceResultBuffer.AddBooleanToResult(Me._Arguments, "addtosurface", True)
            Else
                ceResultBuffer.AddBooleanToResult(Me._Arguments, "addtosurface", False)
            End If

            If Me.chkElevFromSurface.Checked = True Then
                ceResultBuffer.AddBooleanToResult(Me._Arguments, "elevfromsurface", True)
            Else
                ceResultBuffer.AddBooleanToResult(Me._Arguments, "elevfromsurface", False)
            End If

            ' CDec depends on the OK button having already rejected non-numeric text; the INI
            ' loader writes into these boxes without checking.
            ceResultBuffer.AddDecimalToResult(Me._Arguments, "gutteroffset", CDec(Me.txtGutterOffset.Text))
            ceResultBuffer.AddDecimalToResult(Me._Arguments, "gutterdelta", CDec(Me.txtGutterDelta.Text))
            ceResultBuffer.AddStringToResult(Me._Arguments, "gutterlayer", Me.lstGutterLayers.Text)

            ceResultBuffer.AddDecimalToResult(Me._Arguments, "faceoffset", CDec(Me.txtFaceOffset.Text))
            ceResultBuffer.AddDecimalToResult(Me._Arguments, "facedelta", CDec(Me.txtFaceDelta.Text))
            ceResultBuffer.AddStringToResult(Me._Arguments, "facelayer", Me.lstFaceLayers.Text)

            ceResultBuffer.AddDecimalToResult(Me._Arguments, "backoffset", CDec(Me.txtBackOffset.Text))
            ceResultBuffer.AddDecimalToResult(Me._Arguments, "backdelta", CDec(Me.txtBackDelta.Text))
            ceResultBuffer.AddStringToResult(Me._Arguments, "backlayer", Me.lstBackLayers.Text)

            ' The surface name is sent even when both check boxes are clear and the list is
            ' disabled.
            ceResultBuffer.AddStringToResult(Me._Arguments, "surface", Me.lstSurfs.Text)

        Else
            ' A cancelled result carries only the returncode group.
            ceResultBuffer.AddStringToResult(Me._Arguments, "returncode", "CANCEL")
        End If


    End Sub

    ''' <summary>
    ''' Cancel only hides the form; ReturnCode stays as it was, and the getter decides the result
    ''' from it.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Hide()
    End Sub


    Private Sub cmdLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoad.Click

        Dim asmName As AssemblyName = [Assembly].GetExecutingAssembly.GetName
        Dim filePath As String = asmName.CodeBase
        filePath = filePath.Substring(8)
        filePath = filePath.Replace("/", "\")

        ' For the example above this yields "C:\Tools\", the folder the dialog opens in.
        Dim dirPath As String = GetDirFromPath(filePath)
        Dim fileFullPath As String = IO.Path.GetFullPath(filePath)
        Dim fileDirectory As String = IO.Path.GetDirectoryName(filePath)

        ' create dialog
        Dim dlg As New OpenFileDialog()

        'Set the dialog's initial folder.
        dlg.InitialDirectory = dirPath
        dlg.FileName = "IslandSettings.INI"

        ' Filter by INI files
        dlg.Filter = "INI files (*.ini)|*.ini|All files (*.*)|*.*"
        dlg.FilterIndex = 1
        dlg.RestoreDirectory = True

        ' If the user clicked OK, get the selection
        If dlg.ShowDialog() = DialogResult.OK Then

            Dim selectedFile As String = dlg.FileName

            ' The comparison is lowercased, so ".INI" is accepted, and an existing file is read as
            ' chosen. Otherwise a name such as "Island" becomes "Island.ini".
            If Not IO.File.Exists(selectedFile) AndAlso IO.Path.GetExtension(selectedFile).ToLower() <> ".ini" Then
                selectedFile = selectedFile + ".ini"
            End If

            ' The six numeric keys are read without a fallback, while each layer key falls back to
            ' the layer that was current at load time.
            Dim iniFile As New Org.Mentalis.Files.IniReader(selectedFile)

            ' Values go straight into the boxes; a non-numeric entry is caught only when OK is
            ' pressed.
            Me.txtGutterOffset.Text = iniFile.ReadString("parkingisland", "gutter_offset")
            Me.txtGutterDelta.Text = iniFile.ReadString("parkingisland", "gutter_delta")
            Me.lstGutterLayers.Text = iniFile.ReadString("parkingisland", "gutter_layer", Layer_CurSelection)

            Me.txtFaceOffset.Text = iniFile.ReadString("parkingisland", "face_offset")
            Me.txtFaceDelta.Text = iniFile.ReadString("parkingisland", "face_delta")
            Me.lstFaceLayers.Text = iniFile.ReadString("parkingisland", "face_layer", Layer_CurSelection)

            Me.txtBackOffset.Text = iniFile.ReadString("parkingisland", "back_offset")
            Me.txtBackDelta.Text = iniFile.ReadString("parkingisland", "back_delta")
            Me.lstBackLayers.Text = iniFile.ReadString("parkingisland", "back_layer", Layer_CurSelection)

        End If

        ' The dialog is disposed whether or not a file was chosen.
        If Not dlg Is Nothing Then dlg.Dispose()

    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click


        Dim asmName As AssemblyName = [Assembly].GetExecutingAssembly.GetName
        Dim filePath As String = asmName.CodeBase
        filePath = filePath.Substring(8)
        filePath = filePath.Replace("/", "\")

        Dim dirPath As String = GetDirFromPath(filePath)
        Dim fileFullPath As String = IO.Path.GetFullPath(filePath)
        Dim fileDirectory As String = IO.Path.GetDirectoryName(filePath)

        ' create dialog
        Dim dlg As New SaveFileDialog()

        ' Set defaults
        dlg.InitialDirectory = dirPath
        dlg.FileName = "IslandSettings.INI"
        dlg.Filter = "INI files (*.ini)|*.ini|All files (*.*)|*.*"
        dlg.FilterIndex = 1
        dlg.RestoreDirectory = True

        ' If the user clicked OK, get the selection
        If dlg.ShowDialog() = DialogResult.OK Then

            Dim selectedFile As String = dlg.FileName

            ' Unlike Load, any name not ending in .ini gets the extension appended, so
            ' "Island.txt" is saved as "Island.txt.ini".
            If IO.Path.GetExtension(selectedFile).ToLower() <> ".ini" Then
                selectedFile = selectedFile + ".ini"
            End If

            ' Open/Write INI file
            Dim iniFile As New Org.Mentalis.Files.IniReader(selectedFile)

            ' Write settings
            iniFile.Write("parkingisland", "gutter_offset", Me.txtGutterOffset.Text)
            iniFile.Write("parkingisland", "gutter_delta", Me.txtGutterDelta.Text)
            iniFile.Write("parkingisland", "gutter_layer", Me.lstGutterLayers.Text)

            iniFile.Write("parkingisland", "face_offset", Me.txtFaceOffset.Text)
            iniFile.Write("parkingisland", "face_delta", Me.txtFaceDelta.Text)
            iniFile.Write("parkingisland", "face_layer", Me.lstFaceLayers.Text)

            iniFile.Write("parkingisland", "back_offset", Me.txtBackOffset.Text)
            iniFile.Write("parkingisland", "back_delta", Me.txtBackDelta.Text)
            iniFile.Write("parkingisland", "back_layer", Me.lstBackLayers.Text)

        End If

        If Not dlg Is Nothing Then dlg.Dispose()

    End Sub

    ''' <summary>
    ''' Returns the path up to and including its last backslash: "C:\Tools\ce.dll" gives
    ''' "C:\Tools\". With no backslash, LastIndexOf is -1 and the result is the empty string; a
    ''' Nothing path raises an exception that the Catch turns into "".
    ''' </summary>
    Function GetDirFromPath(ByVal path As String) As String
        Try
            Return path.Substring(0, path.LastIndexOf("\") + 1)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Sub chkElevFromSurface_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkElevFromSurface.CheckedChanged
        ' Both check box handlers use the same expression, so the surface list is enabled when
        ' either box is checked, whichever one changed.
        Me.lstSurfs.Enabled = Me.chkElevFromSurface.Checked Or chkAddFeatureLineToSurface.Checked
    End Sub

    Private Sub chkAddFeatureLineToSurface_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAddFeatureLineToSurface.CheckedChanged
        Me.lstSurfs.Enabled = Me.chkElevFromSurface.Checked Or chkAddFeatureLineToSurface.Checked
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click

        ' The current drawing database is passed to FindFile so the help file is searched for on
        ' the host's file search path.
        Dim tdb As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg
        Try

            Dim strPath As String = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", tdb, Autodesk.AutoCAD.DatabaseServices.FindFileHint.Default)
            ' Opens the "medians.htm" topic of the help file; any exception from the lookup or
            ' from showing help is swallowed, so the button then does nothing visible.
            System.Windows.Forms.Help.ShowHelp(Me.cmdHelp, strPath, "medians.htm")

        Catch ex As Exception
        End Try

    End Sub
End Class
