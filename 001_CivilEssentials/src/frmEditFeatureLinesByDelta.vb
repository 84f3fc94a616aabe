' Collects curb and gutter offsets, height deltas and surface choices, and returns them to the
' caller as a ResultBuffer. Load lists the active document's surfaces in two lists, and OK checks
' the six numeric boxes and the surface pair before hiding the form. Reading Arguments builds the
' buffer from the controls and ReturnCode at that moment, while setting it prefills the controls
' by group name. The Load and Save buttons copy the six text boxes to and from the "parkingisland"
' section of an INI file.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.IO

Public Class frmEditFeatureLinesByDelta
    ''' <summary>
    ''' Set from the active Civil document on load and used here only to list surface names.
    ''' </summary>
    Public Doc As Autodesk.AECC.Interop.UiLand.AeccDocument
    ''' <summary>
    ''' Holds the incoming buffer after a set, and is replaced with a freshly built buffer on every
    ''' get.
    ''' </summary>
    Private _Arguments As ResultBuffer
    ''' <summary>
    ''' Only "OK" counts; any other value, including Nothing, makes MakeReturnArguments report
    ''' CANCEL.
    ''' </summary>
    Private ReturnCode As String

    Private Sub frmParkingIslands_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Doc = ceApp.AeccCOMApp.ActiveDocument
        Dim strSurface As Autodesk.AECC.Interop.Land.AeccSurface
        lstSurfs.Items.Clear()
        ' The same names go into both lists in the same order, so an index means the same surface
        ' in either list.
        For Each strSurface In Doc.Surfaces
            lstSurfs.Items.Add(strSurface.Name)
            lstSurfs2.Items.Add(strSurface.Name)
        Next
        ' Defaults are the first surface for lstSurfs and the second for lstSurfs2; with a single
        ' surface, lstSurfs2 is left with no selection.
        If lstSurfs.Items.Count > 0 Then lstSurfs.SelectedIndex = 0
        If lstSurfs2.Items.Count > 1 Then lstSurfs2.SelectedIndex = 1
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, leaving the form open and
    ''' ReturnCode unchanged; passing them is what lets MakeReturnArguments call CDec on the six
    ''' boxes.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        If Not IsNumeric(txtGutterOffset.Text) Then
            MsgBox("Gutter Offset must be numeric", vbApplicationModal)

            Exit Sub
        End If
        If Not IsNumeric(txtGutterDelta.Text) Then
            MsgBox("Gutter height must be numeric", vbApplicationModal)

            Exit Sub
        End If
        If Not IsNumeric(txtFaceOffset.Text) Then
            MsgBox("Curb Face Offset must be numeric", vbApplicationModal)

            Exit Sub
        End If
        If Not IsNumeric(txtFaceDelta.Text) Then
            MsgBox("Curb Face Height must be numeric", vbApplicationModal)

            Exit Sub
        End If
        If Not IsNumeric(txtBackOffset.Text) Then
            MsgBox("Back of Gutter Offset must be numeric", vbApplicationModal)

            Exit Sub
        End If
        If Not IsNumeric(txtBackDelta.Text) Then
            MsgBox("Back of Curb Height must be numeric", vbApplicationModal)

            Exit Sub
        End If

        ' Equal names are rejected only when feature lines are to be added to a surface; for
        ' example, "EG" in both lists with the box checked stops here, and with the box clear it
        ' passes.
        If lstSurfs.Text = lstSurfs2.Text And chkAddFeatureLineToSurface.Checked = True Then
            MsgBox("The surface for Front property line cannot be the same surface that you selected to add the featurelines too. ", vbApplicationModal)

            Exit Sub
        End If

        ' Hide rather than Close keeps the form and its controls alive, so Arguments can still be
        ' read after the dialog closes.
        ReturnCode = "OK"
        Hide()
    End Sub

    ''' <summary>
    ''' Builds a new buffer on every call: "returncode" first, then two booleans, six decimals and
    ''' two surface names on OK, or only "returncode" CANCEL otherwise.
    ''' </summary>
    Private Sub MakeReturnArguments()
        _Arguments = New ResultBuffer
        If ReturnCode = "OK" Then
            ceResultBuffer.AddStringToResult(_Arguments, "returncode", "OK")
            If chkAddFeatureLineToSurface.Checked = True Then
                ceResultBuffer.AddBooleanToResult(_Arguments, "addtosurface", True)
            Else
                ceResultBuffer.AddBooleanToResult(_Arguments, "addtosurface", False)
            End If
            If chkAddSurfaceElevLabel.Checked = True Then
                ceResultBuffer.AddBooleanToResult(_Arguments, "elevfromsurface", True)
            Else
                ceResultBuffer.AddBooleanToResult(_Arguments, "elevfromsurface", False)
            End If

            ceResultBuffer.AddDecimalToResult(_Arguments, "gutteroffset", CDec(txtGutterOffset.Text))
            ceResultBuffer.AddDecimalToResult(_Arguments, "gutterdelta", CDec(txtGutterDelta.Text))
            ceResultBuffer.AddDecimalToResult(_Arguments, "faceoffset", CDec(txtFaceOffset.Text))
            ceResultBuffer.AddDecimalToResult(_Arguments, "facedelta", CDec(txtFaceDelta.Text))
            ceResultBuffer.AddDecimalToResult(_Arguments, "backoffset", CDec(txtBackOffset.Text))
            ceResultBuffer.AddDecimalToResult(_Arguments, "backdelta", CDec(txtBackDelta.Text))
            ceResultBuffer.AddStringToResult(_Arguments, "surface", lstSurfs.Text)
            ceResultBuffer.AddStringToResult(_Arguments, "surfaceforfrontpl", lstSurfs2.Text)

        Else
            ceResultBuffer.AddStringToResult(_Arguments, "returncode", "CANCEL")
        End If

    End Sub


    ''' <summary>
    ''' Leaves ReturnCode as it is, so Arguments reports CANCEL unless an earlier OK set it.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Hide()
    End Sub

    Private Sub cmdLoad_Click(sender As Object, e As EventArgs) Handles cmdLoad.Click
        Dim assemblyLocation As String = System.Reflection.Assembly.GetExecutingAssembly.GetName.CodeBase
        assemblyLocation = assemblyLocation.Substring(8)
        assemblyLocation = assemblyLocation.Replace("/", "\")
        Dim outputString As String = GetDirFromPath(assemblyLocation)
        Dim FGFullDirectory As String = Path.GetFullPath(assemblyLocation)
        Dim fgfile As String = Path.GetDirectoryName(assemblyLocation)
        Dim openFD As New OpenFileDialog()
        openFD.InitialDirectory = outputString
        openFD.FileName = "IslandSettings.INI"
        openFD.Filter = "INI files (*.ini)|*.ini|All files (*.*)|*.*"
        openFD.FilterIndex = 1
        openFD.RestoreDirectory = True
        ' The six boxes change only when the user confirms a file; cancelling the dialog leaves
        ' them untouched.
        If openFD.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim IniFileName As String
            IniFileName = openFD.FileName
            ' The extension test ignores case. Any other extension gets ".ini" appended only when
            ' no file exists under the chosen name, so an existing "a.txt" is read as is.
            Dim Ext As String = Path.GetExtension(IniFileName).ToLower()
            If Ext <> ".ini" AndAlso Not File.Exists(IniFileName) Then
                IniFileName = IniFileName & ".ini"
            End If

            ' Values are copied as raw text with no numeric check here; the OK button validates
            ' them later.
            Dim myReader As CivilEssentials.Org.Mentalis.Files.IniReader = New CivilEssentials.Org.Mentalis.Files.IniReader(IniFileName)
            txtGutterOffset.Text = myReader.ReadString("parkingisland", "gutter_offset")
            txtGutterDelta.Text = myReader.ReadString("parkingisland", "gutter_delta")
            txtFaceOffset.Text = myReader.ReadString("parkingisland", "face_offset")
            txtFaceDelta.Text = myReader.ReadString("parkingisland", "face_delta")
            txtBackOffset.Text = myReader.ReadString("parkingisland", "back_offset")
            txtBackDelta.Text = myReader.ReadString("parkingisland", "back_delta")
        End If

        ' Runs on both paths, so the dialog is disposed whether or not a file was chosen.
        If (openFD IsNot Nothing) Then
            openFD.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors cmdLoad_Click: it builds the same start folder and default file name, then writes
    ''' the six boxes instead of reading them.
    ''' </summary>
    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Dim assemblyLocation As String = System.Reflection.Assembly.GetExecutingAssembly.GetName.CodeBase
        assemblyLocation = assemblyLocation.Substring(8)
        assemblyLocation = assemblyLocation.Replace("/", "\")
        Dim outputString As String = GetDirFromPath(assemblyLocation)
        Dim FGFullDirectory As String = Path.GetFullPath(assemblyLocation)
        Dim fgfile As String = Path.GetDirectoryName(assemblyLocation)
        Dim saveFD As New SaveFileDialog()
        saveFD.InitialDirectory = outputString
        saveFD.FileName = "IslandSettings.INI"
        saveFD.Filter = "INI files (*.ini)|*.ini|All files (*.*)|*.*"
        saveFD.FilterIndex = 1
        saveFD.RestoreDirectory = True
        If saveFD.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim IniFileName As String
            IniFileName = saveFD.FileName
            Dim Ext As String = Path.GetExtension(IniFileName).ToLower()
            ' Unlike loading, any name not ending in .ini (in any case) gets ".ini" added, so
            ' "a.txt" is saved as "a.txt.ini".
            If Ext <> ".ini" Then
                IniFileName = IniFileName & ".ini"
            End If

            ' The object named reader is also used to write each key to the chosen file; the text
            ' is stored exactly as typed.
            Dim myReader As CivilEssentials.Org.Mentalis.Files.IniReader = New CivilEssentials.Org.Mentalis.Files.IniReader(IniFileName)
            myReader.Write("parkingisland", "gutter_offset", txtGutterOffset.Text)
            myReader.Write("parkingisland", "gutter_delta", txtGutterDelta.Text)
            myReader.Write("parkingisland", "face_offset", txtFaceOffset.Text)
            myReader.Write("parkingisland", "face_delta", txtFaceDelta.Text)
            myReader.Write("parkingisland", "back_offset", txtBackOffset.Text)
            myReader.Write("parkingisland", "back_delta", txtBackDelta.Text)
        End If
        If (saveFD IsNot Nothing) Then
            saveFD.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Returns everything up to and including the last backslash, so "C:\a\b.dll" gives "C:\a\".
    ''' With no backslash, LastIndexOf returns -1 and the result is "". A Nothing path throws, and
    ''' the catch turns that into "".
    ''' </summary>
    Public Function GetDirFromPath(path As String) As String
        Try
            Return path.Substring(0, path.LastIndexOf("\") + 1)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Sub chkElevFromSurface_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddSurfaceElevLabel.CheckedChanged
        ' Both checkbox handlers use the same expression, so lstSurfs is enabled while either box
        ' is checked, whichever box changed.
        lstSurfs.Enabled = chkAddSurfaceElevLabel.Checked Or chkAddFeatureLineToSurface.Checked

    End Sub

    Private Sub chkAddFeatureLineToSurface_CheckedChanged(sender As Object, e As EventArgs) Handles chkAddFeatureLineToSurface.CheckedChanged
        lstSurfs.Enabled = chkAddSurfaceElevLabel.Checked Or chkAddFeatureLineToSurface.Checked

    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Dim cDwg As Database = ceDatabase.GetCurDwg
        Try
            ' FindFile searches the host's support paths for the current drawing; any failure here
            ' or in ShowHelp is swallowed, so a missing help file just does nothing.
            Dim fileName As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", cDwg, Autodesk.AutoCAD.DatabaseServices.FindFileHint.Default)
            System.Windows.Forms.Help.ShowHelp(CType(cmdHelp, Control), fileName, "featurelinebydelta.htm")
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Reading rebuilds the buffer from the live controls each time. Writing prefills the controls
    ''' from a buffer returned by an earlier read.
    ''' </summary>
    Public Property Arguments As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Get
            MakeReturnArguments()
            Return _Arguments
        End Get
        Set(value As Autodesk.AutoCAD.DatabaseServices.ResultBuffer)
            _Arguments = value
            Dim recbf As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
            ' Each group is looked up by name; a missing group leaves its control as it is, and
            ' only the first value in a group is used.
            recbf = ceResultBuffer.GetGroup(_Arguments, "elevfromsurface")
            If recbf IsNot Nothing Then
                chkAddSurfaceElevLabel.Checked = CType(recbf.AsArray(0).Value, Boolean)
            End If
            recbf = ceResultBuffer.GetGroup(_Arguments, "addtosurface")
            If recbf IsNot Nothing Then
                chkAddFeatureLineToSurface.Checked = CType(recbf.AsArray(0).Value, Boolean)
            End If
            recbf = ceResultBuffer.GetGroup(_Arguments, "gutteroffset")
            If recbf IsNot Nothing Then
                ' The stored decimal is turned into text through CType, so the box shows it in the
                ' current culture's number format.
                txtGutterOffset.Text = CType(recbf.AsArray(0).Value, String)
            End If
            recbf = ceResultBuffer.GetGroup(_Arguments, "gutterdelta")
            If recbf IsNot Nothing Then
                txtGutterDelta.Text = CType(recbf.AsArray(0).Value, String)
            End If
            recbf = ceResultBuffer.GetGroup(_Arguments, "faceoffset")
            If recbf IsNot Nothing Then
                txtFaceOffset.Text = CType(recbf.AsArray(0).Value, String)
            End If
            recbf = ceResultBuffer.GetGroup(_Arguments, "facedelta")
            If recbf IsNot Nothing Then
                txtFaceDelta.Text = CType(recbf.AsArray(0).Value, String)
            End If
            recbf = ceResultBuffer.GetGroup(_Arguments, "backoffset")
            If recbf IsNot Nothing Then
                txtBackOffset.Text = CType(recbf.AsArray(0).Value, String)
            End If
            recbf = ceResultBuffer.GetGroup(_Arguments, "backdelta")
            If recbf IsNot Nothing Then
                txtBackDelta.Text = CType(recbf.AsArray(0).Value, String)
            End If
            ' Only "surface" is restored; "surfaceforfrontpl" is not read back, so lstSurfs2 keeps
            ' its load-time selection.
            recbf = ceResultBuffer.GetGroup(_Arguments, "surface")
            If recbf IsNot Nothing Then
                lstSurfs.Text = CType(recbf.AsArray(0).Value, String)
            End If


        End Set
    End Property

End Class
