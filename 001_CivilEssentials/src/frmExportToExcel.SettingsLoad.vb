' Restores the export dialog's settings from one of two sources: an XML file read by
' Load_Setting_File, or values under HKEY_CURRENT_USER\Software\Civil Essentials read by
' LoadSettings. Both read each setting as a string. Worksheet names, start rows, the export
' process and the checkboxes go straight onto controls, while column letters and user-defined
' property names are assigned to members that take a string directly. MoveVariablesToDialog is
' called last in each path. The grid click handlers ask for a user-defined property name through
' frmExportToExcelEnterUDP and write it, plus a matching "Total" label, into the grid.
Imports System.IO
Imports System.Runtime.InteropServices

Imports Microsoft.Win32

Imports CivilEssentials.Civil3DMethods
Imports CivilEssentials.GeneralMethods
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class frmExportToExcel
    Inherits Form

    'Load settings file previously saved as xml

    Sub Load_Setting_File(ByVal fname As String)

        ' A missing file leaves every control and member unchanged and skips
        ' MoveVariablesToDialog, so the dialog keeps whatever LoadSettings or the user set before.
        If File.Exists(fname) Then

            ' Every setting is looked up by absolute XPath under the root element
            ' PipeExportToExcel, so a file whose root has any other name loads but yields blanks
            ' for every entry.
            Dim doc As New Xml.XmlDocument

            ' Any failure from doc.Load, such as malformed XML or a file that cannot be read,
            ' surfaces to the caller as a new Exception whose fixed message names this spot.
            Try
                doc.Load(fname)
            Catch ex As Exception
                Throw New Exception("frmExportToExcel.LoadSetting.doc_Load")
            End Try

            ' An empty document ends the load before any control is touched.
            If doc.ChildNodes.Count = 0 Then Exit Sub

            Dim NameToSelect As String = ""

            ' A missing node comes back as "", which is never in the combo's item list, so the
            ' current selection is kept.
            NameToSelect = TrySelectSingleNode(doc, "/PipeExportToExcel/SheetName")
            ' The saved name is applied only when it is already one of the combo's items, so the
            ' worksheet list must be filled before this runs. For example, a saved "Pipes" is
            ' ignored if the open workbook has no sheet of that name.
            If cboWorksheetName.Items.Contains(NameToSelect) Then
                cboWorksheetName.Text = NameToSelect
            End If

            ' Unlike the registry path, a missing StartRow node leaves the box blank rather than
            ' falling back to 16.
            txtStartRow.Text = TrySelectSingleNode(doc, "/PipeExportToExcel/StartRow")

            cboExportProcess.Text = TrySelectSingleNode(doc, "/PipeExportToExcel/ExportProcess")

            txtTemplateRow.Text = TrySelectSingleNode(doc, "/PipeExportToExcel/TemplateRow")

            ' Only the exact text "1" checks the box. "true", "True" or a missing node all leave
            ' it unchecked.
            If TrySelectSingleNode(doc, "/PipeExportToExcel/SkipFormulas") = "1" Then
                chkSkipFormulas.Checked = True
            Else
                chkSkipFormulas.Checked = False
            End If

            If TrySelectSingleNode(doc, "/PipeExportToExcel/InsertEmptyLineBetweenRuns") = "1" Then
                CheckBoxInsertEmptyLineBetweenRuns.Checked = True
            Else
                CheckBoxInsertEmptyLineBetweenRuns.Checked = False
            End If

            If TrySelectSingleNode(doc, "/PipeExportToExcel/ExportListOfFamilies") = "1" Then
                chkExportListOfFamilies.Checked = True
            Else
                chkExportListOfFamilies.Checked = False
            End If

            ' Follows the same rule as the pipe sheet: the families sheet is selected only if the
            ' name is present in cboWorkSheetNameFamilies.
            NameToSelect = TrySelectSingleNode(doc, "/PipeExportToExcel/FamiliesSheetName")
            If cboWorkSheetNameFamilies.Items.Contains(NameToSelect) Then
                cboWorkSheetNameFamilies.Text = NameToSelect
            End If

            txtFamiliesStartRow.Text = TrySelectSingleNode(doc, "/PipeExportToExcel/FamiliesStartRow")

            txtFamiliesColumn.Text = TrySelectSingleNode(doc, "/PipeExportToExcel/FamiliesColumn")

            ' From here on, each column letter or property name is stored as a string. A missing
            ' node stores "", not the default letters that LoadSettings uses.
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

            ' The XML names here end in "Name", while the registry path reads PipeMinCover and
            ' PipeMaxCover, so the two sources keep these values under different keys.
            txtPipeMinCover = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeMinCoverName")

            txtPipeMaxCover = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeMaxCoverName")

            txtStartInvert = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeStartInvertColumn")

            txtEndInvert = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeEndInvertColumn")

            txtSMName = TrySelectSingleNode(doc, "/PipeExportToExcel/StartManholeNameColumn")

            txtSMDiameter = TrySelectSingleNode(doc, "/PipeExportToExcel/StartManholeDiameterColumn")

            txtSMRim = TrySelectSingleNode(doc, "/PipeExportToExcel/StartManholeRimColumn")

            txtSMSump = TrySelectSingleNode(doc, "/PipeExportToExcel/StartManholeSumpColumn")

            txtSMUDP1 = TrySelectSingleNode(doc, "/PipeExportToExcel/StartManholeUDP1")

            txtSMUDP2 = TrySelectSingleNode(doc, "/PipeExportToExcel/StartManholeUDP2")

            txtSMUDP3 = TrySelectSingleNode(doc, "/PipeExportToExcel/StartManholeUDP3")

            txtSMUDP4 = TrySelectSingleNode(doc, "/PipeExportToExcel/StartManholeUDP4")

            txtMUDPTotal1name = TrySelectSingleNode(doc, "/PipeExportToExcel/ManholeUDPTotal1name")

            txtMUDPTotal2name = TrySelectSingleNode(doc, "/PipeExportToExcel/ManholeUDPTotal2name")

            txtMUDPTotal3name = TrySelectSingleNode(doc, "/PipeExportToExcel/ManholeUDPTotal3name")

            txtMUDPTotal4name = TrySelectSingleNode(doc, "/PipeExportToExcel/ManholeUDPTotal4name")

            txtEMName = TrySelectSingleNode(doc, "/PipeExportToExcel/EndManholeNameColumn")

            txtEMDiameter = TrySelectSingleNode(doc, "/PipeExportToExcel/EndManholeDiameterColumn")

            txtEMRim = TrySelectSingleNode(doc, "/PipeExportToExcel/EndManholeRimColumn")

            txtEMSump = TrySelectSingleNode(doc, "/PipeExportToExcel/EndManholeSumpColumn")

            txtEMUDP1 = TrySelectSingleNode(doc, "/PipeExportToExcel/EndManholeUDP1")

            txtEMUDP2 = TrySelectSingleNode(doc, "/PipeExportToExcel/EndManholeUDP2")

            txtEMUDP3 = TrySelectSingleNode(doc, "/PipeExportToExcel/EndManholeUDP3")

            txtEMUDP4 = TrySelectSingleNode(doc, "/PipeExportToExcel/EndManholeUDP4")

            txtSMUDPTotal1 = TrySelectSingleNode(doc, "/PipeExportToExcel/StartManholeUDPTotal1")

            txtSMUDPTotal2 = TrySelectSingleNode(doc, "/PipeExportToExcel/StartManholeUDPTotal2")

            txtSMUDPTotal3 = TrySelectSingleNode(doc, "/PipeExportToExcel/StartManholeUDPTotal3")

            txtSMUDPTotal4 = TrySelectSingleNode(doc, "/PipeExportToExcel/StartManholeUDPTotal4")

            txtEMUDPTotal1 = TrySelectSingleNode(doc, "/PipeExportToExcel/EndManholeUDPTotal1")

            txtEMUDPTotal2 = TrySelectSingleNode(doc, "/PipeExportToExcel/EndManholeUDPTotal2")

            txtEMUDPTotal3 = TrySelectSingleNode(doc, "/PipeExportToExcel/EndManholeUDPTotal3")

            txtEMUDPTotal4 = TrySelectSingleNode(doc, "/PipeExportToExcel/EndManholeUDPTotal4")

            txtMUDP1name = TrySelectSingleNode(doc, "/PipeExportToExcel/ManholeUDP1name")

            txtMUDP2name = TrySelectSingleNode(doc, "/PipeExportToExcel/ManholeUDP2name")

            txtMUDP3name = TrySelectSingleNode(doc, "/PipeExportToExcel/ManholeUDP3name")

            txtMUDP4name = TrySelectSingleNode(doc, "/PipeExportToExcel/ManholeUDP4name")

            txtMUDPTotal1name = TrySelectSingleNode(doc, "/PipeExportToExcel/ManholeUDPTotal1name")

            txtMUDPTotal2name = TrySelectSingleNode(doc, "/PipeExportToExcel/ManholeUDPTotal2name")

            txtMUDPTotal3name = TrySelectSingleNode(doc, "/PipeExportToExcel/ManholeUDPTotal3name")

            txtMUDPTotal4name = TrySelectSingleNode(doc, "/PipeExportToExcel/ManholeUDPTotal4name")

            ' Called only after every value above is assigned, so whatever it takes from these
            ' members sees the values just loaded from the file.
            MoveVariablesToDialog()

        End If

    End Sub

    ''' <summary>
    ''' Returns the InnerText of the first node that matches the XPath, or "" when nothing matches.
    ''' For example,
    ''' &lt;PipeExportToExcel&gt;&lt;StartRow&gt;16&lt;/StartRow&gt;&lt;/PipeExportToExcel&gt; with
    ''' "/PipeExportToExcel/StartRow" gives "16". A node holding child elements yields their text
    ''' joined together.
    ''' </summary>
    Private Function TrySelectSingleNode(ByVal doc As Xml.XmlDocument, ByVal NodeToSelect As String) As String

        Dim xmln As Xml.XmlNode = doc.SelectSingleNode(NodeToSelect)

        ' Returning "" instead of Nothing lets callers assign or compare the result directly
        ' without a null check.
        If xmln IsNot Nothing Then
            Return xmln.InnerText
        Else
            Return ""
        End If

    End Function

    'Load default settings from registry

    Private Sub LoadSettings()

        Dim regaccess As RegistryKey
        ' Settings live per user under HKEY_CURRENT_USER. The key is opened read-only and reopened
        ' for each value.
        regaccess = Registry.CurrentUser

        ' The branch depends on whether the Civil Essentials key exists at all. When the key
        ' exists, each value missing inside it falls back to the default given in its GetValue
        ' call. When the key is absent, the Else branch assigns a fixed set of defaults.
        If Not regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials") Is Nothing Then

            ' A missing value becomes "" through the GetValue default, so ToString never sees
            ' Nothing here.
            Dim strShouldIngoreNullStructures As String = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("ShouldIngoreNullStructures", "").ToString

            ' The box is checked when the stored text is "true" in any letter case or is blank
            ' after trimming. "True " and "" check it, while "False" or "0" uncheck it. This makes
            ' ignoring null structures the default for users who never saved the option.
            CheckBoxIgnoreNullStructures.Checked = (strShouldIngoreNullStructures.Trim.ToLower = "true") Or (String.IsNullOrEmpty(strShouldIngoreNullStructures.Trim))

            Dim NameToSelect As String

            NameToSelect = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("SheetName", "").ToString
            ' As with the file path, the saved sheet name is used only when it is already one of
            ' the combo's items.
            If cboWorksheetName.Items.Contains(NameToSelect) Then
                cboWorksheetName.Text = NameToSelect
            End If

            txtStartRow.Text = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartRow", "").ToString

            ' An empty StartRow, whether never saved or saved blank, is replaced with 16, so the
            ' box is never left empty on this path.
            If txtStartRow.Text = "" Then txtStartRow.Text = (16).ToString

            cboExportProcess.Text = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("ExportProcess", "").ToString

            txtTemplateRow.Text = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("TemplateRow", "").ToString

            ' Only the exact stored text "1" checks the box. Any other value, or none, unchecks
            ' it.
            If regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("SkipFormulas", "").ToString = "1" Then
                chkSkipFormulas.Checked = True
            Else
                chkSkipFormulas.Checked = False
            End If

            If regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("InsertEmptyLineBetweenRuns", "").ToString = "1" Then
                CheckBoxInsertEmptyLineBetweenRuns.Checked = True
            Else
                CheckBoxInsertEmptyLineBetweenRuns.Checked = False
            End If

            If regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("ExportListOfFamilies", "").ToString = "1" Then
                chkExportListOfFamilies.Checked = True
            Else
                chkExportListOfFamilies.Checked = False
            End If

            NameToSelect = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("FamiliesSheetName", "").ToString
            If cboWorkSheetNameFamilies.Items.Contains(NameToSelect) Then
                cboWorkSheetNameFamilies.Text = NameToSelect
            End If

            txtFamiliesStartRow.Text = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("FamiliesStartRow", "").ToString

            txtFamiliesColumn.Text = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("FamiliesColumn", "").ToString

            ' Column members whose GetValue default is a letter, such as PipeLengthColumn with
            ' "q", get that letter when the value is missing. Those with "" stay blank.
            txtNetworkName = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("NetworkColumn", "").ToString

            txtAlignName = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("AlignmentColumn", "").ToString

            ' This default is "", while the Else branch below sets "a", so a missing pipe name
            ' column ends up blank or "a" depending on whether the Civil Essentials key exists.
            txtPipeName = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeNameColumn", "").ToString

            txtDescription = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeDescriptionColumn", "").ToString

            txtLength = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeLengthColumn", "q").ToString

            txtSlope = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeSlopeColumn", "").ToString

            txtDiameter = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeDiameterColumn", "o").ToString

            txtWidth = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeWidthColumn", "").ToString

            txtHeight = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeHeightColumn", "").ToString

            txtPartFamily = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipePartFamilyColumn", "").ToString

            txtThickness = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeThicknessColumn", "").ToString

            txtMaterial = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeMaterialColumn", "").ToString

            txtTotalArea = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("TotalArea", "f").ToString

            txtCoefficent = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("AverageCoefficent", "g").ToString

            ' Both HGL columns default to blank when these values were never saved, as they stay
            ' when the key is absent.
            txtHGLUp = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("HGLUp", "").ToString

            txtHGLDown = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("HGLDown", "").ToString

            txtHandle = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("Handle", "").ToString

            txtBedding = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("Bedding", "").ToString

            txtPPHA = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PPHA", "").ToString

            txtDeflectionAngle = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("DeflectionAngle", "").ToString

            txtAreaName = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("AreaName", "").ToString

            txtFlowRate = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("FlowRate", "").ToString

            txtPipeEGLUp = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EGLUp", "").ToString

            txtPipeEGLDown = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EGLDown", "").ToString

            txtPipeUDP1 = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDP1", "").ToString

            txtPipeUDP2 = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDP2", "").ToString

            txtPipeUDP3 = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDP3", "").ToString

            txtPipeUDP4 = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDP4", "").ToString

            txtPipeUDPTotal1 = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDPTotal1", "").ToString

            txtPipeUDPTotal2 = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDPTotal2", "").ToString

            txtPipeUDPTotal3 = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDPTotal3", "").ToString

            txtPipeUDPTotal4 = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDPTotal4", "").ToString

            txtPipeUDP1Name = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDP1name", "").ToString

            txtPipeUDP2Name = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDP2name", "").ToString

            txtPipeUDP3Name = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDP3name", "").ToString

            txtPipeUDP4Name = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDP4name", "").ToString

            txtPipeUDPTotal1Name = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDPTotal1name", "").ToString

            txtPipeUDPTotal2Name = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDPTotal2name", "").ToString

            txtPipeUDPTotal3Name = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDPTotal3name", "").ToString

            txtPipeUDPTotal4Name = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDPTotal4name", "").ToString

            ' These are read as PipeMinCover and PipeMaxCover, while the XML path uses
            ' PipeMinCoverName and PipeMaxCoverName.
            txtPipeMinCover = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeMinCover", "").ToString

            txtPipeMaxCover = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeMaxCover", "").ToString

            txtStartInvert = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeStartInvertColumn", "s").ToString

            txtEndInvert = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeEndInvertColumn", "t").ToString

            txtSMName = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeNameColumn", "c").ToString

            txtSMDiameter = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeDiameterColumn", "").ToString

            txtSMRim = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeRimColumn", "").ToString

            txtSMSump = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeSumpColumn", "").ToString

            txtSMUDP1 = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeUDP1", "").ToString

            txtSMUDP2 = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeUDP2", "").ToString

            txtSMUDP3 = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeUDP3", "").ToString

            txtSMUDP4 = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeUDP4", "").ToString

            txtSMUDPTotal1 = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeUDPTotal1", "").ToString

            txtSMUDPTotal2 = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeUDPTotal2", "").ToString

            txtSMUDPTotal3 = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeUDPTotal3", "").ToString

            txtSMUDPTotal4 = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeUDPTotal4", "").ToString

            txtEMName = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeNameColumn", "d").ToString

            txtEMDiameter = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeDiameterColumn", "").ToString

            txtEMRim = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeRimColumn", "u").ToString

            txtEMSump = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeSumpColumn", "").ToString

            txtEMUDP1 = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeUDP1", "").ToString

            txtEMUDP2 = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeUDP2", "").ToString

            txtEMUDP3 = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeUDP3", "").ToString

            txtEMUDP4 = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeUDP4", "").ToString

            txtEMUDPTotal1 = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeUDPTotal1", "").ToString

            txtEMUDPTotal2 = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeUDPTotal2", "").ToString

            txtEMUDPTotal3 = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeUDPTotal3", "").ToString

            txtEMUDPTotal4 = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeUDPTotal4", "").ToString

            txtMUDP1name = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("ManholeUDP1name", "").ToString

            txtMUDP2name = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("ManholeUDP2name", "").ToString

            txtMUDP3name = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("ManholeUDP3name", "").ToString

            txtMUDP4name = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("ManholeUDP4name", "").ToString

            txtMUDPTotal1name = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("ManholeUDPTotal1name", "").ToString

            txtMUDPTotal2name = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("ManholeUDPTotal2name", "").ToString

            txtMUDPTotal3name = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("ManholeUDPTotal3name", "").ToString

            txtMUDPTotal4name = regaccess.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("ManholeUDPTotal4name", "").ToString

            ' Runs after every registry value is assigned, matching the order in
            ' Load_Setting_File.
            MoveVariablesToDialog()

        Else

            ' Used when the Civil Essentials key is absent. Only these ten column members get
            ' letters here, and all other members keep their current values. Apart from the pipe
            ' name's "a", the letters match the GetValue defaults above, so a fresh user and a
            ' user with a partly filled key start from the same columns.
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

        End If

    End Sub

    ''' <summary>
    ''' Replaces cell 0 of row dgr with a new button cell, which drops whatever cell was there
    ''' before. The saved text wins unless it is empty: savedtext "" with defaulttext "UDP 1" shows
    ''' "UDP 1", and savedtext "Depth" shows "Depth".
    ''' </summary>
    Private Sub ConvertToButton(ByVal dgc As DataGridView, ByVal dgr As Integer, ByVal defaulttext As String, ByVal savedtext As String)

        Dim btn As New DataGridViewButtonCell

        ' The button cell must be placed into the row before Value and ToolTipText are set,
        ' because those lines address the cell through the row.
        dgc.Rows(dgr).Cells(0) = btn

        If Not savedtext = "" Then
            dgc.Rows(dgr).Cells(0).Value = savedtext
        Else
            dgc.Rows(dgr).Cells(0).Value = defaulttext
        End If

        dgc.Rows(dgr).Cells(0).ToolTipText = "Click this cell to enter in the name of the User Defined Property"

    End Sub

    ''' <summary>
    ''' Reacts only to clicks in column 0 of one of the four pipe user-defined property rows. Clicks
    ''' anywhere else, including headers, do nothing.
    ''' </summary>
    Private Sub dgPIpeData_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgPipeData.CellClick

        Dim droplist As New List(Of Integer)

        ' The list is built on every click from the current row-index fields, so any change to
        ' those fields is picked up without rebuilding anything.
        droplist = {intPipeUDP1Row, intPipeUDP2Row, intPipeUDP3Row, intPipeUDP4Row}.ToList

        If droplist.Contains(e.RowIndex) = True And e.ColumnIndex = 0 Then

            Dim row As Integer = 0
            Dim Totalrow As Integer = 0

            row = e.RowIndex
            ' The matching total row is taken to sit exactly four rows below the clicked row. For
            ' example, a property in row 10 has its total label in row 14, so the grid layout must
            ' keep that spacing.
            Totalrow = e.RowIndex + 4

            ' The Using block disposes the input form when the handler finishes, whether the user
            ' confirms or cancels.
            Using UserInputForm As New frmExportToExcelEnterUDP
                ' The dialog opens with the cell's current name, or "" when the cell has no value.
                UserInputForm.UDPName = If((dgPipeData.Rows(row).Cells(0).Value Is Nothing), "", dgPipeData.Rows(row).Cells(0).Value.ToString)
                UserInputForm.UDPType = "pipe"
                ' Cancel leaves both the name and the total label unchanged. On OK, the total row
                ' always becomes "Total " followed by the new name, so the two rows stay in step.
                If UserInputForm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    dgPipeData.Rows(row).Cells(0).Value = UserInputForm.UDPName
                    dgPipeData.Rows(Totalrow).Cells(0).Value = "Total " & UserInputForm.UDPName

                End If
            End Using

        End If

    End Sub

    ''' <summary>
    ''' Works like the pipe grid handler, but for structure properties, and it also mirrors each
    ''' edit into dgEndManhole.
    ''' </summary>
    Private Sub dgStartManhole_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgStartManhole.CellClick

        Dim droplist As New List(Of Integer)

        droplist = {intSMUDP1row, intSMUDP2row, intSMUDP3row, intSMUDP4row}.ToList

        If droplist.Contains(e.RowIndex) = True And e.ColumnIndex = 0 Then

            Dim row As Integer = 0
            Dim Totalrow As Integer = 0

            row = e.RowIndex
            ' As in the pipe grid, the total label is four rows below the clicked property row,
            ' for example row 8 with total row 12.
            Totalrow = e.RowIndex + 4

            Using UserInputForm As New frmExportToExcelEnterUDP
                UserInputForm.UDPName = If((dgStartManhole.Rows(e.RowIndex).Cells(0).Value Is Nothing), "", dgStartManhole.Rows(e.RowIndex).Cells(0).Value.ToString)
                UserInputForm.UDPType = "structure"
                If UserInputForm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    dgStartManhole.Rows(row).Cells(0).Value = UserInputForm.UDPName
                    ' The same row index is written in dgEndManhole, so the start and end manhole
                    ' grids must have the same row layout. One name is shared by both ends of a
                    ' pipe.
                    dgEndManhole.Rows(row).Cells(0).Value = UserInputForm.UDPName

                    ' The total labels in both grids are updated together, so they always match
                    ' the names written just above.
                    dgStartManhole.Rows(Totalrow).Cells(0).Value = "Total " & UserInputForm.UDPName
                    dgEndManhole.Rows(Totalrow).Cells(0).Value = "Total " & UserInputForm.UDPName

                End If
            End Using

        End If

    End Sub


End Class
