' Restores the pipe export dialog's settings from either an XML settings file or the current
' user's registry key, and supplies the user-defined-property naming behaviour for the data grids.
' Each loader copies stored text into combo boxes, check boxes and a large set of string fields,
' then calls MoveVariablesToDialog once every field has been set. The two loaders read mostly the
' same setting names, but not all: the XML file uses PipeMinCoverName and PipeMaxCoverName and
' carries no null-structure flag. ConvertToButton turns a grid row's first cell into a clickable
' button, and the CellClick handlers open a naming dialog from that button and copy the chosen
' name into the matching "Total" row four rows below.
Option Compare Text
Option Explicit On
Imports System.IO
Imports Microsoft.Office.Interop
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports System.Runtime.InteropServices

Partial Public Class frmExportToExcel

    ''' <summary>
    ''' Loads settings from the XML file at fname. If the file does not exist, the method returns
    ''' without changing anything. If XmlDocument.Load fails, the underlying exception is replaced
    ''' by a new Exception whose message is only a fixed label, so callers see that label rather
    ''' than the parser's message. Values that are missing from the file become empty strings
    ''' through TrySelectSingleNode, so loading a partial file clears the settings it does not
    ''' mention instead of keeping what was there.
    ''' </summary>
    Public Sub Load_Setting_File(fname As String)

        If IO.File.Exists(fname) Then
            Dim doc As New Xml.XmlDocument
            Try
                doc.Load(fname)
            Catch ex As Exception
                Throw New Exception("frmExportToExcel.LoadSetting.doc_Load")
            End Try

            ' Stops before any control or field is touched when the loaded document has no child
            ' nodes, so the dialog keeps its current state.
            If doc.ChildNodes.Count = 0 Then

                Exit Sub
            End If


            Dim sTemp As String

            ' The sheet combo box changes only when the saved name is one of its existing items. A
            ' name that is unknown or missing leaves the current selection as it is, so the item
            ' list must be filled before this method runs.
            sTemp = TrySelectSingleNode(doc, "/PipeExportToExcel/SheetName")
            If cboWorksheetName.Items.Contains(sTemp) Then cboWorksheetName.Text = sTemp
            ' These values are copied as raw text with no numeric check and no default. A missing
            ' StartRow node blanks the box, unlike the registry loader, which falls back to 16.
            txtStartRow.Text = TrySelectSingleNode(doc, "/PipeExportToExcel/StartRow")
            cboExportProcess.Text = TrySelectSingleNode(doc, "/PipeExportToExcel/ExportProcess")
            txtTemplateRow.Text = TrySelectSingleNode(doc, "/PipeExportToExcel/TemplateRow")

            ' A box is checked only when the node text is exactly "1". Any other text, including
            ' "true" or a missing node, leaves it unchecked. The same rule applies to the next two
            ' flags.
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

            sTemp = TrySelectSingleNode(doc, "/PipeExportToExcel/FamiliesSheetName")
            If cboWorkSheetNameFamilies.Items.Contains(sTemp) Then cboWorkSheetNameFamilies.Text = sTemp

            txtFamiliesStartRow.Text = TrySelectSingleNode(doc, "/PipeExportToExcel/FamiliesStartRow")
            txtFamiliesColumn.Text = TrySelectSingleNode(doc, "/PipeExportToExcel/FamiliesColumn")
            ' From here on the settings are assigned as plain strings to fields rather than to a
            ' control's Text. MoveVariablesToDialog is called only after all of them have been
            ' set.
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

            ' The XML element names here end in "Name" (PipeMinCoverName, PipeMaxCoverName), while
            ' the registry loader reads PipeMinCover and PipeMaxCover. A value written under one
            ' spelling is not found under the other.
            txtPipeMinCover = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeMinCoverName")
            txtPipeMaxCover = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeMaxCoverName")
            txtStartInvert = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeStartInvertColumn")
            txtEndInvert = TrySelectSingleNode(doc, "/PipeExportToExcel/PipeEndInvertColumn")

            ' The start-manhole column letters are read here. The end-manhole set below uses the
            ' same layout of name, diameter, rim and sump.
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

            ' The shared manhole UDP names are read once for both manhole ends. Separate per-end
            ' values exist only for the UDP columns and their totals.
            txtMUDP1name = TrySelectSingleNode(doc, "/PipeExportToExcel/ManholeUDP1name")
            txtMUDP2name = TrySelectSingleNode(doc, "/PipeExportToExcel/ManholeUDP2name")
            txtMUDP3name = TrySelectSingleNode(doc, "/PipeExportToExcel/ManholeUDP3name")
            txtMUDP4name = TrySelectSingleNode(doc, "/PipeExportToExcel/ManholeUDP4name")

            txtMUDPTotal1name = TrySelectSingleNode(doc, "/PipeExportToExcel/ManholeUDPTotal1name")
            txtMUDPTotal2name = TrySelectSingleNode(doc, "/PipeExportToExcel/ManholeUDPTotal2name")
            txtMUDPTotal3name = TrySelectSingleNode(doc, "/PipeExportToExcel/ManholeUDPTotal3name")
            txtMUDPTotal4name = TrySelectSingleNode(doc, "/PipeExportToExcel/ManholeUDPTotal4name")

            ' This call must stay last, because it runs only after every field above has been
            ' assigned.
            MoveVariablesToDialog()


        End If

    End Sub

    ''' <summary>
    ''' Evaluates an absolute XPath from the document root and returns the InnerText of the first
    ''' matching node, or "" when nothing matches. InnerText joins the text of all descendants, so
    ''' an element with child elements yields their combined text. For example,
    ''' &lt;StartRow&gt;16&lt;/StartRow&gt; under the root gives "16", and an absent StartRow gives
    ''' "", which callers treat the same as an empty value.
    ''' </summary>
    Private Function TrySelectSingleNode(doc As Xml.XmlDocument, NodeToSelect As String) As String


        Dim xmlResult As Xml.XmlNode = doc.SelectSingleNode(NodeToSelect)

        If Not xmlResult Is Nothing Then
            Return xmlResult.InnerText
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Restores the settings from HKEY_CURRENT_USER\Software\Civil Essentials. When that key is
    ''' missing, it applies fixed default column letters instead. Each read reopens the same subkey
    ''' chain, and GetValue's second argument is the value returned when the named value is absent.
    ''' Both branches end by calling MoveVariablesToDialog.
    ''' </summary>
    Private Sub LoadSettings()

        'Need to check the registry for the settings
        Dim regPath As Microsoft.Win32.RegistryKey
        regPath = Microsoft.Win32.Registry.CurrentUser

        ' Only the existence of the "Civil Essentials" subkey decides between restoring saved
        ' values and applying defaults. A key that exists but holds few values still takes the
        ' restore branch, where most missing values become "".
        If Not regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials") Is Nothing Then

            'Then put the settings back in
            Dim sTemp As String



            Dim ReadRegistry As String
            ' Misspelled value names such as ShouldIngoreNullStructures must stay as they are
            ' here, because they are the names looked up in the registry.
            ReadRegistry = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("ShouldIngoreNullStructures", "").ToString

            ' The value is trimmed and lower-cased before comparison. " True " becomes "true" and
            ' is checked; "false" or "0" is unchecked. A missing value reads as "", which also
            ' checks the box.
            CheckBoxIgnoreNullStructures.Checked = ReadRegistry.Trim.ToLower = "true" Or String.IsNullOrEmpty(ReadRegistry.Trim) 'Default to true if it is not set

            sTemp = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("SheetName", "").ToString
            If cboWorksheetName.Items.Contains(sTemp) Then cboWorksheetName.Text = sTemp
            txtStartRow.Text = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartRow", "").ToString
            ' StartRow falls back to 16 only when the stored text is exactly empty; a value of
            ' spaces is kept as it is. This default exists only in the branch where the key is
            ' present.
            If txtStartRow.Text = "" Then txtStartRow.Text = 16.ToString
            cboExportProcess.Text = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("ExportProcess", "").ToString
            txtTemplateRow.Text = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("TemplateRow", "").ToString

            ' The same rule as the XML loader applies: only the exact text "1" checks the box, and
            ' anything else, including a missing value, unchecks it.
            If regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("SkipFormulas", "").ToString = "1" Then
                chkSkipFormulas.Checked = True
            Else
                chkSkipFormulas.Checked = False
            End If

            If regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("InsertEmptyLineBetweenRuns", "").ToString = "1" Then
                CheckBoxInsertEmptyLineBetweenRuns.Checked = True
            Else
                CheckBoxInsertEmptyLineBetweenRuns.Checked = False
            End If

            If regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("ExportListOfFamilies", "").ToString = "1" Then
                chkExportListOfFamilies.Checked = True
            Else
                chkExportListOfFamilies.Checked = False
            End If

            ' The families sheet follows the same rule as the main sheet name: it is applied only
            ' when it matches an existing combo box item.
            sTemp = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("FamiliesSheetName", "").ToString
            If cboWorkSheetNameFamilies.Items.Contains(sTemp) Then cboWorkSheetNameFamilies.Text = sTemp

            txtFamiliesStartRow.Text = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("FamiliesStartRow", "").ToString
            txtFamiliesColumn.Text = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("FamiliesColumn", "").ToString
            txtNetworkName = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("NetworkColumn", "").ToString
            txtAlignName = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("AlignmentColumn", "").ToString
            ' A missing PipeNameColumn reads as "" here, while the no-key branch sets it to "a".
            ' So a key that lacks this one value leaves the pipe name column blank rather than
            ' "a".
            txtPipeName = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeNameColumn", "").ToString
            txtDescription = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeDescriptionColumn", "").ToString
            ' Some columns carry a fallback letter in GetValue that matches the no-key defaults
            ' (q, o, f, g, s, t, c, d, u). For example, a key without PipeLengthColumn still
            ' yields "q".
            txtLength = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeLengthColumn", "q").ToString
            txtSlope = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeSlopeColumn", "").ToString
            txtDiameter = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeDiameterColumn", "o").ToString
            txtWidth = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeWidthColumn", "").ToString
            txtHeight = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeHeightColumn", "").ToString
            txtPartFamily = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipePartFamilyColumn", "").ToString
            txtThickness = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeThicknessColumn", "").ToString
            txtMaterial = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeMaterialColumn", "").ToString

            txtTotalArea = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("TotalArea", "f").ToString
            txtCoefficent = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("AverageCoefficent", "g").ToString
            ' The HGL columns fall back to blank on this path, as the no-key defaults below leave
            ' them unset.
            txtHGLUp = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("HGLUp", "").ToString
            txtHGLDown = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("HGLDown", "").ToString
            txtHandle = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("Handle", "").ToString
            txtBedding = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("Bedding", "").ToString
            txtPPHA = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PPHA", "").ToString
            txtDeflectionAngle = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("DeflectionAngle", "").ToString
            txtAreaName = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("AreaName", "").ToString

            txtFlowRate = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("FlowRate", "").ToString
            txtPipeEGLUp = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EGLUp", "").ToString
            txtPipeEGLDown = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EGLDown", "").ToString

            ' The registry reads the UDP totals before the UDP names, which is a different order
            ' from the XML loader. Each line is an independent assignment, so the order has no
            ' effect.
            txtPipeUDP1 = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDP1", "").ToString
            txtPipeUDP2 = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDP2", "").ToString
            txtPipeUDP3 = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDP3", "").ToString
            txtPipeUDP4 = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDP4", "").ToString

            txtPipeUDPTotal1 = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDPTotal1", "").ToString
            txtPipeUDPTotal2 = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDPTotal2", "").ToString
            txtPipeUDPTotal3 = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDPTotal3", "").ToString
            txtPipeUDPTotal4 = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDPTotal4", "").ToString

            txtPipeUDP1Name = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDP1name", "").ToString
            txtPipeUDP2Name = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDP2name", "").ToString
            txtPipeUDP3Name = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDP3name", "").ToString
            txtPipeUDP4Name = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDP4name", "").ToString

            txtPipeUDPTotal1Name = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDPTotal1name", "").ToString
            txtPipeUDPTotal2Name = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDPTotal2name", "").ToString
            txtPipeUDPTotal3Name = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDPTotal3name", "").ToString
            txtPipeUDPTotal4Name = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeUDPTotal4name", "").ToString
            ' The registry names here lack the "Name" suffix used by the XML loader for the same
            ' two cover fields.
            txtPipeMinCover = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeMinCover", "").ToString
            txtPipeMaxCover = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeMaxCover", "").ToString
            txtStartInvert = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeStartInvertColumn", "s").ToString
            txtEndInvert = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("PipeEndInvertColumn", "t").ToString

            ' The manhole name columns fall back to "c" for the start end and "d" for the end,
            ' matching the defaults used when the key is absent.
            txtSMName = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeNameColumn", "c").ToString
            txtSMDiameter = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeDiameterColumn", "").ToString
            txtSMRim = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeRimColumn", "").ToString
            txtSMSump = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeSumpColumn", "").ToString

            txtSMUDP1 = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeUDP1", "").ToString
            txtSMUDP2 = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeUDP2", "").ToString
            txtSMUDP3 = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeUDP3", "").ToString
            txtSMUDP4 = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeUDP4", "").ToString

            txtSMUDPTotal1 = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeUDPTotal1", "").ToString
            txtSMUDPTotal2 = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeUDPTotal2", "").ToString
            txtSMUDPTotal3 = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeUDPTotal3", "").ToString
            txtSMUDPTotal4 = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("StartManholeUDPTotal4", "").ToString

            txtEMName = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeNameColumn", "d").ToString
            txtEMDiameter = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeDiameterColumn", "").ToString
            ' Among the rim columns, only EndManholeRimColumn has a fallback letter ("u"). A
            ' missing StartManholeRimColumn reads as "".
            txtEMRim = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeRimColumn", "u").ToString
            txtEMSump = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeSumpColumn", "").ToString

            txtEMUDP1 = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeUDP1", "").ToString
            txtEMUDP2 = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeUDP2", "").ToString
            txtEMUDP3 = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeUDP3", "").ToString
            txtEMUDP4 = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeUDP4", "").ToString

            txtEMUDPTotal1 = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeUDPTotal1", "").ToString
            txtEMUDPTotal2 = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeUDPTotal2", "").ToString
            txtEMUDPTotal3 = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeUDPTotal3", "").ToString
            txtEMUDPTotal4 = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("EndManholeUDPTotal4", "").ToString

            ' The manhole UDP names and total names are shared by the start and end manholes. The
            ' CellClick handler below likewise writes one name into both grids.
            txtMUDP1name = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("ManholeUDP1name", "").ToString
            txtMUDP2name = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("ManholeUDP2name", "").ToString
            txtMUDP3name = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("ManholeUDP3name", "").ToString
            txtMUDP4name = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("ManholeUDP4name", "").ToString

            txtMUDPTotal1name = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("ManholeUDPTotal1name", "").ToString
            txtMUDPTotal2name = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("ManholeUDPTotal2name", "").ToString
            txtMUDPTotal3name = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("ManholeUDPTotal3name", "").ToString
            txtMUDPTotal4name = regPath.OpenSubKey("Software").OpenSubKey("Civil Essentials").GetValue("ManholeUDPTotal4name", "").ToString

            ' This runs after every registry value has been copied into its field.
            MoveVariablesToDialog()

        Else

            'select appropriate defaults
            txtPipeName = "a"
            ' When the key is absent, only ten column fields get default letters. Every other
            ' field, each check box, the combo boxes and StartRow keep whatever values they
            ' already held.
            txtLength = "q"
            txtDiameter = "o"
            txtTotalArea = "f"
            txtCoefficent = "g"
            txtStartInvert = "s"
            txtEndInvert = "t"
            txtSMName = "c"
            txtEMName = "d"
            txtEMRim = "u"

            ' Called in the no-key branch as well, so the dialog always reflects the fields after
            ' LoadSettings returns.
            MoveVariablesToDialog()

        End If

    End Sub

    ''' <summary>
    ''' Replaces cell 0 of row dgr in grid dgc with a new button cell. Its caption is savedtext, or
    ''' defaulttext when savedtext is "". For example, a saved "" with default "UDP 1" shows "UDP
    ''' 1", while a saved "Depth" shows "Depth". The tooltip tells the user to click the cell, and
    ''' the CellClick handlers below respond to that click.
    ''' </summary>
    Private Sub ConvertToButton(dgc As DataGridView, dgr As Integer, defaulttext As String, savedtext As String)
        Dim dgcbc As New DataGridViewButtonCell
        ' The new cell object takes the place of the old one, so the caption and tooltip are set
        ' only after the assignment. Values set earlier on the old cell would be lost.
        dgc.Rows(dgr).Cells(0) = dgcbc
        If savedtext <> "" Then
            dgc.Rows(dgr).Cells(0).Value = savedtext
        Else
            dgc.Rows(dgr).Cells(0).Value = defaulttext
        End If
        dgc.Rows(dgr).Cells(0).ToolTipText = "Click this cell to enter in the name of the User Defined Property"
    End Sub

    ''' <summary>
    ''' Opens the UDP naming dialog only for a click in column 0 of one of the four pipe UDP rows
    ''' held in the intPipeUDP row fields. Clicks elsewhere, including header clicks with a row
    ''' index of -1, do nothing unless a row field holds that index.
    ''' </summary>
    Private Sub dgPIpeData_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgPipeData.CellClick
        Dim UDPRows As New List(Of Integer) From {intPipeUDP1Row, intPipeUDP2Row, intPipeUDP3Row, intPipeUDP4Row}
        Dim Row1 As Integer = 0
        Dim Row2 As Integer = 0
        If UDPRows.Contains(e.RowIndex) And e.ColumnIndex = 0 Then
            Row1 = e.RowIndex
            ' Each UDP row's total row is taken to be exactly four rows below it. If
            ' intPipeUDP1Row is 10, its total caption goes in row 14, so the grid layout must keep
            ' that spacing.
            Row2 = e.RowIndex + 4
            Using enterudp As New frmExportToExcelEnterUDP
                ' The current caption is passed in as the starting name, and an empty cell is
                ' passed as "".
                enterudp.UDPName = If(dgPipeData.Rows(Row1).Cells(0).Value Is Nothing, "", dgPipeData.Rows(Row1).Cells(0).Value.ToString)
                enterudp.UDPType = "pipe"
                ' The rows change only when the dialog returns OK; a cancel leaves both captions
                ' untouched. An empty name on OK still produces "Total " in the total row.
                If enterudp.ShowDialog = DialogResult.OK Then
                    dgPipeData.Rows(Row1).Cells(0).Value = enterudp.UDPName
                    dgPipeData.Rows(Row2).Cells(0).Value = "Total " & enterudp.UDPName
                End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Works like the pipe handler, using the four start-manhole UDP rows and the same four-row
    ''' offset to the totals. The chosen name is written into dgStartManhole and, at the same row
    ''' indices, into dgEndManhole, so both grids must share that row layout.
    ''' </summary>
    Private Sub dgStartManhole_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgStartManhole.CellClick
        Dim UDPRows As New List(Of Integer) From {intSMUDP1row, intSMUDP2row, intSMUDP3row, intSMUDP4row}
        Dim Row1 As Integer = 0
        Dim Row2 As Integer = 0
        If UDPRows.Contains(e.RowIndex) And e.ColumnIndex = 0 Then
            Row1 = e.RowIndex
            Row2 = e.RowIndex + 4
            Using enterudp As New frmExportToExcelEnterUDP
                ' This reads the clicked row directly; it is the same row as Row1.
                enterudp.UDPName = If(dgStartManhole.Rows(e.RowIndex).Cells(0).Value Is Nothing, "", dgStartManhole.Rows(e.RowIndex).Cells(0).Value.ToString)
                enterudp.UDPType = "structure"
                If enterudp.ShowDialog = DialogResult.OK Then
                    dgStartManhole.Rows(Row1).Cells(0).Value = enterudp.UDPName
                    ' The end-manhole grid is updated from the start grid's click, which keeps the
                    ' two grids' UDP names identical.
                    dgEndManhole.Rows(Row1).Cells(0).Value = enterudp.UDPName
                    dgStartManhole.Rows(Row2).Cells(0).Value = "Total " & enterudp.UDPName
                    dgEndManhole.Rows(Row2).Cells(0).Value = "Total " & enterudp.UDPName
                End If
            End Using
        End If
    End Sub

End Class
