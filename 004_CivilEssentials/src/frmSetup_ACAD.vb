' A WinForms setup dialog that exposes its check boxes, radio buttons and text boxes as
' properties, so a caller can load stored settings before showing it and read them back
' afterwards. Property setters and control events both route through SDROptions, GSIOptions and
' WritePTNoOptions, which enable only the controls that apply to the current choices. Picking a
' layout format rewrites the extension of the path in txtFile, and the browse button opens a save
' dialog filtered to that format. Option Compare Text makes string comparisons such as the
' empty-path test case-insensitive.
Option Compare Text

Imports System.Windows.Forms

Public Class frmSetup_ACAD



    Property ucs() As Boolean
        Get
            ucs = chkUCS.Checked
        End Get
        Set(ByVal Value As Boolean)
            chkUCS.Checked = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter calls WritePTNoOptions itself because CheckedChanged only fires when the value
    ''' actually changes, so enabled states would otherwise stay stale when the stored value equals
    ''' the current one.
    ''' </summary>
    Property ans() As Boolean
        Get
            ans = chkWritePtNo.Checked
        End Get
        Set(ByVal Value As Boolean)
            chkWritePtNo.Checked = Value
            Call WritePTNoOptions()
        End Set
    End Property

    ''' <summary>
    ''' Codes are 0 for rbPoint, 1 for rbText and 2 for rbAeccPoint. If none is checked the getter
    ''' returns the Integer default 0, the same as rbPoint. The setter ignores values outside 0 to 2
    ''' but still refreshes enabled states.
    ''' </summary>
    Property pt_text() As Integer
        Get
            If rbPoint.Checked Then
                pt_text = 0
            ElseIf rbText.Checked Then
                pt_text = 1
            ElseIf rbAeccPoint.Checked Then
                pt_text = 2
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
            Call WritePTNoOptions()
        End Set
    End Property

    Property Filename() As String
        Get
            Filename = txtFile.Text
        End Get
        Set(ByVal Value As String)
            txtFile.Text = Value
        End Set
    End Property

    Property ptnumber() As String
        Get
            ptnumber = txtPtNo.Text
        End Get
        Set(ByVal Value As String)
            txtPtNo.Text = Value
        End Set
    End Property

    Property txtht() As String
        Get
            txtht = txtTxtHt.Text
        End Get
        Set(ByVal Value As String)
            txtTxtHt.Text = Value
        End Set
    End Property


    ''' <summary>
    ''' True means overwrite and False means append. With neither button checked the getter falls
    ''' back to the Boolean default False.
    ''' </summary>
    Property File_Switch() As Boolean
        Get
            If rbAppend.Checked Then
                File_Switch = False
            ElseIf rbOverwrite.Checked Then
                File_Switch = True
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
            chkz = chkStripOutZ.Checked
        End Get
        Set(ByVal Value As Boolean)
            chkStripOutZ.Checked = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter refreshes SDROptions because a metric job disables the US feet check box.
    ''' </summary>
    Property chkMetric() As Boolean
        Get
            chkMetric = chkMetricJob.Checked
        End Get
        Set(ByVal Value As Boolean)
            chkMetricJob.Checked = Value
            Call SDROptions()
        End Set
    End Property

    ''' <summary>
    ''' chkUsFeet has no CheckedChanged handler here, so this setter is the only place its change
    ''' triggers SDROptions.
    ''' </summary>
    Property chkUsFeetProperty() As Boolean
        Get
            chkUsFeetProperty = chkUsFeet.Checked
        End Get
        Set(ByVal Value As Boolean)
            chkUsFeet.Checked = Value
            Call SDROptions()
        End Set
    End Property

    ''' <summary>
    ''' Codes 0 to 5 map to auf, sdr, are, gsi8, gsi16 and rw5. With none checked the getter returns
    ''' 0, which cannot be told apart from auf. Setting a code checks its button, which fires that
    ''' button's handler and can rewrite the file extension. For example, 1 turns "C:\jobs\a.auf"
    ''' into "C:\jobs\a.sdr". Values outside 0 to 5 change nothing but SDROptions still runs.
    ''' </summary>
    Property LayoutDefaultFileExt() As Integer
        Get
            If rbAuf.Checked Then
                LayoutDefaultFileExt = 0
            ElseIf rbSdr.Checked Then
                LayoutDefaultFileExt = 1
            ElseIf rbAre.Checked Then
                LayoutDefaultFileExt = 2
            ElseIf rbGsi8.Checked Then
                LayoutDefaultFileExt = 3
            ElseIf rbgsi16.Checked Then
                LayoutDefaultFileExt = 4
            ElseIf rbRw5.Checked Then
                LayoutDefaultFileExt = 5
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
            Call SDROptions()
        End Set
    End Property

    ''' <summary>
    ''' 0 selects feet. Any other value selects meters, and the getter reports 1 whenever rbFeet is
    ''' unchecked.
    ''' </summary>
    Property optlGSIopt() As Integer
        Get
            If rbFeet.Checked Then
                optlGSIopt = 0
            Else
                optlGSIopt = 1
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
            PropertycboTxtH = cboTxtH.Text
        End Get
        Set(ByVal Value As String)
            cboTxtH.Text = Value

        End Set
    End Property

    Private Sub rbAuf_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAuf.CheckedChanged

        If rbAuf.Checked Then

            Call ChangeExtension("auf")

        End If
    End Sub

    ''' <summary>
    ''' SDROptions runs outside the If because CheckedChanged also fires when rbSdr is unchecked,
    ''' which is when the SDR-only controls must be disabled.
    ''' </summary>
    Private Sub rbSdr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSdr.CheckedChanged

        Call SDROptions()

        If rbSdr.Checked Then

            Call ChangeExtension("sdr")

        End If
    End Sub

    Private Sub chkMetricJob_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMetricJob.CheckedChanged

        Call SDROptions()

    End Sub

    ''' <summary>
    ''' Strip-Z and metric can be edited only for SDR output. US feet can be edited only for an SDR
    ''' job that is not metric, since a metric job makes the feet choice irrelevant.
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

        ' GSIOptions runs on both check and uncheck for the same reason as SDROptions in the SDR
        ' handler.
        Call GSIOptions()

        If rbGsi8.Checked Then

            Call ChangeExtension("gsi")

        End If
    End Sub

    ''' <summary>
    ''' The feet/meters choice is enabled only for rbGsi8. Selecting rbgsi16 leaves it disabled.
    ''' </summary>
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

            Call ChangeExtension("are")

        End If
    End Sub


    Private Sub rbgsi16_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbgsi16.CheckedChanged

        If rbgsi16.Checked Then

            Call ChangeExtension("gsi")

        End If

    End Sub

    Private Sub rbRw5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbRw5.CheckedChanged

        If rbRw5.Checked Then

            Call ChangeExtension("rw5")

        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the path from its folder, its bare name and the new extension. An empty path is
    ''' left alone. For example, "C:\jobs\site.auf" with "sdr" becomes "C:\jobs\" &amp; "site" &amp;
    ''' ".sdr". A path with no extension simply gains one.
    ''' </summary>
    Private Sub ChangeExtension(ByVal NewExtension As String)

        If txtFile.Text = "" Then Exit Sub

        Dim FolderPath As String = FolderFromFileName(txtFile.Text)
        Dim JustName As String = System.IO.Path.GetFileNameWithoutExtension(txtFile.Text)

        txtFile.Text = FolderPath & JustName & "." & NewExtension


    End Sub

    ''' <summary>
    ''' Returns everything up to and including the last backslash. For "C:\jobs\a.sdr" the backslash
    ''' is at index 7, so pos becomes 8 and the result is "C:\jobs\". With no backslash,
    ''' LastIndexOfAny gives -1, pos becomes 0 and the result is an empty string.
    ''' </summary>
    Public Function FolderFromFileName(ByVal FileFullPath As String) As String

        Dim pos As Integer

        pos = FileFullPath.LastIndexOfAny("\")

        pos = pos + 1

        FolderFromFileName = FileFullPath.Substring(0, pos)

    End Function

    ''' <summary>
    ''' Uses the same last-backslash position as FolderFromFileName but returns the remainder
    ''' instead. "C:\jobs\a.sdr" gives "a.sdr", and a path with no backslash comes back whole.
    ''' </summary>
    Public Function NameOnlyFromFullPath(ByVal FileFullPath As String) As String


        Dim pos As Integer

        pos = FileFullPath.LastIndexOfAny("\")

        pos = pos + 1

        NameOnlyFromFullPath = FileFullPath.Substring(pos, Len(FileFullPath) - pos)


    End Function

    Private Sub chkWritePtNo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWritePtNo.CheckedChanged

        Call WritePTNoOptions()

    End Sub

    ''' <summary>
    ''' rbText's CheckedChanged fires both when it is checked and when it is unchecked, so the text
    ''' height combo follows the text style in both directions.
    ''' </summary>
    Private Sub rbText_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbText.CheckedChanged

        Call WritePTNoOptions()

    End Sub

    ''' <summary>
    ''' The point style buttons are editable only while point numbers are being written. The text
    ''' height combo additionally requires the text style, so turning off chkWritePtNo disables all
    ''' four controls.
    ''' </summary>
    Private Sub WritePTNoOptions()

        If chkWritePtNo.Checked = True Then

            rbPoint.Enabled = True
            rbText.Enabled = True
            rbAeccPoint.Enabled = True

            If rbText.Checked = True Then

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

        Dim objFiledlg As SaveFileDialog = New SaveFileDialog()

        objFiledlg.AddExtension = True

        ' The dialog's default extension and filter follow whichever format button is checked.
        ' Both gsi buttons share the same filter.
        If rbGsi8.Checked Then
            objFiledlg.DefaultExt = "gsi"
            objFiledlg.Filter = "gsi files(gsi)|*.gsi"
        ElseIf rbAre.Checked Then
            objFiledlg.DefaultExt = "are"
            objFiledlg.Filter = "are files(are)|*.are"
        ElseIf rbAuf.Checked Then
            objFiledlg.DefaultExt = "auf"
            objFiledlg.Filter = "auf files(auf)|*.auf"
        ElseIf rbgsi16.Checked Then
            objFiledlg.DefaultExt = "gsi"
            objFiledlg.Filter = "gsi files(gsi)|*.gsi"
        ElseIf rbRw5.Checked Then
            objFiledlg.DefaultExt = "rw5"
            objFiledlg.Filter = "rw5 files(rw5)|*.rw5"
        ElseIf rbSdr.Checked Then
            objFiledlg.DefaultExt = "sdr"
            objFiledlg.Filter = "sdr files(sdr)|*.sdr"
        End If

        ' The dialog starts in the folder of the current path, which is an empty string when
        ' txtFile holds no backslash.
        objFiledlg.InitialDirectory = FolderFromFileName(txtFile.Text)
        objFiledlg.FileName = txtFile.Text
        objFiledlg.FilterIndex = 2
        objFiledlg.RestoreDirectory = True

        ' Only an OK result replaces txtFile. Cancelling keeps the existing path.
        If objFiledlg.ShowDialog = Windows.Forms.DialogResult.OK Then

            txtFile.Text = objFiledlg.FileName

        End If

        If objFiledlg IsNot Nothing Then objFiledlg.Dispose()

    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click

    End Sub

    Private Sub frmSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
