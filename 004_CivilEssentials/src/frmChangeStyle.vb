' A Civil 3D dialog that lists the active drawing's TIN surfaces and surface styles, builds a
' table of elevation bands, and applies either a chosen style or that band table to the surface
' picked in the grid. The Load handler caches the drawing database in g_odocument and fills both
' lists; the other handlers read that field, so Load must run before any button. Reset fills
' vsInts with rows of lower bound, upper bound and color. Change has the surface compute one
' elevation region per row, then copies each row's values onto its region.
Option Compare Text

Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AECC.Interop.Land

Public Class frmChangeStyle


    ''' <summary>
    ''' Civil 3D database of the drawing that was active when the form loaded; every handler looks
    ''' surfaces and styles up through it.
    ''' </summary>
    Private g_odocument As AeccDatabase
    ''' <summary>
    ''' Builds a band table centred on zero. For example, 4 intervals of 0.5 give half-width 1.0 and
    ''' rows -1.00..-0.50 (10), -0.50..0.00 (20), 0.00..0.50 (30), 0.50..1.00 (40). Non-numeric text
    ''' in either box makes CLng or CDbl throw.
    ''' </summary>
    Private Sub cmdReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReset.Click
        vsInts.Rows.Clear()

        Dim nIntervals As Long
        Dim dIntDepth, dMaxDepth, dMinDepth As Double

        nIntervals = CLng(txtIntervals.Text)
        dIntDepth = CDbl(txtIntDepth.Text)
        dMaxDepth = nIntervals * dIntDepth
        dMaxDepth = dMaxDepth * 0.5
        dMinDepth = dMaxDepth * -1

        Dim lCnt As Long
        Dim iMinColor As Integer

        iMinColor = 10
        ' Integer division puts the lower half of the bands below zero. With 5 intervals of 1.0
        ' these are -2.5..-1.5 and -1.5..-0.5.
        For lCnt = 1 To nIntervals \ 2
            vsInts.Rows.Add(New String() {Format(dMinDepth, "0.00"), Format(dMinDepth + dIntDepth, "0.00"), CStr(iMinColor)})
            dMinDepth = dMinDepth + dIntDepth
            iMinColor = iMinColor + 10
        Next lCnt

        ' The fill bands start where the cut bands end, at zero when the count is even.
        dMaxDepth = dMinDepth

        ' The remaining bands, one more when the count is odd. That odd middle band straddles
        ' zero, for example -0.5..0.5, and colors keep rising by 10 from where the first loop
        ' stopped.
        For lCnt = 1 To nIntervals - nIntervals \ 2
            vsInts.Rows.Add(New String() {Format(dMaxDepth, "0.00"), Format(dMaxDepth + dIntDepth, "0.00"), CStr(iMinColor)})
            dMaxDepth = dMaxDepth + dIntDepth
            iMinColor = iMinColor + 10
        Next lCnt

    End Sub

    Private Sub cmdQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQuit.Click
        Me.Hide()
    End Sub

    Private Sub frmChangeStyle_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Must be set before Load_Surfs, which reads the surfaces through this field.
        g_odocument = CType(ceApp.AeccCOMApp.ActiveDocument.Database, AeccDatabase)
        Load_Surfs()

        Dim odesignstyle As AeccSurfaceStyle
        Dim i As Integer

        Dim sIniPath As String
        For i = 0 To g_odocument.SurfaceStyles.Count - 1
            odesignstyle = g_odocument.SurfaceStyles(i)
            lstSurfStyles.Items.Add(odesignstyle.Name)
        Next i

        Dim acDB As Autodesk.AutoCAD.DatabaseServices.Database
        acDB = ceDatabase.GetCurDwg()

        ' Any exception from the file search is swallowed so the dialog still opens.
        Try
            sIniPath = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile("ElevAnalysis.ini", acDB, Autodesk.AutoCAD.DatabaseServices.FindFileHint.Default)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Only TIN surfaces are listed, with elevations rounded to two decimals. Column 0 holds the
    ''' name the other handlers use to look the surface up.
    ''' </summary>
    Private Sub Load_Surfs()
        Dim osurf As AeccSurface
        Dim otinsurf As AeccTinSurface

        For Each osurf In g_odocument.Surfaces
            If osurf.Type = AeccSurfaceType.aecckTinSurface Then
                otinsurf = osurf
                dgSurfaces.Rows.Add(New String() {osurf.Name, Math.Round(otinsurf.Statistics.MinElevation, 2).ToString, Math.Round(otinsurf.Statistics.MaxElevation, 2).ToString})
            End If
        Next
    End Sub
    Private Sub cmdChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChange.Click
        Dim iNumberOfRegions, lCnt As Long
        Dim dMinElev, dMaxElev As Double
        Dim odata As AeccDatabase
        Dim osurfs As AeccSurfaces
        Dim osurf As AeccSurface
        Dim sName As String
        Dim oregions As AeccElevationRegions
        Dim oregion As AeccElevationRegion

        odata = g_odocument
        osurfs = odata.Surfaces
        ' Region k takes values from row k, so there is one region per row.
        If vsInts.Rows.Count = 0 Then
            MsgBox("You must build the intervals first with Reset")
            Exit Sub
        End If
        iNumberOfRegions = vsInts.Rows.Count

        dMinElev = Math.Abs(vsInts.Rows(0).Cells.Item(0).Value - vsInts.Rows(0).Cells.Item(1).Value)

        If dgSurfaces.CurrentRow Is Nothing Then
            MsgBox("You must pick a surface first")
            Exit Sub
        End If
        sName = dgSurfaces.CurrentRow.Cells.Item(0).Value
        ' Looks up the surface named in column 0 of the selected grid row.
        osurf = osurfs(sName)

        ' From here on, failing calls are skipped; one still failing in the last pass shows an error
        ' instead of the "Done" message.
        On Error Resume Next

        ' Asking for exactly as many regions as table rows lets each row be matched to a region by
        ' position below.
        osurf.SurfaceAnalysis.ElevationAnalysis.CalculateElevationRegions(iNumberOfRegions, True)

        oregions = osurf.SurfaceAnalysis.ElevationAnalysis.ElevationRegions
        ' Keeps the surface's own outer limits so the regions can be widened back to them after
        ' the table values are applied.
        dMinElev = oregions.Item(0).MinimumElevation
        dMaxElev = oregions.Item(iNumberOfRegions - 1).MaximumElevation

        ' Up to six passes over the three sweeps give an assignment that fails in one pass another
        ' try after its neighbours have moved. Err is cleared at the start of each pass, so only
        ' failures in the last pass reach the check below.
        For lCnt = 0 To 5
            Err.Clear()
            Dim lRowIdx As Long = 0

            For Each oregion In oregions
                oregion.MinimumElevation = vsInts.Rows(lRowIdx).Cells.Item(0).Value
                lRowIdx = lRowIdx + 1
            Next

            lRowIdx = 0

            For Each oregion In oregions
                oregion.MaximumElevation = vsInts.Rows(lRowIdx).Cells.Item(1).Value
                lRowIdx = lRowIdx + 1
            Next

            lRowIdx = 0

            For Each oregion In oregions
                oregion.Color = vsInts.Rows(lRowIdx).Cells.Item(2).Value
                lRowIdx = lRowIdx + 1
            Next
        Next lCnt

        ' If the table starts above the surface's lowest point or ends below its highest, the
        ' outer regions are stretched to cover the whole surface.
        If dMinElev < oregions.Item(0).MinimumElevation Then
            oregions.Item(0).MinimumElevation = dMinElev
        End If
        If dMaxElev > oregions.Item(iNumberOfRegions - 1).MaximumElevation Then
            oregions.Item(iNumberOfRegions - 1).MaximumElevation = dMaxElev
        End If
        If Err.Number <> 0 Then
            MsgBox("Error changing elevation intervals" & vbCrLf & Err.Description)
            Exit Sub
        End If

        Err.Clear()
        Err.Number = 0
        On Error GoTo 0

        MsgBox("Done Changing Elevation Intervals!", MsgBoxStyle.Information, "Civil Essentials 3 Message")

    End Sub

    ''' <summary>
    ''' Assigns the style selected in the list to the selected surface by name. A failed assignment
    ''' shows the pick-a-style message and stops.
    ''' </summary>
    Private Sub cmdChangeStyles_Click(sender As Object, e As EventArgs) Handles cmdChangeStyles.Click
        Dim osurfs As AeccSurfaces
        Dim sSetName As String
        Dim sStyle As String

        osurfs = g_odocument.Surfaces
        sStyle = lstSurfStyles.Text

        ' Under Option Compare Text, this comparison ignores case.
        If sStyle = "" Then
            MsgBox("You must pick a surface style first")
            Exit Sub
        End If

        If dgSurfaces.CurrentRow Is Nothing Then
            MsgBox("You must pick a surface first")
            Exit Sub
        End If
        sSetName = dgSurfaces.CurrentRow.Cells.Item(0).Value
        Try
            osurfs(sSetName).Style = sStyle
        Catch ex As Exception
            MsgBox("You must pick a surface style first")
            Exit Sub
        End Try

        MsgBox("Done Changing Style Names!", MsgBoxStyle.Information, "Civil Essentials 3 Message")

    End Sub

    ''' <summary>
    ''' Deletes the selected surface, then clears and reloads the grid so its row disappears.
    ''' </summary>
    Private Sub cmdDelSurf_Click(sender As Object, e As EventArgs)
        Dim osurfs As AeccSurfaces
        Dim sSurfName As String

        osurfs = g_odocument.Surfaces
        sSurfName = dgSurfaces.CurrentRow.Cells.Item(0).Value

        osurfs(sSurfName).Delete()

        dgSurfaces.Rows.Clear()
        Load_Surfs()
        MsgBox("Done Deleting Selected Surfaces!", MsgBoxStyle.Information, "Civil Essentials 3D Message")
    End Sub
End Class
