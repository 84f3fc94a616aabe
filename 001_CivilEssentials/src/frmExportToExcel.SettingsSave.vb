' Saves the export form's settings to three places (an XML file at a path the caller gives, the
' current user's registry, and the drawing dictionary through Util.Write_To_Dictionary) and lets
' the user choose an XML settings file to load back. Both save methods call MoveDialogToVariables
' before reading anything, then write a fixed list of named values taken from the form's controls
' and members. Check boxes become the strings "1" and "0" in both the XML file and the registry.
' The tag names and registry value names are what a loader must look up, so renaming one here
' means changing the matching read. The load button only picks a file and passes its path to
' Load_Setting_File.
Imports System.IO.Directory
Imports System.Net.WebRequestMethods
Imports System.Xml
Imports Autodesk.AECC.Interop.Roadway
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Microsoft.Office.Interop
Imports Microsoft.Win32
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class frmExportToExcel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a new XML document from scratch on each call, so nothing from an earlier settings
    ''' file carries over: each value present now is written and the file at fname is replaced. The
    ''' caller chooses the path.
    ''' </summary>
    Private Sub Save_Setting_File(ByVal fname As String)
        ' Runs before any value is read, so the members passed below without .Text hold whatever
        ' MoveDialogToVariables leaves in them for this save rather than values from an earlier
        ' one.
        MoveDialogToVariables()
        Dim xmlDoc As New XmlDocument()
        ' On a new, empty document ChildNodes(0) is Nothing, and XmlNode.InsertBefore with a
        ' Nothing reference node appends, so the declaration becomes the first child.
        xmlDoc.InsertBefore(xmlDoc.CreateProcessingInstruction("xml", "version='1.0' encoding='UTF-8'"), xmlDoc.ChildNodes(0))

        Dim root As XmlNode
        root = xmlDoc.CreateNode(XmlNodeType.Element, "PipeExportToExcel", "")
        ' The document has one child at this point, so ChildNodes(1) is Nothing and the root is
        ' appended after the declaration; the result is the declaration followed by a single
        ' PipeExportToExcel element that holds every setting.
        xmlDoc.InsertBefore(root, xmlDoc.ChildNodes(1))

        ' Each call passes the tag name, the value, the root element as parent and the owning
        ' document; the first argument is the name a loader must match when it reads the file.
        Call XMLUtil.Add_Settings_Node("SheetName", cboWorksheetName.Text, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("StartRow", txtStartRow.Text, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("ExportProcess", cboExportProcess.Text, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("TemplateRow", txtTemplateRow.Text, root, xmlDoc)
        ' Check box states are stored as the text "1" or "0", not True/False, so code reading the
        ' file back has to compare against those two strings.
        If chkSkipFormulas.Checked = True Then
            Call XMLUtil.Add_Settings_Node("SkipFormulas", "1", root, xmlDoc)
        Else
            Call XMLUtil.Add_Settings_Node("SkipFormulas", "0", root, xmlDoc)
        End If
        If CheckBoxInsertEmptyLineBetweenRuns.Checked = True Then
            Call XMLUtil.Add_Settings_Node("InsertEmptyLineBetweenRuns", "1", root, xmlDoc)
        Else
            Call XMLUtil.Add_Settings_Node("InsertEmptyLineBetweenRuns", "0", root, xmlDoc)
        End If
        If chkExportListOfFamilies.Checked = True Then
            Call XMLUtil.Add_Settings_Node("ExportListOfFamilies", "1", root, xmlDoc)
        Else
            Call XMLUtil.Add_Settings_Node("ExportListOfFamilies", "0", root, xmlDoc)
        End If
        ' The families sheet name is taken from the combo box's Text, so a name the user typed
        ' that is not in the list is saved as typed, the same as SheetName above.
        Call XMLUtil.Add_Settings_Node("FamiliesSheetName", cboWorkSheetNameFamilies.Text, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("FamiliesStartRow", txtFamiliesStartRow.Text, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("FamiliesColumn", txtFamiliesColumn.Text, root, xmlDoc)
        ' From here on the value passed is the member itself, not a control's .Text, so what is
        ' saved is whatever these members hold after MoveDialogToVariables has run.
        Call XMLUtil.Add_Settings_Node("NetworkColumn", txtNetworkName, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("AlignmentColumn", txtAlignName, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("PipeNameColumn", txtPipeName, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("PipeDescriptionColumn", txtDescription, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("PipeLengthColumn", txtLength, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("PipeSlopeColumn", txtSlope, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("PipeDiameterColumn", txtDiameter, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("PipeWidthColumn", txtWidth, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("PipeHeightColumn", txtHeight, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("PipePartFamilyColumn", txtPartFamily, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("PipeThicknessColumn", txtThickness, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("PipeMaterialColumn", txtMaterial, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("TotalArea", txtTotalArea, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("AverageCoefficent", txtCoefficent, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("HGLUp", txtHGLUp, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("HGLDown", txtHGLDown, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("Handle", txtHandle, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("Bedding", txtBedding, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("PPHA", txtPPHA, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("DeflectionAngle", txtDeflectionAngle, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("AreaName", txtAreaName, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("FlowRate", txtFlowRate, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("EGLUp", txtPipeEGLUp, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("EGLDown", txtPipeEGLDown, root, xmlDoc)

        ' The four pipe UDP values are saved first, then the four display names that go with them.
        ' The total groups below follow the same value-then-name layout.
        Call XMLUtil.Add_Settings_Node("PipeUDP1", txtPipeUDP1, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("PipeUDP2", txtPipeUDP2, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("PipeUDP3", txtPipeUDP3, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("PipeUDP4", txtPipeUDP4, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("PipeUDP1name", txtPipeUDP1Name, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("PipeUDP2name", txtPipeUDP2Name, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("PipeUDP3name", txtPipeUDP3Name, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("PipeUDP4name", txtPipeUDP4Name, root, xmlDoc)

        Call XMLUtil.Add_Settings_Node("PipeUDPTotal1", txtPipeUDPTotal1, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("PipeUDPTotal2", txtPipeUDPTotal2, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("PipeUDPTotal3", txtPipeUDPTotal3, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("PipeUDPTotal4", txtPipeUDPTotal4, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("PipeUDPTotal1name", txtPipeUDPTotal1Name, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("PipeUDPTotal2name", txtPipeUDPTotal2Name, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("PipeUDPTotal3name", txtPipeUDPTotal3Name, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("PipeUDPTotal4name", txtPipeUDPTotal4Name, root, xmlDoc)

        ' The tag names here are PipeMinCoverName and PipeMaxCoverName, while SaveSettings writes
        ' the same members under PipeMinCover and PipeMaxCover. A reader of each store must use
        ' that store's name.
        Call XMLUtil.Add_Settings_Node("PipeMinCoverName", txtPipeMinCover, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("PipeMaxCoverName", txtPipeMaxCover, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("PipeStartInvertColumn", txtStartInvert, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("PipeEndInvertColumn", txtEndInvert, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("StartManholeNameColumn", txtSMName, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("StartManholeDiameterColumn", txtSMDiameter, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("StartManholeRimColumn", txtSMRim, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("StartManholeSumpColumn", txtSMSump, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("StartManholeUDP1", txtSMUDP1, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("StartManholeUDP2", txtSMUDP2, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("StartManholeUDP3", txtSMUDP3, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("StartManholeUDP4", txtSMUDP4, root, xmlDoc)

        ' Start and end manhole entries use the same suffixes (Name, Diameter, Rim, Sump, UDP1-4,
        ' UDPTotal1-4). Only the Start or End prefix tells them apart.
        Call XMLUtil.Add_Settings_Node("EndManholeNameColumn", txtEMName, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("EndManholeDiameterColumn", txtEMDiameter, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("EndManholeRimColumn", txtEMRim, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("EndManholeSumpColumn", txtEMSump, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("EndManholeUDP1", txtEMUDP1, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("EndManholeUDP2", txtEMUDP2, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("EndManholeUDP3", txtEMUDP3, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("EndManholeUDP4", txtEMUDP4, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("StartManholeUDPTotal1", txtSMUDPTotal1, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("StartManholeUDPTotal2", txtSMUDPTotal2, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("StartManholeUDPTotal3", txtSMUDPTotal3, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("StartManholeUDPTotal4", txtSMUDPTotal4, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("EndManholeUDPTotal1", txtEMUDPTotal1, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("EndManholeUDPTotal2", txtEMUDPTotal2, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("EndManholeUDPTotal3", txtEMUDPTotal3, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("EndManholeUDPTotal4", txtEMUDPTotal4, root, xmlDoc)

        ' The manhole UDP names have no Start or End prefix: one set of names serves both ends,
        ' while the values above are kept apart per end.
        Call XMLUtil.Add_Settings_Node("ManholeUDP1name", txtMUDP1name, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("ManholeUDP2name", txtMUDP2name, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("ManholeUDP3name", txtMUDP3name, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("ManholeUDP4name", txtMUDP4name, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("ManholeUDPTotal1name", txtMUDPTotal1name, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("ManholeUDPTotal2name", txtMUDPTotal2name, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("ManholeUDPTotal3name", txtMUDPTotal3name, root, xmlDoc)
        Call XMLUtil.Add_Settings_Node("ManholeUDPTotal4name", txtMUDPTotal4name, root, xmlDoc)

        ' XmlDocument.Save overwrites an existing file at fname. There is no handler in this
        ' method, so a bad path or a locked file raises the exception to the caller.
        xmlDoc.Save(fname)
    End Sub


    ''' <summary>
    ''' Writes the same settings as Save_Setting_File to the current user's registry, then puts the
    ''' Excel file name, both sheet names and the selected network into the drawing dictionary.
    ''' </summary>
    Private Sub SaveSettings()
        ' HKEY_CURRENT_USER needs no administrator rights and keeps settings separate for each
        ' Windows user.
        Dim rootKey As RegistryKey = Registry.CurrentUser
        ' As in Save_Setting_File, this runs before the reads so the members written below reflect
        ' the form as it is now.
        MoveDialogToVariables()
        ' CreateSubKey opens the key when it already exists and creates it when it does not, so
        ' the first save on a machine makes Software\Civil Essentials. Each line repeats the open,
        ' so every value lands in that one key.
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("SheetName", cboWorksheetName.Text)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartRow", txtStartRow.Text)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("ExportProcess", cboExportProcess.Text)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("TemplateRow", txtTemplateRow.Text)
        ' The same "1"/"0" string form as the XML file, so both stores can be read back with one
        ' comparison.
        If chkSkipFormulas.Checked = True Then
            rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("SkipFormulas", "1")
        Else
            rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("SkipFormulas", "0")
        End If
        If CheckBoxInsertEmptyLineBetweenRuns.Checked = True Then
            rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("InsertEmptyLineBetweenRuns", "1")
        Else
            rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("InsertEmptyLineBetweenRuns", "0")
        End If
        If chkExportListOfFamilies.Checked = True Then
            rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("ExportListOfFamilies", "1")
        Else
            rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("ExportListOfFamilies", "0")
        End If
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("FamiliesSheetName", cboWorkSheetNameFamilies.Text)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("FamiliesStartRow", txtFamiliesStartRow.Text)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("FamiliesColumn", txtFamiliesColumn.Text)
        ' As in the XML method, these members are passed directly rather than through .Text.
        ' RegistryKey.SetValue picks the stored value kind from the runtime type of what it is
        ' given.
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("NetworkColumn", txtNetworkName)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("AlignmentColumn", txtAlignName)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeNameColumn", txtPipeName)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeDescriptionColumn", txtDescription)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeLengthColumn", txtLength)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeSlopeColumn", txtSlope)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeDiameterColumn", txtDiameter)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeWidthColumn", txtWidth)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeHeightColumn", txtHeight)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipePartFamilyColumn", txtPartFamily)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeThicknessColumn", txtThickness)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeMaterialColumn", txtMaterial)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("TotalArea", txtTotalArea)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("AverageCoefficent", txtCoefficent)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("HGLUp", txtHGLUp)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("HGLDown", txtHGLDown)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("Handle", txtHandle)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("Bedding", txtBedding)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PPHA", txtPPHA)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("DeflectionAngle", txtDeflectionAngle)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("AreaName", txtAreaName)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("FlowRate", txtFlowRate)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EGLUp", txtPipeEGLUp)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EGLDown", txtPipeEGLDown)
        ' The registry list runs in a different order from the XML file. Order does not matter
        ' here because each value is found by its name, not its position.
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDP1", txtPipeUDP1)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDP2", txtPipeUDP2)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDP3", txtPipeUDP3)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDP4", txtPipeUDP4)
        ' Named PipeMinCover and PipeMaxCover here, unlike the ...Name tags used in the XML file
        ' for the same two members.
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeMinCover", txtPipeMinCover)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeMaxCover", txtPipeMaxCover)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeStartInvertColumn", txtStartInvert)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeEndInvertColumn", txtEndInvert)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeNameColumn", txtSMName)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeDiameterColumn", txtSMDiameter)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeRimColumn", txtSMRim)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeSumpColumn", txtSMSump)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeNameColumn", txtEMName)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeDiameterColumn", txtEMDiameter)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeRimColumn", txtEMRim)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeSumpColumn", txtEMSump)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDP1name", txtPipeUDP1Name)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDP2name", txtPipeUDP2Name)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDP3name", txtPipeUDP3Name)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDP4name", txtPipeUDP4Name)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDPTotal1name", txtPipeUDPTotal1Name)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDPTotal2name", txtPipeUDPTotal2Name)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDPTotal3name", txtPipeUDPTotal3Name)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDPTotal4name", txtPipeUDPTotal4Name)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDPTotal1", txtPipeUDPTotal1)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDPTotal2", txtPipeUDPTotal2)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDPTotal3", txtPipeUDPTotal3)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("PipeUDPTotal4", txtPipeUDPTotal4)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeUDP1", txtSMUDP1)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeUDP2", txtSMUDP2)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeUDP3", txtSMUDP3)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeUDP4", txtSMUDP4)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeUDP1", txtEMUDP1)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeUDP2", txtEMUDP2)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeUDP3", txtEMUDP3)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeUDP4", txtEMUDP4)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("ManholeUDP1name", txtMUDP1name)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("ManholeUDP2name", txtMUDP2name)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("ManholeUDP3name", txtMUDP3name)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("ManholeUDP4name", txtMUDP4name)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("ManholeUDPTotal1name", txtMUDPTotal1name)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("ManholeUDPTotal2name", txtMUDPTotal2name)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("ManholeUDPTotal3name", txtMUDPTotal3name)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("ManholeUDPTotal4name", txtMUDPTotal4name)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeUDPTotal1", txtSMUDPTotal1)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeUDPTotal2", txtSMUDPTotal2)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeUDPTotal3", txtSMUDPTotal3)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("StartManholeUDPTotal4", txtSMUDPTotal4)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeUDPTotal1", txtEMUDPTotal1)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeUDPTotal2", txtEMUDPTotal2)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeUDPTotal3", txtEMUDPTotal3)
        rootKey.CreateSubKey("Software").CreateSubKey("Civil Essentials").SetValue("EndManholeUDPTotal4", txtEMUDPTotal4)

        ' Values after this point go into the drawing through Util.Write_To_Dictionary, each under
        ' the "Civil Essentials" entry, so they stay with the drawing and not with the Windows
        ' user.
        Dim rb As ResultBuffer
        ' Each ResultBuffer holds one TypedValue tagged as LispDataType.Text, so the stored value
        ' is read back as a string. Here that is the Excel file path from the text box.
        rb = New ResultBuffer(New TypedValue(CInt(LispDataType.Text), txtExcelFile.Text))
        Util.Write_To_Dictionary("Civil Essentials", "ExcelFileName", rb)

        ' The drawing dictionary gets Text, as the registry and the XML file do, so a sheet name
        ' the user types that is not in the list is stored the same way in all three.
        rb = New ResultBuffer(New TypedValue(CInt(LispDataType.Text), cboWorksheetName.Text))
        Util.Write_To_Dictionary("Civil Essentials", "WorksheetName", rb)

        ' This has the same rule as WorksheetName above: the typed Text is written here, so a
        ' name that is not in the list is stored as typed.
        rb = New ResultBuffer(New TypedValue(CInt(LispDataType.Text), cboWorkSheetNameFamilies.Text))
        Util.Write_To_Dictionary("Civil Essentials", "WorkSheetNameFamilies", rb)

        ' The network stored here is read from SelectPipe.SelectedNetwork, not from a control on
        ' this form. Whatever that member holds when the save runs is what the drawing keeps.
        rb = New ResultBuffer(New TypedValue(CInt(LispDataType.Text), SelectPipe.SelectedNetwork))
        Util.Write_To_Dictionary("Civil Essentials", "SelectedNetwork", rb)
    End Sub

    ''' <summary>
    ''' Loads settings from an XML file the user picks; the reading itself is done by
    ''' Load_Setting_File.
    ''' </summary>
    Private Sub cmdLoadSettings_Click(sender As Object, e As EventArgs) Handles cmdLoadSettings.Click
        'Load the settings file!
        Dim objFileDialog As OpenFileDialog = New OpenFileDialog
        With objFileDialog
            ' Only .xml files are listed, and with Multiselect off FileName holds a single path.
            .Filter = "Settings File(*.xml)|*.xml"
            .Title = "Please specify your settings file:"
            .DefaultExt = ".xml"
            .Multiselect = False
            ' Load_Setting_File runs only when the user confirms a file. Any exception it raises
            ' leaves this handler before the dispose lines below run.
            If objFileDialog.ShowDialog() = DialogResult.OK Then
                Call Load_Setting_File(objFileDialog.FileName)
            Else
                ' When the user cancels, nothing is loaded and the dialog is disposed here because
                ' Exit Sub skips the cleanup at the end of the method.
                objFileDialog.Dispose()
                objFileDialog = Nothing
                Exit Sub
            End If
        End With
        ' Releases the dialog after a successful pick, matching the cleanup done in the cancel
        ' branch.
        objFileDialog.Dispose()
        objFileDialog = Nothing
    End Sub

End Class
