Imports System.IO
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' Lists TIN surfaces, reassigns a surface's style by name, and writes the band grid into a
''' surface's elevation regions. Surfaces are always looked up by the name in the first grid column.
''' </summary>
Public Class frmChangeStyle

    Private g_oDocument As AeccDatabase

    ''' <summary>
    ''' Rebuilds the band grid centred on zero, with cut bands below and fill bands above. Example:
    ''' 10 intervals of 0.25 give five bands from -1.25 to 0.00, then five from 0.00 to 1.25,
    ''' coloured 10 to 100. Non-numeric text in either box throws here.
    ''' </summary>
    Private Sub cmdReset_Click(sender As Object, e As EventArgs) Handles cmdReset.Click
        Dim Stp As Double
        Dim Intvl As Long
        Dim MIV As Double

        '1. determine min interval value of first interval (use min interval value)

        vsInts.Rows.Clear()
        Intvl = CLng(txtIntervals.Text)
        Stp = CDbl(txtIntDepth.Text)

        MIV = Intvl * Stp

        Dim i As Long
        Dim Colour As Integer = 10

        'negative stuff
        Dim MinVal As Double
        MinVal = MIV * -0.5

        Dim MaxVal As Double
        MaxVal = MIV * 0.5

        ' Half the count, rounded down, gives the cut bands; the rest are fill bands.
        For i = 1 To Intvl \ 2
            vsInts.Rows.Add({Format(MinVal, "0.00"), Format(MinVal + Stp, "0.00"), CStr(Colour)})
            MinVal = MinVal + Stp
            Colour = Colour + 10
        Next

        'positive stuff
        MaxVal = MinVal
        ' Starts where the cut bands end, at zero when the count is even.
        For i = 1 To Intvl - Intvl \ 2
            vsInts.Rows.Add({Format(MaxVal, "0.00"), Format(MaxVal + Stp, "0.00"), CStr(Colour)})
            MaxVal = MaxVal + Stp
            Colour = Colour + 10
        Next

    End Sub


    Private Sub cmdQuit_Click(sender As Object, e As EventArgs) Handles cmdQuit.Click
        ' Hiding keeps the instance and its grid values for the next showing.
        Me.Hide()
    End Sub

    Private Sub frmChangeStyle_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'lookup and add surfaces
        'lookkup and add surface style names
        'load ini file (if exists)

        g_oDocument = CType(ceApp.AeccCOMApp.ActiveDocument.Database, AeccDatabase)

        ' Needs g_oDocument set on the line above.
        Call Load_Surfs()

        Dim i As Integer
        Dim oSurfSty As AeccSurfaceStyle
        For i = 0 To (g_oDocument.SurfaceStyles.Count) - 1
            oSurfSty = g_oDocument.SurfaceStyles.Item(i)
            lstSurfStyles.Items.Add(oSurfSty.Name)
        Next

        'load ini file (if exists)

        Dim acDB As Autodesk.AutoCAD.DatabaseServices.Database
        acDB = ceDatabase.GetCurDwg()
        Dim INIPath As String

        Try
            ' FindFile throws when the file is not found; the catch leaves INIPath Nothing, which
            ' File.Exists reports as missing.
            INIPath = HostApplicationServices.Current.FindFile("ElevAnalysis.ini", acDB, FindFileHint.Default)
        Catch ex As Exception

        End Try

        If (Not File.Exists(INIPath)) Then
            Exit Sub
        End If

    End Sub

    Private Sub Load_Surfs()
        Dim oSurf As AeccSurface

        '1. Add surface info to datagridview
        '2. Add Elevation info to datagridview

        For Each oSurf In g_oDocument.Surfaces
            If oSurf.Type = AeccSurfaceType.aecckTinSurface Then
                Dim oTin As AeccTinSurface
                oTin = oSurf
                ' Only TIN surfaces are listed; other types are skipped.
                dgSurfaces.Rows.Add({oSurf.Name, Math.Round(oTin.Statistics.MinElevation, 2).ToString, Math.Round(oTin.Statistics.MaxElevation, 2).ToString})
            End If
        Next oSurf


    End Sub

    Private Sub cmdChange_Click(sender As Object, e As EventArgs) Handles cmdChange.Click

        'Change Surface Elevation Analysis

        Dim oBuildLandDoc As AeccDatabase
        Dim oSurfaces As AeccSurfaces
        Dim oSurf As AeccSurface
        Dim sTinName As String
        Dim nSteps As Long
        Dim i As Long
        Dim oRegions As AeccElevationRegions
        Dim oRegion As AeccElevationRegion

        oBuildLandDoc = g_oDocument
        oSurfaces = oBuildLandDoc.Surfaces

        ' One region per row; the loops below start at row 0. Example: 10 rows give 10 regions.
        If vsInts.Rows.Count = 0 Then
            MsgBox("You must build the intervals first with Reset")
            Exit Sub
        End If
        nSteps = vsInts.Rows.Count

        Dim StepSize As Double
        StepSize = Math.Abs(vsInts.Rows.Item(0).Cells.Item(0).Value - (vsInts.Rows.Item(0).Cells.Item(1).Value))

        If dgSurfaces.CurrentRow Is Nothing Then
            MsgBox("You must pick a surface first")
            Exit Sub
        End If
        sTinName = dgSurfaces.CurrentRow.Cells.Item(0).Value  'We only want the one surface down for elev analysis

        oSurf = oSurfaces.Item(sTinName)

        'To eliminate Invalid argument crash and enable analysis to
        'appear in sections instead of truncated
        On Error Resume Next

        oSurf.SurfaceAnalysis.ElevationAnalysis.CalculateElevationRegions(CInt(nSteps), True)
        oRegions = oSurf.SurfaceAnalysis.ElevationAnalysis.ElevationRegions

        ' Keeps the calculated outer limits before the grid values replace them.
        Dim MAXVAR As Double = oRegions(0).MinimumElevation
        Dim MINVAR As Double = oRegions(nSteps - 1).MaximumElevation

        i = 0

        ' Under Resume Next a failed assignment is skipped silently; repeating the passes tries it
        ' again after the other limits have moved. Each pass starts with Err cleared, so only a
        ' failure in the last pass or in the widening below is left in Err.
        For i = 0 To 5

            Err.Clear()
            Dim Cnt As Long = 0
            For Each oRegion In oRegions
                oRegion.MinimumElevation = CDbl(vsInts.Rows.Item(Cnt).Cells.Item(0).Value)
                Cnt = Cnt + 1
            Next

            Cnt = 0
            For Each oRegion In oRegions
                oRegion.MaximumElevation = CDbl(vsInts.Rows.Item(Cnt).Cells.Item(1).Value)
                Cnt = Cnt + 1
            Next

            Cnt = 0
            For Each oRegion In oRegions
                oRegion.Color = CInt(vsInts.Rows.Item(Cnt).Cells.Item(2).Value)
                Cnt = Cnt + 1
            Next

        Next i

        'To catch and retain edge data missing when the object would not crash
        If MAXVAR < oRegions(0).MinimumElevation Then
            ' Widens the first region back down so the lowest ground stays covered.
            oRegions(0).MinimumElevation = MAXVAR
        End If

        If MINVAR > oRegions(nSteps - 1).MaximumElevation Then
            ' Same for the last region at the top.
            oRegions(nSteps - 1).MaximumElevation = MINVAR
        End If

        If Err.Number <> 0 Then
            MsgBox("Error changing elevation intervals" & vbCrLf & Err.Description)
            Exit Sub
        End If

        ' Leaves no stale error in Err once normal error handling resumes.
        Err.Clear()
        Err.Number = 0

        On Error GoTo 0

        MsgBox("Done Changing Elevation Intervals!", vbOKOnly + vbInformation, "Civil Essentials 3 Message")


    End Sub

    Private Sub cmdChangeStyles_Click(sender As Object, e As EventArgs) Handles cmdChangeStyles.Click

        'change selected surfaces style names to selected surface
        Dim oBuildLandDoc As AeccDatabase
        Dim oSurfaces As AeccSurfaces
        Dim oSurface As AeccSurface
        Dim sNewSurfStyleName As String
        Dim sSurfName As String

        oBuildLandDoc = g_oDocument
        oSurfaces = oBuildLandDoc.Surfaces

        sNewSurfStyleName = lstSurfStyles.Text
        If sNewSurfStyleName = "" Then
            MsgBox("You must pick a surface style first")
            Exit Sub
        End If
        If dgSurfaces.CurrentRow Is Nothing Then
            MsgBox("You must pick a surface first")
            Exit Sub
        End If

        sSurfName = dgSurfaces.CurrentRow.Cells.Item(0).Value
        oSurface = oSurfaces.Item(sSurfName)

        Try
            oSurface.Style = sNewSurfStyleName
        Catch ex As Exception
            MsgBox("You must pick a surface style first")
            Exit Sub
        End Try

        MsgBox("Done Changing Style Names!", vbOKOnly + vbInformation, "Civil Essentials 3 Message")


    End Sub

    Private Sub cmdDelSurf_Click(sender As Object, e As EventArgs)

        'delete selected surface

        Dim oBuildLandDoc As AeccDatabase
        Dim oSurfaces As AeccSurfaces
        Dim oSurface As AeccSurface
        Dim sSurfName As String

        oBuildLandDoc = g_oDocument
        oSurfaces = oBuildLandDoc.Surfaces

        sSurfName = dgSurfaces.CurrentRow.Cells.Item(0).Value
        oSurface = oSurfaces.Item(sSurfName)

        oSurface.Delete()

        dgSurfaces.Rows.Clear()

        Call Load_Surfs()

        MsgBox("Done Deleting Selected Surfaces!", vbOKOnly + vbInformation, "Civil Essentials 3D Message")

    End Sub

End Class
