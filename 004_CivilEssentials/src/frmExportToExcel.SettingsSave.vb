' Saves the export dialog's settings to three stores. Save_Setting_File writes them as child
' elements of a PipeExportToExcel root in an XML file. SaveSettings writes the same values under
' HKEY_CURRENT_USER\Software\Civil Essentials, then writes four entries into the drawing through
' Util.Write_To_Dictionary. cmdLoadSettings_Click lets the user pick an XML file and hands its
' path to Load_Setting_File. Both save routines call MoveDialogToVariables before reading
' anything, store checkboxes as the strings "1" and "0", and neither puts the Excel file path in
' the registry or the XML file, only in the drawing.
Imports Microsoft.Win32
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Xml

Partial Public Class frmExportToExcel
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds a new XmlDocument on every call, so the saved file holds only the elements added here
    ''' and replaces whatever fname held before. Element names are fixed strings; renaming one here
    ''' means files saved earlier still carry the old name.
    ''' </summary>
    Private Sub Save_Setting_File(fname As String)
        ' Runs before any value is read, so every member passed below without .Text is taken as it
        ' stands after MoveDialogToVariables has run; moving this call below the Add_Settings_Node
        ' calls could change what they receive.
        MoveDialogToVariables()

        Dim xmlDoc = New XmlDocument()
        ' The new document has no children yet, so ChildNodes(0) is Nothing, and InsertBefore with
        ' a Nothing reference node appends; the xml declaration text therefore becomes the
        ' document's first child.
        xmlDoc.InsertBefore(xmlDoc.CreateProcessingInstruction("xml", "version='1.0' encoding='UTF-8'"), xmlDoc.ChildNodes(0))
        ' Single root element that every setting hangs under, created with an empty namespace URI
        ' so the root itself has no namespace.
        Dim settingsnode As XmlNode = xmlDoc.CreateNode(XmlNodeType.Element, "PipeExportToExcel", "")
        ' The declaration is now the only child, so ChildNodes(1) is past the end and gives
        ' Nothing; the root is appended after the declaration, giving declaration first and root
        ' second in the saved file.
        xmlDoc.InsertBefore(settingsnode, xmlDoc.ChildNodes(1))

        ' Each Add_Settings_Node call gets the element name, the value, the root as parent and the
        ' document. These first four values come straight from the controls' Text, so an empty box
        ' is passed as an empty string, not skipped.
        XMLUtil.Add_Settings_Node("SheetName", cboWorksheetName.Text, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("StartRow", txtStartRow.Text, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("ExportProcess", cboExportProcess.Text, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("TemplateRow", txtTemplateRow.Text, settingsnode, xmlDoc)
        ' Booleans are stored as the strings "1" for checked and "0" otherwise; for example a
        ' ticked chkSkipFormulas gives SkipFormulas the value "1". SaveSettings uses the same
        ' encoding, so both stores hold the same text for a flag.
        If chkSkipFormulas.Checked Then
            XMLUtil.Add_Settings_Node("SkipFormulas", "1", settingsnode, xmlDoc)
        Else
            XMLUtil.Add_Settings_Node("SkipFormulas", "0", settingsnode, xmlDoc)
        End If
        ' Both branches write the element, so the file always contains InsertEmptyLineBetweenRuns
        ' whichever way the box is set.
        If CheckBoxInsertEmptyLineBetweenRuns.Checked Then
            XMLUtil.Add_Settings_Node("InsertEmptyLineBetweenRuns", "1", settingsnode, xmlDoc)
        Else
            XMLUtil.Add_Settings_Node("InsertEmptyLineBetweenRuns", "0", settingsnode, xmlDoc)
        End If
        If chkExportListOfFamilies.Checked Then
            XMLUtil.Add_Settings_Node("ExportListOfFamilies", "1", settingsnode, xmlDoc)
        Else
            XMLUtil.Add_Settings_Node("ExportListOfFamilies", "0", settingsnode, xmlDoc)
        End If
        ' The families sheet, start row and column are written whether or not
        ' chkExportListOfFamilies is ticked, so unticking it keeps these three values in the saved
        ' file.
        XMLUtil.Add_Settings_Node("FamiliesSheetName", cboWorkSheetNameFamilies.Text, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("FamiliesStartRow", txtFamiliesStartRow.Text, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("FamiliesColumn", txtFamiliesColumn.Text, settingsnode, xmlDoc)
        ' From here on the values are passed without .Text; they are members read after
        ' MoveDialogToVariables, not controls read directly in this method.
        XMLUtil.Add_Settings_Node("NetworkColumn", txtNetworkName, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("AlignmentColumn", txtAlignName, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeNameColumn", txtPipeName, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeDescriptionColumn", txtDescription, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeLengthColumn", txtLength, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeSlopeColumn", txtSlope, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeDiameterColumn", txtDiameter, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeWidthColumn", txtWidth, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeHeightColumn", txtHeight, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("PipePartFamilyColumn", txtPartFamily, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeThicknessColumn", txtThickness, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeMaterialColumn", txtMaterial, settingsnode, xmlDoc)

        ' TotalArea and AverageCoefficent are saved under exactly these spellings; the registry
        ' uses the same names, so both stores must keep them identical.
        XMLUtil.Add_Settings_Node("TotalArea", txtTotalArea, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("AverageCoefficent", txtCoefficent, settingsnode, xmlDoc)

        XMLUtil.Add_Settings_Node("HGLUp", txtHGLUp, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("HGLDown", txtHGLDown, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("Handle", txtHandle, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("Bedding", txtBedding, settingsnode, xmlDoc)

        XMLUtil.Add_Settings_Node("PPHA", txtPPHA, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("DeflectionAngle", txtDeflectionAngle, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("AreaName", txtAreaName, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("FlowRate", txtFlowRate, settingsnode, xmlDoc)

        XMLUtil.Add_Settings_Node("EGLUp", txtPipeEGLUp, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("EGLDown", txtPipeEGLDown, settingsnode, xmlDoc)

        ' Every UDP group here has four numbered slots, 1 to 4, and each slot has a companion
        ' element with the same stem ending in name, for example PipeUDP2 and PipeUDP2name.
        XMLUtil.Add_Settings_Node("PipeUDP1", txtPipeUDP1, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeUDP2", txtPipeUDP2, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeUDP3", txtPipeUDP3, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeUDP4", txtPipeUDP4, settingsnode, xmlDoc)

        XMLUtil.Add_Settings_Node("PipeUDP1name", txtPipeUDP1Name, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeUDP2name", txtPipeUDP2Name, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeUDP3name", txtPipeUDP3Name, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeUDP4name", txtPipeUDP4Name, settingsnode, xmlDoc)

        XMLUtil.Add_Settings_Node("PipeUDPTotal1", txtPipeUDPTotal1, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeUDPTotal2", txtPipeUDPTotal2, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeUDPTotal3", txtPipeUDPTotal3, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeUDPTotal4", txtPipeUDPTotal4, settingsnode, xmlDoc)

        XMLUtil.Add_Settings_Node("PipeUDPTotal1name", txtPipeUDPTotal1Name, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeUDPTotal2name", txtPipeUDPTotal2Name, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeUDPTotal3name", txtPipeUDPTotal3Name, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeUDPTotal4name", txtPipeUDPTotal4Name, settingsnode, xmlDoc)


        ' These elements are named PipeMinCoverName and PipeMaxCoverName in the XML file, while
        ' SaveSettings stores the same members as PipeMinCover and PipeMaxCover, so code reading
        ' either store has to use that store's key.
        XMLUtil.Add_Settings_Node("PipeMinCoverName", txtPipeMinCover, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeMaxCoverName", txtPipeMaxCover, settingsnode, xmlDoc)

        XMLUtil.Add_Settings_Node("PipeStartInvertColumn", txtStartInvert, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("PipeEndInvertColumn", txtEndInvert, settingsnode, xmlDoc)

        ' The txtSM members are saved under StartManhole keys and the txtEM members under
        ' EndManhole keys, each in the same group of name, diameter, rim and sump.
        XMLUtil.Add_Settings_Node("StartManholeNameColumn", txtSMName, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("StartManholeDiameterColumn", txtSMDiameter, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("StartManholeRimColumn", txtSMRim, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("StartManholeSumpColumn", txtSMSump, settingsnode, xmlDoc)

        XMLUtil.Add_Settings_Node("StartManholeUDP1", txtSMUDP1, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("StartManholeUDP2", txtSMUDP2, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("StartManholeUDP3", txtSMUDP3, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("StartManholeUDP4", txtSMUDP4, settingsnode, xmlDoc)

        XMLUtil.Add_Settings_Node("EndManholeNameColumn", txtEMName, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("EndManholeDiameterColumn", txtEMDiameter, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("EndManholeRimColumn", txtEMRim, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("EndManholeSumpColumn", txtEMSump, settingsnode, xmlDoc)

        XMLUtil.Add_Settings_Node("EndManholeUDP1", txtEMUDP1, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("EndManholeUDP2", txtEMUDP2, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("EndManholeUDP3", txtEMUDP3, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("EndManholeUDP4", txtEMUDP4, settingsnode, xmlDoc)

        ' Start and end totals each get four slots, giving eight elements in this group.
        XMLUtil.Add_Settings_Node("StartManholeUDPTotal1", txtSMUDPTotal1, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("StartManholeUDPTotal2", txtSMUDPTotal2, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("StartManholeUDPTotal3", txtSMUDPTotal3, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("StartManholeUDPTotal4", txtSMUDPTotal4, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("EndManholeUDPTotal1", txtEMUDPTotal1, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("EndManholeUDPTotal2", txtEMUDPTotal2, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("EndManholeUDPTotal3", txtEMUDPTotal3, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("EndManholeUDPTotal4", txtEMUDPTotal4, settingsnode, xmlDoc)

        ' There is one set of four manhole UDP name elements shared by both ends; no separate
        ' start or end name is written.
        XMLUtil.Add_Settings_Node("ManholeUDP1name", txtMUDP1name, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("ManholeUDP2name", txtMUDP2name, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("ManholeUDP3name", txtMUDP3name, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("ManholeUDP4name", txtMUDP4name, settingsnode, xmlDoc)

        XMLUtil.Add_Settings_Node("ManholeUDPTotal1name", txtMUDPTotal1name, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("ManholeUDPTotal2name", txtMUDPTotal2name, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("ManholeUDPTotal3name", txtMUDPTotal3name, settingsnode, xmlDoc)
        XMLUtil.Add_Settings_Node("ManholeUDPTotal4name", txtMUDPTotal4name, settingsnode, xmlDoc)

        ' Writes the whole document to fname, replacing an existing file. There is no exception
        ' handler here, so a bad path or a locked file raises its exception to whichever code
        ' called Save_Setting_File.
        xmlDoc.Save(fname)
    End Sub

    ''' <summary>
    ''' Saves the same values as Save_Setting_File, but to the current user's registry, then writes
    ''' the Excel file path, both sheet names and the selected network into the drawing under the
    ''' Civil Essentials dictionary name via Util.Write_To_Dictionary.
    ''' </summary>
    Private Sub SaveSettings()
        ' Rooted at HKEY_CURRENT_USER, so the saved values belong to the signed-in Windows user
        ' and are kept apart from other users' settings.
        Dim rkApp As RegistryKey = Registry.CurrentUser

        ' Called before any registry write for the same reason as in Save_Setting_File: the
        ' members passed below without .Text are read only after it has run.
        MoveDialogToVariables()


        ' CreateSubKey opens each level if it exists and creates it otherwise, so every line works
        ' on the first run as well as later ones; SetValue overwrites any earlier value with the
        ' same name.
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("SheetName", cboWorksheetName.Text)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartRow", txtStartRow.Text)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("ExportProcess", cboExportProcess.Text)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("TemplateRow", txtTemplateRow.Text)
        ' The flags are stored as the strings "1" and "0", so they land in the registry as string
        ' values, matching the text written to the XML file.
        If chkSkipFormulas.Checked Then
            rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("SkipFormulas", "1")
        Else
            rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("SkipFormulas", "0")
        End If
        If CheckBoxInsertEmptyLineBetweenRuns.Checked Then
            rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("InsertEmptyLineBetweenRuns", "1")
        Else
            rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("InsertEmptyLineBetweenRuns", "0")
        End If
        If chkExportListOfFamilies.Checked Then
            rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("ExportListOfFamilies", "1")
        Else
            rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("ExportListOfFamilies", "0")
        End If
        ' As in the XML file, the three families values are saved regardless of
        ' chkExportListOfFamilies.
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("FamiliesSheetName", cboWorkSheetNameFamilies.Text)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("FamiliesStartRow", txtFamiliesStartRow.Text)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("FamiliesColumn", txtFamiliesColumn.Text)

        ' The order of these writes differs from Save_Setting_File, which has no effect because
        ' each registry value is looked up by its name.
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("NetworkColumn", txtNetworkName)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("AlignmentColumn", txtAlignName)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeNameColumn", txtPipeName)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeDescriptionColumn", txtDescription)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeLengthColumn", txtLength)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeSlopeColumn", txtSlope)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeDiameterColumn", txtDiameter)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeWidthColumn", txtWidth)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeHeightColumn", txtHeight)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipePartFamilyColumn", txtPartFamily)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeThicknessColumn", txtThickness)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeMaterialColumn", txtMaterial)

        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("TotalArea", txtTotalArea)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("AverageCoefficent", txtCoefficent)

        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("HGLUp", txtHGLUp)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("HGLDown", txtHGLDown)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("Handle", txtHandle)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("Bedding", txtBedding)

        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PPHA", txtPPHA)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("DeflectionAngle", txtDeflectionAngle)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("AreaName", txtAreaName)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("FlowRate", txtFlowRate)

        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EGLUp", txtPipeEGLUp)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EGLDown", txtPipeEGLDown)

        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDP1", txtPipeUDP1)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDP2", txtPipeUDP2)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDP3", txtPipeUDP3)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDP4", txtPipeUDP4)

        ' These two use the shorter names, without the Name suffix the XML file uses for the same
        ' members.
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeMinCover", txtPipeMinCover)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeMaxCover", txtPipeMaxCover)

        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeStartInvertColumn", txtStartInvert)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeEndInvertColumn", txtEndInvert)

        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeNameColumn", txtSMName)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeDiameterColumn", txtSMDiameter)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeRimColumn", txtSMRim)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeSumpColumn", txtSMSump)

        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeNameColumn", txtEMName)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeDiameterColumn", txtEMDiameter)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeRimColumn", txtEMRim)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeSumpColumn", txtEMSump)


        ' The name entries for the pipe UDP slots are grouped here, apart from their values; the
        ' registry keeps values by name, so this grouping only affects how the code reads.
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDP1name", txtPipeUDP1Name)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDP2name", txtPipeUDP2Name)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDP3name", txtPipeUDP3Name)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDP4name", txtPipeUDP4Name)

        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDPTotal1name", txtPipeUDPTotal1Name)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDPTotal2name", txtPipeUDPTotal2Name)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDPTotal3name", txtPipeUDPTotal3Name)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDPTotal4name", txtPipeUDPTotal4Name)


        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDPTotal1", txtPipeUDPTotal1)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDPTotal2", txtPipeUDPTotal2)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDPTotal3", txtPipeUDPTotal3)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDPTotal4", txtPipeUDPTotal4)

        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeUDP1", txtSMUDP1)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeUDP2", txtSMUDP2)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeUDP3", txtSMUDP3)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeUDP4", txtSMUDP4)

        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeUDP1", txtEMUDP1)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeUDP2", txtEMUDP2)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeUDP3", txtEMUDP3)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeUDP4", txtEMUDP4)

        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("ManholeUDP1name", txtMUDP1name)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("ManholeUDP2name", txtMUDP2name)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("ManholeUDP3name", txtMUDP3name)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("ManholeUDP4name", txtMUDP4name)

        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("ManholeUDPTotal1name", txtMUDPTotal1name)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("ManholeUDPTotal2name", txtMUDPTotal2name)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("ManholeUDPTotal3name", txtMUDPTotal3name)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("ManholeUDPTotal4name", txtMUDPTotal4name)

        ' Start and end manhole totals are written as two groups of four, the same eight keys the
        ' XML file uses.
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeUDPTotal1", txtSMUDPTotal1)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeUDPTotal2", txtSMUDPTotal2)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeUDPTotal3", txtSMUDPTotal3)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeUDPTotal4", txtSMUDPTotal4)

        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeUDPTotal1", txtEMUDPTotal1)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeUDPTotal2", txtEMUDPTotal2)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeUDPTotal3", txtEMUDPTotal3)
        rkApp.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeUDPTotal4", txtEMUDPTotal4)

        'Now save to the drawing

        Util.Write_To_Dictionary("Civil Essentials", "ExcelFileName", New ResultBuffer(New TypedValue(CInt(Autodesk.AutoCAD.Runtime.LispDataType.Text), txtExcelFile.Text)))

        ' This stores Text, as the registry and XML do, so a sheet name typed into the box but not
        ' picked from the list lands in the drawing as typed.
        Util.Write_To_Dictionary("Civil Essentials", "WorksheetName", New ResultBuffer(New TypedValue(CInt(Autodesk.AutoCAD.Runtime.LispDataType.Text), cboWorksheetName.Text)))

        ' The families sheet follows the same rule as the main worksheet above.
        Util.Write_To_Dictionary("Civil Essentials", "WorkSheetNameFamilies", New ResultBuffer(New TypedValue(CInt(Autodesk.AutoCAD.Runtime.LispDataType.Text), cboWorkSheetNameFamilies.Text)))

        ' SelectedNetwork is read from SelectPipe rather than from a control on this form.
        ' Together with the Excel file path written first in this group, it is stored only in the
        ' drawing; neither goes to the registry or the XML file.
        Util.Write_To_Dictionary("Civil Essentials", "SelectedNetwork", New ResultBuffer(New TypedValue(CInt(Autodesk.AutoCAD.Runtime.LispDataType.Text), SelectPipe.SelectedNetwork)))

    End Sub

    ''' <summary>
    ''' Loads and populates the dialog from the specified settings file.
    ''' </summary>
    Private Sub cmdLoadSettings_Click(sender As Object, e As EventArgs) Handles cmdLoadSettings.Click
        ' A new dialog is created on each click and disposed once it has been used.
        Dim OFD As Windows.Forms.OpenFileDialog = New Windows.Forms.OpenFileDialog
        ' Only .xml files are listed, the format Save_Setting_File writes.
        OFD.Filter = "Settings File(*.xml)|*.xml"
        OFD.Title = "Please specify your settings file:"
        ' Used when the user types a file name without an extension.
        OFD.DefaultExt = ".xml"
        ' Single selection, so FileName holds exactly one path when the user confirms.
        OFD.Multiselect = False

        ' Cancelling or closing the dialog returns something other than OK, so nothing is loaded
        ' and the form keeps its current values.
        If OFD.ShowDialog = DialogResult.OK Then
            ' Only the full path of the chosen file is passed on; reading the file and putting its
            ' values back on the form all happen in Load_Setting_File.
            Load_Setting_File(OFD.FileName)
        End If

        ' Runs once ShowDialog has returned and any load has finished, releasing the dialog
        ' whether or not a file was chosen.
        OFD.Dispose()
        OFD = Nothing

    End Sub

End Class
