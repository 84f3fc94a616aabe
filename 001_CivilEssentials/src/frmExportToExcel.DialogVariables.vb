' Keeps the export dialog's grids (pipe data, start and end inverts, start and end manholes) in
' step with a set of private string fields. MoveVariablesToDialog rebuilds the grids from the
' fields and records the index of each row that has no fixed position. MoveDialogToVariables reads
' the cells back, using fixed indices for the leading rows and the recorded indices for the rest,
' and trims and upper-cases each value. The recorded indices start at zero, so the grids must be
' filled by MoveVariablesToDialog before values are read back; otherwise every variable row would
' read row 0. The save button asks for an XML file name and passes it to Save_Setting_File.
Imports application = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.ApplicationServices

Partial Public Class frmExportToExcel
    Inherits System.Windows.Forms.Form

    'set all the string to strings with no spaces
    Private txtNetworkName As String
    Private txtAlignName As String
    Private txtDescription As String
    Private txtLength As String
    Private txtSlope As String
    Private txtDiameter As String
    Private txtWidth As String
    Private txtHeight As String
    Private txtPartFamily As String
    Private txtThickness As String
    Private txtMaterial As String


    Private txtTotalArea As String  'new field

    Private txtCoefficent As String 'new field

    Private txtHGLUp As String
    Private txtHGLDown As String
    Private txtHandle As String
    Private txtBedding As String
    Private txtPPHA As String
    Private txtDeflectionAngle As String
    Private txtAreaName As String
    Private txtFlowRate As String

    ''' <summary>
    ''' Each pipe UDP value is paired with the index of its row in dgPipeData. MoveVariablesToDialog
    ''' sets the index from Rows.Add, and MoveDialogToVariables uses it to read both the label (cell
    ''' 0) and the value (cell 1).
    ''' </summary>
    Private txtPipeUDP1 As String
    Private intPipeUDP1Row As Integer

    Private txtPipeUDP2 As String
    Private intPipeUDP2Row As Integer

    Private txtPipeUDP3 As String
    Private intPipeUDP3Row As Integer

    Private txtPipeUDP4 As String
    Private intPipeUDP4Row As Integer

    ''' <summary>
    ''' The energy grade line, cover and total fields follow the same value-plus-row pattern. With
    ''' the current layout these rows land at 22 and 23 (EGL), 24 to 27 (UDPs), 28 to 31 (totals)
    ''' and 32 and 33 (cover).
    ''' </summary>
    Private txtPipeEGLUp As String
    Private intPipeEGLUpRow As Integer

    Private txtPipeEGLDown As String
    Private intPipeEGLDownRow As Integer

    Private txtPipeMaxCover As String
    Private intPipeMaxCoverRow As Integer

    Private txtPipeMinCover As String
    Private intPipeMinCoverRow As Integer

    Private txtPipeUDPTotal1 As String
    Private intPipeUDPTotal1Row As Integer

    ''' <summary>
    ''' Holds the user's label for the total, read from cell 0. A default label is blanked on read,
    ''' so PickUDPName can put the default back on the next rebuild.
    ''' </summary>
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
    Private txtSMUDP1 As String
    Private txtSMUDP2 As String
    Private txtSMUDP3 As String
    Private txtSMUDP4 As String

    ''' <summary>
    ''' Set when dgStartManhole is rebuilt. With the current layout they come out as rows 4 to 7,
    ''' after Name, Diameter, Rim and Sump.
    ''' </summary>
    Private intSMUDP1row As Integer
    Private intSMUDP2row As Integer
    Private intSMUDP3row As Integer
    Private intSMUDP4row As Integer



    Private txtSMUDPTotal1 As String
    Private txtSMUDPTotal2 As String
    Private txtSMUDPTotal3 As String
    Private txtSMUDPTotal4 As String

    ''' <summary>
    ''' One label per manhole total serves both manhole grids: it is read from dgStartManhole and
    ''' written into the label cells of both grids.
    ''' </summary>
    Private txtMUDPTotal1name As String
    Private txtMUDPTotal2name As String
    Private txtMUDPTotal3name As String
    Private txtMUDPTotal4name As String

    ''' <summary>
    ''' These indices come from dgStartManhole but are also used to read the totals from
    ''' dgEndManhole. Both manhole grids therefore have to keep the same row order (four fixed rows,
    ''' four UDPs, four totals), which puts the totals at rows 8 to 11 in each.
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
    ''' Filled when dgEndManhole is rebuilt and used to read the end manhole UDP values back. End
    ''' manhole labels are not read, since the start manhole names are reused for both grids.
    ''' </summary>
    Private intEMUDP1row As Integer
    Private intEMUDP2row As Integer
    Private intEMUDP3row As Integer
    Private intEMUDP4row As Integer


    ''' <summary>
    ''' Copies the grid values back into their fields. The first 22 pipe rows are read by fixed
    ''' index (0 Network Name through 21 Flow Rate), matching the order in which
    ''' MoveVariablesToDialog adds them, so inserting a row there means changing both methods
    ''' together.
    ''' </summary>
    Private Sub MoveDialogToVariables()
        'capture the items from the dialog that can be used for a query
        'makes sure the variables can be removed from messing up an access search by changing cases and non numerical entries.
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
        ' From here on the row indices come from the last rebuild, so these reads are only correct
        ' if MoveVariablesToDialog built the rows now in the grid.
        txtPipeEGLUp = TrimUpper(dgPipeData.Rows(intPipeEGLUpRow).Cells(1).Value)
        txtPipeEGLDown = TrimUpper(dgPipeData.Rows(intPipeEGLDownRow).Cells(1).Value)
        txtPipeUDP1 = TrimUpper(dgPipeData.Rows(intPipeUDP1Row).Cells(1).Value)
        txtPipeUDP2 = TrimUpper(dgPipeData.Rows(intPipeUDP2Row).Cells(1).Value)
        txtPipeUDP3 = TrimUpper(dgPipeData.Rows(intPipeUDP3Row).Cells(1).Value)
        txtPipeUDP4 = TrimUpper(dgPipeData.Rows(intPipeUDP4Row).Cells(1).Value)
        ' Cell 0 is the label column; reading it picks up any name the user has given a UDP row.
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
        ' Each invert grid holds a single row.
        txtStartInvert = TrimUpper(dgPipeStartInvert.Rows(0).Cells(1).Value)
        txtEndInvert = TrimUpper(dgPipeEndInvert.Rows(0).Cells(1).Value)
        txtSMName = TrimUpper(dgStartManhole.Rows(0).Cells(1).Value)
        txtSMDiameter = TrimUpper(dgStartManhole.Rows(1).Cells(1).Value)
        txtSMRim = TrimUpper(dgStartManhole.Rows(2).Cells(1).Value)
        txtSMSump = TrimUpper(dgStartManhole.Rows(3).Cells(1).Value)
        ' Start manhole UDP values use fixed rows 4 to 7, which match intSMUDP1row to intSMUDP4row
        ' as the grid is currently built.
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
        txtMUDPTotal1name = TrimUpper(dgStartManhole.Rows(intMUDPTotal1row).Cells(0).Value)
        txtMUDPTotal2name = TrimUpper(dgStartManhole.Rows(intMUDPTotal2row).Cells(0).Value)
        txtMUDPTotal3name = TrimUpper(dgStartManhole.Rows(intMUDPTotal3row).Cells(0).Value)
        txtMUDPTotal4name = TrimUpper(dgStartManhole.Rows(intMUDPTotal4row).Cells(0).Value)
        txtEMName = TrimUpper(dgEndManhole.Rows(0).Cells(1).Value)
        txtEMDiameter = TrimUpper(dgEndManhole.Rows(1).Cells(1).Value)
        txtEMRim = TrimUpper(dgEndManhole.Rows(2).Cells(1).Value)
        txtEMSump = TrimUpper(dgEndManhole.Rows(3).Cells(1).Value)
        txtEMUDP1 = TrimUpper(dgEndManhole.Rows(intEMUDP1row).Cells(1).Value)
        txtEMUDP2 = TrimUpper(dgEndManhole.Rows(intEMUDP2row).Cells(1).Value)
        txtEMUDP3 = TrimUpper(dgEndManhole.Rows(intEMUDP3row).Cells(1).Value)
        txtEMUDP4 = TrimUpper(dgEndManhole.Rows(intEMUDP4row).Cells(1).Value)
        ' The end manhole totals are read with the start manhole's total row indices. This holds
        ' only while both manhole grids are built in the same order.
        txtEMUDPTotal1 = TrimUpper(dgEndManhole.Rows(intMUDPTotal1row).Cells(1).Value)
        txtEMUDPTotal2 = TrimUpper(dgEndManhole.Rows(intMUDPTotal2row).Cells(1).Value)
        txtEMUDPTotal3 = TrimUpper(dgEndManhole.Rows(intMUDPTotal3row).Cells(1).Value)
        txtEMUDPTotal4 = TrimUpper(dgEndManhole.Rows(intMUDPTotal4row).Cells(1).Value)

        'if these are name zero it replaces them as empty strings so that the users do not see pics UDP1 - 4 when they havent been given a name yet.
        If txtPipeUDP1Name.Trim.ToUpper = "UDP1" Then
            txtPipeUDP1Name = ""
        End If
        If txtPipeUDP2Name.Trim.ToUpper = "UDP2" Then
            txtPipeUDP2Name = ""
        End If
        If txtPipeUDP3Name.Trim.ToUpper = "UDP3" Then
            txtPipeUDP3Name = ""
        End If
        If txtPipeUDP4Name.Trim.ToUpper = "UDP4" Then
            txtPipeUDP4Name = ""
        End If

        ' Round trip for totals: an empty name is shown as "UDPTotal1" by PickUDPName and reads
        ' back as "UDPTOTAL1". It is blanked here so the field stays empty rather than storing the
        ' default label as a user name.
        If txtPipeUDPTotal1Name.Trim.ToUpper = "UDPTOTAL1" Then
            txtPipeUDPTotal1Name = ""
        End If
        If txtPipeUDPTotal2Name.Trim.ToUpper = "UDPTOTAL2" Then
            txtPipeUDPTotal2Name = ""
        End If
        If txtPipeUDPTotal3Name.Trim.ToUpper = "UDPTOTAL3" Then
            txtPipeUDPTotal3Name = ""
        End If
        If txtPipeUDPTotal4Name.Trim.ToUpper = "UDPTOTAL4" Then
            txtPipeUDPTotal4Name = ""
        End If

        ' The manhole labels come from dgStartManhole only and are cleared by the same
        ' default-label rule as the pipe labels.
        If txtMUDP1name.Trim.ToUpper = "UDP1" Then
            txtMUDP1name = ""
        End If
        If txtMUDP2name.Trim.ToUpper = "UDP2" Then
            txtMUDP2name = ""
        End If
        If txtMUDP3name.Trim.ToUpper = "UDP3" Then
            txtMUDP3name = ""
        End If
        If txtMUDP4name.Trim.ToUpper = "UDP4" Then
            txtMUDP4name = ""
        End If

        If txtMUDPTotal1name.Trim.ToUpper = "UDPTOTAL1" Then
            txtMUDPTotal1name = ""
        End If
        If txtMUDPTotal2name.Trim.ToUpper = "UDPTOTAL2" Then
            txtMUDPTotal2name = ""
        End If
        If txtMUDPTotal3name.Trim.ToUpper = "UDPTOTAL3" Then
            txtMUDPTotal3name = ""
        End If
        If txtMUDPTotal4name.Trim.ToUpper = "UDPTOTAL4" Then
            txtMUDPTotal4name = ""
        End If
    End Sub

    ''' <summary>
    ''' Normalises a cell value. An empty cell (Nothing) becomes an empty string; anything else is
    ''' converted with ToString, trimmed and upper-cased, so " 12.5 " becomes "12.5" and "pvc"
    ''' becomes "PVC".
    ''' </summary>
    Private Function TrimUpper(inputtext As Object) As String
        If inputtext Is Nothing Then
            TrimUpper = ""
        Else
            TrimUpper = inputtext.ToString.Trim.ToUpper
        End If
    End Function

    ''' <summary>
    ''' Rebuilds all five grids from the fields. Clearing first makes the row indices restart at 0,
    ''' which the fixed indices in MoveDialogToVariables rely on; without it, new rows would be
    ''' appended after the old ones.
    ''' </summary>
    Private Sub MoveVariablesToDialog()

        'clear all the rows in the dialogs
        dgPipeData.Rows.Clear()
        dgPipeStartInvert.Rows.Clear()
        dgPipeEndInvert.Rows.Clear()
        dgStartManhole.Rows.Clear()
        dgEndManhole.Rows.Clear()
        'Add all the variables to the dialogs spreadsheet.
        'Add each field to the datagridview
        dgPipeData.Rows.Add({"Pipe Network Name", txtNetworkName, ""})
        dgPipeData.Rows.Add({"Alignment Name", txtAlignName, ""})
        dgPipeData.Rows.Add({"Pipe Name", txtPipeName, ""})
        dgPipeData.Rows.Add({"Description", txtDescription, "*"})
        dgPipeData.Rows.Add({"Length", txtLength, ""})
        dgPipeData.Rows.Add({"Slope", txtSlope, ""})
        dgPipeData.Rows.Add({"Circular Diameter", txtDiameter, "*"})
        dgPipeData.Rows.Add({"Rectangular Width", txtWidth, "*"})
        dgPipeData.Rows.Add({"Rectangular Height", txtHeight, "*"})
        dgPipeData.Rows.Add({"Part Family", txtPartFamily, "*"})
        dgPipeData.Rows.Add({"Wall Thickness", txtThickness, ""})
        dgPipeData.Rows.Add({"Material", txtMaterial, ""})

        dgPipeData.Rows.Add({"Total Area", txtTotalArea, ""})

        dgPipeData.Rows.Add({"Average Coeff/People", txtCoefficent, ""})

        dgPipeData.Rows.Add({"HGL Up", txtHGLUp, "*"})
        dgPipeData.Rows.Add({"HGL Down", txtHGLDown, "*"})
        dgPipeData.Rows.Add({"Handle", txtHandle, ""})
        dgPipeData.Rows.Add({"Bedding", txtBedding, ""})
        dgPipeData.Rows.Add({"PPHA", txtPPHA, ""})
        dgPipeData.Rows.Add({"DeflectionAngle", txtDeflectionAngle, ""})
        dgPipeData.Rows.Add({"AreaName", txtAreaName, ""})
        dgPipeData.Rows.Add({"Flow Rate", txtFlowRate, ""})
        ' Rows.Add returns the index of the new row, which is stored so MoveDialogToVariables can
        ' find the row again. Here EGL Up lands at row 22, right after the 22 fixed rows.
        intPipeEGLUpRow = dgPipeData.Rows.Add({"Energy Grade Line Up", txtPipeEGLUp, ""})
        intPipeEGLDownRow = dgPipeData.Rows.Add({"Energy Grade Line Down", txtPipeEGLDown, ""})
        ' UDP rows always get their default label here. ConvertToButton is then given the user
        ' name stored for the row.
        intPipeUDP1Row = dgPipeData.Rows.Add({"UDP1", txtPipeUDP1, "*"})
        intPipeUDP2Row = dgPipeData.Rows.Add({"UDP2", txtPipeUDP2, "*"})
        intPipeUDP3Row = dgPipeData.Rows.Add({"UDP3", txtPipeUDP3, "*"})
        intPipeUDP4Row = dgPipeData.Rows.Add({"UDP4", txtPipeUDP4, "*"})

        ' Totals show the user's name if one is stored, and the default label otherwise.
        intPipeUDPTotal1Row = dgPipeData.Rows.Add({PickUDPName(txtPipeUDPTotal1Name, "UDPTotal1"), txtPipeUDPTotal1, ""})
        intPipeUDPTotal2Row = dgPipeData.Rows.Add({PickUDPName(txtPipeUDPTotal2Name, "UDPTotal2"), txtPipeUDPTotal2, ""})
        intPipeUDPTotal3Row = dgPipeData.Rows.Add({PickUDPName(txtPipeUDPTotal3Name, "UDPTotal3"), txtPipeUDPTotal3, ""})
        intPipeUDPTotal4Row = dgPipeData.Rows.Add({PickUDPName(txtPipeUDPTotal4Name, "UDPTotal4"), txtPipeUDPTotal4, ""})

        intPipeMinCoverRow = dgPipeData.Rows.Add({"Minimum Cover", txtPipeMinCover, ""})
        intPipeMaxCoverRow = dgPipeData.Rows.Add({"Maximum Cover", txtPipeMaxCover, ""})

        dgPipeStartInvert.Rows.Add({"Start Invert", txtStartInvert, "*"})
        dgPipeEndInvert.Rows.Add({"End Invert", txtEndInvert, "*"})
        dgStartManhole.Rows.Add({"Name", txtSMName, ""})
        dgStartManhole.Rows.Add({"Diameter", txtSMDiameter, ""})
        dgStartManhole.Rows.Add({"Rim", txtSMRim, "*"})
        dgStartManhole.Rows.Add({"Sump", txtSMSump, "*"})


        intSMUDP1row = dgStartManhole.Rows.Add({"UDP1", txtSMUDP1, "*"})
        intSMUDP2row = dgStartManhole.Rows.Add({"UDP2", txtSMUDP2, "*"})
        intSMUDP3row = dgStartManhole.Rows.Add({"UDP3", txtSMUDP3, "*"})
        intSMUDP4row = dgStartManhole.Rows.Add({"UDP4", txtSMUDP4, "*"})

        ' These indices are later reused to read the end manhole totals, which are added in the
        ' same positions.
        intMUDPTotal1row = dgStartManhole.Rows.Add({PickUDPName(txtMUDPTotal1name, "UDPTotal1"), txtSMUDPTotal1, ""})
        intMUDPTotal2row = dgStartManhole.Rows.Add({PickUDPName(txtMUDPTotal2name, "UDPTotal2"), txtSMUDPTotal2, ""})
        intMUDPTotal3row = dgStartManhole.Rows.Add({PickUDPName(txtMUDPTotal3name, "UDPTotal3"), txtSMUDPTotal3, ""})
        intMUDPTotal4row = dgStartManhole.Rows.Add({PickUDPName(txtMUDPTotal4name, "UDPTotal4"), txtSMUDPTotal4, ""})

        dgEndManhole.Rows.Add({"Name", txtEMName, ""})
        dgEndManhole.Rows.Add({"Diameter", txtEMDiameter, ""})
        dgEndManhole.Rows.Add({"Rim", txtEMRim, "*"})
        dgEndManhole.Rows.Add({"Sump", txtEMSump, "*"})


        intEMUDP1row = dgEndManhole.Rows.Add({"UDP1", txtEMUDP1, "*"})
        intEMUDP2row = dgEndManhole.Rows.Add({"UDP2", txtEMUDP2, "*"})
        intEMUDP3row = dgEndManhole.Rows.Add({"UDP3", txtEMUDP3, "*"})
        intEMUDP4row = dgEndManhole.Rows.Add({"UDP4", txtEMUDP4, "*"})

        ' The end manhole totals reuse the start manhole label names. Their row indices are not
        ' stored, because the start manhole indices are used to read them.
        dgEndManhole.Rows.Add({PickUDPName(txtMUDPTotal1name, "UDPTotal1"), txtEMUDPTotal1, ""})
        dgEndManhole.Rows.Add({PickUDPName(txtMUDPTotal2name, "UDPTotal2"), txtEMUDPTotal2, ""})
        dgEndManhole.Rows.Add({PickUDPName(txtMUDPTotal3name, "UDPTotal3"), txtEMUDPTotal3, ""})
        dgEndManhole.Rows.Add({PickUDPName(txtMUDPTotal4name, "UDPTotal4"), txtEMUDPTotal4, ""})

        'turn the string into a button is it needs to be.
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
    ''' Returns the fallback label when the stored name is empty. For example, ("", "UDPTotal1")
    ''' gives "UDPTotal1" and ("PEAK", "UDPTotal1") gives "PEAK". A Nothing input also compares
    ''' equal to "" in Visual Basic and gets the fallback.
    ''' </summary>
    Private Function PickUDPName(inputUDP As String, alternativeUDP As String) As String
        If inputUDP = "" Then
            PickUDPName = alternativeUDP
        Else
            PickUDPName = inputUDP
        End If
    End Function


    ''' <summary>
    ''' Asks for a target XML file and hands its path to Save_Setting_File only when the user
    ''' confirms with OK; cancelling writes nothing.
    ''' </summary>
    Private Sub cmdSaveSettings_Click(sender As Object, e As EventArgs) Handles cmdSaveSettings.Click
        Dim SaveFdg As New System.Windows.Forms.SaveFileDialog
        SaveFdg.Filter = "Settings File(*.xml)|*.xml"

        SaveFdg.Title = "Please specify your settings file:"
        ' DefaultExt adds .xml when the user types a file name without an extension.
        SaveFdg.DefaultExt = ".xml"
        Dim fileResponse As System.Windows.Forms.DialogResult = SaveFdg.ShowDialog()

        Dim strFileName As String
        If fileResponse = System.Windows.Forms.DialogResult.OK Then
            strFileName = SaveFdg.FileName
            Save_Setting_File(strFileName)
        End If

        ' The dialog is disposed on both the OK and cancel paths, since this line runs after the
        ' If block either way.
        SaveFdg.Dispose()
        SaveFdg = Nothing
    End Sub
End Class
