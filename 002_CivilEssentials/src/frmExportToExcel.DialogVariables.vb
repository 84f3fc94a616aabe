' Moves pipe, invert and manhole data between five DataGridViews on the export form and the form's
' string fields, and lets the user save settings to an XML file. MoveVariablesToDialog rebuilds
' every grid from the fields and records the row index of each variable-position row.
' MoveDialogToVariables later reads the edited cells back, trimmed and upper-cased, using those
' recorded indexes, so the grids must have been built by MoveVariablesToDialog first. User-defined
' property rows carry a label in column 0 and a value in column 1. A label left at its default is
' read back as an empty name, and an empty name is shown as the default label, so defaults survive
' a round trip. The start and end manhole grids share one set of UDP and total names and one set
' of total row indexes.
Partial Public Class frmExportToExcel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads column 1 (the value) of each grid row into the matching field. Pipe rows 0 to 21 and
    ''' the first manhole rows are read by fixed position, matching the order in which
    ''' MoveVariablesToDialog adds them. Later rows are read through the int...Row fields it stored,
    ''' so adding or reordering a row there must be mirrored here.
    ''' </summary>
    Private Sub MoveDialogToVariables()
        txtNetworkName = TrimUpper(dgPipeData.Rows(0).Cells(1).Value)
        txtAlignName = TrimUpper(dgPipeData.Rows(1).Cells(1).Value)
        txtPipeName = TrimUpper(dgPipeData.Rows(2).Cells(1).Value)
        txtDescription = TrimUpper(dgPipeData.Rows(3).Cells(1).Value)
        txtLength = TrimUpper(dgPipeData.Rows(4).Cells(1).Value)
        txtSlope = TrimUpper(dgPipeData.Rows(5).Cells(1).Value)
        txtDiameter = TrimUpper(dgPipeData.Rows(6).Cells(1).Value)
        txtWidth = TrimUpper(dgPipeData.Rows(7).Cells(1).Value)
        txtHeight = TrimUpper(dgPipeData.Rows(8).Cells(1).Value)
        txtPartFamily = TrimUpper(dgPipeData.Rows(9).Cells(1).Value)
        txtThickness = TrimUpper(dgPipeData.Rows(10).Cells(1).Value)
        txtMaterial = TrimUpper(dgPipeData.Rows(11).Cells(1).Value)
        txtTotalArea = TrimUpper(dgPipeData.Rows(12).Cells(1).Value)
        txtCoefficent = TrimUpper(dgPipeData.Rows(13).Cells(1).Value)
        txtHGLUp = TrimUpper(dgPipeData.Rows(14).Cells(1).Value)
        txtHGLDown = TrimUpper(dgPipeData.Rows(15).Cells(1).Value)
        txtHandle = TrimUpper(dgPipeData.Rows(16).Cells(1).Value)
        txtBedding = TrimUpper(dgPipeData.Rows(17).Cells(1).Value)
        txtPPHA = TrimUpper(dgPipeData.Rows(18).Cells(1).Value)
        txtDeflectionAngle = TrimUpper(dgPipeData.Rows(19).Cells(1).Value)
        txtAreaName = TrimUpper(dgPipeData.Rows(20).Cells(1).Value)
        txtFlowRate = TrimUpper(dgPipeData.Rows(21).Cells(1).Value)
        ' Rows from 22 on are located by the recorded indexes. After a normal build these are EGL
        ' up 22, EGL down 23, UDP1 to UDP4 at 24 to 27, totals 28 to 31, minimum cover 32 and
        ' maximum cover 33.
        txtPipeEGLUp = TrimUpper(dgPipeData.Rows(intPipeEGLUpRow).Cells(1).Value)
        txtPipeEGLDown = TrimUpper(dgPipeData.Rows(intPipeEGLDownRow).Cells(1).Value)
        txtPipeUDP1 = TrimUpper(dgPipeData.Rows(intPipeUDP1Row).Cells(1).Value)
        txtPipeUDP2 = TrimUpper(dgPipeData.Rows(intPipeUDP2Row).Cells(1).Value)
        txtPipeUDP3 = TrimUpper(dgPipeData.Rows(intPipeUDP3Row).Cells(1).Value)
        txtPipeUDP4 = TrimUpper(dgPipeData.Rows(intPipeUDP4Row).Cells(1).Value)
        ' For the UDP and total rows, column 0 holds the user-visible name, so it is captured as
        ' well. It may still be the default label, which is cleared further down.
        txtPipeUDP1Name = TrimUpper(dgPipeData.Rows(intPipeUDP1Row).Cells(0).Value)
        txtPipeUDP2Name = TrimUpper(dgPipeData.Rows(intPipeUDP2Row).Cells(0).Value)
        txtPipeUDP3Name = TrimUpper(dgPipeData.Rows(intPipeUDP3Row).Cells(0).Value)
        txtPipeUDP4Name = TrimUpper(dgPipeData.Rows(intPipeUDP4Row).Cells(0).Value)
        txtPipeUDPTotal1 = TrimUpper(dgPipeData.Rows(intPipeUDPTotal1Row).Cells(1).Value)
        txtPipeUDPTotal2 = TrimUpper(dgPipeData.Rows(intPipeUDPTotal2Row).Cells(1).Value)
        txtPipeUDPTotal3 = TrimUpper(dgPipeData.Rows(intPipeUDPTotal3Row).Cells(1).Value)
        txtPipeUDPTotal4 = TrimUpper(dgPipeData.Rows(intPipeUDPTotal4Row).Cells(1).Value)
        txtPipeUDPTotal1Name = TrimUpper(dgPipeData.Rows(intPipeUDPTotal1Row).Cells(0).Value)
        txtPipeUDPTotal2Name = TrimUpper(dgPipeData.Rows(intPipeUDPTotal2Row).Cells(0).Value)
        txtPipeUDPTotal3Name = TrimUpper(dgPipeData.Rows(intPipeUDPTotal3Row).Cells(0).Value)
        txtPipeUDPTotal4Name = TrimUpper(dgPipeData.Rows(intPipeUDPTotal4Row).Cells(0).Value)
        txtPipeMinCover = TrimUpper(dgPipeData.Rows(intPipeMinCoverRow).Cells(1).Value)
        txtPipeMaxCover = TrimUpper(dgPipeData.Rows(intPipeMaxCoverRow).Cells(1).Value)

        ' Each invert grid holds a single row, so only row 0 is read.
        txtStartInvert = TrimUpper(dgPipeStartInvert.Rows(0).Cells(1).Value)
        txtEndInvert = TrimUpper(dgPipeEndInvert.Rows(0).Cells(1).Value)

        txtSMName = TrimUpper(dgStartManhole.Rows(0).Cells(1).Value)
        txtSMDiameter = TrimUpper(dgStartManhole.Rows(1).Cells(1).Value)
        txtSMRim = TrimUpper(dgStartManhole.Rows(2).Cells(1).Value)
        txtSMSump = TrimUpper(dgStartManhole.Rows(3).Cells(1).Value)
        ' Start manhole UDP values are read from fixed rows 4 to 7, while their names below use
        ' intSMUDP1row to intSMUDP4row. Both agree because MoveVariablesToDialog adds the UDP rows
        ' right after the four fixed rows.
        txtSMUDP1 = TrimUpper(dgStartManhole.Rows(4).Cells(1).Value)
        txtSMUDP2 = TrimUpper(dgStartManhole.Rows(5).Cells(1).Value)
        txtSMUDP3 = TrimUpper(dgStartManhole.Rows(6).Cells(1).Value)
        txtSMUDP4 = TrimUpper(dgStartManhole.Rows(7).Cells(1).Value)
        ' The total rows use intMUDPTotal1row to intMUDPTotal4row, which are recorded while the
        ' start manhole grid is built (rows 8 to 11).
        txtSMUDPTotal1 = TrimUpper(dgStartManhole.Rows(intMUDPTotal1row).Cells(1).Value)
        txtSMUDPTotal2 = TrimUpper(dgStartManhole.Rows(intMUDPTotal2row).Cells(1).Value)
        txtSMUDPTotal3 = TrimUpper(dgStartManhole.Rows(intMUDPTotal3row).Cells(1).Value)
        txtSMUDPTotal4 = TrimUpper(dgStartManhole.Rows(intMUDPTotal4row).Cells(1).Value)
        ' Manhole UDP and total names come from the start manhole grid only. The end manhole grid
        ' has no name fields of its own and is shown with these same names.
        txtMUDP1name = TrimUpper(dgStartManhole.Rows(intSMUDP1row).Cells(0).Value)
        txtMUDP2name = TrimUpper(dgStartManhole.Rows(intSMUDP2row).Cells(0).Value)
        txtMUDP3name = TrimUpper(dgStartManhole.Rows(intSMUDP3row).Cells(0).Value)
        txtMUDP4name = TrimUpper(dgStartManhole.Rows(intSMUDP4row).Cells(0).Value)
        txtMUDPTotal1name = TrimUpper(dgStartManhole.Rows(intMUDPTotal1row).Cells(0).Value)
        txtMUDPTotal2name = TrimUpper(dgStartManhole.Rows(intMUDPTotal2row).Cells(0).Value)
        txtMUDPTotal3name = TrimUpper(dgStartManhole.Rows(intMUDPTotal3row).Cells(0).Value)
        txtMUDPTotal4name = TrimUpper(dgStartManhole.Rows(intMUDPTotal4row).Cells(0).Value)

        txtEMName = TrimUpper(dgEndManhole.Rows(0).Cells(1).Value)
        txtEMDiameter = TrimUpper(dgEndManhole.Rows(1).Cells(1).Value)
        txtEMRim = TrimUpper(dgEndManhole.Rows(2).Cells(1).Value)
        txtEMSump = TrimUpper(dgEndManhole.Rows(3).Cells(1).Value)
        ' End manhole UDP values use the row indexes recorded for this grid, which after a build
        ' are also 4 to 7.
        txtEMUDP1 = TrimUpper(dgEndManhole.Rows(intEMUDP1row).Cells(1).Value)
        txtEMUDP2 = TrimUpper(dgEndManhole.Rows(intEMUDP2row).Cells(1).Value)
        txtEMUDP3 = TrimUpper(dgEndManhole.Rows(intEMUDP3row).Cells(1).Value)
        txtEMUDP4 = TrimUpper(dgEndManhole.Rows(intEMUDP4row).Cells(1).Value)
        ' End manhole totals reuse the start manhole total indexes. This works because both grids
        ' get the same number of rows before their totals, so indexes 8 to 11 line up in both.
        txtEMUDPTotal1 = TrimUpper(dgEndManhole.Rows(intMUDPTotal1row).Cells(1).Value)
        txtEMUDPTotal2 = TrimUpper(dgEndManhole.Rows(intMUDPTotal2row).Cells(1).Value)
        txtEMUDPTotal3 = TrimUpper(dgEndManhole.Rows(intMUDPTotal3row).Cells(1).Value)
        txtEMUDPTotal4 = TrimUpper(dgEndManhole.Rows(intMUDPTotal4row).Cells(1).Value)


        ' A name still equal to its default label means the user set no custom name, so it is
        ' stored as empty. For example, an unset total is shown as UDPTotal1, read back as
        ' UDPTOTAL1 by TrimUpper, and cleared here; PickUDPName then restores the default label on
        ' the next build.
        If txtPipeUDP1Name.Trim.ToUpper = "UDP1" Then txtPipeUDP1Name = ""
        If txtPipeUDP2Name.Trim.ToUpper = "UDP2" Then txtPipeUDP2Name = ""
        If txtPipeUDP3Name.Trim.ToUpper = "UDP3" Then txtPipeUDP3Name = ""
        If txtPipeUDP4Name.Trim.ToUpper = "UDP4" Then txtPipeUDP4Name = ""
        If txtPipeUDPTotal1Name.Trim.ToUpper = "UDPTOTAL1" Then txtPipeUDPTotal1Name = ""
        If txtPipeUDPTotal2Name.Trim.ToUpper = "UDPTOTAL2" Then txtPipeUDPTotal2Name = ""
        If txtPipeUDPTotal3Name.Trim.ToUpper = "UDPTOTAL3" Then txtPipeUDPTotal3Name = ""
        If txtPipeUDPTotal4Name.Trim.ToUpper = "UDPTOTAL4" Then txtPipeUDPTotal4Name = ""

        If txtMUDP1name.Trim.ToUpper = "UDP1" Then txtMUDP1name = ""
        If txtMUDP2name.Trim.ToUpper = "UDP2" Then txtMUDP2name = ""
        If txtMUDP3name.Trim.ToUpper = "UDP3" Then txtMUDP3name = ""
        If txtMUDP4name.Trim.ToUpper = "UDP4" Then txtMUDP4name = ""
        If txtMUDPTotal1name.Trim.ToUpper = "UDPTOTAL1" Then txtMUDPTotal1name = ""
        If txtMUDPTotal2name.Trim.ToUpper = "UDPTOTAL2" Then txtMUDPTotal2name = ""
        If txtMUDPTotal3name.Trim.ToUpper = "UDPTOTAL3" Then txtMUDPTotal3name = ""
        If txtMUDPTotal4name.Trim.ToUpper = "UDPTOTAL4" Then txtMUDPTotal4name = ""
    End Sub

    ''' <summary>
    ''' Normalises a cell value to a string. An empty cell (Nothing) becomes an empty string;
    ''' anything else is converted with ToString, trimmed and upper-cased, so the later comparisons
    ''' against the upper-case default labels match exactly.
    ''' </summary>
    Private Function TrimUpper(ByVal inputtext As Object) As String
        If inputtext Is Nothing Then
            Return ""
        Else
            Return inputtext.ToString.Trim.ToUpper
        End If
    End Function

    ''' <summary>
    ''' Rebuilds all five grids from the fields. Clearing first makes row positions start again at
    ''' 0, which the fixed indexes in MoveDialogToVariables depend on. Column 0 is the label, column
    ''' 1 the value, and column 2 is either empty or an asterisk.
    ''' </summary>
    Private Sub MoveVariablesToDialog()
        dgPipeData.Rows.Clear()
        dgPipeStartInvert.Rows.Clear()
        dgPipeEndInvert.Rows.Clear()
        dgStartManhole.Rows.Clear()
        dgEndManhole.Rows.Clear()

        dgPipeData.Rows.Add(New String() {"Pipe Network Name", txtNetworkName, ""}) '0
        dgPipeData.Rows.Add(New String() {"Alignment Name", txtAlignName, ""}) '1
        dgPipeData.Rows.Add(New String() {"Pipe Name", txtPipeName, ""}) '2
        dgPipeData.Rows.Add(New String() {"Description", txtDescription, "*"}) '3
        dgPipeData.Rows.Add(New String() {"Length", txtLength, ""}) '4
        dgPipeData.Rows.Add(New String() {"Slope", txtSlope, ""}) '5
        dgPipeData.Rows.Add(New String() {"Circular Diameter", txtDiameter, "*"}) '6
        dgPipeData.Rows.Add(New String() {"Rectangular Width", txtWidth, "*"}) '7
        dgPipeData.Rows.Add(New String() {"Rectangular Height", txtHeight, "*"}) '8
        dgPipeData.Rows.Add(New String() {"Part Family", txtPartFamily, "*"}) '9
        dgPipeData.Rows.Add(New String() {"Wall Thickness", txtThickness, ""}) '10
        dgPipeData.Rows.Add(New String() {"Material", txtMaterial, ""}) '11
        dgPipeData.Rows.Add(New String() {"Total Area", txtTotalArea, ""}) '12
        dgPipeData.Rows.Add(New String() {"Average Coeff/People", txtCoefficent, ""}) '13
        dgPipeData.Rows.Add(New String() {"HGL Up", txtHGLUp, "*"}) '14
        dgPipeData.Rows.Add(New String() {"HGL Down", txtHGLDown, "*"}) '15
        dgPipeData.Rows.Add(New String() {"Handle", txtHandle, ""}) '16
        dgPipeData.Rows.Add(New String() {"Bedding", txtBedding, ""}) '17
        dgPipeData.Rows.Add(New String() {"PPHA", txtPPHA, ""}) '18
        dgPipeData.Rows.Add(New String() {"DeflectionAngle", txtDeflectionAngle, ""}) '19
        dgPipeData.Rows.Add(New String() {"AreaName", txtAreaName, ""}) '20
        dgPipeData.Rows.Add(New String() {"Flow Rate", txtFlowRate, ""}) '21

        ' Rows.Add returns the index of the new row. Storing it lets MoveDialogToVariables and the
        ' ConvertToButton calls find these rows without hard-coded positions.
        intPipeEGLUpRow = dgPipeData.Rows.Add(New String() {"Energy Grade Line Up", txtPipeEGLUp, ""}) '22
        intPipeEGLDownRow = dgPipeData.Rows.Add(New String() {"Energy Grade Line Down", txtPipeEGLDown, ""})
        intPipeUDP1Row = dgPipeData.Rows.Add(New String() {"UDP1", txtPipeUDP1, "*"}) '24
        intPipeUDP2Row = dgPipeData.Rows.Add(New String() {"UDP2", txtPipeUDP2, "*"}) '25
        intPipeUDP3Row = dgPipeData.Rows.Add(New String() {"UDP3", txtPipeUDP3, "*"}) '26
        intPipeUDP4Row = dgPipeData.Rows.Add(New String() {"UDP4", txtPipeUDP4, "*"}) '27
        ' Total rows show the stored name, or the default label when the name is empty (see
        ' PickUDPName).
        intPipeUDPTotal1Row = dgPipeData.Rows.Add(New String() {PickUDPName(txtPipeUDPTotal1Name, "UDPTotal1"), txtPipeUDPTotal1, ""})
        intPipeUDPTotal2Row = dgPipeData.Rows.Add(New String() {PickUDPName(txtPipeUDPTotal2Name, "UDPTotal2"), txtPipeUDPTotal2, ""})
        intPipeUDPTotal3Row = dgPipeData.Rows.Add(New String() {PickUDPName(txtPipeUDPTotal3Name, "UDPTotal3"), txtPipeUDPTotal3, ""})
        intPipeUDPTotal4Row = dgPipeData.Rows.Add(New String() {PickUDPName(txtPipeUDPTotal4Name, "UDPTotal4"), txtPipeUDPTotal4, ""})
        intPipeMinCoverRow = dgPipeData.Rows.Add(New String() {"Minimum Cover", txtPipeMinCover, ""})
        intPipeMaxCoverRow = dgPipeData.Rows.Add(New String() {"Maximum Cover", txtPipeMaxCover, ""})

        ' The inverts live in their own one-row grids rather than in dgPipeData.
        dgPipeStartInvert.Rows.Add(New String() {"Start Invert", txtStartInvert, "*"})
        dgPipeEndInvert.Rows.Add(New String() {"End Invert", txtEndInvert, "*"})

        dgStartManhole.Rows.Add(New String() {"Name", txtSMName, ""}) '0
        dgStartManhole.Rows.Add(New String() {"Diameter", txtSMDiameter, ""}) '1
        dgStartManhole.Rows.Add(New String() {"Rim", txtSMRim, "*"}) '2
        dgStartManhole.Rows.Add(New String() {"Sump", txtSMSump, "*"}) '3

        intSMUDP1row = dgStartManhole.Rows.Add(New String() {"UDP1", txtSMUDP1, "*"}) '4
        intSMUDP2row = dgStartManhole.Rows.Add(New String() {"UDP2", txtSMUDP2, "*"}) '5
        intSMUDP3row = dgStartManhole.Rows.Add(New String() {"UDP3", txtSMUDP3, "*"}) '6
        intSMUDP4row = dgStartManhole.Rows.Add(New String() {"UDP4", txtSMUDP4, "*"}) '7
        ' These indexes are recorded from the start manhole grid but are also used to read the end
        ' manhole totals.
        intMUDPTotal1row = dgStartManhole.Rows.Add(New String() {PickUDPName(txtMUDPTotal1name, "UDPTotal1"), txtSMUDPTotal1, ""})
        intMUDPTotal2row = dgStartManhole.Rows.Add(New String() {PickUDPName(txtMUDPTotal2name, "UDPTotal2"), txtSMUDPTotal2, ""})
        intMUDPTotal3row = dgStartManhole.Rows.Add(New String() {PickUDPName(txtMUDPTotal3name, "UDPTotal3"), txtSMUDPTotal3, ""})
        intMUDPTotal4row = dgStartManhole.Rows.Add(New String() {PickUDPName(txtMUDPTotal4name, "UDPTotal4"), txtSMUDPTotal4, ""})

        dgEndManhole.Rows.Add(New String() {"Name", txtEMName, ""}) '0
        dgEndManhole.Rows.Add(New String() {"Diameter", txtEMDiameter, ""}) '1
        dgEndManhole.Rows.Add(New String() {"Rim", txtEMRim, "*"}) '2
        dgEndManhole.Rows.Add(New String() {"Sump", txtEMSump, "*"}) '3

        intEMUDP1row = dgEndManhole.Rows.Add(New String() {"UDP1", txtEMUDP1, "*"}) '4
        intEMUDP2row = dgEndManhole.Rows.Add(New String() {"UDP2", txtEMUDP2, "*"}) '5
        intEMUDP3row = dgEndManhole.Rows.Add(New String() {"UDP3", txtEMUDP3, "*"}) '6
        intEMUDP4row = dgEndManhole.Rows.Add(New String() {"UDP4", txtEMUDP4, "*"}) '7
        ' The end manhole totals use the shared manhole names, and their row indexes are not
        ' stored. They land at rows 8 to 11, the same positions as the start manhole totals.
        dgEndManhole.Rows.Add(New String() {PickUDPName(txtMUDPTotal1name, "UDPTotal1"), txtEMUDPTotal1, ""})
        dgEndManhole.Rows.Add(New String() {PickUDPName(txtMUDPTotal2name, "UDPTotal2"), txtEMUDPTotal2, ""})
        dgEndManhole.Rows.Add(New String() {PickUDPName(txtMUDPTotal3name, "UDPTotal3"), txtEMUDPTotal3, ""})
        dgEndManhole.Rows.Add(New String() {PickUDPName(txtMUDPTotal4name, "UDPTotal4"), txtEMUDPTotal4, ""})

        ' Called after every row exists, passing the grid, the stored row index, the default label
        ' and the stored custom name (empty when none) for each UDP row.
        ConvertToButton(dgPipeData, intPipeUDP1Row, "UDP1", txtPipeUDP1Name)
        ConvertToButton(dgPipeData, intPipeUDP2Row, "UDP2", txtPipeUDP2Name)
        ConvertToButton(dgPipeData, intPipeUDP3Row, "UDP3", txtPipeUDP3Name)
        ConvertToButton(dgPipeData, intPipeUDP4Row, "UDP4", txtPipeUDP4Name)

        ConvertToButton(dgStartManhole, intSMUDP1row, "UDP1", txtMUDP1name)
        ConvertToButton(dgStartManhole, intSMUDP2row, "UDP2", txtMUDP2name)
        ConvertToButton(dgStartManhole, intSMUDP3row, "UDP3", txtMUDP3name)
        ConvertToButton(dgStartManhole, intSMUDP4row, "UDP4", txtMUDP4name)

        ' The end manhole UDP rows get the start manhole names, since both manholes share one set
        ' of UDP names.
        ConvertToButton(dgEndManhole, intEMUDP1row, "UDP1", txtMUDP1name)
        ConvertToButton(dgEndManhole, intEMUDP2row, "UDP2", txtMUDP2name)
        ConvertToButton(dgEndManhole, intEMUDP3row, "UDP3", txtMUDP3name)
        ConvertToButton(dgEndManhole, intEMUDP4row, "UDP4", txtMUDP4name)

    End Sub

    ''' <summary>
    ''' Returns the default label when no custom name is stored. Under VB string comparison a
    ''' Nothing string equals an empty string, so Nothing also yields the default. For example, ("",
    ''' "UDPTotal2") gives UDPTotal2, and ("FLOW", "UDPTotal2") gives FLOW.
    ''' </summary>
    Private Function PickUDPName(ByVal inputUDP As String, ByVal alternativeUDP As String) As String
        If inputUDP = "" Then
            Return alternativeUDP
        Else
            Return inputUDP
        End If
    End Function

    ''' <summary>
    ''' Asks for a target .xml path and passes it to Save_Setting_File. Cancelling the dialog saves
    ''' nothing, and the dialog is disposed either way.
    ''' </summary>
    Private Sub cmdSaveSettings_Click(sender As Object, e As EventArgs) Handles cmdSaveSettings.Click
        Dim oFileDialog As New System.Windows.Forms.SaveFileDialog
        ' The filter limits the picker to .xml files, and DefaultExt adds .xml when the typed name
        ' has no extension.
        oFileDialog.Filter = "Settings File(*.xml)|*.xml"
        oFileDialog.Title = "Please specify your settings file:"
        oFileDialog.DefaultExt = ".xml"
        If oFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Save_Setting_File(oFileDialog.FileName)
        End If
        oFileDialog.Dispose()
        oFileDialog = Nothing

    End Sub

End Class
