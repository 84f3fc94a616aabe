' Shows a dialog for parking island curb settings: a gutter, curb-face and back-of-curb offset,
' height and layer, plus a surface and two surface options. The caller can preset values by
' assigning Arguments. Load fills the surface and layer lists from the active drawing and then
' applies those values again. OK checks the six numeric fields, sets ReturnCode and hides the
' form, so reading Arguments afterwards builds a buffer tagged "OK" or "CANCEL". The Load and Save
' buttons copy the nine offset, height and layer values to and from the "parkingisland" section of
' an INI file.
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AECC.Interop.Land
Imports CivilEssentials.Org.Mentalis.Files
Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmParkingIslands
    Public Doc As AeccDocument
    Private _Arguments As ResultBuffer
    ''' <summary>
    ''' Only cmdOk sets this, to "OK". While it is Nothing, MakeReturnArguments emits just a
    ''' "CANCEL" return code.
    ''' </summary>
    Private ReturnCode As String
    ''' <summary>
    ''' Holds the drawing's current layer (CLAYER) as read during Load. It is the default selection
    ''' in all three layer lists and the fallback when an INI file lacks a layer key.
    ''' </summary>
    Private Layer_CurSelection As String

    ''' <summary>
    ''' The getter and setter are not symmetric. Set copies the first value of each named group into
    ''' a control and leaves the control unchanged when the group is missing. Get ignores what was
    ''' set and rebuilds the buffer from the controls.
    ''' </summary>
    Public Property Arguments() As ResultBuffer
        Get
            ' MakeReturnArguments replaces _Arguments with a new buffer, so the buffer passed to
            ' the setter is gone after the first read.
            Call MakeReturnArguments()
            Return _Arguments
        End Get

        Set(ByVal value As ResultBuffer)
            Dim RtnItem As ResultBuffer

            _Arguments = value

            ' These group keys match the ones MakeReturnArguments writes, so a result from one run
            ' can be passed back in to preset the next.
            RtnItem = ceResultBuffer.GetGroup(_Arguments, "elevfromsurface")
            If Not RtnItem Is Nothing Then
                chkElevFromSurface.Checked = RtnItem.AsArray()(0).Value
            End If

            RtnItem = ceResultBuffer.GetGroup(_Arguments, "addtosurface")
            If Not RtnItem Is Nothing Then
                chkAddFeatureLineToSurface.Checked = RtnItem.AsArray()(0).Value
            End If

            RtnItem = ceResultBuffer.GetGroup(_Arguments, "gutteroffset")
            If Not RtnItem Is Nothing Then
                txtGutterOffset.Text = RtnItem.AsArray()(0).Value
            End If

            RtnItem = ceResultBuffer.GetGroup(_Arguments, "gutterdelta")
            If Not RtnItem Is Nothing Then
                txtGutterDelta.Text = RtnItem.AsArray()(0).Value
            End If

            RtnItem = ceResultBuffer.GetGroup(_Arguments, "gutterlayer")
            If Not RtnItem Is Nothing Then
                lstGutterLayers.Text = RtnItem.AsArray()(0).Value
            End If

            RtnItem = ceResultBuffer.GetGroup(_Arguments, "faceoffset")
            If Not RtnItem Is Nothing Then
                txtFaceOffset.Text = RtnItem.AsArray()(0).Value
            End If

            RtnItem = ceResultBuffer.GetGroup(_Arguments, "facedelta")
            If Not RtnItem Is Nothing Then
                txtFaceDelta.Text = RtnItem.AsArray()(0).Value
            End If

            RtnItem = ceResultBuffer.GetGroup(_Arguments, "facelayer")
            If Not RtnItem Is Nothing Then
                lstFaceLayers.Text = RtnItem.AsArray()(0).Value
            End If

            RtnItem = ceResultBuffer.GetGroup(_Arguments, "backoffset")
            If Not RtnItem Is Nothing Then
                txtBackOffset.Text = RtnItem.AsArray()(0).Value
            End If

            RtnItem = ceResultBuffer.GetGroup(_Arguments, "backdelta")
            If Not RtnItem Is Nothing Then
                txtBackDelta.Text = RtnItem.AsArray()(0).Value
            End If

            RtnItem = ceResultBuffer.GetGroup(_Arguments, "backlayer")
            If Not RtnItem Is Nothing Then
                lstBackLayers.Text = RtnItem.AsArray()(0).Value
            End If

            RtnItem = ceResultBuffer.GetGroup(_Arguments, "surface")
            If Not RtnItem Is Nothing Then
                lstSurfs.Text = RtnItem.AsArray()(0).Value
            End If

            If Me.Width < Me.MinimumSize.Width Then Me.Width = Me.MinimumSize.Width
            If Me.Height < Me.MinimumSize.Height Then Me.Height = Me.MinimumSize.Height
        End Set
    End Property

    Private Sub frmParkingIslands_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ciSurf As AeccSurface
        Dim Layers() As String

        Doc = ceApp.AeccCOMApp.ActiveDocument
        Dim dok = CType(Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication, Autodesk.AutoCAD.Interop.AcadApplication).ActiveDocument

        'populate surface list
        lstSurfs.Items.Clear()
        ' Surface names are listed in the document's own order and the first is preselected. With
        ' no surfaces nothing is selected, and an empty surface name is returned later.
        For Each ciSurf In Doc.Surfaces
            lstSurfs.Items.Add(ciSurf.Name)
        Next
        If lstSurfs.Items.Count > 0 Then
            lstSurfs.SelectedIndex = 0
        End If

        ' get list of layers
        Dim aLayerList As List(Of String) = qM_AutoCADcommands.solleRen_GetAllLayers()
        Layer_CurSelection = acApp.GetSystemVariable("CLAYER").ToString()
        Layers = aLayerList.ToArray
        ' Each of the three layer lists gets the same sorted array. If the current layer is not in
        ' the list, IndexOf returns -1, which leaves that list with no selection.
        System.Array.Sort(Layers)
        lstGutterLayers.Items.AddRange(Layers)
        lstGutterLayers.SelectedIndex = lstGutterLayers.Items.IndexOf(Layer_CurSelection)
        lstFaceLayers.Items.AddRange(Layers)
        lstFaceLayers.SelectedIndex = lstFaceLayers.Items.IndexOf(Layer_CurSelection)
        lstBackLayers.Items.AddRange(Layers)
        lstBackLayers.SelectedIndex = lstBackLayers.Items.IndexOf(Layer_CurSelection)
        ' The lists are filled only now, so the passed surface and layers are set again.
        If _Arguments IsNot Nothing Then Me.Arguments = _Arguments

    End Sub

    ''' <summary>
    ''' The six fields are checked in order, and the first non-numeric one shows its message and
    ''' keeps the form open. The layers and surface are not checked. ReturnCode is set only when all
    ''' six pass, and that is what lets MakeReturnArguments convert them with CDec.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        If Not IsNumeric(txtGutterOffset.Text) Then
            MsgBox("Gutter Offset must be numeric", MsgBoxStyle.ApplicationModal)
            Exit Sub
        End If

        If Not IsNumeric(txtGutterDelta.Text) Then
            MsgBox("Gutter height must be numeric", MsgBoxStyle.ApplicationModal)
            Exit Sub
        End If

        If Not IsNumeric(txtFaceOffset.Text) Then
            MsgBox("Curb Face Offset must be numeric", MsgBoxStyle.ApplicationModal)
            Exit Sub
        End If

        If Not IsNumeric(txtFaceDelta.Text) Then
            MsgBox("Curb Face Height must be numeric", MsgBoxStyle.ApplicationModal)
            Exit Sub
        End If

        If Not IsNumeric(txtBackOffset.Text) Then
            MsgBox("Back of Gutter Offset must be numeric", MsgBoxStyle.ApplicationModal)
            Exit Sub
        End If

        If Not IsNumeric(txtBackDelta.Text) Then
            MsgBox("Back of Curb Height must be numeric", MsgBoxStyle.ApplicationModal)
            Exit Sub
        End If

        ReturnCode = "OK"
        ' Hiding instead of closing ends the dialog while keeping the controls and ReturnCode
        ' alive, so the caller can still read Arguments.
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Builds a new buffer with "returncode" first. On OK it then adds the two booleans, each
    ''' offset/height/layer triple and finally the surface. The text fields become decimals, so
    ''' "0.5" is stored as 0.5D. Layer and surface names go in exactly as the list text shows them,
    ''' which may be empty.
    ''' </summary>
    Private Sub MakeReturnArguments()
        Dim vtmp As Decimal

        _Arguments = New ResultBuffer

        If ReturnCode = "OK" Then

            ceResultBuffer.AddStringToResult(_Arguments, "returncode", "OK")

            If chkAddFeatureLineToSurface.Checked = True Then
                ceResultBuffer.AddBooleanToResult(_Arguments, "addtosurface", True)
            Else
                ceResultBuffer.AddBooleanToResult(_Arguments, "addtosurface", False)
            End If

            If chkElevFromSurface.Checked = True Then
                ceResultBuffer.AddBooleanToResult(_Arguments, "elevfromsurface", True)
            Else
                ceResultBuffer.AddBooleanToResult(_Arguments, "elevfromsurface", False)
            End If

            ' gutter offset
            vtmp = CDec(txtGutterOffset.Text)
            ceResultBuffer.AddDecimalToResult(_Arguments, "gutteroffset", vtmp)

            ' gutter height
            vtmp = CDec(txtGutterDelta.Text)
            ceResultBuffer.AddDecimalToResult(_Arguments, "gutterdelta", vtmp)

            ceResultBuffer.AddStringToResult(_Arguments, "gutterlayer", lstGutterLayers.Text)

            ' face offset
            vtmp = CDec(txtFaceOffset.Text)
            ceResultBuffer.AddDecimalToResult(_Arguments, "faceoffset", vtmp)

            ' face height
            vtmp = CDec(txtFaceDelta.Text)
            ceResultBuffer.AddDecimalToResult(_Arguments, "facedelta", vtmp)

            ceResultBuffer.AddStringToResult(_Arguments, "facelayer", lstFaceLayers.Text)

            ' back offset
            vtmp = CDec(txtBackOffset.Text)
            ceResultBuffer.AddDecimalToResult(_Arguments, "backoffset", vtmp)

            ' back height
            vtmp = CDec(txtBackDelta.Text)
            ceResultBuffer.AddDecimalToResult(_Arguments, "backdelta", vtmp)

            ceResultBuffer.AddStringToResult(_Arguments, "backlayer", lstBackLayers.Text)

            ceResultBuffer.AddStringToResult(_Arguments, "surface", lstSurfs.Text)
        Else
            ceResultBuffer.AddStringToResult(_Arguments, "returncode", "CANCEL")
        End If
    End Sub

    ''' <summary>
    ''' ReturnCode is left as it is, so the result reads "CANCEL" unless an earlier OK already set
    ''' it.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Hide()
    End Sub

    Private Sub cmdLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoad.Click
        Dim FullPath As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase
        FullPath = FullPath.Substring(8)
        FullPath = FullPath.Replace("/", "\")
        Dim BasePath As String = GetDirFromPath(FullPath)
        Dim FullAppPath As String = System.IO.Path.GetFullPath(FullPath)
        Dim BaseAppPath As String = System.IO.Path.GetDirectoryName(FullPath)

        Dim openFileDialog1 As New System.Windows.Forms.OpenFileDialog
        With openFileDialog1
            .InitialDirectory = BasePath
            .FileName = "IslandSettings.INI"
            .Filter = "INI files (*.ini)|*.ini|All files (*.*)|*.*"
            .FilterIndex = 1
            .RestoreDirectory = True
        End With

        Dim rtn As DialogResult = openFileDialog1.ShowDialog()

        If rtn = Windows.Forms.DialogResult.OK Then
            Dim Filename As String = openFileDialog1.FileName
            ' The check ignores case, and an existing file is read as chosen. Otherwise ".ini" is
            ' appended, e.g. "a.txt" becomes "a.txt.ini".
            If Not System.IO.File.Exists(Filename) AndAlso Not System.IO.Path.GetExtension(Filename).ToLower = ".ini" Then Filename &= ".ini"

            ' The offset and height keys have no default here, while each layer key falls back to
            ' the current layer. Loaded values are not checked until OK is pressed.
            Dim ini As New IniReader(Filename)

            txtGutterOffset.Text = ini.ReadString("parkingisland", "gutter_offset")
            txtGutterDelta.Text = ini.ReadString("parkingisland", "gutter_delta")
            lstGutterLayers.Text = ini.ReadString("parkingisland", "gutter_layer", Layer_CurSelection)

            txtFaceOffset.Text = ini.ReadString("parkingisland", "face_offset")
            txtFaceDelta.Text = ini.ReadString("parkingisland", "face_delta")
            lstFaceLayers.Text = ini.ReadString("parkingisland", "face_layer", Layer_CurSelection)

            txtBackOffset.Text = ini.ReadString("parkingisland", "back_offset")
            txtBackDelta.Text = ini.ReadString("parkingisland", "back_delta")
            lstBackLayers.Text = ini.ReadString("parkingisland", "back_layer", Layer_CurSelection)
        End If
        openFileDialog1.Dispose()
    End Sub

    ''' <summary>
    ''' Unlike Load, this appends ".ini" whenever the extension differs, even when the chosen file
    ''' exists. The field text is written as typed, so non-numeric values can be saved and are only
    ''' rejected at OK. The surface and the two check boxes are not saved.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Dim FullPath As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase
        FullPath = FullPath.Substring(8)
        FullPath = FullPath.Replace("/", "\")
        Dim BasePath As String = GetDirFromPath(FullPath)
        Dim FullAppPath As String = System.IO.Path.GetFullPath(FullPath)
        Dim BaseAppPath As String = System.IO.Path.GetDirectoryName(FullPath)

        Dim saveFileDialog1 As New System.Windows.Forms.SaveFileDialog
        With saveFileDialog1
            .InitialDirectory = BasePath
            .FileName = "IslandSettings.INI"
            .Filter = "INI files (*.ini)|*.ini|All files (*.*)|*.*"
            .FilterIndex = 1
            .RestoreDirectory = True
        End With

        Dim rtn As DialogResult = saveFileDialog1.ShowDialog()

        If rtn = Windows.Forms.DialogResult.OK Then
            Dim Filename As String = saveFileDialog1.FileName
            If Not System.IO.Path.GetExtension(Filename).ToLower = ".ini" Then Filename &= ".ini"

            Dim ini As New IniReader(Filename)

            ini.Write("parkingisland", "gutter_offset", txtGutterOffset.Text)
            ini.Write("parkingisland", "gutter_delta", txtGutterDelta.Text)
            ini.Write("parkingisland", "gutter_layer", lstGutterLayers.Text)
            ini.Write("parkingisland", "face_offset", txtFaceOffset.Text)
            ini.Write("parkingisland", "face_delta", txtFaceDelta.Text)
            ini.Write("parkingisland", "face_layer", lstFaceLayers.Text)
            ini.Write("parkingisland", "back_offset", txtBackOffset.Text)
            ini.Write("parkingisland", "back_delta", txtBackDelta.Text)
            ini.Write("parkingisland", "back_layer", lstBackLayers.Text)

        End If
        saveFileDialog1.Dispose()

    End Sub

    ''' <summary>
    ''' Keeps everything up to and including the last backslash, so "C:\a\b.dll" gives "C:\a\". A
    ''' path with no backslash gives Substring(0, 0), which is "". A Nothing path throws and is
    ''' caught, which also returns "".
    ''' </summary>
    Public Function GetDirFromPath(ByVal path As String) As String
        ' Return the directory name by finding the last backslash
        Dim rVal As String
        Try
            rVal = path.Substring(0, path.LastIndexOf("\") + 1)
        Catch ex As Exception
            rVal = ""
        End Try
        Return rVal
    End Function

    Private Sub chkElevFromSurface_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkElevFromSurface.CheckedChanged
        ' The surface list is needed when either option uses a surface, so both check boxes apply
        ' this same rule.
        lstSurfs.Enabled = chkElevFromSurface.Checked Or chkAddFeatureLineToSurface.Checked
    End Sub

    Private Sub chkAddFeatureLineToSurface_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAddFeatureLineToSurface.CheckedChanged
        lstSurfs.Enabled = chkElevFromSurface.Checked Or chkAddFeatureLineToSurface.Checked
    End Sub

    ''' <summary>
    ''' FindFile searches the host application's file paths for the help file. Any exception, such
    ''' as the file not being found, is ignored, so Help then does nothing visible.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim CurrentDWG As Database = ceDatabase.GetCurDwg() ' Get the current database

        Try
            Dim helpfile As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", CurrentDWG, FindFileHint.Default)
            Help.ShowHelp(cmdHelp, helpfile, "medians.htm")
        Catch ex As Exception
        End Try
    End Sub
End Class
