Option Explicit On
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>Dialogue for changing TIN surface cut-fill elevation analysis and style.</summary>
Partial Public Class frmChangeStyle
    Private g_odocument As AeccDatabase

    ''' <summary>Rebuilds the elevation interval grid from the number of intervals and the interval depth.</summary>
    Private Sub cmdReset_Click(sender As Object, e As EventArgs) Handles cmdReset.Click
        vsInts.Rows.Clear() 'Clear the existing rows
        Dim numints As Long, intDist As Double, totDist As Double
        numints = CLng(txtIntervals.Text)
        intDist = CDbl(txtIntDepth.Text)
        totDist = numints * intDist
        Dim curNum As Double, maxNum As Double
        ' The bands are centred on zero. For example, 10 intervals of 0.25 give 2.5 in total, so
        ' the bands run from -1.25 to 0 and then 0 to 1.25.
        maxNum = totDist * -0.5
        curNum = totDist * 0.5
        ' The Colour column gets 10, 20, 30 and so on; cmdChange reads it back as an integer
        ' colour.
        Dim cnt As Long, elevname As Integer = 10 'This variable was necessary to align the default names of the ranges with the correct name. It presently uses a default of 10 (may need to be changed)
        'send values for negative numbers to grid
        For cnt = 1 To numints \ 2
            Dim nRow() As String = {Format(maxNum, "0.00"), Format(maxNum + intDist, "0.00"), elevname}
            vsInts.Rows.Add(nRow)
            maxNum = maxNum + intDist
            elevname = elevname + 10
        Next
        ' Positive bands continue from the last negative band, which ends at zero when the count is even.
        curNum = maxNum
        'send values for positive numbers to grid
        For cnt = 1 To numints - numints \ 2
            Dim nRow() As String = {Format(curNum, "0.00"), Format(curNum + intDist, "0.00"), elevname}
            vsInts.Rows.Add(nRow)
            curNum = curNum + intDist
            elevname = elevname + 10
        Next
    End Sub

    ''' <summary>Simple function that closes the form when cmdQuit button is clicked.</summary>
    Private Sub cmdQuit_Click(sender As Object, e As EventArgs) Handles cmdQuit.Click
        ' Hide keeps the form alive, and Load runs only on first show, so the surface list is not
        ' refreshed when the form is shown again.
        Me.Hide()
    End Sub

    ''' <summary>Reload all the TIN surfaces from the drawing to refresh display.</summary>
    ''' <remarks>Called by Load.</remarks>
    Private Sub Load_Surfs()
        Dim surfobject As AeccSurface
        For Each surfobject In g_odocument.Surfaces
            ' Only TIN surfaces are listed, so every name in the grid resolves to a TIN surface.
            If surfobject.Type = AeccSurfaceType.aeccTinSurface Then
                Dim surf As AeccTinSurface
                surf = CType(surfobject, AeccTinSurface)
                dgSurfaces.Rows.Add(New String() {surfobject.Name, Math.Round(CDbl(surf.Statistics.MinElevation), 2).ToString, Math.Round(CDbl(surf.Statistics.MaxElevation), 2).ToString})
            End If
        Next
    End Sub

    ''' <summary>Changes the currently-selected TIN surface's cut-fill elevation analysis settings to that contained in the DataGrid.</summary>
    Private Sub cmdChange_Click(sender As Object, e As EventArgs) Handles cmdChange.Click
        Dim objDoc As AeccDatabase = g_odocument
        Dim oSurfs As AeccSurfaces = objDoc.Surfaces
        Dim elevs As AeccElevationRegions, elev As AeccElevationRegion
        Dim thecount As Long
        Dim divnumreal As Long
        Dim divnumvis As Long
        Dim tempval As Double
        Dim divnumreal1 As Long
        ' The grid does not allow user-added rows, so Rows.Count is the number of data rows. One
        ' region is requested per row, and the loops below start at grid row 0. An
        ' empty grid is reported before Rows(0) is read.
        If vsInts.Rows.Count() = 0 Then
            MsgBox("You must build the intervals first with Reset")
            Exit Sub
        End If
        divnumvis = vsInts.Rows.Count()
        divnumreal = divnumvis
        divnumreal1 = divnumreal - 1
        tempval = Math.Abs(vsInts.Rows(0).Cells(0).Value - vsInts.Rows(0).Cells(1).Value)
        Dim surfname As String
        ' CurrentRow is Nothing when no surface row is selected.
        If dgSurfaces.CurrentRow Is Nothing Then
            MsgBox("You must pick a surface first")
            Exit Sub
        End If
        surfname = dgSurfaces.CurrentRow.Cells(0).Value
        Dim osurf As AeccSurface
        osurf = CType(oSurfs.Item(surfname), AeccSurface)
        ' From here COM errors are skipped; one still left after the last pass ends with an error
        ' message instead of the "Done" message.
        On Error Resume Next
        osurf.SurfaceAnalysis.ElevationAnalysis.CalculateElevationRegions(CInt(divnumvis), True)

        elevs = osurf.SurfaceAnalysis.ElevationAnalysis.ElevationRegions
        Dim minelevorig As Double, maxelevorig As Double
        ' The surface's own extents are captured before the grid values overwrite them, so they
        ' can be restored below.
        minelevorig = elevs.Item(0).MinimumElevation
        maxelevorig = elevs.Item(divnumreal1).MaximumElevation
        ' All minima are written before any maxima or colours, and the whole sequence runs six
        ' times, each with Err cleared first.
        For thecount = 0 To 5 'Necessary because Autodesk sucks at programming
            Err.Clear()
            Dim tempcnt As Long = 0
            For Each elev In elevs
                elev.MinimumElevation = CDbl(vsInts.Rows(tempcnt).Cells(0).Value)
                tempcnt = tempcnt + 1
            Next
            tempcnt = 0
            For Each elev In elevs
                elev.MaximumElevation = CDbl(vsInts.Rows(tempcnt).Cells(1).Value)
                tempcnt = tempcnt + 1
            Next
            tempcnt = 0
            For Each elev In elevs
                elev.Color = CInt(vsInts.Rows(tempcnt).Cells(2).Value)
                tempcnt = tempcnt + 1
            Next
        Next

        ' If the grid bands do not reach the surface's lowest or highest point, the outer regions
        ' are stretched back to cover it.
        If minelevorig < elevs.Item(0).MinimumElevation Then
            elevs.Item(0).MinimumElevation = minelevorig
        End If

        If maxelevorig > elevs.Item(divnumreal1).MaximumElevation Then
            elevs.Item(divnumreal1).MaximumElevation = maxelevorig
        End If
        If Err.Number <> 0 Then
            MsgBox("Error changing elevation intervals" & vbCrLf & Err.Description)
            Exit Sub
        End If
        Err.Clear()
        Err.Number = 0
        On Error GoTo 0
        MsgBox("Done Changing Elevation Intervals!", vbOKOnly + vbInformation, "Civil Essentials 3 Message")
    End Sub

    ''' <summary>Loads the TIN surfaces and surface styles into the form when loaded.</summary>
    Private Sub frmChangeStyle_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim oAcadDoc As Autodesk.AutoCAD.Interop.IAcadDocument
        oAcadDoc = ceApp.AeccCOMApp.ActiveDocument
        g_odocument = oAcadDoc.Database
        Load_Surfs() 'Load the surfaces into the form
        Dim surfstyle As AeccSurfaceStyle
        Dim i As Integer
        'Load the surface style names
        For i = 0 To g_odocument.SurfaceStyles.Count - 1
            surfstyle = g_odocument.SurfaceStyles.Item(i)
            lstSurfStyles.Items.Add(surfstyle.Name)
        Next

        Dim ThisDB As Database = ceDatabase.GetCurDwg() 'Get the current drawing database
        Dim ini_filepath As String = ""
        Try
            ' FindFile throws when the file is not found; the path then stays empty and
            ' File.Exists returns False.
            ini_filepath = HostApplicationServices.Current.FindFile("ElevAnalysis.ini", ThisDB, 0) 'Get the ini file path
        Catch ex As Exception

        End Try

        If IO.File.Exists(ini_filepath) = False Then
        End If
    End Sub

    ''' <summary>Only deletes the selected surface.</summary>
    Private Sub cmdDelSurf_Click(sender As Object, e As EventArgs)
        Dim objDoc As AeccDatabase = g_odocument
        Dim oSurfs As AeccSurfaces = objDoc.Surfaces
        Dim surfname As String
        surfname = dgSurfaces.CurrentRow.Cells(0).Value
        oSurfs.Item(surfname).Delete()
        ' The grid is rebuilt so the deleted surface's row disappears.
        dgSurfaces.Rows.Clear()
        Load_Surfs()
        MsgBox("Done Deleting Selected Surfaces!", vbInformation, "Civil Essentials 3D Message")
    End Sub

    ''' <summary>Changes the style of the selected TIN surface to the selected style name in the combo box.</summary>
    Private Sub cmdChangeStyles_Click(sender As Object, e As EventArgs) Handles cmdChangeStyles.Click
        Dim objDoc As AeccDatabase = g_odocument
        Dim oSurfs As AeccSurfaces = objDoc.Surfaces
        Dim StylName As String
        StylName = lstSurfStyles.Text
        If StylName = "" Then
            MsgBox("You must pick a surface style first")
            Exit Sub
        End If
        If dgSurfaces.CurrentRow Is Nothing Then
            MsgBox("You must pick a surface first")
            Exit Sub
        End If
        Dim surfname As String
        surfname = dgSurfaces.CurrentRow.Cells(0).Value
        Dim osurf As AeccSurface
        osurf = CType(oSurfs.Item(surfname), AeccSurface)
        Try
            osurf.Style = StylName
        Catch ex As Exception
            MsgBox("You must pick a surface style first")
            Exit Sub
        End Try
        MsgBox("Done Changing Style Names!", vbInformation, "Civil Essentials 3 Message")
    End Sub
End Class
