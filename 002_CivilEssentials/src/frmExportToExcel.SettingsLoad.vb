' Loads the export dialog's settings from one of two sources and lets the user rename the user
' defined property rows in the pipe and manhole grids. The first source is an XML settings file
' chosen by the caller; the second is the current user's registry key Software\Civil Essentials.
' Both loaders work the same way: they read each named value as a string, put combo box and check
' box values straight onto their controls, and store the column letters in form-level string
' fields. Each loader then calls MoveVariablesToDialog once every field is set. The two CellClick
' handlers open frmExportToExcelEnterUDP and write the chosen name into a UDP row, and "Total "
' plus that name into the row four below it.
#Region "Imports"

Imports System.Xml

Imports Microsoft.Win32

#End Region

Partial Public Class frmExportToExcel
    Inherits Form

#Region "Methods"

    ''' <summary>
    ''' Reads the XML settings file at fname into the dialog; if no file exists at that path the
    ''' method returns without touching anything. Every element is looked up under the root
    ''' PipeExportToExcel, so a file with any other root reads every value as an empty string.
    ''' CheckBoxIgnoreNullStructures is not read here and keeps its current state, unlike in
    ''' LoadSettings.
    ''' </summary>
    Public Sub Load_Setting_File(fname As String)
        If IO.File.Exists(fname) Then
            Dim doc As New XmlDocument
            Dim nodeValue As String
            ' Any load failure, whether the file cannot be read or the XML is malformed, is
            ' replaced by a plain Exception carrying only this fixed message, so callers see
            ' neither the original exception type nor its details.
            Try
                doc.Load(fname)
            Catch ex As Exception
                Throw New Exception("frmExportToExcel.LoadSetting.doc_Load")
            End Try
            ' An XmlDocument with no child nodes has nothing to apply; returning here also skips
            ' MoveVariablesToDialog, so the dialog keeps whatever it showed before.
            If doc.ChildNodes.Count = 0 Then Exit Sub
            nodeValue = TrySelectSingleNode(doc, "/PipeExportToExcel/SheetName")
            ' The saved sheet name is applied only if the combo box already lists it, so a name
            ' missing from its current items, or an absent element read as an empty string, leaves
            ' the current selection alone.
            If cboWorksheetName.Items.Contains(nodeValue) Then cboWorksheetName.Text = nodeValue
            ' Text boxes and cboExportProcess take the stored text as is, so a missing element
            ' clears them; unlike LoadSettings, no default start row of 16 is applied here.
            txtStartRow.Text = TrySelectSingleNode(doc, "/PipeExportToExcel/StartRow")
            cboExportProcess.Text = TrySelectSingleNode(doc, "/PipeExportToExcel/ExportProcess")
            txtTemplateRow.Text = TrySelectSingleNode(doc, "/PipeExportToExcel/TemplateRow")
            ' Flags are stored as "1" for checked; any other text, including the empty string from
            ' a missing element, unchecks the box. For example, "true" or "yes" gives False.
            If TrySelectSingleNode(doc, "/PipeExportToExcel/SkipFormulas") = "1" Then chkSkipFormulas.Checked = True Else chkSkipFormulas.Checked = False

            If TrySelectSingleNode(doc, "/PipeExportToExcel/InsertEmptyLineBetweenRuns") = "1" Then CheckBoxInsertEmptyLineBetweenRuns.Checked = True Else CheckBoxInsertEmptyLineBetweenRuns.Checked = False

            If TrySelectSingleNode(doc, "/PipeExportToExcel/ExportListOfFamilies") = "1" Then chkExportListOfFamilies.Checked = True Else chkExportListOfFamilies.Checked = False
            nodeValue = TrySelectSingleNode(doc, "/PipeExportToExcel/FamiliesSheetName")
            ' Same rule as the main sheet name: only a name already present in the families combo
            ' box is selected.
            If cboWorkSheetNameFamilies.Items.Contains(nodeValue) Then cboWorkSheetNameFamilies.Text = nodeValue
            txtFamiliesStartRow.Text = TrySelectSingleNode(doc, "/PipeExportToExcel/FamiliesStartRow")
            txtFamiliesColumn.Text = TrySelectSingleNode(doc, "/PipeExportToExcel/FamiliesColumn")
            ' From here on values go into form-level string fields rather than controls; they are
            ' only passed on through MoveVariablesToDialog at the end.
            txtNetworkName = TrySelectSingleNode(doc, "/PipeExportToExcel/NetworkColumn")
            txtAlignName = TrySelectSingleNode(doc, "/PipeExportToExcel/AlignmentColumn")
            txtPipeName = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeNameColumn")
            txtDescription = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeDescriptionColumn")
            txtLength = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeLengthColumn")
            txtSlope = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeSlopeColumn")
            txtDiameter = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeDiameterColumn")
            txtWidth = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeWidthColumn")
            txtHeight = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeHeightColumn")
            txtPartFamily = TrySelectSingleNode(doc, "/PipeExportToExcel/PipePartFamilyColumn")
            txtThickness = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeThicknessColumn")
            txtMaterial = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeMaterialColumn")
            txtTotalArea = TrySelectSingleNode(doc, "/PipeExportToExcel/TotalArea")
            txtCoefficent = TrySelectSingleNode(doc, "/PipeExportToExcel/AverageCoefficent")
            txtHGLUp = TrySelectSingleNode(doc, "/PipeExportToExcel/HGLUp")
            txtHGLDown = TrySelectSingleNode(doc, "/PipeExportToExcel/HGLDown")
            txtHandle = TrySelectSingleNode(doc, "/PipeExportToExcel/Handle")
            txtBedding = TrySelectSingleNode(doc, "/PipeExportToExcel/Bedding")
            txtPPHA = TrySelectSingleNode(doc, "/PipeExportToExcel/PPHA")
            txtDeflectionAngle = TrySelectSingleNode(doc, "/PipeExportToExcel/DeflectionAngle")
            txtAreaName = TrySelectSingleNode(doc, "/PipeExportToExcel/AreaName")
            txtFlowRate = TrySelectSingleNode(doc, "/PipeExportToExcel/FlowRate")
            txtPipeEGLUp = TrySelectSingleNode(doc, "/PipeExportToExcel/EGLUp")
            txtPipeEGLDown = TrySelectSingleNode(doc, "/PipeExportToExcel/EGLDown")

            '++++++++++++++++++++++++++++++++++++++++++++++
            'Added The four new user defined properties
            txtPipeUDP1 = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeUDP1")
            txtPipeUDP2 = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeUDP2")
            txtPipeUDP3 = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeUDP3")
            txtPipeUDP4 = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeUDP4")

            txtPipeUDP1Name = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeUDP1name")
            txtPipeUDP2Name = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeUDP2name")
            txtPipeUDP3Name = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeUDP3name")
            txtPipeUDP4Name = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeUDP4name")

            txtPipeUDPTotal1 = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeUDPTotal1")
            txtPipeUDPTotal2 = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeUDPTotal2")
            txtPipeUDPTotal3 = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeUDPTotal3")
            txtPipeUDPTotal4 = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeUDPTotal4")

            txtPipeUDPTotal1Name = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeUDPTotal1name")
            txtPipeUDPTotal2Name = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeUDPTotal2name")
            txtPipeUDPTotal3Name = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeUDPTotal3name")
            txtPipeUDPTotal4Name = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeUDPTotal4name")
            '++++++++++++++++++++++++++++++++++++++++++++++

            txtPipeMinCover = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeMinCoverName")
            txtPipeMaxCover = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeMaxCoverName")
            txtStartInvert = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeStartInvertColumn")
            txtEndInvert = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeEndInvertColumn")
            txtSMName = TrySelectSingleNode(doc, "/PipeExportToExcel/StartManholeNameColumn")
            txtSMDiameter = TrySelectSingleNode(doc, "/PipeExportToExcel/StartManholeDiameterColumn")
            txtSMRim = TrySelectSingleNode(doc, "/PipeExportToExcel/StartManholeRimColumn")
            txtSMSump = TrySelectSingleNode(doc, "/PipeExportToExcel/StartManholeSumpColumn")


            '++++++++++++++++++++++++++++++++++++++++++++++
            'Added The four new user defined properties
            txtSMUDP1 = TrySelectSingleNode(doc, "/PipeExportToExcel/StartManholeUDP1")
            txtSMUDP2 = TrySelectSingleNode(doc, "/PipeExportToExcel/StartManholeUDP2")
            txtSMUDP3 = TrySelectSingleNode(doc, "/PipeExportToExcel/StartManholeUDP3")
            txtSMUDP4 = TrySelectSingleNode(doc, "/PipeExportToExcel/StartManholeUDP4")
            '++++++++++++++++++++++++++++++++++++++++++++++

            '++++++++++++++++++++++++++++++++++++++++++++++
            'Added The four new user defined property total
            txtMUDPTotal1name = TrySelectSingleNode(doc, "/PipeExportToExcel/ManholeUDPTotal1name")
            txtMUDPTotal2name = TrySelectSingleNode(doc, "/PipeExportToExcel/ManholeUDPTotal2name")
            txtMUDPTotal3name = TrySelectSingleNode(doc, "/PipeExportToExcel/ManholeUDPTotal3name")
            txtMUDPTotal4name = TrySelectSingleNode(doc, "/PipeExportToExcel/ManholeUDPTotal4name")
            '++++++++++++++++++++++++++++++++++++++++++++++

            txtEMName = TrySelectSingleNode(doc, "/PipeExportToExcel/EndManholeNameColumn")
            txtEMDiameter = TrySelectSingleNode(doc, "/PipeExportToExcel/EndManholeDiameterColumn")
            txtEMRim = TrySelectSingleNode(doc, "/PipeExportToExcel/EndManholeRimColumn")
            txtEMSump = TrySelectSingleNode(doc, "/PipeExportToExcel/EndManholeSumpColumn")
            '++++++++++++++++++++++++++++++++++++++++++++++
            'Added The four new user defined properties
            txtEMUDP1 = TrySelectSingleNode(doc, "/PipeExportToExcel/EndManholeUDP1")
            txtEMUDP2 = TrySelectSingleNode(doc, "/PipeExportToExcel/EndManholeUDP2")
            txtEMUDP3 = TrySelectSingleNode(doc, "/PipeExportToExcel/EndManholeUDP3")
            txtEMUDP4 = TrySelectSingleNode(doc, "/PipeExportToExcel/EndManholeUDP4")
            '++++++++++++++++++++++++++++++++++++++++++++++
            'modifed labels for UDP Totals
            txtSMUDPTotal1 = TrySelectSingleNode(doc, "/PipeExportToExcel/StartManholeUDPTotal1")
            txtSMUDPTotal2 = TrySelectSingleNode(doc, "/PipeExportToExcel/StartManholeUDPTotal2")
            txtSMUDPTotal3 = TrySelectSingleNode(doc, "/PipeExportToExcel/StartManholeUDPTotal3")
            txtSMUDPTotal4 = TrySelectSingleNode(doc, "/PipeExportToExcel/StartManholeUDPTotal4")
            '++++++++++++++++++++++++++++++++++++++++++++++
            'added end manhole UDP totals
            txtEMUDPTotal1 = TrySelectSingleNode(doc, "/PipeExportToExcel/EndManholeUDPTotal1")
            txtEMUDPTotal2 = TrySelectSingleNode(doc, "/PipeExportToExcel/EndManholeUDPTotal2")
            txtEMUDPTotal3 = TrySelectSingleNode(doc, "/PipeExportToExcel/EndManholeUDPTotal3")
            txtEMUDPTotal4 = TrySelectSingleNode(doc, "/PipeExportToExcel/EndManholeUDPTotal4")
            '++++++++++++++++++++++++++++++++++++++++++++++
            'add back all UDPs
            txtMUDP1name = TrySelectSingleNode(doc, "/PipeExportToExcel/ManholeUDP1name")
            txtMUDP2name = TrySelectSingleNode(doc, "/PipeExportToExcel/ManholeUDP2name")
            txtMUDP3name = TrySelectSingleNode(doc, "/PipeExportToExcel/ManholeUDP3name")
            txtMUDP4name = TrySelectSingleNode(doc, "/PipeExportToExcel/ManholeUDP4name")
            txtMUDPTotal1name = TrySelectSingleNode(doc, "/PipeExportToExcel/ManholeUDPTotal1name")
            txtMUDPTotal2name = TrySelectSingleNode(doc, "/PipeExportToExcel/ManholeUDPTotal2name")
            txtMUDPTotal3name = TrySelectSingleNode(doc, "/PipeExportToExcel/ManholeUDPTotal3name")
            txtMUDPTotal4name = TrySelectSingleNode(doc, "/PipeExportToExcel/ManholeUDPTotal4name")
            ' Runs once, after every field above has been assigned, so it sees the complete set of
            ' values read from the file.
            MoveVariablesToDialog()
        End If
    End Sub

    ''' <summary>
    ''' Returns the inner text of the first node matching the XPath expression NodeToSelect, which
    ''' for an element is the concatenated text of all its descendants, or an empty string when
    ''' nothing matches. Callers treat the empty string as absent, so an element that is present but
    ''' empty reads the same as a missing one.
    ''' </summary>
    Private Function TrySelectSingleNode(doc As XmlDocument, NodeToSelect As String) As String

        Dim node As XmlNode = doc.SelectSingleNode(NodeToSelect)
        If node IsNot Nothing Then
            Return node.InnerText
        Else
            Return ""
        End If


    End Function

    ''' <summary>
    ''' Reads the same settings as Load_Setting_File from HKEY_CURRENT_USER\Software\Civil
    ''' Essentials. When that key does not exist it seeds ten column letters as a first-run layout
    ''' and stops. Otherwise each value is read by name; GetValue's default is used only when the
    ''' value name is absent, so a stored empty string stays empty.
    ''' </summary>
    Private Sub LoadSettings()

        Dim apphkcu As RegistryKey = Registry.CurrentUser
        ' OpenSubKey("Software") must return a key here, because its result is used without a
        ' check; the key chain is reopened for every read below rather than held in a variable.
        If apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials") Is Nothing Then
            ' First run: only these ten columns get letters, every other field keeps whatever it
            ' held before, and no check box or combo box is touched.
            txtPipeName = "a"
            txtLength = "q"
            txtDiameter = "o"
            txtTotalArea = "f"
            txtCoefficent = "g"
            txtStartInvert = "s"
            txtEndInvert = "t"
            txtSMName = "c"
            txtEMName = "d"
            txtEMRim = "u"
            MoveVariablesToDialog()
            Exit Sub
        End If

        ' Read under the exact value name ShouldIngoreNullStructures, so any code that writes this
        ' setting must use the same spelling for it to be found.
        Dim strIgnoreNullStructures As String = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("ShouldIngoreNullStructures", "").ToString()
        ' Checked when the trimmed value is "true" in any letter case or is empty, so a missing
        ' value turns the option on. Examples: " TRUE " gives checked, "" gives checked, and
        ' "false" or "1" gives unchecked.
        CheckBoxIgnoreNullStructures.Checked = strIgnoreNullStructures.Trim.ToLower = "true" Or String.IsNullOrEmpty(strIgnoreNullStructures.Trim)

        Dim nodeValue As String = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("SheetName", "").ToString
        If cboWorksheetName.Items.Contains(nodeValue) Then cboWorksheetName.Text = nodeValue

        txtStartRow.Text = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartRow", "").ToString
        ' An absent or empty StartRow falls back to 16; 16.ToString produces the text "16".
        If txtStartRow.Text = "" Then txtStartRow.Text = 16.ToString

        cboExportProcess.Text = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("ExportProcess", "").ToString

        txtTemplateRow.Text = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("TemplateRow", "").ToString

        ' As with the XML file, only the text "1" checks the box; a DWORD value of 1 also becomes
        ' "1" through ToString, so either storage type works.
        If apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("SkipFormulas", "").ToString = "1" Then chkSkipFormulas.Checked = True Else chkSkipFormulas.Checked = False

        If apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("InsertEmptyLineBetweenRuns", "").ToString = "1" Then CheckBoxInsertEmptyLineBetweenRuns.Checked = True Else CheckBoxInsertEmptyLineBetweenRuns.Checked = False

        If apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("ExportListOfFamilies", "").ToString = "1" Then chkExportListOfFamilies.Checked = True Else chkExportListOfFamilies.Checked = False

        nodeValue = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("FamiliesSheetName", "").ToString
        If cboWorkSheetNameFamilies.Items.Contains(nodeValue) Then cboWorkSheetNameFamilies.Text = nodeValue

        txtFamiliesStartRow.Text = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("FamiliesStartRow", "").ToString

        txtFamiliesColumn.Text = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("FamiliesColumn", "").ToString

        txtNetworkName = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("NetworkColumn", "").ToString

        txtAlignName = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("AlignmentColumn", "").ToString

        ' PipeNameColumn falls back to an empty string here, while length, diameter, total area,
        ' coefficient, both inverts, both manhole names and the end rim fall back to the letters
        ' the first-run branch seeds (q, o, f, g, s, t, c, d, u). With the key present but
        ' PipeNameColumn absent, the pipe name column is therefore blank rather than "a".
        txtPipeName = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeNameColumn", "").ToString

        txtDescription = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeDescriptionColumn", "").ToString

        txtLength = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeLengthColumn", "q").ToString

        txtSlope = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeSlopeColumn", "").ToString

        txtDiameter = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeDiameterColumn", "o").ToString

        txtWidth = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeWidthColumn", "").ToString

        txtHeight = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeHeightColumn", "").ToString

        txtPartFamily = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipePartFamilyColumn", "").ToString

        txtThickness = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeThicknessColumn", "").ToString

        txtMaterial = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeMaterialColumn", "").ToString

        txtTotalArea = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("TotalArea", "f").ToString

        txtCoefficent = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("AverageCoefficent", "g").ToString

        txtHGLUp = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("HGLUp", "").ToString

        txtHGLDown = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("HGLDown", "").ToString

        txtHandle = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("Handle", "").ToString

        txtBedding = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("Bedding", "").ToString

        txtPPHA = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PPHA", "").ToString

        txtDeflectionAngle = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("DeflectionAngle", "").ToString

        txtAreaName = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("AreaName", "").ToString

        txtFlowRate = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("FlowRate", "").ToString

        txtPipeEGLUp = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EGLUp", "").ToString

        txtPipeEGLDown = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EGLDown", "").ToString


        '++++++++++++++++++++++++++++++++++++++++++++++
        'Added The four new user defined properties
        txtPipeUDP1 = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDP1", "").ToString

        txtPipeUDP2 = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDP2", "").ToString

        txtPipeUDP3 = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDP3", "").ToString

        txtPipeUDP4 = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDP4", "").ToString
        '++++++++++++++++++++++++++++++++++++++++++++++

        '++++++++++++++++++++++++++++++++++++++++++++++
        'Added The four new user defined totals
        txtPipeUDPTotal1 = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDPTotal1", "").ToString

        txtPipeUDPTotal2 = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDPTotal2", "").ToString

        txtPipeUDPTotal3 = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDPTotal3", "").ToString

        txtPipeUDPTotal4 = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDPTotal4", "").ToString

        txtPipeUDP1Name = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDP1name", "").ToString

        txtPipeUDP2Name = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDP2name", "").ToString

        txtPipeUDP3Name = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDP3name", "").ToString

        txtPipeUDP4Name = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDP4name", "").ToString

        txtPipeUDPTotal1Name = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDPTotal1name", "").ToString

        txtPipeUDPTotal2Name = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDPTotal2name", "").ToString

        txtPipeUDPTotal3Name = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDPTotal3name", "").ToString

        txtPipeUDPTotal4Name = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDPTotal4name", "").ToString

        '++++++++++++++++++++++++++++++++++++++++++++++

        txtPipeMinCover = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeMinCover", "").ToString

        txtPipeMaxCover = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeMaxCover", "").ToString

        txtStartInvert = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeStartInvertColumn", "s").ToString

        txtEndInvert = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeEndInvertColumn", "t").ToString

        txtSMName = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeNameColumn", "c").ToString

        txtSMDiameter = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeDiameterColumn", "").ToString

        txtSMRim = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeRimColumn", "").ToString

        txtSMSump = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeSumpColumn", "").ToString

        '++++++++++++++++++++++++++++++++++++++++++++++
        'Added The four new user defined properties
        txtSMUDP1 = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeUDP1", "").ToString

        txtSMUDP2 = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeUDP2", "").ToString

        txtSMUDP3 = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeUDP3", "").ToString

        txtSMUDP4 = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeUDP4", "").ToString
        '++++++++++++++++++++++++++++++++++++++++++++++

        txtSMUDPTotal1 = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeUDPTotal1", "").ToString

        txtSMUDPTotal2 = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeUDPTotal2", "").ToString

        txtSMUDPTotal3 = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeUDPTotal3", "").ToString

        txtSMUDPTotal4 = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeUDPTotal4", "").ToString

        txtEMName = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeNameColumn", "d").ToString

        txtEMDiameter = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeDiameterColumn", "").ToString

        txtEMRim = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeRimColumn", "u").ToString

        txtEMSump = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeSumpColumn", "").ToString

        '++++++++++++++++++++++++++++++++++++++++++++++
        'Added The four new user defined properties
        txtEMUDP1 = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeUDP1", "").ToString

        txtEMUDP2 = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeUDP2", "").ToString

        txtEMUDP3 = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeUDP3", "").ToString

        txtEMUDP4 = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeUDP4", "").ToString
        '++++++++++++++++++++++++++++++++++++++++++++++

        '++++++++++++++++++++++++++++++++++++++++++++++
        'added end manhole UDP totals
        txtEMUDPTotal1 = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeUDPTotal1", "").ToString

        txtEMUDPTotal2 = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeUDPTotal2", "").ToString

        txtEMUDPTotal3 = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeUDPTotal3", "").ToString

        txtEMUDPTotal4 = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeUDPTotal4", "").ToString

        txtMUDP1name = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("ManholeUDP1name", "").ToString

        txtMUDP2name = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("ManholeUDP2name", "").ToString

        txtMUDP3name = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("ManholeUDP3name", "").ToString

        txtMUDP4name = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("ManholeUDP4name", "").ToString

        txtMUDPTotal1name = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("ManholeUDPTotal1name", "").ToString

        txtMUDPTotal2name = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("ManholeUDPTotal2name", "").ToString

        txtMUDPTotal3name = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("ManholeUDPTotal3name", "").ToString

        txtMUDPTotal4name = apphkcu.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("ManholeUDPTotal4name", "").ToString
        '++++++++++++++++++++++++++++++++++++++++++++++

        MoveVariablesToDialog()

    End Sub

    ''' <summary>
    ''' Replaces cell 0 of row dgr with a new DataGridViewButtonCell and labels it. The value is set
    ''' after the swap because the new cell object carries none of the old cell's value. savedtext
    ''' wins when non-empty; in VB a Nothing string compares equal to "", so Nothing also falls back
    ''' to defaulttext. Example: defaulttext "UDP 1" with savedtext "" shows "UDP 1".
    ''' </summary>
    Private Sub ConvertToButton(dgc As DataGridView, dgr As Integer, defaulttext As String, savedtext As String)
        Dim btnCell As DataGridViewButtonCell = New DataGridViewButtonCell()
        dgc.Rows(dgr).Cells(0) = btnCell
        If savedtext <> "" Then
            dgc.Rows(dgr).Cells(0).Value = savedtext
        Else
            dgc.Rows(dgr).Cells(0).Value = defaulttext
        End If
        dgc.Rows(dgr).Cells(0).ToolTipText = "Click this cell to enter in the name of the User Defined Property"
    End Sub

    ''' <summary>
    ''' Opens the UDP name dialog when the user clicks column 0 of one of the four pipe UDP rows;
    ''' clicks anywhere else do nothing. The grid must keep each total row exactly four rows under
    ''' its UDP row, and that row must exist for the write below to succeed.
    ''' </summary>
    Private Sub dgPIpeData_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgPipeData.CellClick
        Dim rowIndexes = New List(Of Integer)()
        rowIndexes.Add(intPipeUDP1Row)
        rowIndexes.Add(intPipeUDP2Row)
        rowIndexes.Add(intPipeUDP3Row)
        rowIndexes.Add(intPipeUDP4Row)

        ' And evaluates both sides; header clicks arrive with RowIndex -1, which matches only if a
        ' UDP row variable holds -1.
        If rowIndexes.Contains(e.RowIndex) And e.ColumnIndex = 0 Then
            Dim intUDPRowIndex = 0
            Dim intUDPTotalRowIndex = 0
            intUDPRowIndex = e.RowIndex
            ' Example: clicking UDP row 12 and entering "Depth" writes "Depth" to row 12 and
            ' "Total Depth" to row 16.
            intUDPTotalRowIndex = e.RowIndex + 4
            ' The Using block disposes the dialog whether or not the user confirms.
            Using frmName As New frmExportToExcelEnterUDP()
                ' A cell with no value yet is passed as an empty string, so ToString is never
                ' called on Nothing.
                frmName.UDPName = If(dgPipeData.Rows(intUDPRowIndex).Cells(0).Value Is Nothing, "", dgPipeData.Rows(intUDPRowIndex).Cells(0).Value.ToString())
                frmName.UDPType = "pipe"
                ' Cancelling leaves both the UDP row and its total row unchanged.
                If frmName.ShowDialog() = DialogResult.OK Then
                    dgPipeData.Rows(intUDPRowIndex).Cells(0).Value = frmName.UDPName
                    dgPipeData.Rows(intUDPTotalRowIndex).Cells(0).Value = "Total " & frmName.UDPName
                End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Follows the same flow as the pipe grid for the four start manhole UDP rows, passing UDPType
    ''' "structure" to the dialog. The chosen name is written to the same row indexes in both
    ''' dgStartManhole and dgEndManhole. The two grids must therefore share one row layout,
    ''' including a total row four rows below each UDP row.
    ''' </summary>
    Private Sub dgStartManhole_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgStartManhole.CellClick
        Dim listOfRowsThatNeedBoxDropQDown = New List(Of Integer)()
        listOfRowsThatNeedBoxDropQDown.Add(intSMUDP1row)
        listOfRowsThatNeedBoxDropQDown.Add(intSMUDP2row)
        listOfRowsThatNeedBoxDropQDown.Add(intSMUDP3row)
        listOfRowsThatNeedBoxDropQDown.Add(intSMUDP4row)

        If listOfRowsThatNeedBoxDropQDown.Contains(e.RowIndex) And e.ColumnIndex = 0 Then


            Dim intUDPRowIndex = 0
            Dim intUDPTotalRowIndex = 0
            intUDPRowIndex = e.RowIndex
            intUDPTotalRowIndex = e.RowIndex + 4
            Using frmName As New frmExportToExcelEnterUDP()
                frmName.UDPName = If(dgStartManhole.Rows(e.RowIndex).Cells(0).Value Is Nothing, "", dgStartManhole.Rows(e.RowIndex).Cells(0).Value.ToString())
                frmName.UDPType = "structure"
                If frmName.ShowDialog() = DialogResult.OK Then
                    dgStartManhole.Rows(intUDPRowIndex).Cells(0).Value = frmName.UDPName
                    ' Mirrors the name into the end manhole grid so both manhole sides always show
                    ' the same UDP name.
                    dgEndManhole.Rows(intUDPRowIndex).Cells(0).Value = frmName.UDPName

                    ' Example: renaming row 10 to "Depth" sets row 14 of both manhole grids to
                    ' "Total Depth".
                    dgStartManhole.Rows(intUDPTotalRowIndex).Cells(0).Value = "Total " & frmName.UDPName
                    dgEndManhole.Rows(intUDPTotalRowIndex).Cells(0).Value = "Total " & frmName.UDPName

                End If
            End Using

        End If

    End Sub

#End Region

End Class
