''' <summary>
''' A Windows Forms setup dialog whose properties let a caller preload and read back output settings
''' held in its controls: output file path, point-number mode, text height, append or overwrite, and
''' output format with SDR and GSI unit options. Setters that affect other controls call SDROptions
''' or WritePTNoOptions, so enabled states match the new values. Format radio buttons rewrite the
''' extension in txtFile through ChangeExtension when checked. cmdFile opens a save dialog filtered
''' to the selected format and writes the chosen path back to txtFile.
''' </summary>
Public Class frmSetup_ACAD
    Property ucs() As Boolean
        Get
            Return chkUCS.Checked
        End Get
        Set(ByVal Value As Boolean)
            chkUCS.Checked = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting this also refreshes which point-number controls are enabled, because they depend on
    ''' chkWritePtNo.
    ''' </summary>
    Property ans() As Boolean
        Get
            Return chkWritePtNo.Checked
        End Get
        Set(ByVal Value As Boolean)
            chkWritePtNo.Checked = Value
            WritePTNoOptions()
        End Set
    End Property
    ''' <summary>
    ''' Maps rbPoint, rbText and rbAeccPoint to 0, 1 and 2. The setter ignores other values for the
    ''' selection but still refreshes enabled states.
    ''' </summary>
    Property pt_text() As Integer
        Get
            If rbPoint.Checked Then
                Return 0
            ElseIf rbText.Checked Then
                Return 1
            ElseIf rbAeccPoint.Checked Then
                Return 2
            End If
        End Get
        Set(ByVal Value As Integer)
            If Value = 0 Then
                rbPoint.Checked = True
            ElseIf Value = 1 Then
                rbText.Checked = True
            ElseIf Value = 2 Then
                rbAeccPoint.Checked = True
            End If
            WritePTNoOptions()
        End Set
    End Property
    Property Filename() As String
        Get
            Return txtFile.Text
        End Get
        Set(ByVal Value As String)
            txtFile.Text = Value
        End Set
    End Property
    Property ptnumber() As String
        Get
            Return txtPtNo.Text
        End Get
        Set(ByVal Value As String)
            txtPtNo.Text = Value
        End Set
    End Property
    Property txtht() As String
        Get
            Return txtTxtHt.Text
        End Get
        Set(ByVal Value As String)
            txtTxtHt.Text = Value
        End Set
    End Property
    ''' <summary>
    ''' True means overwrite and False means append; the setter always checks exactly one of the two
    ''' buttons.
    ''' </summary>
    Property File_Switch() As Boolean
        Get
            If rbAppend.Checked Then
                Return False
            ElseIf rbOverwrite.Checked Then
                Return True
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                rbOverwrite.Checked = True
            Else
                rbAppend.Checked = True
            End If
        End Set
    End Property
    Property chkz() As Boolean
        Get
            Return chkStripOutZ.Checked
        End Get
        Set(ByVal Value As Boolean)
            chkStripOutZ.Checked = Value
        End Set
    End Property
    ''' <summary>
    ''' The setter calls SDROptions because chkUsFeet is enabled only when the job is not metric.
    ''' </summary>
    Property chkMetric() As Boolean
        Get
            Return chkMetricJob.Checked
        End Get
        Set(ByVal Value As Boolean)
            chkMetricJob.Checked = Value
            SDROptions()
        End Set

    End Property
    Property chkUsFeetProperty() As Boolean
        Get
            Return chkUsFeet.Checked
        End Get
        Set(ByVal Value As Boolean)
            chkUsFeet.Checked = Value
            SDROptions()
        End Set
    End Property
    ''' <summary>
    ''' Codes 0 to 5 are auf, sdr, are, gsi8, gsi16 and rw5. Checking a button in the setter also
    ''' raises its CheckedChanged handler, which may rewrite the extension in txtFile.
    ''' </summary>
    Property LayoutDefaultFileExt() As Integer

        Get
            If rbAuf.Checked Then
                Return 0
            ElseIf rbSdr.Checked Then
                Return 1
            ElseIf rbAre.Checked Then
                Return 2
            ElseIf rbGsi8.Checked Then
                Return 3
            ElseIf rbgsi16.Checked Then
                Return 4
            ElseIf rbRw5.Checked Then
                Return 5
            End If
        End Get
        Set(ByVal Value As Integer)
            Select Case Value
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
            SDROptions()
        End Set
    End Property


    ''' <summary>
    ''' 0 selects feet; any other value selects meters.
    ''' </summary>
    Property optlGSIopt() As Integer

        Get
            If rbFeet.Checked Then
                Return 0
            Else
                Return 1
            End If
        End Get
        Set(ByVal Value As Integer)
            If Value = 0 Then
                rbFeet.Checked = True
            Else
                rbMeters.Checked = True
            End If

        End Set
    End Property

    Property PropertycboTxtH() As String
        Get
            Return cboTxtH.Text
        End Get
        Set(ByVal Value As String)
            cboTxtH.Text = Value
        End Set
    End Property

    Private Sub rbAuf_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAuf.CheckedChanged
        If rbAuf.Checked Then ChangeExtension("auf")
    End Sub

    ''' <summary>
    ''' Runs on both check and uncheck, so leaving SDR disables the SDR-only options.
    ''' </summary>
    Private Sub rbSdr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSdr.CheckedChanged
        SDROptions()
        If rbSdr.Checked Then ChangeExtension("sdr")
    End Sub

    Private Sub chkMetricJob_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMetricJob.CheckedChanged
        SDROptions()
    End Sub

    ''' <summary>
    ''' Strip-Z and metric are enabled only for SDR, and US feet only for SDR when the job is not
    ''' metric. Otherwise all three are disabled, but their checked values are kept.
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

    ''' <summary>
    ''' Runs on both check and uncheck, so the feet and meter choice is available only while rbGsi8
    ''' is selected.
    ''' </summary>
    Private Sub rbGsi8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbGsi8.CheckedChanged
        GSIOptions()
        If rbGsi8.Checked Then ChangeExtension("gsi")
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
        If rbAre.Checked Then ChangeExtension("are")
    End Sub

    Private Sub rbgsi16_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbgsi16.CheckedChanged
        If rbgsi16.Checked Then ChangeExtension("gsi")
    End Sub

    Private Sub rbRw5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbRw5.CheckedChanged
        If rbRw5.Checked Then ChangeExtension("rw5")
    End Sub

    ''' <summary>
    ''' An empty path is left untouched. Example: "C:\jobs\site.auf" with "sdr" gives folder
    ''' "C:\jobs\" plus "site" plus ".sdr", which is "C:\jobs\site.sdr".
    ''' </summary>
    Private Sub ChangeExtension(ByVal NewExtension As String)

        If Not txtFile.Text = "" Then

            Dim FolderOnly As String = FolderFromFileName(txtFile.Text)
            Dim FileNameOnly As String = System.IO.Path.GetFileNameWithoutExtension(txtFile.Text)
            txtFile.Text = FolderOnly & FileNameOnly & "." & NewExtension

        End If
    End Sub

    ''' <summary>
    ''' Only backslash counts as a separator. For "C:\jobs\site.auf" the last backslash is at index
    ''' 7, so i becomes 8 and "C:\jobs\" is returned. With no backslash, i is -1 + 1 = 0 and an
    ''' empty string is returned.
    ''' </summary>
    Public Function FolderFromFileName(ByVal FileFullPath As String) As String

        Dim i As Integer = FileFullPath.LastIndexOfAny(CType("\", Char()))
        i += 1
        Return FileFullPath.Substring(0, i)

    End Function

    ''' <summary>
    ''' Returns the text after the last backslash, for example "site.auf". With no backslash, i is 0
    ''' and the whole string is returned.
    ''' </summary>
    Public Function NameOnlyFromFullPath(ByVal FileFullPath As String) As String

        Dim i As Integer = FileFullPath.LastIndexOfAny(CType("\", Char()))
        i += 1
        Return FileFullPath.Substring(i, Len(FileFullPath) - i)

    End Function

    Private Sub chkWritePtNo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWritePtNo.CheckedChanged
        WritePTNoOptions()
    End Sub

    ''' <summary>
    ''' Runs on both check and uncheck, so moving to rbPoint or rbAeccPoint disables the text height
    ''' combo.
    ''' </summary>
    Private Sub rbText_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbText.CheckedChanged
        WritePTNoOptions()
    End Sub

    ''' <summary>
    ''' cboTxtH is enabled only when point numbers are written as text. Turning off chkWritePtNo
    ''' disables all three mode buttons and the combo.
    ''' </summary>
    Private Sub WritePTNoOptions()
        If chkWritePtNo.Checked Then
            rbPoint.Enabled = True
            rbText.Enabled = True
            rbAeccPoint.Enabled = True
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
        ' DefaultExt and Filter follow the selected format, so the dialog appends the matching
        ' extension. If no format button is checked, neither is set.
        Dim sf As New Windows.Forms.SaveFileDialog
        sf.AddExtension = True
        If rbGsi8.Checked Then
            sf.DefaultExt = "gsi"
            sf.Filter = "gsi files(gsi)|*.gsi"
        ElseIf rbAre.Checked Then
            sf.DefaultExt = "are"
            sf.Filter = "are files(are)|*.are"
        ElseIf rbAuf.Checked Then
            sf.DefaultExt = "auf"
            sf.Filter = "auf files(auf)|*.auf"
        ElseIf rbgsi16.Checked Then
            sf.DefaultExt = "gsi"
            sf.Filter = "gsi files(gsi)|*.gsi"
        ElseIf rbRw5.Checked Then
            sf.DefaultExt = "rw5"
            sf.Filter = "rw5 files(rw5)|*.rw5"
        ElseIf rbSdr.Checked Then
            sf.DefaultExt = "sdr"
            sf.Filter = "sdr files(sdr)|*.sdr"
        End If
        ' Starts in the folder of the current path and preloads that path. An empty or
        ' separator-free path gives an empty InitialDirectory.
        sf.InitialDirectory = FolderFromFileName(txtFile.Text)
        sf.FileName = txtFile.Text
        sf.FilterIndex = 2
        sf.RestoreDirectory = True
        ' txtFile is changed only when the user confirms. The dialog is disposed whether or not a
        ' file was chosen.
        If sf.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtFile.Text = sf.FileName
        End If
        sf.Dispose()
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
    End Sub

    Private Sub frmSetup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

End Class
