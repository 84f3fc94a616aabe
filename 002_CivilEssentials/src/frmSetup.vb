''' <summary>
''' Holds the settings for a point export: output file path, one of six output formats coded 0 to 5,
''' point-number labelling, text height, point group, append or overwrite, GSI units and SDR flags.
''' Each property reads or writes its control directly, and radio groups are turned into and out of
''' integer codes. Change handlers and setters keep the dependent controls enabled or disabled
''' through SDROptions, GSIOptions and WritePTNoOptions. Checking a format button also rewrites the
''' extension of the path in txtFile, so setting LayoutDefaultFileExt after Filename replaces the
''' extension that was passed in. On load, the point-group list is filled from the active drawing's
''' database.
''' </summary>
Public Class frmSetup
    Public Property ucs() As Boolean
        Get
            Return chkUCS.Checked
        End Get
        Set(ByVal value As Boolean)
            chkUCS.Checked = value
        End Set
    End Property
    Public Property ans() As Boolean
        Get
            Return chkWritePtNo.Checked
        End Get
        Set(ByVal value As Boolean)
            chkWritePtNo.Checked = value
            ' CheckedChanged is raised only when Checked actually changes, so this direct call
            ' refreshes the enabled state even when the value is already set.
            WritePTNoOptions()
        End Set
    End Property
    Public Property pt_text() As Integer
        Get
            ' If no button in the group is checked, result keeps the Integer default of 0, which
            ' reads the same as Point.
            Dim result As Integer
            If rbPoint.Checked Then
                result = 0
            ElseIf rbText.Checked Then
                result = 1
            ElseIf rbAeccPoint.Checked Then
                result = 2
            End If
            Return result
        End Get
        Set(ByVal value As Integer)
            ' A value outside 0 to 2 leaves the buttons as they are, but the enabled state is
            ' still refreshed below.
            If value = 0 Then
                rbPoint.Checked = True
            ElseIf value = 1 Then
                rbText.Checked = True
            ElseIf value = 2 Then
                rbAeccPoint.Checked = True
            End If
            WritePTNoOptions()
        End Set
    End Property
    Public Property Filename() As String
        Get
            Return txtFile.Text
        End Get
        Set(ByVal value As String)
            txtFile.Text = value
        End Set
    End Property
    Public Property ptnumber() As String
        Get
            Return txtPtNo.Text
        End Get
        Set(ByVal value As String)
            txtPtNo.Text = value
        End Set
    End Property
    Public Property txtht() As String
        Get
            Return txtTxtHt.Text
        End Get
        Set(ByVal value As String)
            txtTxtHt.Text = value
        End Set
    End Property
    Public Property File_Switch() As Boolean
        Get
            ' With neither button checked, value stays False, which reads as append.
            Dim value As Boolean
            If rbAppend.Checked Then
                value = False
            ElseIf rbOverwrite.Checked Then
                value = True
            End If
            Return value
            'True for overwrite False for append
        End Get
        Set(ByVal value As Boolean)
            If value Then
                rbOverwrite.Checked = True
            Else
                rbAppend.Checked = True
            End If
        End Set
    End Property
    Public Property chkz() As Boolean
        Get
            Return chkStripOutZ.Checked
        End Get
        Set(ByVal value As Boolean)
            chkStripOutZ.Checked = value
        End Set
    End Property
    Public Property chkMetric() As Boolean
        Get
            Return chkMetricJob.Checked
        End Get
        Set(ByVal value As Boolean)
            chkMetricJob.Checked = value
            ' Metric affects whether US feet can be chosen, so the enabled state is recomputed
            ' after each set.
            SDROptions()
        End Set
    End Property
    Public Property chkUsFeetProperty() As Boolean
        Get
            Return chkUsFeet.Checked
        End Get
        Set(ByVal value As Boolean)
            chkUsFeet.Checked = value
            SDROptions()
        End Set
    End Property
    Public Property LayoutDefaultFileExt() As Integer
        Get
            ' If no format button is checked, the code stays 0, which reads the same as auf.
            Dim ProjLayoutDefaultFileExt As Integer
            
            If rbAuf.Checked Then
                ProjLayoutDefaultFileExt = 0
            ElseIf rbSdr.Checked Then
                ProjLayoutDefaultFileExt = 1
            ElseIf rbAre.Checked Then
                ProjLayoutDefaultFileExt = 2
            ElseIf rbGsi8.Checked Then
                ProjLayoutDefaultFileExt = 3
            ElseIf rbgsi16.Checked Then
                ProjLayoutDefaultFileExt = 4
            ElseIf rbRw5.Checked Then
                ProjLayoutDefaultFileExt = 5
            End If
            Return ProjLayoutDefaultFileExt
        End Get
        Set(ByVal value As Integer)
            ' Checking a button runs its handler, which rewrites the extension in txtFile. For
            ' example, 5 turns "site.auf" into "site.rw5". An unknown value changes nothing.
            Select Case value
                Case 0
                    rbAuf.Checked = True
                Case 1
                    rbSdr.Checked = True
                Case 2
                    rbAre.Checked = True
                Case 3
                    rbGsi8.Checked = True
                Case 4
                    rbgsi16.Checked = True
                Case 5
                    rbRw5.Checked = True
            End Select
            ' If rbSdr was already checked, no CheckedChanged event fires, so the SDR-only boxes
            ' are refreshed here.
            SDROptions()
        End Set
    End Property

    Public Property optlGSIopt() As Integer
        Get
            ' The getter returns 1 whenever feet is not checked, and the setter selects meters for
            ' any value other than 0.
            If rbFeet.Checked = True Then
                Return 0
            Else
                Return 1
            End If
        End Get
        Set(ByVal value As Integer)
            If value = 0 Then
                rbFeet.Checked = True
            Else
                rbMeters.Checked = True
            End If
        End Set
    End Property
    Public Property PropertycboTxtH() As String
        Get
            Return cboTxtH.Text
        End Get
        Set(ByVal value As String)
            cboTxtH.Text = value
        End Set

    End Property
    Public Property PointGroup() As String
        Get
            Return cboPointGroup.Text
        End Get
        Set(ByVal value As String)
            cboPointGroup.Text = value
        End Set
    End Property


    Private Sub rbAuf_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAuf.CheckedChanged
        If rbAuf.Checked Then
            ChangeExtension("auf")
        End If
    End Sub

    Private Sub rbSdr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSdr.CheckedChanged
        ' This runs on both checking and unchecking, so leaving SDR also disables the SDR-only
        ' boxes.
        SDROptions()
        If rbSdr.Checked Then
            ChangeExtension("sdr")
        End If

    End Sub
    Private Sub chkMetricJob_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMetricJob.CheckedChanged
        SDROptions()
    End Sub
    ''' <summary>
    ''' Strip-Z and metric are usable only for SDR output. US feet is usable only for SDR output
    ''' when metric is off, because a metric job excludes feet.
    ''' </summary>
    Private Sub SDROptions()
        If rbSdr.Checked Then
            chkStripOutZ.Enabled = True
            chkMetricJob.Enabled = True
            If chkMetricJob.Checked Then
                chkUsFeet.Enabled = False
            Else
                chkUsFeet.Enabled = True
            End If
        Else
            chkStripOutZ.Enabled = False
            chkMetricJob.Enabled = False
            chkUsFeet.Enabled = False
        End If
    End Sub
    Private Sub rbGsi8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbGsi8.CheckedChanged
        ' Like the SDR handler, this fires on both transitions, so the feet and meters buttons are
        ' enabled only while rbGsi8 is checked.
        GSIOptions()
        If rbGsi8.Checked Then
            ChangeExtension("gsi")
        End If
    End Sub
    Private Sub GSIOptions()
        If rbGsi8.Checked Then
            rbFeet.Enabled = True
            rbMeters.Enabled = True
        Else
            rbFeet.Enabled = False
            rbMeters.Enabled = False
        End If
    End Sub
    Private Sub rbAre_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAre.CheckedChanged
        If rbAre.Checked Then
            ChangeExtension("are")
        End If
    End Sub
    Private Sub rbgsi16_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbgsi16.CheckedChanged
        If rbgsi16.Checked Then
            ChangeExtension("gsi")
        End If
    End Sub
    Private Sub rbRw5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbRw5.CheckedChanged
        If rbRw5.Checked Then
            ChangeExtension("rw5")
        End If
    End Sub
    ''' <summary>
    ''' Keeps the folder and base name and swaps only the extension. "D:\survey\lot4.gsi" with "rw5"
    ''' gives "D:\survey\lot4.rw5", and "lot4.gsi" gives "lot4.rw5". An empty path is left empty.
    ''' </summary>
    Private Sub ChangeExtension(ByVal NewExtension As String)
        If txtFile.Text <> "" Then
            Dim folder As String = FolderFromFileName(txtFile.Text)
            Dim Fname As String = System.IO.Path.GetFileNameWithoutExtension(txtFile.Text)
            txtFile.Text = folder + Fname + "." + NewExtension

        End If

    End Sub
    ''' <summary>
    ''' The trailing separator is kept so that callers can append a file name directly.
    ''' </summary>
    Public Function FolderFromFileName(ByVal FileFullPath As String) As String
        dim ktr as integer
        ' A backslash or a slash counts as a separator. With none present, LastIndexOfAny gives -1, so
        ' ktr becomes 0 and the result is "". For example, "C:\jobs\site.auf" gives "C:\jobs\".
        ktr = FileFullPath.LastIndexOfAny("\/")
        ktr = ktr + 1
        return FileFullPath.Substring(0, ktr)
    End Function
    ''' <summary>
    ''' Only a backslash splits the path here. "C:\jobs\site.auf" gives ktr 8 and a length of 16 -
    ''' 8, returning "site.auf". With no backslash, ktr is 0 and the whole string comes back.
    ''' </summary>
    Public Function NameOnlyFromFullPath(ByVal FileFullPath As String) As String
        dim ktr as integer 
        ktr = FileFullPath.LastIndexOfAny("\")
        ktr = ktr + 1 
        Return FileFullPath.Substring(ktr, Len(FileFullPath) - ktr)
    End Function

    Private Sub chkWritePtNo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWritePtNo.CheckedChanged
        WritePTNoOptions()
    End Sub

    ''' <summary>
    ''' Fires both when Text is chosen and when it is left, so cboTxtH follows the Text choice
    ''' either way.
    ''' </summary>
    Private Sub rbText_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbText.CheckedChanged
        WritePTNoOptions()
    End Sub
    ''' <summary>
    ''' Unchecking the box disables the choices. Justification applies only to Text labels.
    ''' </summary>
    Private Sub WritePTNoOptions()
        If chkWritePtNo.Checked Then
            rbPoint.Enabled = True
            rbText.Enabled = True
            rbAeccPoint.Enabled = True
            ' The text-height combo applies only to Text labels and is enabled only when point
            ' numbers are written as text.
            If rbText.Checked Then
                cboTxtH.Enabled = True
            Else
                cboTxtH.Enabled = False
            End If
        Else
            rbPoint.Enabled = False
            rbText.Enabled = False
            rbAeccPoint.Enabled = False
            cboTxtH.Enabled = False
        End If
    End Sub
    Private Sub cmdFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFile.Click
        ' The default extension and filter follow whichever format button is checked. If none is
        ' checked, the dialog keeps its own defaults.
        Dim d As New SaveFileDialog()
        d.AddExtension = True
        If rbGsi8.Checked Then
            d.DefaultExt = "gsi"
            d.Filter = "gsi files(gsi)|*.gsi"
        ElseIf rbAre.Checked Then
            d.DefaultExt = "are"
            d.Filter = "are files(are)|*.are"
        ElseIf rbAuf.Checked Then
            d.DefaultExt = "auf"
            d.Filter = "auf files(auf)|*.auf"

        ElseIf rbgsi16.Checked Then
            d.DefaultExt = "gsi"
            d.Filter = "gsi files(gsi)|*.gsi"

        ElseIf rbRw5.Checked Then
            d.DefaultExt = "rw5"
            d.Filter = "rw5 files(rw5)|*.rw5"

        ElseIf rbSdr.Checked Then
            d.DefaultExt = "sdr"
            d.Filter = "sdr files(sdr)|*.sdr"
        End If
        ' The dialog opens in the folder of the current path and starts with the current path as
        ' the file name. A path without a separator gives "".
        d.InitialDirectory = FolderFromFileName(txtFile.Text)
        d.FileName = txtFile.Text
        d.FilterIndex = 2
        'Restores last folder visited This is nicer when we put more than one prompt for file input in the diaog
        d.RestoreDirectory = True
        ' Cancelling leaves txtFile unchanged.
        If d.ShowDialog() = DialogResult.OK Then
            txtFile.Text = d.FileName
        End If
        If Not d Is Nothing _
          Then d.Dispose()
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click

    End Sub

    Private Sub frmSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Get a list of point groups to populate the list box
        Dim Pgrps As Autodesk.AECC.Interop.Land.AeccPointGroups = ceApp.AeccCOMApp.ActiveDocument.Database.PointGroups
        Dim i As Integer
        ' Adds each group name in collection order, from index 0 to Count - 1.
        For i = 0 To Pgrps.Count - 1
            cboPointGroup.Items.Add(Pgrps.Item(i).Name.ToString)
        Next
        ' The first group is preselected when none was passed in. The combo stays editable, so
        ' PointGroup returns whatever text is in the box, even a name that is not in the list.
        If cboPointGroup.Text = "" Then cboPointGroup.Text = Pgrps.Item(0).Name.ToString
    End Sub
End Class
