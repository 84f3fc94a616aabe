' Saves the export dialog's settings in two ways. Save_Setting_File writes them to an XML file,
' with one child element per setting under a single PipeExportToExcel root. SaveSettings writes
' string values into the current user's registry under Software\Civil Essentials, then passes the
' Excel file name, both sheet names and the selected network to Util.Write_To_Dictionary. Both
' savers call MoveDialogToVariables before reading any value, and both store checkbox states as
' the strings "1" and "0". cmdLoadSettings_Click lets the user pick an XML file and hands its path
' to Load_Setting_File, so the element names written here are the keys that loading has to match.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Win32
Imports Autodesk.AutoCAD.Colors

Partial Public Class frmExportToExcel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Save the current state of the form to the specified path
    ''' </summary>
    ''' <param name="fname">File path to save XML file</param>
    Private Sub Save_Setting_File(fname As String)
        ' This is called before the document is built, so every value read in the rest of this
        ' method is read after MoveDialogToVariables returns. The order matters for the many
        ' entries below that pass form members directly instead of a control's Text.
        MoveDialogToVariables()
        Dim xmlDoc As System.Xml.XmlDocument = New System.Xml.XmlDocument()
        ' A new XmlDocument has no children, so ChildNodes(0) is Nothing. InsertBefore with a
        ' Nothing reference node appends, which makes this declaration the first node of the
        ' document.
        xmlDoc.InsertBefore(xmlDoc.CreateProcessingInstruction("xml", "version='1.0' encoding='UTF-8'"), xmlDoc.ChildNodes(0))
        ' The root element has no namespace, and every setting is added as a child of it, so the
        ' saved file has exactly one root named PipeExportToExcel.
        Dim prof_node As Xml.XmlNode = xmlDoc.CreateNode(Xml.XmlNodeType.Element, "PipeExportToExcel", "")
        ' Only the declaration exists at this point, so ChildNodes(1) returns Nothing and this
        ' insert also appends. That places the root after the declaration, which must come first
        ' in an XML file.
        xmlDoc.InsertBefore(prof_node, xmlDoc.ChildNodes(1))
        ' Each call passes the element name, the value, the parent node and the owning document to
        ' XMLUtil.Add_Settings_Node. These first four values are the visible text of the worksheet
        ' combo, start row, export process combo and template row boxes, written as shown without
        ' any numeric check on the row fields.
        XMLUtil.Add_Settings_Node("SheetName", Me.cboWorksheetName.Text, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("StartRow", Me.txtStartRow.Text, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("ExportProcess", Me.cboExportProcess.Text, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("TemplateRow", Me.txtTemplateRow.Text, prof_node, xmlDoc)
        ' The flag becomes "1" when checked and "0" otherwise. SaveSettings uses the same encoding
        ' for the registry, so a file and the registry record a flag identically.
        If Me.chkSkipFormulas.Checked = True Then
            XMLUtil.Add_Settings_Node("SkipFormulas", "1", prof_node, xmlDoc)
        Else
            XMLUtil.Add_Settings_Node("SkipFormulas", "0", prof_node, xmlDoc)
        End If
        ' The empty-line flag uses the same "1"/"0" form under the same name,
        ' InsertEmptyLineBetweenRuns, that the registry uses.
        If Me.CheckBoxInsertEmptyLineBetweenRuns.Checked = True Then
            XMLUtil.Add_Settings_Node("InsertEmptyLineBetweenRuns", "1", prof_node, xmlDoc)
        Else
            XMLUtil.Add_Settings_Node("InsertEmptyLineBetweenRuns", "0", prof_node, xmlDoc)
        End If
        ' The families flag is stored as "1" or "0". The families sheet name, start row and column
        ' written right after it are saved whatever the flag is, so they are kept while the option
        ' is off.
        If Me.chkExportListOfFamilies.Checked = True Then
            XMLUtil.Add_Settings_Node("ExportListOfFamilies", "1", prof_node, xmlDoc)
        Else
            XMLUtil.Add_Settings_Node("ExportListOfFamilies", "0", prof_node, xmlDoc)
        End If
        ' This reads the combo's Text rather than a selected item, so whatever the combo shows at
        ' save time is what the file records.
        XMLUtil.Add_Settings_Node("FamiliesSheetName", Me.cboWorkSheetNameFamilies.Text, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("FamiliesStartRow", Me.txtFamiliesStartRow.Text, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("FamiliesColumn", Me.txtFamiliesColumn.Text, prof_node, xmlDoc)
        ' From here on the members are passed without .Text, so whatever they hold after
        ' MoveDialogToVariables is handed to Add_Settings_Node as is. Most pipe entries use
        ' element names ending in Column.
        XMLUtil.Add_Settings_Node("NetworkColumn", Me.txtNetworkName, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("AlignmentColumn", Me.txtAlignName, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeNameColumn", Me.txtPipeName, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeDescriptionColumn", Me.txtDescription, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeLengthColumn", Me.txtLength, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeSlopeColumn", Me.txtSlope, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeDiameterColumn", Me.txtDiameter, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeWidthColumn", Me.txtWidth, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeHeightColumn", Me.txtHeight, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("PipePartFamilyColumn", Me.txtPartFamily, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeThicknessColumn", Me.txtThickness, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeMaterialColumn", Me.txtMaterial, prof_node, xmlDoc)
        ' TotalArea through DeflectionAngle have no Column suffix. The registry writes in
        ' SaveSettings use these same names, so both stores use one set of keys for these
        ' settings.
        XMLUtil.Add_Settings_Node("TotalArea", Me.txtTotalArea, prof_node, xmlDoc)
        ' The key AverageCoefficent is spelled the same way in the registry write, so renaming it
        ' means changing both places for the two stores to stay matched.
        XMLUtil.Add_Settings_Node("AverageCoefficent", Me.txtCoefficent, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("HGLUp", Me.txtHGLUp, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("HGLDown", Me.txtHGLDown, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("Handle", Me.txtHandle, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("Bedding", Me.txtBedding, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("PPHA", Me.txtPPHA, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("DeflectionAngle", Me.txtDeflectionAngle, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("AreaName", Me.txtAreaName, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("FlowRate", Me.txtFlowRate, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("EGLUp", Me.txtPipeEGLUp, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("EGLDown", Me.txtPipeEGLDown, prof_node, xmlDoc)
        ' The four PipeUDP values are written first and their four name entries follow. Slot n's
        ' value and its name are tied together only by the digit in the element name.
        XMLUtil.Add_Settings_Node("PipeUDP1", Me.txtPipeUDP1, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeUDP2", Me.txtPipeUDP2, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeUDP3", Me.txtPipeUDP3, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeUDP4", Me.txtPipeUDP4, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeUDP1name", Me.txtPipeUDP1Name, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeUDP2name", Me.txtPipeUDP2Name, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeUDP3name", Me.txtPipeUDP3Name, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeUDP4name", Me.txtPipeUDP4Name, prof_node, xmlDoc)
        ' The PipeUDPTotal values and their names are paired the same way, by digit, as four
        ' values followed by four names.
        XMLUtil.Add_Settings_Node("PipeUDPTotal1", Me.txtPipeUDPTotal1, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeUDPTotal2", Me.txtPipeUDPTotal2, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeUDPTotal3", Me.txtPipeUDPTotal3, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeUDPTotal4", Me.txtPipeUDPTotal4, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeUDPTotal1name", Me.txtPipeUDPTotal1Name, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeUDPTotal2name", Me.txtPipeUDPTotal2Name, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeUDPTotal3name", Me.txtPipeUDPTotal3Name, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeUDPTotal4name", Me.txtPipeUDPTotal4Name, prof_node, xmlDoc)
        ' These two element names end in Name (PipeMinCoverName, PipeMaxCoverName). SaveSettings
        ' stores the same two members under PipeMinCover and PipeMaxCover, so these keys differ
        ' between the XML file and the registry.
        XMLUtil.Add_Settings_Node("PipeMinCoverName", Me.txtPipeMinCover, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeMaxCoverName", Me.txtPipeMaxCover, prof_node, xmlDoc)
        ' The invert and manhole keys that follow have identical names in the XML file and the
        ' registry.
        XMLUtil.Add_Settings_Node("PipeStartInvertColumn", Me.txtStartInvert, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeEndInvertColumn", Me.txtEndInvert, prof_node, xmlDoc)
        ' The txtSM members are saved under StartManhole keys and the txtEM members under
        ' EndManhole keys, each with a Name, Diameter, Rim and Sump entry followed by four
        ' numbered entries.
        XMLUtil.Add_Settings_Node("StartManholeNameColumn", Me.txtSMName, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("StartManholeDiameterColumn", Me.txtSMDiameter, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("StartManholeRimColumn", Me.txtSMRim, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("StartManholeSumpColumn", Me.txtSMSump, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("StartManholeUDP1", Me.txtSMUDP1, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("StartManholeUDP2", Me.txtSMUDP2, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("StartManholeUDP3", Me.txtSMUDP3, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("StartManholeUDP4", Me.txtSMUDP4, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("EndManholeNameColumn", Me.txtEMName, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("EndManholeDiameterColumn", Me.txtEMDiameter, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("EndManholeRimColumn", Me.txtEMRim, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("EndManholeSumpColumn", Me.txtEMSump, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("EndManholeUDP1", Me.txtEMUDP1, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("EndManholeUDP2", Me.txtEMUDP2, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("EndManholeUDP3", Me.txtEMUDP3, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("EndManholeUDP4", Me.txtEMUDP4, prof_node, xmlDoc)
        ' Totals are stored per manhole as well: four for the start manhole, then four for the end
        ' manhole.
        XMLUtil.Add_Settings_Node("StartManholeUDPTotal1", Me.txtSMUDPTotal1, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("StartManholeUDPTotal2", Me.txtSMUDPTotal2, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("StartManholeUDPTotal3", Me.txtSMUDPTotal3, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("StartManholeUDPTotal4", Me.txtSMUDPTotal4, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("EndManholeUDPTotal1", Me.txtEMUDPTotal1, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("EndManholeUDPTotal2", Me.txtEMUDPTotal2, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("EndManholeUDPTotal3", Me.txtEMUDPTotal3, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("EndManholeUDPTotal4", Me.txtEMUDPTotal4, prof_node, xmlDoc)
        ' The ManholeUDP name and ManholeUDPTotal name entries have no Start or End prefix. One
        ' set of labels is stored and shared by both manholes, while the values above are stored
        ' separately for each.
        XMLUtil.Add_Settings_Node("ManholeUDP1name", Me.txtMUDP1name, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("ManholeUDP2name", Me.txtMUDP2name, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("ManholeUDP3name", Me.txtMUDP3name, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("ManholeUDP4name", Me.txtMUDP4name, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("ManholeUDPTotal1name", Me.txtMUDPTotal1name, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("ManholeUDPTotal2name", Me.txtMUDPTotal2name, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("ManholeUDPTotal3name", Me.txtMUDPTotal3name, prof_node, xmlDoc)
        XMLUtil.Add_Settings_Node("ManholeUDPTotal4name", Me.txtMUDPTotal4name, prof_node, xmlDoc)
        ' Save creates or overwrites fname once the whole document is built in memory. Nothing
        ' here catches errors, so a bad path or a denied write raises out of this method to its
        ' caller.
        xmlDoc.Save(fname)
    End Sub

    ''' <summary>
    ''' Writes the dialog's settings as named values under HKEY_CURRENT_USER\Software\Civil
    ''' Essentials, then writes four text entries through Util.Write_To_Dictionary. Unlike
    ''' Save_Setting_File, this method also records the Excel file name and the selected network,
    ''' and those two go only to the dictionary, never to the registry.
    ''' </summary>
    Private Sub SaveSettings()
        ' Only the current user's hive is used, so settings saved here belong to the signed-in
        ' Windows user and are not shared with other users of the machine.
        Dim rkApp As RegistryKey = Registry.CurrentUser
        ' This must stay ahead of every registry write below, because several of them read members
        ' such as txtNetworkName directly instead of a control's Text.
        MoveDialogToVariables()
        ' Save Worksheet Name
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("SheetName", Me.cboWorksheetName.Text)
        ' Save Start Row
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartRow", Me.txtStartRow.Text)
        ' Save export process
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("ExportProcess", Me.cboExportProcess.Text)
        ' Save Template Row
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("TemplateRow", Me.txtTemplateRow.Text)
        ' Save Skip formulas
        If Me.chkSkipFormulas.Checked = True Then
            ' CreateSubKey opens the key if it exists and creates it if not, returning it
            ' writable, so each write works both on first run and on later runs. SetValue with a
            ' String stores a string value and replaces any existing value of the same name.
            rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("SkipFormulas", "1")
        Else
            ' An unchecked box is stored as "0" rather than by deleting the value, so once this
            ' method has run the SkipFormulas value is always present.
            rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("SkipFormulas", "0")
        End If
        ' The empty-line flag uses the same "1"/"0" strings and the same name as in the XML file.
        If Me.CheckBoxInsertEmptyLineBetweenRuns.Checked = True Then
            rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("InsertEmptyLineBetweenRuns", "1")
        Else
            rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("InsertEmptyLineBetweenRuns", "0")
        End If
        'Save ExportListOfFamilies
        If Me.chkExportListOfFamilies.Checked = True Then
            ' ExportListOfFamilies is also stored as "1" or "0". The families sheet name, start
            ' row and column written after it are saved whatever this flag is.
            rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("ExportListOfFamilies", "1")
        Else
            ' Further down the members are passed without .Text. SetValue with an Object chooses
            ' the registry value kind from the runtime type, so a String is stored as a string
            ' value, and by the framework's rules other unlisted types are converted with
            ' ToString.
            rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("ExportListOfFamilies", "0")
        End If
        'Save FamiliesSheetName
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("FamiliesSheetName", Me.cboWorkSheetNameFamilies.Text)
        'Save FamiliesStartRow
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("FamiliesStartRow", Me.txtFamiliesStartRow.Text)
        'Save FamiliesColumn
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("FamiliesColumn", Me.txtFamiliesColumn.Text)
        'Save NetworkColumn
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("NetworkColumn", Me.txtNetworkName)
        'Save AlignmentColumn
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("AlignmentColumn", Me.txtAlignName)
        'Save PipeNameColumn
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeNameColumn", Me.txtPipeName)
        'Save PipeDescriptionColumn
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeDescriptionColumn", Me.txtDescription)
        'Save PipeLengthColumn
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeLengthColumn", Me.txtLength)
        'Save PipeSlopeColumn
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeSlopeColumn", Me.txtSlope)
        'Save PipeDiameterColumn
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeDiameterColumn", Me.txtDiameter)
        'Save PipeWidthColumn
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeWidthColumn", Me.txtWidth)
        'Save PipeHeightColumn
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeHeightColumn", Me.txtHeight)
        'Save PipePartFamilyColumn
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipePartFamilyColumn", Me.txtPartFamily)
        'Save PipeThicknessColumn
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeThicknessColumn", Me.txtThickness)
        'Save PipeMaterialColumn
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeMaterialColumn", Me.txtMaterial)
        'Save TotalArea
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("TotalArea", Me.txtTotalArea)
        'Save AverageCoefficent
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("AverageCoefficent", Me.txtCoefficent)
        'Save HGLUp
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("HGLUp", Me.txtHGLUp)
        'Save HGLDown
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("HGLDown", Me.txtHGLDown)
        'Save Handle
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("Handle", Me.txtHandle)
        'Save Bedding
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("Bedding", Me.txtBedding)
        'Save PPHA
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PPHA", Me.txtPPHA)
        'Save DeflectionAngle
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("DeflectionAngle", Me.txtDeflectionAngle)
        'Save AreaName
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("AreaName", Me.txtAreaName)
        'Save FlowRate
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("FlowRate", Me.txtFlowRate)
        'Save EGLUp
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EGLUp", Me.txtPipeEGLUp)
        'Save EGLDown
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EGLDown", Me.txtPipeEGLDown)
        'Save PipeUDP1
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDP1", Me.txtPipeUDP1)
        'Save PipeUDP2
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDP2", Me.txtPipeUDP2)
        'Save PipeUDP3
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDP3", Me.txtPipeUDP3)
        'Save PipeUDP4
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDP4", Me.txtPipeUDP4)
        'Save PipeMinCover
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeMinCover", Me.txtPipeMinCover)
        'Save PipeMaxCover
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeMaxCover", Me.txtPipeMaxCover)
        'Save StartInvert
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeStartInvertColumn", Me.txtStartInvert)
        'Save EndInvert
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeEndInvertColumn", Me.txtEndInvert)
        'Save SMName
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeNameColumn", Me.txtSMName)
        'Save SMDiameter
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeDiameterColumn", Me.txtSMDiameter)
        'Save SMRim
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeRimColumn", Me.txtSMRim)
        'Save SMSump
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeSumpColumn", Me.txtSMSump)
        'Save EMName
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeNameColumn", Me.txtEMName)
        'Save EMDiameter
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeDiameterColumn", Me.txtEMDiameter)
        'Save EMRim
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeRimColumn", Me.txtEMRim)
        'Save EMSump
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeSumpColumn", Me.txtEMSump)
        'Save PipeUDP1name

        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDP1name", Me.txtPipeUDP1Name)
        'Save PipeUDP2name
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDP2name", Me.txtPipeUDP2Name)
        'Save PipeUDP3name
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDP3name", Me.txtPipeUDP3Name)
        'Save PipeUDP4name
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDP4name", Me.txtPipeUDP4Name)
        'Save PipeUDPTotal1name
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDPTotal1name", Me.txtPipeUDPTotal1Name)
        'Save PipeUDPTotal2name
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDPTotal2name", Me.txtPipeUDPTotal2Name)
        'Save PipeUDPTotal3name
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDPTotal3name", Me.txtPipeUDPTotal3Name)
        'Save PipeUDPTotal4name
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDPTotal4name", Me.txtPipeUDPTotal4Name)
        'Save PipeUDPTotal1
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDPTotal1", Me.txtPipeUDPTotal1)
        'Save PipeUDPTotal2
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDPTotal2", Me.txtPipeUDPTotal2)
        'Save PipeUDPTotal3
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDPTotal3", Me.txtPipeUDPTotal3)
        'Save PipeUDPTotal4
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDPTotal4", Me.txtPipeUDPTotal4)
        'Save StartManholeUDP1
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeUDP1", Me.txtSMUDP1)
        'Save StartManholeUDP2
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeUDP2", Me.txtSMUDP2)
        'Save StartManholeUDP3
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeUDP3", Me.txtSMUDP3)
        'Save StartManholeUDP4
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeUDP4", Me.txtSMUDP4)
        'Save EndManholeUDP1
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeUDP1", Me.txtEMUDP1)
        'Save EndManholeUDP2
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeUDP2", Me.txtEMUDP2)
        'Save EndManholeUDP3
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeUDP3", Me.txtEMUDP3)
        'Save EndManholeUDP4
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeUDP4", Me.txtEMUDP4)
        'Save ManholeUDP1name
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("ManholeUDP1name", Me.txtMUDP1name)
        'Save ManholeUDP2name
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("ManholeUDP2name", Me.txtMUDP2name)
        'Save ManholeUDP3name
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("ManholeUDP3name", Me.txtMUDP3name)
        'Save ManholeUDP4name
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("ManholeUDP4name", Me.txtMUDP4name)
        'Save ManholeUDPTotal1name
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("ManholeUDPTotal1name", Me.txtMUDPTotal1name)
        'Save ManholeUDPTotal2name
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("ManholeUDPTotal2name", Me.txtMUDPTotal2name)
        'Save ManholeUDPTotal3name
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("ManholeUDPTotal3name", Me.txtMUDPTotal3name)
        'Save ManholeUDPTotal4name
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("ManholeUDPTotal4name", Me.txtMUDPTotal4name)
        'Save StartManholeUDPTotal1
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeUDPTotal1", Me.txtSMUDPTotal1)
        'Save StartManholeUDPTotal2
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeUDPTotal2", Me.txtSMUDPTotal2)
        'Save StartManholeUDPTotal3
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeUDPTotal3", Me.txtSMUDPTotal3)
        'Save StartManholeUDPTotal4
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeUDPTotal4", Me.txtSMUDPTotal4)
        'Save EndManholeUDPTotal1
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeUDPTotal1", Me.txtEMUDPTotal1)
        'Save EndManholeUDPTotal2
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeUDPTotal2", Me.txtEMUDPTotal2)
        'Save EndManholeUDPTotal3
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeUDPTotal3", Me.txtEMUDPTotal3)
        'Save EndManholeUDPTotal4
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeUDPTotal4", Me.txtEMUDPTotal4)

        ' Save ExcelFile
        Util.Write_To_Dictionary("Civil Essentials", "ExcelFileName", New ResultBuffer(New TypedValue(CInt(LispDataType.Text), Me.txtExcelFile.Text)))
        ' Save Worksheet Name
        Util.Write_To_Dictionary("Civil Essentials", "WorksheetName", New ResultBuffer(New TypedValue(CInt(LispDataType.Text), Me.cboWorksheetName.Text)))
        ' The sheet names written here come from the combo's Text, as the registry values above do.
        Util.Write_To_Dictionary("Civil Essentials", "WorkSheetNameFamilies", New ResultBuffer(New TypedValue(CInt(LispDataType.Text), Me.cboWorkSheetNameFamilies.Text)))
        'Save selected network
        Util.Write_To_Dictionary("Civil Essentials", "SelectedNetwork", New ResultBuffer(New TypedValue(CInt(LispDataType.Text), Me.SelectPipe.SelectedNetwork)))
    End Sub


    ''' <summary>
    ''' Lets the user choose one XML settings file and applies it through Load_Setting_File. Nothing
    ''' is loaded when the dialog is cancelled or closed.
    ''' </summary>
    Private Sub cmdLoadSettings_Click(sender As Object, e As EventArgs) Handles cmdLoadSettings.Click
        Dim OpenXMLFileDialog As System.Windows.Forms.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        ' The filter string pairs display text and pattern with a pipe character, as
        ' OpenFileDialog expects, so only .xml files are listed by default.
        OpenXMLFileDialog.Filter = "Settings File(*.xml)|*.xml"
        OpenXMLFileDialog.Title = "Please specify your settings file:"
        ' When the user types a name without an extension, .xml is added. With OpenFileDialog's
        ' default file-existence check, OK is accepted only for a file that exists.
        OpenXMLFileDialog.DefaultExt = ".xml"
        ' Single selection means FileName holds exactly one path when the result is OK.
        OpenXMLFileDialog.Multiselect = False
        ' Only DialogResult.OK leads to loading, so Cancel or closing the window leaves the
        ' current settings unchanged.
        If OpenXMLFileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            'Retrieve the settings from the selected file
            Load_Setting_File(OpenXMLFileDialog.FileName)
        End If
        ' The dialog is disposed explicitly once it has been shown and its result handled, which
        ' releases the resources it holds.
        OpenXMLFileDialog.Dispose()
        OpenXMLFileDialog = Nothing
    End Sub
End Class
