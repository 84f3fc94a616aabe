' A dialog that gathers settings for parking-island curb lines: an offset, a height delta and a
' layer for each of the gutter, curb face and back, plus a surface and two surface options. The
' caller sets Arguments to prefill it, shows it, then reads Arguments back. Load fills the surface
' and layer lists and reapplies any passed Arguments. OK validates the six numbers, marks
' ReturnCode and hides the form, and reading Arguments then rebuilds the buffer from the controls.
' The numeric and layer fields can be saved to and loaded from an INI file, and Option Compare
' Text makes this file's string comparisons ignore case.
Option Compare Text

Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Imports Autodesk.AutoCAD.DatabaseServices

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AECC.Interop.UiLand


Public Class frmParkingIslands
    ''' <summary>
    ''' Active Civil document, set in Load and used only to list its surfaces.
    ''' </summary>
    Public Doc As AeccDocument
    ''' <summary>
    ''' Holds the caller's buffer until Load reapplies it; after that, every read of Arguments
    ''' replaces it with a freshly built result.
    ''' </summary>
    Private _Arguments As ResultBuffer
    ''' <summary>
    ''' Only cmdOk sets this, to "OK"; while it is still Nothing, the result reports CANCEL.
    ''' </summary>
    Private ReturnCode As String
    ''' <summary>
    ''' Name of the current drawing layer, taken in Load; it is the default selection for all three
    ''' layer lists and the fallback when an INI file has no layer key.
    ''' </summary>
    Private Layer_CurSelection As String
    ''' <summary>
    ''' Reading this property is not passive: each Get rebuilds the buffer from the controls'
    ''' current state. Set copies the first value of each named group into its control, and a group
    ''' the buffer lacks leaves that control as it was.
    ''' </summary>
    Public Property Arguments() As ResultBuffer
        Get
            MakeReturnArguments()
            Return _Arguments
        End Get
        Set(ByVal value As ResultBuffer)
            _Arguments = value
            Dim thisData As ResultBuffer
            ' GetGroup gives Nothing for an absent key, which is why each group is checked before
            ' its first value is used.
            thisData = ceResultBuffer.GetGroup(_Arguments, "elevfromsurface")
            If Not thisData Is Nothing Then
                chkElevFromSurface.Checked = thisData.AsArray()(0).Value
            End If
            thisData = ceResultBuffer.GetGroup(_Arguments, "addtosurface")
            If Not thisData Is Nothing Then
                chkAddFeatureLineToSurface.Checked = thisData.AsArray()(0).Value
            End If
            thisData = ceResultBuffer.GetGroup(_Arguments, "gutteroffset")
            If Not thisData Is Nothing Then
                txtGutterOffset.Text = thisData.AsArray()(0).Value
            End If
            thisData = ceResultBuffer.GetGroup(_Arguments, "gutterdelta")
            If Not thisData Is Nothing Then
                txtGutterDelta.Text = thisData.AsArray()(0).Value
            End If
            thisData = ceResultBuffer.GetGroup(_Arguments, "gutterlayer")
            If Not thisData Is Nothing Then
                lstGutterLayers.Text = thisData.AsArray()(0).Value
            End If

            thisData = ceResultBuffer.GetGroup(_Arguments, "faceoffset")
            If Not thisData Is Nothing Then
                txtFaceOffset.Text = thisData.AsArray()(0).Value
            End If
            thisData = ceResultBuffer.GetGroup(_Arguments, "facedelta")
            If Not thisData Is Nothing Then
                txtFaceDelta.Text = thisData.AsArray()(0).Value
            End If
            thisData = ceResultBuffer.GetGroup(_Arguments, "facelayer")
            If Not thisData Is Nothing Then
                lstFaceLayers.Text = thisData.AsArray()(0).Value
            End If

            thisData = ceResultBuffer.GetGroup(_Arguments, "backoffset")
            If Not thisData Is Nothing Then
                txtBackOffset.Text = thisData.AsArray()(0).Value
            End If
            thisData = ceResultBuffer.GetGroup(_Arguments, "backdelta")
            If Not thisData Is Nothing Then
                txtBackDelta.Text = thisData.AsArray()(0).Value
            End If
            thisData = ceResultBuffer.GetGroup(_Arguments, "backlayer")
            If Not thisData Is Nothing Then
                lstBackLayers.Text = thisData.AsArray()(0).Value
            End If
            thisData = ceResultBuffer.GetGroup(_Arguments, "surface")
            If Not thisData Is Nothing Then
                lstSurfs.Text = thisData.AsArray()(0).Value
            End If
            ' The form's size is kept at least at its minimum each time arguments are applied.
            If Me.Width < Me.MinimumSize.Width Then
                Me.Width = Me.MinimumSize.Width
            End If
            If Me.Height < Me.MinimumSize.Height Then
                Me.Height = Me.MinimumSize.Height
            End If
        End Set
    End Property
    Private Sub frmParkingIslands_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Doc = ceApp.AeccCOMApp.ActiveDocument
        Dim acadDoc As Autodesk.AutoCAD.Interop.AcadDocument
        Dim acadApp As Autodesk.AutoCAD.Interop.AcadApplication
        acadApp = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        acadDoc = acadApp.ActiveDocument

        lstSurfs.Items.Clear()
        Dim theSurf As Autodesk.AECC.Interop.Land.AeccSurface
        For Each theSurf In Doc.Surfaces
            lstSurfs.Items.Add(theSurf.Name)
        Next
        ' With no surfaces in the drawing, nothing is selected and lstSurfs.Text stays empty
        ' unless a surface was passed in.
        If lstSurfs.Items.Count > 0 Then lstSurfs.SelectedIndex = 0

        Dim AllLayers As List(Of String)
        AllLayers = solleRen_GetAllLayers()
        ' CLAYER is the current layer system variable.
        Layer_CurSelection = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("CLAYER").ToString
        Dim layerList As String()
        layerList = AllLayers.ToArray
        ' The names are sorted once, and the same sorted array fills all three layer lists.
        Array.Sort(layerList)

        lstGutterLayers.Items.AddRange(layerList)
        ' If the current layer is not in the list, IndexOf returns -1, which leaves the list with
        ' no selection.
        lstGutterLayers.SelectedIndex = lstGutterLayers.Items.IndexOf(Layer_CurSelection)
        lstFaceLayers.Items.AddRange(layerList)
        lstFaceLayers.SelectedIndex = lstFaceLayers.Items.IndexOf(Layer_CurSelection)
        lstBackLayers.Items.AddRange(layerList)
        lstBackLayers.SelectedIndex = lstBackLayers.Items.IndexOf(Layer_CurSelection)
        ' The lists are filled only now, so the passed surface and layers are set again.
        If _Arguments IsNot Nothing Then Me.Arguments = _Arguments
    End Sub

    ''' <summary>
    ''' The six boxes are checked in order; the first that is not numeric shows its message and
    ''' keeps the dialog open, so nothing is marked OK until all six pass.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        If IsNumeric(txtGutterOffset.Text) = False Then
            MsgBox("Gutter Offset must be numeric")
            Exit Sub
        End If
        If IsNumeric(txtGutterDelta.Text) = False Then
            MsgBox("Gutter height must be numeric")
            Exit Sub
        End If
        If IsNumeric(txtFaceOffset.Text) = False Then
            MsgBox("Curb Face Offset must be numeric")
            Exit Sub
        End If
        If IsNumeric(txtFaceDelta.Text) = False Then
            MsgBox("Curb Face Height must be numeric")
            Exit Sub
        End If
        If IsNumeric(txtBackOffset.Text) = False Then
            MsgBox("Back of Gutter Offset must be numeric")
            Exit Sub
        End If
        If IsNumeric(txtBackDelta.Text) = False Then
            MsgBox("Back of Curb Height must be numeric")
            Exit Sub
        End If
        ReturnCode = "OK"
        ' The form is hidden rather than closed, so the caller can still read Arguments afterward.
        Me.Hide()
    End Sub

    
    ''' <summary>
    ''' On OK the buffer gets 13 groups: returncode, addtosurface, elevfromsurface, then offset,
    ''' delta and layer for gutter, face and back, then surface. Otherwise it holds only returncode
    ''' "CANCEL".
    ''' </summary>
    Private Sub MakeReturnArguments()
        _Arguments = New ResultBuffer
        If ReturnCode = "OK" Then
            ceResultBuffer.AddStringToResult(_Arguments, "returncode", "OK")
            If chkAddFeatureLineToSurface.Checked = True Then ceResultBuffer.AddBooleanToResult(_Arguments, "addtosurface", True) Else ceResultBuffer.AddBooleanToResult(_Arguments, "addtosurface", False)
            If chkElevFromSurface.Checked = True Then ceResultBuffer.AddBooleanToResult(_Arguments, "elevfromsurface", True) Else ceResultBuffer.AddBooleanToResult(_Arguments, "elevfromsurface", False)

            ' CDec relies on cmdOk having passed IsNumeric on this box before ReturnCode became
            ' "OK".
            ceResultBuffer.AddDecimalToResult(_Arguments, "gutteroffset", CDec(txtGutterOffset.Text))
            ceResultBuffer.AddDecimalToResult(_Arguments, "gutterdelta", CDec(txtGutterDelta.Text))
            ceResultBuffer.AddStringToResult(_Arguments, "gutterlayer", lstGutterLayers.Text)


            ceResultBuffer.AddDecimalToResult(_Arguments, "faceoffset", CDec(txtFaceOffset.Text))
            ceResultBuffer.AddDecimalToResult(_Arguments, "facedelta", CDec(txtFaceDelta.Text))
            ceResultBuffer.AddStringToResult(_Arguments, "facelayer", lstFaceLayers.Text)
            
            ceResultBuffer.AddDecimalToResult(_Arguments, "backoffset", CDec(txtBackOffset.Text))
            ceResultBuffer.AddDecimalToResult(_Arguments, "backdelta", CDec(txtBackDelta.Text))
            ceResultBuffer.AddStringToResult(_Arguments, "backlayer", lstBackLayers.Text)

            ' The surface name is written even when both surface options are off and the list is
            ' disabled.
            ceResultBuffer.AddStringToResult(_Arguments, "surface", lstSurfs.Text)
        Else
            ceResultBuffer.AddStringToResult(_Arguments, "returncode", "CANCEL")
        End If
    End Sub

    ''' <summary>
    ''' ReturnCode is left untouched here, so a first-time cancel reports CANCEL.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Hide()
    End Sub
    Private Sub cmdLoad_Click(sender As Object, e As EventArgs) Handles cmdLoad.Click
        Dim asmPath As String = System.Reflection.Assembly.GetExecutingAssembly.GetName.CodeBase
        asmPath = asmPath.Substring(8)
        asmPath = asmPath.Replace("/", "\")
        Dim dir As String = GetDirFromPath(asmPath)
        Dim FileName As String = System.IO.Path.GetFullPath(asmPath)
        Dim sDirectory As String = System.IO.Path.GetDirectoryName(asmPath)

        Dim objload As New OpenFileDialog()
        objload.InitialDirectory = dir
        objload.FileName = "IslandSettings.INI"
        objload.Filter = "INI files (*.ini)|*.ini|All files (*.*)|*.*"
        objload.FilterIndex = 1
        objload.RestoreDirectory = True
        If objload.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim filename_in As String
            filename_in = objload.FileName
            ' An existing file is read as chosen. Otherwise any other extension gets ".ini" appended.
            ' For example, "x.txt" becomes "x.txt.ini", while ".INI" is accepted as is.
            If Not System.IO.File.Exists(filename_in) AndAlso System.IO.Path.GetExtension(filename_in).ToLower <> ".ini" Then filename_in = filename_in & ".ini"
            ' Only nine keys in the "parkingisland" section are read; the checkboxes and the
            ' surface are not stored in the file. A missing layer key falls back to the current
            ' layer.
            Dim inireader As New Org.Mentalis.Files.IniReader(filename_in)
            txtGutterOffset.Text = inireader.ReadString("parkingisland", "gutter_offset")
            txtGutterDelta.Text = inireader.ReadString("parkingisland", "gutter_delta")
            lstGutterLayers.Text = inireader.ReadString("parkingisland", "gutter_layer", Layer_CurSelection)

            txtFaceOffset.Text = inireader.ReadString("parkingisland", "face_offset")
            txtFaceDelta.Text = inireader.ReadString("parkingisland", "face_delta")
            lstFaceLayers.Text = inireader.ReadString("parkingisland", "face_layer", Layer_CurSelection)

            txtBackOffset.Text = inireader.ReadString("parkingisland", "back_offset")
            txtBackDelta.Text = inireader.ReadString("parkingisland", "back_delta")
            lstBackLayers.Text = inireader.ReadString("parkingisland", "back_layer", Layer_CurSelection)

        End If
        If objload Is Nothing = False Then objload.Dispose()
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Dim asmPath As String = System.Reflection.Assembly.GetExecutingAssembly.GetName.CodeBase
        asmPath = asmPath.Substring(8)
        asmPath = asmPath.Replace("/", "\")
        Dim dir As String = GetDirFromPath(asmPath)
        Dim FileName As String = System.IO.Path.GetFullPath(asmPath)
        Dim sDirectory As String = System.IO.Path.GetDirectoryName(asmPath)

        Dim objSave As New SaveFileDialog()
        objSave.InitialDirectory = dir
        objSave.FileName = "IslandSettings.INI"
        objSave.Filter = "INI files (*.ini)|*.ini|All files (*.*)|*.*"
        objSave.FilterIndex = 1
        objSave.RestoreDirectory = True
        If objSave.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim filename_in As String
            filename_in = objSave.FileName
            ' Unlike Load, any extension other than .ini is extended, so "x.txt" is saved as
            ' "x.txt.ini".
            If System.IO.Path.GetExtension(filename_in).ToLower <> ".ini" Then filename_in = filename_in & ".ini"
            ' The same INI class is used for writing, and each Write stores one key in the
            ' "parkingisland" section, using the names that cmdLoad reads.
            Dim inireader As New Org.Mentalis.Files.IniReader(filename_in)
            inireader.Write("parkingisland", "gutter_offset", txtGutterOffset.Text)
            inireader.Write("parkingisland", "gutter_delta", txtGutterDelta.Text)
            inireader.Write("parkingisland", "gutter_layer", lstGutterLayers.Text)
            inireader.Write("parkingisland", "face_offset", txtFaceOffset.Text)
            inireader.Write("parkingisland", "face_delta", txtFaceDelta.Text)
            inireader.Write("parkingisland", "face_layer", lstFaceLayers.Text)
            inireader.Write("parkingisland", "back_offset", txtBackOffset.Text)
            inireader.Write("parkingisland", "back_delta", txtBackDelta.Text)
            inireader.Write("parkingisland", "back_layer", lstBackLayers.Text)

        End If
        If objSave Is Nothing = False Then objSave.Dispose()
    End Sub
    ''' <summary>
    ''' The result keeps everything through the last backslash. "C:\a\b.dll" gives "C:\a\", a path
    ''' with no backslash gives "" because LastIndexOf returns -1 and the length becomes 0, and a
    ''' Nothing path throws inside the Try and also returns "".
    ''' </summary>
    Public Function GetDirFromPath(ByVal path As String) As String
        Try
            Return path.Substring(0, path.LastIndexOf("\") + 1)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Sub chkElevFromSurface_CheckedChanged(sender As Object, e As EventArgs) Handles chkElevFromSurface.CheckedChanged
        ' The surface list is needed only when an option uses a surface, so it is enabled when
        ' either box is checked; the handler below applies the same rule.
        lstSurfs.Enabled = chkElevFromSurface.Checked Or chkAddFeatureLineToSurface.Checked
    End Sub

    Private Sub chkAddFeatureLineToSurface_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddFeatureLineToSurface.CheckedChanged
        lstSurfs.Enabled = chkElevFromSurface.Checked Or chkAddFeatureLineToSurface.Checked
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Dim dwg As Autodesk.AutoCAD.DatabaseServices.Database
        dwg = ceDatabase.GetCurDwg
        Try
            ' The help file is looked up through the host application's file search for the
            ' current drawing. Any exception from the lookup or from showing the help is
            ' swallowed, so the button then does nothing.
            Dim hlpstr As String = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", dwg, FindFileHint.Default)
            System.Windows.Forms.Help.ShowHelp(Me.cmdHelp, hlpstr, "medians.htm")
        Catch ex As Exception
        End Try
    End Sub

    
End Class
