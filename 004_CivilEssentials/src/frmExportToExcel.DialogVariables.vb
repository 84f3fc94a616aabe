' Moves export settings between private string fields and five DataGridViews on the Excel export
' form, in both directions. MoveVariablesToDialog clears and rebuilds every grid from the fields
' as rows of label, value and a third cell, and keeps the row indices that Rows.Add returns for
' the variable rows. MoveDialogToVariables later reads the grids back through those same indices,
' trimming and upper-casing each cell with TrimUpper, so it depends on MoveVariablesToDialog
' having run first and on both methods using the same row order. Option Compare Text makes every =
' string comparison in the file ignore case, and that decides the outcome of the default-name
' checks. The save button asks for an .xml path and passes it to Save_Setting_File.
Option Compare Text
#If BRICSCAD = False Then
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class frmExportToExcel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both transfer methods work on these five grids, reading the label from cell 0 and the value
    ''' from cell 1 of each row.
    ''' </summary>
    Friend WithEvents dgPipeEndInvert As System.Windows.Forms.DataGridView
    Friend WithEvents dgPipeStartInvert As System.Windows.Forms.DataGridView
    Friend WithEvents dgPipeData As System.Windows.Forms.DataGridView
    Friend WithEvents dgStartManhole As System.Windows.Forms.DataGridView
    Friend WithEvents dgEndManhole As System.Windows.Forms.DataGridView

    '_____Variable used to hold the data read from the settings file to fill the files options dialog______
    Private txtNetworkName As String
    Private txtAlignName As String
    Private txtPipeName As String
    Private txtDescription As String
    Private txtLength As String
    Private txtSlope As String
    Private txtDiameter As String
    Private txtWidth As String
    Private txtHeight As String
    Private txtPartFamily As String
    Private txtThickness As String
    Private txtMaterial As String
    Private txtTotalArea As String
    Private txtCoefficent As String
    Private txtHGLUp As String
    Private txtHGLDown As String
    Private txtHandle As String
    Private txtBedding As String
    Private txtPPHA As String
    Private txtDeflectionAngle As String
    Private txtAreaName As String
    Private txtFlowRate As String
    Private txtPipeUDP1 As String
    ''' <summary>
    ''' Each int...Row field holds a row index returned by Rows.Add in MoveVariablesToDialog. It
    ''' stays 0 until that method runs, so a read made before then would take row 0, the network
    ''' name row.
    ''' </summary>
    Private intPipeUDP1Row As Integer
    Private txtPipeUDP1Name As String
    Private txtPipeUDP2 As String
    Private intPipeUDP2Row As Integer
    Private txtPipeUDP2Name As String
    Private txtPipeUDP3 As String
    Private intPipeUDP3Row As Integer
    Private txtPipeUDP3Name As String
    Private txtPipeUDP4 As String
    Private intPipeUDP4Row As Integer
    Private txtPipeUDP4Name As String
    Private txtPipeEGLUp As String
    ''' <summary>
    ''' After the 22 fixed pipe rows (0 to 21), these two rows land at index 22 and 23 on every
    ''' fill.
    ''' </summary>
    Private intPipeEGLUpRow As Integer
    Private txtPipeEGLDown As String
    Private intPipeEGLDownRow As Integer
    Private txtPipeMaxCover As String
    Private intPipeMaxCoverRow As Integer
    Private txtPipeMinCover As String
    Private intPipeMinCoverRow As Integer
    ''' <summary>
    ''' Total rows keep a custom name alongside their value; a blank name means the default label is
    ''' shown.
    ''' </summary>
    Private txtPipeUDPTotal1 As String
    Private intPipeUDPTotal1Row As Integer
    Private txtPipeUDPTotal1Name As String
    Private txtPipeUDPTotal2 As String
    Private intPipeUDPTotal2Row As Integer
    Private txtPipeUDPTotal2Name As String
    Private txtPipeUDPTotal3 As String
    Private intPipeUDPTotal3Row As Integer
    Private txtPipeUDPTotal3Name As String
    Private txtPipeUDPTotal4 As String
    Private intPipeUDPTotal4Row As Integer
    Private txtPipeUDPTotal4Name As String
    Private txtStartInvert As String
    Private txtEndInvert As String
    Private txtSMName As String
    Private txtSMDiameter As String
    Private txtSMRim As String
    Private txtSMSump As String
    ''' <summary>
    ''' Start manhole UDP values sit in rows 4 to 7, right after the four fixed rows.
    ''' </summary>
    Private txtSMUDP1 As String
    Private txtSMUDP2 As String
    Private txtSMUDP3 As String
    Private txtSMUDP4 As String
    Private intSMUDP1row As Integer
    Private intSMUDP2row As Integer
    Private intSMUDP3row As Integer
    Private intSMUDP4row As Integer
    Private txtSMUDPTotal1 As String
    Private txtSMUDPTotal2 As String
    Private txtSMUDPTotal3 As String
    Private txtSMUDPTotal4 As String
    ''' <summary>
    ''' One set of manhole UDP and total names serves both the start and end manhole grids, and it
    ''' is only ever read back from dgStartManhole.
    ''' </summary>
    Private txtMUDP1name As String
    Private txtMUDP2name As String
    Private txtMUDP3name As String
    Private txtMUDP4name As String
    Private txtMUDPTotal1name As String
    Private txtMUDPTotal2name As String
    Private txtMUDPTotal3name As String
    Private txtMUDPTotal4name As String
    ''' <summary>
    ''' These total-row indices come only from dgStartManhole (8 to 11, after four fixed and four
    ''' UDP rows), yet they are also used to read dgEndManhole. That works only while both grids are
    ''' filled in the same order.
    ''' </summary>
    Private intMUDPTotal1row As Integer
    Private intMUDPTotal2row As Integer
    Private intMUDPTotal3row As Integer
    Private intMUDPTotal4row As Integer
    Private txtEMName As String
    Private txtEMDiameter As String
    Private txtEMRim As String
    Private txtEMSump As String
    Private txtEMUDP1 As String
    Private txtEMUDP2 As String
    Private txtEMUDP3 As String
    Private txtEMUDP4 As String
    ''' <summary>
    ''' These indices come from dgEndManhole's own Rows.Add calls, unlike the total rows.
    ''' </summary>
    Private intEMUDP1row As Integer
    Private intEMUDP2row As Integer
    Private intEMUDP3row As Integer
    Private intEMUDP4row As Integer
    Private txtEMUDPTotal1 As String
    Private txtEMUDPTotal2 As String
    Private txtEMUDPTotal3 As String
    Private txtEMUDPTotal4 As String



    '__________Subroutine to move variables from the filed options dialog to the process variables_____
    Private Sub MoveDialogToVariables()
        'This subroutine moves the data from the files options dialog to variables before it writes the setings file.

        'Retrieves the data from the first DataGridView (Pipe Data Grid) to the variable names.
        txtNetworkName = TrimUpper(dgPipeData.Rows(0).Cells(1).Value)
        ' Fixed indices 0 to 21 must follow the Rows.Add order in MoveVariablesToDialog. Inserting
        ' a row there shifts every later fixed read onto the wrong field.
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
        ' Variable rows are read through the stored indices, e.g. intPipeEGLUpRow is 22 after a
        ' fill, so these reads follow the grid as it was last built.
        txtPipeEGLUp = TrimUpper(dgPipeData.Rows(intPipeEGLUpRow).Cells(1).Value)
        txtPipeEGLDown = TrimUpper(dgPipeData.Rows(intPipeEGLDownRow).Cells(1).Value)
        txtPipeUDP1 = TrimUpper(dgPipeData.Rows(intPipeUDP1Row).Cells(1).Value)
        txtPipeUDP2 = TrimUpper(dgPipeData.Rows(intPipeUDP2Row).Cells(1).Value)
        txtPipeUDP3 = TrimUpper(dgPipeData.Rows(intPipeUDP3Row).Cells(1).Value)
        txtPipeUDP4 = TrimUpper(dgPipeData.Rows(intPipeUDP4Row).Cells(1).Value)
        ' Names come from cell 0, the row label, so a label the user edited becomes the saved
        ' name, trimmed and upper-cased, e.g. " Depth " becomes "DEPTH".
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

        'Retrieves the data from the second (Pipe Start Invert Grid) and third DataGridView (Pipe End Invert Grid) to the variable names.
        txtStartInvert = TrimUpper(dgPipeStartInvert.Rows(0).Cells(1).Value)
        txtEndInvert = TrimUpper(dgPipeEndInvert.Rows(0).Cells(1).Value)

        'Retrieves the data from the fourth DataGridView (Start Manhole Grid) to the variable names.
        txtSMName = TrimUpper(dgStartManhole.Rows(0).Cells(1).Value)
        txtSMDiameter = TrimUpper(dgStartManhole.Rows(1).Cells(1).Value)
        txtSMRim = TrimUpper(dgStartManhole.Rows(2).Cells(1).Value)
        txtSMSump = TrimUpper(dgStartManhole.Rows(3).Cells(1).Value)
        ' Values are read from fixed rows 4 to 7, while the names below use intSMUDP1row to
        ' intSMUDP4row. Both point at the same rows only while the fill order is unchanged.
        txtSMUDP1 = TrimUpper(dgStartManhole.Rows(4).Cells(1).Value)
        txtSMUDP2 = TrimUpper(dgStartManhole.Rows(5).Cells(1).Value)
        txtSMUDP3 = TrimUpper(dgStartManhole.Rows(6).Cells(1).Value)
        txtSMUDP4 = TrimUpper(dgStartManhole.Rows(7).Cells(1).Value)
        txtSMUDPTotal1 = TrimUpper(dgStartManhole.Rows(intMUDPTotal1row).Cells(1).Value)
        txtSMUDPTotal2 = TrimUpper(dgStartManhole.Rows(intMUDPTotal2row).Cells(1).Value)
        txtSMUDPTotal3 = TrimUpper(dgStartManhole.Rows(intMUDPTotal3row).Cells(1).Value)
        txtSMUDPTotal4 = TrimUpper(dgStartManhole.Rows(intMUDPTotal4row).Cells(1).Value)
        txtMUDP1name = TrimUpper(dgStartManhole.Rows(intSMUDP1row).Cells(0).Value)
        txtMUDP2name = TrimUpper(dgStartManhole.Rows(intSMUDP2row).Cells(0).Value)
        txtMUDP3name = TrimUpper(dgStartManhole.Rows(intSMUDP3row).Cells(0).Value)
        txtMUDP4name = TrimUpper(dgStartManhole.Rows(intSMUDP4row).Cells(0).Value)
        ' Total names are read only from the start manhole grid; the end manhole grid's labels are
        ' not read back.
        txtMUDPTotal1name = TrimUpper(dgStartManhole.Rows(intMUDPTotal1row).Cells(0).Value)
        txtMUDPTotal2name = TrimUpper(dgStartManhole.Rows(intMUDPTotal2row).Cells(0).Value)
        txtMUDPTotal3name = TrimUpper(dgStartManhole.Rows(intMUDPTotal3row).Cells(0).Value)
        txtMUDPTotal4name = TrimUpper(dgStartManhole.Rows(intMUDPTotal4row).Cells(0).Value)

        'Retrieves the data from the fifth DataGridView (End Manhole Grid) to the variable names.
        txtEMName = TrimUpper(dgEndManhole.Rows(0).Cells(1).Value)
        txtEMDiameter = TrimUpper(dgEndManhole.Rows(1).Cells(1).Value)
        txtEMRim = TrimUpper(dgEndManhole.Rows(2).Cells(1).Value)
        txtEMSump = TrimUpper(dgEndManhole.Rows(3).Cells(1).Value)
        ' End manhole UDP values use that grid's own recorded rows, but its total values below
        ' reuse the start manhole indices.
        txtEMUDP1 = TrimUpper(dgEndManhole.Rows(intEMUDP1row).Cells(1).Value)
        txtEMUDP2 = TrimUpper(dgEndManhole.Rows(intEMUDP2row).Cells(1).Value)
        txtEMUDP3 = TrimUpper(dgEndManhole.Rows(intEMUDP3row).Cells(1).Value)
        txtEMUDP4 = TrimUpper(dgEndManhole.Rows(intEMUDP4row).Cells(1).Value)
        txtEMUDPTotal1 = TrimUpper(dgEndManhole.Rows(intMUDPTotal1row).Cells(1).Value)
        txtEMUDPTotal2 = TrimUpper(dgEndManhole.Rows(intMUDPTotal2row).Cells(1).Value)
        txtEMUDPTotal3 = TrimUpper(dgEndManhole.Rows(intMUDPTotal3row).Cells(1).Value)
        txtEMUDPTotal4 = TrimUpper(dgEndManhole.Rows(intMUDPTotal4row).Cells(1).Value)

        'clears any UDP names that are still the default names
        If txtPipeUDP1Name.Trim.ToUpper = "UDP1" Then txtPipeUDP1Name = ""
        If txtPipeUDP2Name.Trim.ToUpper = "UDP2" Then txtPipeUDP2Name = ""
        If txtPipeUDP3Name.Trim.ToUpper = "UDP3" Then txtPipeUDP3Name = ""
        If txtPipeUDP4Name.Trim.ToUpper = "UDP4" Then txtPipeUDP4Name = ""
        If txtPipeUDPTotal1Name.Trim.ToUpper = "UDPTotal1" Then txtPipeUDPTotal1Name = ""
        If txtPipeUDPTotal2Name.Trim.ToUpper = "UDPTotal2" Then txtPipeUDPTotal2Name = ""
        If txtPipeUDPTotal3Name.Trim.ToUpper = "UDPTotal3" Then txtPipeUDPTotal3Name = ""
        If txtPipeUDPTotal4Name.Trim.ToUpper = "UDPTotal4" Then txtPipeUDPTotal4Name = ""
        If txtMUDP1name.Trim.ToUpper = "UDP1" Then txtMUDP1name = ""
        If txtMUDP2name.Trim.ToUpper = "UDP2" Then txtMUDP2name = ""
        If txtMUDP3name.Trim.ToUpper = "UDP3" Then txtMUDP3name = ""
        If txtMUDP4name.Trim.ToUpper = "UDP4" Then txtMUDP4name = ""
        If txtMUDPTotal1name.Trim.ToUpper = "UDPTotal1" Then txtMUDPTotal1name = ""
        If txtMUDPTotal2name.Trim.ToUpper = "UDPTotal2" Then txtMUDPTotal2name = ""
        If txtMUDPTotal3name.Trim.ToUpper = "UDPTotal3" Then txtMUDPTotal3name = ""
        If txtMUDPTotal4name.Trim.ToUpper = "UDPTotal4" Then txtMUDPTotal4name = ""


    End Sub

    '____________Function to convert a cell value to trimmed upper case text______
    Private Function TrimUpper(ByVal inputtext As Object) As String
        ' A null cell gives an empty string. Any other value goes through ToString, so a numeric
        ' cell such as 12.5 becomes "12.5". The result is never Nothing, so callers can chain
        ' string methods on it.
        If inputtext Is Nothing Then
            Return ""
        Else
            'Convert to string
            Return inputtext.ToString.Trim.ToUpper
        End If


    End Function

    '____________Subroutine to move variables from the loaded settings file to the files options dialog______
    Private Sub MoveVariablesToDialog()
        'This subroutine moves the data from variables into the files options dialog before it displays the dialog.

        'Add the text to the datagrids

        'clears the data gridview
        dgPipeData.Rows.Clear()
        ' All five grids are emptied first so Rows.Add indices start again at 0. Without this,
        ' rows would pile up on each call, and the stored indices would no longer match the fixed
        ' 0-based reads.
        dgPipeStartInvert.Rows.Clear()
        dgPipeEndInvert.Rows.Clear()
        dgStartManhole.Rows.Clear()
        dgEndManhole.Rows.Clear()

        ' This order defines the fixed indices 0 to 21 that MoveDialogToVariables reads. The third
        ' cell is "*" on some rows and empty on others.
        dgPipeData.Rows.Add(New String() {"Pipe Network Name", txtNetworkName, ""})
        dgPipeData.Rows.Add(New String() {"Alignment Name", txtAlignName, ""})
        dgPipeData.Rows.Add(New String() {"Pipe Name", txtPipeName, ""})
        dgPipeData.Rows.Add(New String() {"Description", txtDescription, "*"})
        dgPipeData.Rows.Add(New String() {"Length", txtLength, ""})
        dgPipeData.Rows.Add(New String() {"Slope", txtSlope, ""})
        dgPipeData.Rows.Add(New String() {"Circular Diameter", txtDiameter, "*"})
        dgPipeData.Rows.Add(New String() {"Rectangular Width", txtWidth, "*"})
        dgPipeData.Rows.Add(New String() {"Rectangular Height", txtHeight, "*"})
        dgPipeData.Rows.Add(New String() {"Part Family", txtPartFamily, "*"})
        dgPipeData.Rows.Add(New String() {"Wall Thickness", txtThickness, ""})
        dgPipeData.Rows.Add(New String() {"Material", txtMaterial, ""})
        dgPipeData.Rows.Add(New String() {"Total Area", txtTotalArea, ""})
        dgPipeData.Rows.Add(New String() {"Average Coeff/People", txtCoefficent, ""})
        dgPipeData.Rows.Add(New String() {"HGL Up", txtHGLUp, "*"})
        dgPipeData.Rows.Add(New String() {"HGL Down", txtHGLDown, "*"})
        dgPipeData.Rows.Add(New String() {"Handle", txtHandle, ""})
        dgPipeData.Rows.Add(New String() {"Bedding", txtBedding, ""})
        dgPipeData.Rows.Add(New String() {"PPHA", txtPPHA, ""})
        dgPipeData.Rows.Add(New String() {"DeflectionAngle", txtDeflectionAngle, ""})

        dgPipeData.Rows.Add(New String() {"AreaName", txtAreaName, ""})

        dgPipeData.Rows.Add(New String() {"Flow Rate", txtFlowRate, ""})
        ' Rows.Add returns the new row's index, which is kept so MoveDialogToVariables can find
        ' the row again.
        intPipeEGLUpRow = dgPipeData.Rows.Add(New String() {"Energy Grade Line Up", txtPipeEGLUp, ""})
        intPipeEGLDownRow = dgPipeData.Rows.Add(New String() {"Energy Grade Line Down", txtPipeEGLDown, ""})
        ' UDP rows always get their default label here; the stored custom name is handed to
        ' ConvertToButton afterwards instead.
        intPipeUDP1Row = dgPipeData.Rows.Add(New String() {"UDP1", txtPipeUDP1, "*"})
        intPipeUDP2Row = dgPipeData.Rows.Add(New String() {"UDP2", txtPipeUDP2, "*"})
        intPipeUDP3Row = dgPipeData.Rows.Add(New String() {"UDP3", txtPipeUDP3, "*"})
        intPipeUDP4Row = dgPipeData.Rows.Add(New String() {"UDP4", txtPipeUDP4, "*"})
        ' Total rows are labelled with the stored name, or the default when none is stored, so a
        ' saved blank name shows up as "UDPTotal1".
        intPipeUDPTotal1Row = dgPipeData.Rows.Add(New String() {PickUDPName(txtPipeUDPTotal1Name, "UDPTotal1"), txtPipeUDPTotal1, ""})
        intPipeUDPTotal2Row = dgPipeData.Rows.Add(New String() {PickUDPName(txtPipeUDPTotal2Name, "UDPTotal2"), txtPipeUDPTotal2, ""})
        intPipeUDPTotal3Row = dgPipeData.Rows.Add(New String() {PickUDPName(txtPipeUDPTotal3Name, "UDPTotal3"), txtPipeUDPTotal3, ""})
        intPipeUDPTotal4Row = dgPipeData.Rows.Add(New String() {PickUDPName(txtPipeUDPTotal4Name, "UDPTotal4"), txtPipeUDPTotal4, ""})

        intPipeMinCoverRow = dgPipeData.Rows.Add(New String() {"Minimum Cover", txtPipeMinCover, ""})
        intPipeMaxCoverRow = dgPipeData.Rows.Add(New String() {"Maximum Cover", txtPipeMaxCover, ""})

        'Fills the second (Pipe Start Invert Grid) and third DataGridView (Pipe End Invert Grid) from the variable names.
        dgPipeStartInvert.Rows.Add(New String() {"Start Invert", txtStartInvert, "*"})
        dgPipeEndInvert.Rows.Add(New String() {"End Invert", txtEndInvert, "*"})

        'Fills the fourth DataGridView (Start Manhole Grid) from the variable names.
        dgStartManhole.Rows.Add(New String() {"Name", txtSMName, ""})
        dgStartManhole.Rows.Add(New String() {"Diameter", txtSMDiameter, ""})
        dgStartManhole.Rows.Add(New String() {"Rim", txtSMRim, "*"})
        dgStartManhole.Rows.Add(New String() {"Sump", txtSMSump, "*"})
        ' With four fixed rows before them, these indices are 4 to 7, matching the fixed reads of
        ' the UDP values.
        intSMUDP1row = dgStartManhole.Rows.Add(New String() {"UDP1", txtSMUDP1, "*"})
        intSMUDP2row = dgStartManhole.Rows.Add(New String() {"UDP2", txtSMUDP2, "*"})
        intSMUDP3row = dgStartManhole.Rows.Add(New String() {"UDP3", txtSMUDP3, "*"})
        intSMUDP4row = dgStartManhole.Rows.Add(New String() {"UDP4", txtSMUDP4, "*"})
        ' These indices are also used later to read the end manhole total rows.
        intMUDPTotal1row = dgStartManhole.Rows.Add(New String() {PickUDPName(txtMUDPTotal1name, "UDPTotal1"), txtSMUDPTotal1, ""})
        intMUDPTotal2row = dgStartManhole.Rows.Add(New String() {PickUDPName(txtMUDPTotal2name, "UDPTotal2"), txtSMUDPTotal2, ""})
        intMUDPTotal3row = dgStartManhole.Rows.Add(New String() {PickUDPName(txtMUDPTotal3name, "UDPTotal3"), txtSMUDPTotal3, ""})
        intMUDPTotal4row = dgStartManhole.Rows.Add(New String() {PickUDPName(txtMUDPTotal4name, "UDPTotal4"), txtSMUDPTotal4, ""})

        'Fills the fifth DataGridView (End Manhole Grid) from the variable names.
        dgEndManhole.Rows.Add(New String() {"Name", txtEMName, ""})
        dgEndManhole.Rows.Add(New String() {"Diameter", txtEMDiameter, ""})
        dgEndManhole.Rows.Add(New String() {"Rim", txtEMRim, "*"})
        dgEndManhole.Rows.Add(New String() {"Sump", txtEMSump, "*"})
        intEMUDP1row = dgEndManhole.Rows.Add(New String() {"UDP1", txtEMUDP1, "*"})
        intEMUDP2row = dgEndManhole.Rows.Add(New String() {"UDP2", txtEMUDP2, "*"})
        intEMUDP3row = dgEndManhole.Rows.Add(New String() {"UDP3", txtEMUDP3, "*"})
        intEMUDP4row = dgEndManhole.Rows.Add(New String() {"UDP4", txtEMUDP4, "*"})
        ' These row indices are not kept. The rows must stay at the same positions (8 to 11) as in
        ' the start grid, because they are read back through intMUDPTotal1row to intMUDPTotal4row.
        dgEndManhole.Rows.Add(New String() {PickUDPName(txtMUDPTotal1name, "UDPTotal1"), txtEMUDPTotal1, ""})
        dgEndManhole.Rows.Add(New String() {PickUDPName(txtMUDPTotal2name, "UDPTotal2"), txtEMUDPTotal2, ""})
        dgEndManhole.Rows.Add(New String() {PickUDPName(txtMUDPTotal3name, "UDPTotal3"), txtEMUDPTotal3, ""})
        dgEndManhole.Rows.Add(New String() {PickUDPName(txtMUDPTotal4name, "UDPTotal4"), txtEMUDPTotal4, ""})

        'converts rows to button rows
        ConvertToButton(dgPipeData, intPipeUDP1Row, "UDP1", txtPipeUDP1Name)
        ConvertToButton(dgPipeData, intPipeUDP2Row, "UDP2", txtPipeUDP2Name)
        ConvertToButton(dgPipeData, intPipeUDP3Row, "UDP3", txtPipeUDP3Name)
        ConvertToButton(dgPipeData, intPipeUDP4Row, "UDP4", txtPipeUDP4Name)
        ConvertToButton(dgStartManhole, intSMUDP1row, "UDP1", txtMUDP1name)
        ConvertToButton(dgStartManhole, intSMUDP2row, "UDP2", txtMUDP2name)
        ConvertToButton(dgStartManhole, intSMUDP3row, "UDP3", txtMUDP3name)
        ConvertToButton(dgStartManhole, intSMUDP4row, "UDP4", txtMUDP4name)
        ConvertToButton(dgEndManhole, intEMUDP1row, "UDP1", txtMUDP1name)
        ConvertToButton(dgEndManhole, intEMUDP2row, "UDP2", txtMUDP2name)
        ConvertToButton(dgEndManhole, intEMUDP3row, "UDP3", txtMUDP3name)
        ConvertToButton(dgEndManhole, intEMUDP4row, "UDP4", txtMUDP4name)


    End Sub

    ''' <summary>
    ''' Falls back to the default label when no name is stored. For example, ("", "UDPTotal1") gives
    ''' "UDPTotal1" and ("DEPTH", "UDPTotal1") gives "DEPTH". In VB an unset Nothing string also
    ''' compares equal to "", so it falls back as well.
    ''' </summary>
    Private Function PickUDPName(ByVal inputUDP As String, ByVal alternativeUDP As String) As String

        'picks the appropriate UDP name
        If inputUDP = "" Then
            Return alternativeUDP
        Else
            Return inputUDP
        End If


    End Function

    ''' <summary>
    ''' Asks for a target path and hands it to Save_Setting_File, which is only called when the user
    ''' confirms.
    ''' </summary>
    Private Sub cmdSaveSettings_Click(sender As System.Object, e As System.EventArgs) Handles cmdSaveSettings.Click

        'use a save file dialog to specify where to save file
        Dim fileStream As New System.Windows.Forms.SaveFileDialog()
        ' DefaultExt adds .xml when the user types a name without an extension, and the filter
        ' lists only .xml files.
        fileStream.Filter = "Settings File(*.xml)|*.xml"
        fileStream.Title = "Please specify your settings file:"
        fileStream.DefaultExt = ".xml"

        ' If the dialog is cancelled or closed, Save_Setting_File is not called and nothing is
        ' passed on.
        If fileStream.ShowDialog() = System.Windows.Forms.DialogResult.OK Then Save_Setting_File(fileStream.FileName)

        ' The dialog is disposed whichever button closed it.
        fileStream.Dispose()
        fileStream = Nothing

    End Sub


End Class
#End If
