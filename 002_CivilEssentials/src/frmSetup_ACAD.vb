' A settings dialog for writing an output file: public properties read and write its checkboxes,
' radio buttons and text boxes, so calling code can load stored settings before showing the form
' and read the choices back afterwards. Picking an output format swaps the extension of the path
' in txtFile and enables only the options that belong to that format. Setters that change a
' controlling option also call SDROptions or WritePTNoOptions, so enabled states stay consistent
' when values are set in code. Disabling a control never clears its checked state, so the
' properties still report what was last chosen.
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Runtime.InteropServices.Marshal

Public Class frmSetup_ACAD

#Region " Properties "

    ''' <summary>
    ''' Mirrors chkUCS directly; setting it changes no other control's enabled state.
    ''' </summary>
    Public Property ucs() As Boolean

        Get
            Return chkUCS.Checked
        End Get
        Set(ByVal value As Boolean)
            chkUCS.Checked = value
        End Set

    End Property
    ''' <summary>
    ''' Setting Checked fires chkWritePtNo_CheckedChanged only when the value actually changes, so
    ''' the explicit WritePTNoOptions call keeps the enabled states right even when the same value
    ''' is assigned again.
    ''' </summary>
    Public Property ans() As Boolean
        Get
            Return chkWritePtNo.Checked
        End Get
        Set(ByVal value As Boolean)
            chkWritePtNo.Checked = value
            WritePTNoOptions()
        End Set
    End Property

    ''' <summary>
    ''' Codes are 0 for rbPoint, 1 for rbText and 2 for rbAeccPoint; if none is checked the getter
    ''' reaches End Get and returns the Integer default 0.
    ''' </summary>
    Public Property pt_text() As Integer
        Get
            If rbPoint.Checked = True Then
                Return 0
            ElseIf rbText.Checked = True Then
                Return 1
            ElseIf rbAeccPoint.Checked = True Then
                Return 2
            End If
        End Get
        Set(ByVal value As Integer)
            ' Values other than 0, 1 or 2 leave the selection as it is. The refresh is still
            ' needed because only rbText has a handler, so moving between rbPoint and rbAeccPoint
            ' raises no event that would update the controls.
            If value = 0 Then
                rbPoint.Checked() = True
            ElseIf value = 1 Then
                rbText.Checked() = True
            ElseIf value = 2 Then
                rbAeccPoint.Checked() = True
            End If
            Call WritePTNoOptions()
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

    ''' <summary>
    ''' True means overwrite and False means append; with neither button checked the getter returns
    ''' the Boolean default False.
    ''' </summary>
    Public Property File_Switch() As Boolean
        Get
            If rbAppend.Checked = True Then
                Return False
            ElseIf rbOverwrite.Checked = True Then
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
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
            Call SDROptions()
        End Set
    End Property

    Public Property chkUsFeetProperty() As Boolean
        Get
            Return chkUsFeet.Checked
        End Get
        Set(ByVal value As Boolean)
            chkUsFeet.Checked = value
            Call SDROptions()
        End Set
    End Property

    ''' <summary>
    ''' Codes are 0 auf, 1 sdr, 2 are, 3 gsi8, 4 gsi16 and 5 rw5; with none checked the getter
    ''' returns 0.
    ''' </summary>
    Public Property LayoutDefaultFileExt() As Integer
        Get
            If rbAuf.Checked = True Then
                Return (0)
            ElseIf rbSdr.Checked = True Then
                Return (1)
            ElseIf rbAre.Checked = True Then
                Return (2)
            ElseIf rbGsi8.Checked = True Then
                Return (3)
            ElseIf rbgsi16.Checked = True Then
                Return (4)
            ElseIf rbRw5.Checked = True Then
                Return (5)
            End If
        End Get
        Set(Value As Integer)
            ' Checking a format button fires its CheckedChanged handler, which also renames the
            ' file. For example, 1 checks rbSdr and turns "C:\jobs\site.auf" into
            ' "C:\jobs\site.sdr". Values outside 0 to 5 change nothing.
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
    ''' Only 0 selects feet; every other value selects meters, and the getter reports 1 whenever
    ''' rbFeet is not checked.
    ''' </summary>
    Public Property optlGSIopt() As Integer
        Get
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
#End Region


    ''' <summary>
    ''' CheckedChanged fires both for the button being cleared and for the one being checked, so the
    ''' Checked test lets only the newly selected format set the extension.
    ''' </summary>
    Private Sub rbAuf_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAuf.CheckedChanged
        If rbAuf.Checked = True Then
            Call ChangeExtension("auf")
        End If
    End Sub

    ''' <summary>
    ''' SDROptions runs on both transitions, so leaving SDR also disables its options.
    ''' </summary>
    Private Sub rbSdr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSdr.CheckedChanged
        Call SDROptions()

        If rbSdr.Checked = True Then
            Call ChangeExtension("sdr")
        End If
    End Sub

    Private Sub chkMetricJob_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMetricJob.CheckedChanged
        Call SDROptions()

    End Sub

    ''' <summary>
    ''' Strip-Z and metric are available only for SDR. US feet is enabled only when SDR is selected
    ''' and metric is off, so the two unit options cannot both be changed at once.
    ''' </summary>
    Private Sub SDROptions()
        If rbSdr.Checked = True Then
            chkStripOutZ.Enabled = True
            chkMetricJob.Enabled = True
            If chkMetricJob.Checked = True Then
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
    ''' GSIOptions runs on both transitions, so feet and meters are enabled only while GSI8 is
    ''' selected; GSI16 leaves them disabled even though it uses the same extension.
    ''' </summary>
    Private Sub rbGsi8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbGsi8.CheckedChanged
        Call GSIOptions()
        If rbGsi8.Checked = True Then
            Call ChangeExtension("gsi")
        End If
    End Sub

    Private Sub GSIOptions()
        If rbGsi8.Checked = True Then
            rbFeet.Enabled = True
            rbMeters.Enabled = True
        Else
            rbFeet.Enabled = False
            rbMeters.Enabled = False
        End If
    End Sub

    Private Sub rbAre_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAre.CheckedChanged
        If rbAre.Checked = True Then
            Call ChangeExtension("are")
        End If
    End Sub

    Private Sub rbgsi16_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbgsi16.CheckedChanged
        If rbgsi16.Checked = True Then
            Call ChangeExtension("gsi")
        End If
    End Sub

    Private Sub rbRw5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbRw5.CheckedChanged
        If rbRw5.Checked = True Then
            Call ChangeExtension("rw5")
        End If
    End Sub

#Region " Utitlities "
    ''' <summary>
    ''' An empty path is left empty rather than becoming just an extension. Otherwise only the last
    ''' extension is replaced: "C:\jobs\site.v2.auf" with "sdr" gives "C:\jobs\" &amp; "site.v2"
    ''' &amp; ".sdr".
    ''' </summary>
    Private Sub ChangeExtension(ByVal NewExtension As String)

        If txtFile.Text = "" Then
        Else
            Dim NewFullFileName As String
            Dim strFolder As String
            Dim strNameOnly As String

            strFolder = FolderFromFileName(txtFile.Text)
            strNameOnly = System.IO.Path.GetFileNameWithoutExtension(txtFile.Text)
            NewFullFileName = strFolder & strNameOnly & "." & NewExtension
            txtFile.Text = NewFullFileName
        End If
    End Sub

    ''' <summary>
    ''' Returns everything up to and including the last backslash or slash, so "C:\jobs\site.auf" gives
    ''' "C:\jobs\". With neither the index is -1, which becomes 0, so the result is "".
    ''' </summary>
    Public Function FolderFromFileName(ByVal FileFullPath As String) As String

        Dim i As Integer = FileFullPath.LastIndexOfAny("\/")
        i = i + 1
        FolderFromFileName = FileFullPath.Substring(0, i)
    End Function

    ''' <summary>
    ''' Only the backslash is searched for, unlike FolderFromFileName. "C:\jobs\site.auf" gives
    ''' "site.auf", while "C:/jobs/site.auf" has no backslash, so i becomes 0 and the whole string
    ''' is returned.
    ''' </summary>
    Public Function NameOnlyFromFullPath(ByVal FileFullPath As String) As String

        Dim i As Integer = FileFullPath.LastIndexOfAny("\")
        i = i + 1
        NameOnlyFromFullPath = FileFullPath.Substring(i, Len(FileFullPath) - i)
    End Function


#End Region

    Private Sub chkWritePtNo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWritePtNo.CheckedChanged
        Call WritePTNoOptions()
    End Sub

    ''' <summary>
    ''' Any move into or out of text mode toggles rbText, so this one handler is enough to keep
    ''' cboTxtH in step with the point/text/AECC choice.
    ''' </summary>
    Private Sub rbText_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbText.CheckedChanged
        Call WritePTNoOptions()
    End Sub
    ''' <summary>
    ''' The text-height combo is enabled only when point numbers are written as text; the three mode
    ''' buttons follow chkWritePtNo alone.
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

    ''' <summary>
    ''' The dialog's default extension and filter follow the selected format. Both GSI buttons use
    ''' the same "gsi" filter.
    ''' </summary>
    Private Sub cmdFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFile.Click
        Dim SaveFileDialog1 As New SaveFileDialog
        SaveFileDialog1.AddExtension = True
        If rbGsi8.Checked = True Then
            SaveFileDialog1.DefaultExt = "gsi"
            SaveFileDialog1.Filter = "gsi files(gsi)|*.gsi"
        ElseIf rbAre.Checked = True Then
            SaveFileDialog1.DefaultExt = "are"
            SaveFileDialog1.Filter = "are files(are)|*.are"
        ElseIf rbAuf.Checked = True Then
            SaveFileDialog1.DefaultExt = "auf"
            SaveFileDialog1.Filter = "auf files(auf)|*.auf"
        ElseIf rbgsi16.Checked = True Then
            SaveFileDialog1.DefaultExt = "gsi"
            SaveFileDialog1.Filter = "gsi files(gsi)|*.gsi"
        ElseIf rbRw5.Checked = True Then
            SaveFileDialog1.DefaultExt = "rw5"
            SaveFileDialog1.Filter = "rw5 files(rw5)|*.rw5"
        ElseIf rbSdr.Checked = True Then
            SaveFileDialog1.DefaultExt = "sdr"
            SaveFileDialog1.Filter = "sdr files(sdr)|*.sdr"
        End If
        ' The folder is taken from the current path, giving "" when it has no slash, in which case
        ' no start folder is passed in.
        SaveFileDialog1.InitialDirectory = FolderFromFileName(txtFile.Text)
        SaveFileDialog1.FileName = txtFile.Text
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.RestoreDirectory = True

        ' Cancelling leaves txtFile unchanged, and a chosen name is stored exactly as returned,
        ' without going through ChangeExtension.
        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            txtFile.Text = SaveFileDialog1.FileName
        End If

        ' The dialog is disposed whether or not the user confirmed a file name.
        If (SaveFileDialog1 IsNot Nothing) Then
            SaveFileDialog1.Dispose()
        End If

    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click

    End Sub

    Private Sub frmSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub
End Class
