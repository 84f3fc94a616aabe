' A Windows Forms dialog that collects options for writing a survey data file. The options are the
' output format (one of six radio buttons), the target path, append or overwrite, whether point
' numbers are written and in what form, text height and justification, unit options, and a Civil
' point group. Callers read and preset these through the properties, which map controls to
' booleans, strings or small integer codes. Several setters, and the CheckedChanged handlers, call
' SDROptions, GSIOptions or WritePTNoOptions so that dependent controls are enabled only when they
' apply. Picking a format rewrites the extension of the path in txtFile through ChangeExtension.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports System
Imports System.Runtime.CompilerServices
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.Interop.Common

Public Class frmSetup
    Public Property ucs() As Boolean
        Get
            Return chkUCS.Checked
        End Get
        Set(value As Boolean)
            chkUCS.Checked = value
        End Set
    End Property

    Public Property ans() As Boolean
        Get
            Return chkWritePtNo.Checked
        End Get
        Set(value As Boolean)
            chkWritePtNo.Checked = value
            WritePTNoOptions()
        End Set
    End Property


    ''' <summary>
    ''' Maps the point-number output kind to 0 (point), 1 (text) or 2 (Civil point). If no button is
    ''' checked, the getter returns the Integer default 0. A setter value outside 0–2 leaves the
    ''' buttons alone but still refreshes control enabling.
    ''' </summary>
    Public Property pt_text() As Integer
        Get
            If rbPoint.Checked Then
                pt_text = 0
            ElseIf rbText.Checked Then
                pt_text = 1
            ElseIf rbAeccPoint.Checked Then
                pt_text = 2
            End If
        End Get
        Set(value As Integer)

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
        Set(value As String)
            txtFile.Text = value
        End Set
    End Property

    Public Property ptnumber() As String
        Get
            Return txtPtNo.Text
        End Get
        Set(value As String)
            txtPtNo.Text = value
        End Set
    End Property

    Public Property txtht() As String
        Get
            Return txtTxtHt.Text
        End Get
        Set(value As String)
            txtTxtHt.Text = value
        End Set
    End Property

    ''' <summary>
    ''' True means overwrite and False means append. If neither button is checked, the implicit
    ''' return value stays False.
    ''' </summary>
    Public Property File_Switch() As Boolean
        Get
            If rbAppend.Checked Then
                File_Switch = False
            ElseIf rbOverwrite.Checked Then
                File_Switch = True
            End If

        End Get
        Set(value As Boolean)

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
        Set(value As Boolean)
            chkStripOutZ.Checked = value
        End Set
    End Property


    Public Property chkMetric() As Boolean
        Get
            Return chkMetricJob.Checked
        End Get
        Set(value As Boolean)
            chkMetricJob.Checked = value
            SDROptions()
        End Set
    End Property

    Public Property chkUsFeetProperty() As Boolean
        Get
            Return chkUsFeet.Checked
        End Get
        Set(value As Boolean)
            chkUsFeet.Checked = value
            SDROptions()

        End Set
    End Property


    ''' <summary>
    ''' Format codes: 0 auf, 1 sdr, 2 are, 3 8-bit gsi, 4 16-bit gsi, 5 rw5. The getter returns 0
    ''' when no button is checked. Any other setter value changes no button.
    ''' </summary>
    Public Property LayoutDefaultFileExt() As Integer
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

        Set(value As Integer)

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

            ' Called explicitly because setting Checked raises CheckedChanged only when the value
            ' actually changes, so enabling would otherwise stay stale when the format was already
            ' selected.
            SDROptions()

        End Set

    End Property


    ''' <summary>
    ''' 0 means feet and any other value means meters. For example, a setter value of 7 selects
    ''' meters.
    ''' </summary>
    Public Property optlGSIopt() As Integer
        Get

            If rbFeet.Checked Then
                optlGSIopt = 0
            Else
                optlGSIopt = 1
            End If

        End Get
        Set(value As Integer)

            If value = 0 Then
                rbFeet.Checked = True
            Else
                rbMeters.Checked = True
            End If


        End Set
    End Property


    Public Property PropertycboTxtH() As String
        'Justification of the Text 
        Get
            Return cboTxtH.Text
        End Get
        Set(value As String)
            cboTxtH.Text = value
        End Set
    End Property

    Public Property PointGroup() As String
        Get
            Return cboPointGroup.Text
        End Get
        Set(value As String)

            cboPointGroup.Text = value

        End Set
    End Property


    ''' <summary>
    ''' Each format handler acts only when its button becomes checked, because CheckedChanged also
    ''' fires on the button that loses the selection.
    ''' </summary>
    Private Sub rbAuf_CheckedChanged(sender As Object, e As EventArgs) Handles rbAuf.CheckedChanged

        If rbAuf.Checked Then
            ChangeExtension("auf")
        End If

    End Sub

    Private Sub rbSdr_CheckedChanged(sender As Object, e As EventArgs) Handles rbSdr.CheckedChanged

        ' Runs before the checked test so that deselecting sdr also disables the sdr-only options.
        SDROptions()

        If rbSdr.Checked Then
            ChangeExtension("sdr")
        End If

    End Sub

    Private Sub chkMetricJob_CheckedChanged(sender As Object, e As EventArgs) Handles chkMetricJob.CheckedChanged

        SDROptions()

    End Sub

    ''' <summary>
    ''' The strip-Z and metric boxes apply only to the sdr format, and US feet applies only to a
    ''' non-metric sdr job. For example, sdr with metric checked enables strip-Z and metric but
    ''' disables US feet. Any other format disables all three, whatever their checked state.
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

    Private Sub rbGsi8_CheckedChanged(sender As Object, e As EventArgs) Handles rbGsi8.CheckedChanged

        GSIOptions()

        If rbGsi8.Checked Then
            ChangeExtension("gsi")
        End If
    End Sub


    ''' <summary>
    ''' Feet and meters apply only to the 8-bit gsi format. This is called from the rbGsi8 handler,
    ''' which fires on both selection and deselection, so switching to another format disables them.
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

    Private Sub rbAre_CheckedChanged(sender As Object, e As EventArgs) Handles rbAre.CheckedChanged
        If rbAre.Checked Then
            ChangeExtension("are")
        End If

    End Sub

    Private Sub rbgsi16_CheckedChanged(sender As Object, e As EventArgs) Handles rbgsi16.CheckedChanged

        If rbgsi16.Checked Then
            ChangeExtension("gsi")
        End If

    End Sub

    Private Sub rbRw5_CheckedChanged(sender As Object, e As EventArgs) Handles rbRw5.CheckedChanged
        If rbRw5.Checked Then
            ChangeExtension("rw5")
        End If

    End Sub

    ''' <summary>
    ''' Keeps the folder and base name and swaps only the extension. For example, "C:\Jobs\site.auf"
    ''' with "sdr" becomes "C:\Jobs\" &amp; "site" &amp; ".sdr". An empty path is left empty, so no
    ''' file name is invented.
    ''' </summary>
    Private Sub ChangeExtension(ByVal NewExtension As String)

        If txtFile.Text <> "" Then

            Dim file As String = FolderFromFileName(txtFile.Text)
            Dim The_File As String = System.IO.Path.GetFileNameWithoutExtension(txtFile.Text)
            txtFile.Text = file & The_File & "." & NewExtension

        End If

    End Sub

    ''' <summary>
    ''' Returns everything up to and including the last backslash. For example, in
    ''' "C:\Jobs\site.sdr" the last backslash is at index 7, so i becomes 8 and the result is
    ''' "C:\Jobs\". With no backslash, i goes from -1 to 0 and the result is an empty string.
    ''' </summary>
    Public Function FolderFromFileName(ByVal FileFullPath As String) As String

        Dim i As Integer
        'return the folder for the CSV files  Ex. from the following  C:\Hphoto1\mkk.csv  to   "C:/Hphoto1/
        i = FileFullPath.LastIndexOfAny("\")
        i = i + 1
        Return FileFullPath.Substring(0, i)
    End Function

    ''' <summary>
    ''' Returns the text after the last backslash. For example, "C:\Jobs\site.sdr" has length 16 and
    ''' i becomes 8, so Substring(8, 8) gives "site.sdr". With no backslash, i is 0 and the whole
    ''' string is returned.
    ''' </summary>
    Public Function NameOnlyFromFullPath(ByVal FileFullPath As String) As String
        Dim i As Integer
        'return the folder for the CSV files  Ex. from the following  C:\Hphoto1\mkk.csv  to   mkk.csv
        i = FileFullPath.LastIndexOfAny("\")
        i = i + 1
        Return FileFullPath.Substring(i, Len(FileFullPath) - i)
    End Function

    Private Sub chkWritePtNo_CheckedChanged(sender As Object, e As EventArgs) Handles chkWritePtNo.CheckedChanged
        WritePTNoOptions()
    End Sub

    ''' <summary>
    ''' rbText fires whenever the selection moves onto or off it, so this one handler covers every
    ''' switch that changes whether the text combo applies.
    ''' </summary>
    Private Sub rbText_CheckedChanged(sender As Object, e As EventArgs) Handles rbText.CheckedChanged
        WritePTNoOptions()
    End Sub

    ''' <summary>
    ''' The point-kind buttons are enabled only while point numbers are being written. The text
    ''' justification combo needs both that and the text kind selected. Checked states are kept
    ''' while the controls are disabled.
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


    Private Sub cmdFile_Click(sender As Object, e As EventArgs) Handles cmdFile.Click

        Using saveFileDialog1 As New SaveFileDialog With {
  .AddExtension = True
  }

        ' The default extension and the single-entry filter follow the selected format. The 8-bit
        ' and 16-bit gsi formats share the same extension.
        If rbGsi8.Checked = True Then
            saveFileDialog1.DefaultExt = "gsi"
            saveFileDialog1.Filter = "gsi files(gsi)|*.gsi"
        ElseIf rbAre.Checked = True Then
            saveFileDialog1.DefaultExt = "are"
            saveFileDialog1.Filter = "are files(are)|*.are"
        ElseIf rbAuf.Checked = True Then
            saveFileDialog1.DefaultExt = "auf"
            saveFileDialog1.Filter = "auf files(auf)|*.auf"
        ElseIf rbgsi16.Checked = True Then
            saveFileDialog1.DefaultExt = "gsi"
            saveFileDialog1.Filter = "gsi files(gsi)|*.gsi"
        ElseIf rbRw5.Checked = True Then
            saveFileDialog1.DefaultExt = "rw5"
            saveFileDialog1.Filter = "rw5 files(rw5)|*.rw5"
        ElseIf rbSdr.Checked = True Then
            saveFileDialog1.DefaultExt = "sdr"
            saveFileDialog1.Filter = "sdr files(sdr)|*.sdr"
        End If


        ' The dialog opens in the folder of the current path and proposes the current path as the
        ' name. RestoreDirectory puts the process working directory back after the dialog closes.
        saveFileDialog1.InitialDirectory = FolderFromFileName(txtFile.Text)
        saveFileDialog1.FileName = txtFile.Text
        saveFileDialog1.FilterIndex = 2
        saveFileDialog1.RestoreDirectory = True

        ' Show the dialog.
        Dim result1 As DialogResult = saveFileDialog1.ShowDialog()

        ' The path is replaced only on OK, so cancelling keeps the previous value.
        If result1 = DialogResult.OK Then
            txtFile.Text = saveFileDialog1.FileName
        End If
        ' End Using releases resources.

    End Using
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click

    End Sub

    ''' <summary>
    ''' Fills the point group combo from the active Civil document through the COM application held
    ''' in ceApp, then selects the first group. Because Load runs when the form is first shown, a
    ''' PointGroup value set before showing is replaced by that first group.
    ''' </summary>
    Private Sub frmSetup_Load(sender As Object, e As EventArgs) Handles Me.Load


        Dim ptg As Autodesk.AECC.Interop.Land.AeccPointGroups
        ptg = (ceApp.AeccCOMApp.ActiveDocument.Database).PointGroups()


        ' The items are read by zero-based index up to Count - 1, and each one is cast to
        ' AeccPointGroup to read its name.
        For ii As Integer = 0 To (CType(ptg, AeccPointGroups).Count - 1)
            cboPointGroup.Items.Add(CType(CType(ptg, AeccPointGroups).Item(ii), AeccPointGroup).Name.ToString)
        Next

        cboPointGroup.Text = CType(CType(ptg, Autodesk.AECC.Interop.Land.IAeccPointGroups).Item(0), Autodesk.AECC.Interop.Land.IAeccPointGroup).Name.ToString


    End Sub

End Class
