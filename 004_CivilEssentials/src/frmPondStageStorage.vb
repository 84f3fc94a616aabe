' Runs a pond stage-storage analysis in Civil 3D and records each stage's elevation, area and
' volume in three parallel arrays, which CreateTable draws as a model-space table and WriteData
' can export as CSV. The main path is cmdOK_Click, then PondStageStorage, then a boundary source,
' then ProcessSurfaceViaCOM, which raises a flat temporary TIN step by step and reads fill volume
' from a temporary volume surface built against the chosen surface. Settings travel through the
' Formdata property: setting it loads the controls, and reading it snapshots them, or gives
' Nothing unless the dialog was closed with OK. Option Compare Text makes string = and <> in this
' file case-insensitive, including surface name matching and the DataOnly check.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AECC.Interop
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices

Public Class frmPondStageStorage
    ''' <summary>
    ''' When this holds "DataOnly" (in any case), OK only validates and keeps the settings; any
    ''' other value also runs the analysis.
    ''' </summary>
    Public DataOnly_or_Run As String
    ''' <summary>
    ''' Holds a boxed Boolean. Only cmdOK_Click sets it True, and SaveFormData reads it to decide
    ''' whether Formdata returns settings or Nothing.
    ''' </summary>
    Private _UserClosedwithOKButton As Object = False
    ''' <summary>
    ''' Load sets X and Y to NaN. Only a successful pick in PickBottomOfBasinPoint replaces it, and
    ''' ProcessSurfaceViaNETFromBottomPoint tests contours against it.
    ''' </summary>
    Dim BottomOfBasinPoint As Point3d
    Private _FormData As ResultBuffer

    ''' <summary>
    ''' These are parallel arrays indexed by stage: a row's elevation text, area and volume share
    ''' one index, and NumberEntries counts the rows filled so far.
    ''' </summary>
    Dim m_Descriptions() As String
    Dim m_Areas() As Double
    Dim m_Volumes() As Double
    Dim NumberEntries As Long

    ''' <summary>
    ''' Holds the COM database of the active Civil 3D document. Load, GetBoundaryPointsFromSurface
    ''' and the surface combo handler refresh it, and the temporary-surface, table and CSV code read
    ''' from it.
    ''' </summary>
    Dim g_odocument As Land.AeccDatabase

    ''' <summary>
    ''' Get is not a plain read: each call rebuilds the buffer from the controls through
    ''' SaveFormData. Set replaces the buffer and pushes its groups into the controls through
    ''' LoadFormData.
    ''' </summary>
    Public Property Formdata() As ResultBuffer
        Get
            SaveFormData()
            Return _FormData
        End Get
        Set(ByVal Value As ResultBuffer)
            _FormData = Value
            LoadFormData()
        End Set
    End Property

    ''' <summary>
    ''' Runs when the form first loads. It resets the row count, lists surfaces in both combos, and
    ''' sets the CSV path and enables its controls whatever the export box holds.
    ''' </summary>
    Private Sub frmPondStageStorage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        NumberEntries = 0

        g_odocument = ceApp.AeccCOMApp.ActiveDocument.Database

        For Each surface As Land.AeccSurface In g_odocument.Surfaces

            ' Only TIN surfaces are listed, so volume surfaces and other surface types cannot be
            ' chosen in either combo.
            If surface.Type = Autodesk.AECC.Interop.Land.AeccSurfaceType.aecckTinSurface Then
                cboSurface.Items.Add(surface.Name)
                cboSurface2.Items.Add(surface.Name)
            End If
        Next

        BottomOfBasinPoint = New Point3d(Double.NaN, Double.NaN, 0)

        Dim CurrentDwgPrefix As String = CStr(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX"))

        txtExportData2CSV.Enabled = True
        cmdBrowse.Enabled = True
        ' The default path is the drawing's folder prefix from DWGPREFIX followed by pond.csv.
        txtExportData2CSV.Text = String.Format("{0}pond.csv", CurrentDwgPrefix)


    End Sub

    ''' <summary>
    ''' Gets a flat x, y, z boundary array from the chosen source and hands it to
    ''' ProcessSurfaceViaCOM. A Nothing array, from a cancelled prompt or a surface name that
    ''' matches nothing, ends the run with no rows. With neither option checked, nothing happens.
    ''' </summary>
    Public Sub PondStageStorage()
        Dim dBoundaryPoints(11) As Double
        ' The 12-element array is dropped at once; each branch assigns the array that its helper
        ' returns.
        dBoundaryPoints = Nothing

        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        NumberEntries = 0

        If optMinMax.Checked Then
            dBoundaryPoints = GetBoundaryPointsFromSurface(ed)
            If dBoundaryPoints Is Nothing Then
                Exit Sub
            End If
            ProcessSurfaceViaCOM(dBoundaryPoints)
        ElseIf optSelPline.Checked Then
            dBoundaryPoints = GetVertiiFromUserSelectedPolyline(ed)
            If dBoundaryPoints Is Nothing Then
                Exit Sub
            End If
            ProcessSurfaceViaCOM(dBoundaryPoints)
        End If

    End Sub

    ''' <summary>
    ''' Groups the flat array into points three values at a time. The loop stops at Length - 3, so
    ''' values that do not form a full triple are dropped: 7 values give 2 points, and an empty
    ''' array gives an empty list.
    ''' </summary>
    Private Function ConvertDoublePointsToPoint3d(dBoundaryPoints() As Double) As List(Of Point3d)

        Dim pts As New List(Of Point3d)
        Dim i As Integer

        For i = 0 To dBoundaryPoints.Length - 3 Step 3
            pts.Add(
                New Point3d(dBoundaryPoints(i),
                    dBoundaryPoints(i + 1),
                    dBoundaryPoints(i + 2)
                           )
                   )
        Next

        ConvertDoublePointsToPoint3d = pts

    End Function

    ''' <summary>
    ''' Builds an in-memory closed lightweight polyline with one vertex per point. Only X and Y are
    ''' kept, because ToPoint2d drops Z, and every segment is straight with zero width. The polyline
    ''' is not added to any database here.
    ''' </summary>
    Private Function ConvertPtsToPolyline(pts As List(Of Point3d)) As Polyline

        Dim pl As New Polyline(pts.Count)
        Dim end_i As Integer = pts.Count

        For i = 0 To end_i - 1
            pl.AddVertexAt(i, pts(i).ToPoint2d, 0, 0, 0)
        Next

        pl.Closed = True

        ConvertPtsToPolyline = pl

    End Function

    ''' <summary>
    ''' For each stage from Start to End, moves a flat TIN to that elevation and rebuilds the volume
    ''' surface that compares the chosen surface with it. It records the fill volume and, when
    ''' asked, the area at zero. Both temporary surfaces are deleted afterwards; then the table is
    ''' drawn and the CSV written.
    ''' </summary>
    Private Sub ProcessSurfaceViaCOM(ByRef dBoundaryPoints() As Double)

        Dim TempSurface As Autodesk.AECC.Interop.Land.AeccTinSurface, TempVolumeSurface As Autodesk.AECC.Interop.Land.AeccTinVolumeSurface, CurrentElevation As Double
        Dim SurfaceElevation As Double, FillVolumeFig As Double
        Dim vc_Base As Double(), vc_Trans As Double()

        Dim Surface As String, Start As Double, Stop_ As Double, Increment As Double

        Surface = cboSurface.Text
        ' CDbl relies on cmdOK_Click having already checked these boxes with IsNumeric.
        Start = CDbl(txtStart.Text)
        Stop_ = CDbl(txtEnd.Text)
        Increment = CDbl(txtIncrement.Text)


        ' SurfaceElevation is never assigned, so it is 0 and the temporary surface starts flat at
        ' Z 0. CreateTempSurface also writes that Z into the caller's array, because the array
        ' object is shared.
        TempSurface = CreateTempSurface(SurfaceElevation, dBoundaryPoints)

        ' -9999 stands for "no stage yet". If the loop never runs, as for 105 to 100 with a
        ' positive step, the check after the loop adds one row at Stop_.
        Dim PreviousElevation As Double = -9999
        ' The chosen surface is the base, and the flat temporary surface, looked up by its name,
        ' is the comparison.
        TempVolumeSurface = CreateTempVolumeSurface(Surface, TempSurface.Name)
        ' This is the closed 3D polyline used as the temporary surface's breakline. Moving it
        ' moves the whole flat surface, because all its vertices share one Z.
        Dim oBreakline As Autodesk.AutoCAD.Interop.Common.Acad3DPolyline = TempSurface.Breaklines.Item(0).BreaklineEntities(0)

        ' Both vectors start as zeros and only vc_Trans(2) is ever set, so each Move is purely
        ' vertical.
        ReDim vc_Base(2)
        ReDim vc_Trans(2)

        For CurrentElevation = Start To Stop_ Step Increment

            ' Coordinates(2) is the Z of the first vertex, so the shift is relative to where the
            ' plane sits now. Example: with the plane at 0, stage 100 gives +100, and the next
            ' stage, 102, gives +2.
            vc_Trans(2) = CurrentElevation - oBreakline.Coordinates(2)

            oBreakline.Move(vc_Base, vc_Trans)
            ' The temporary surface must be rebuilt before the volume surface; otherwise the
            ' volume would still reflect the previous plane.
            TempSurface.Update()
            TempSurface.rebuild()
            TempVolumeSurface.update()
            TempVolumeSurface.rebuild()

            Dim Area As Double
            ' FillVolume is read in drawing units; AddEntry converts it for imperial drawings.
            FillVolumeFig = TempVolumeSurface.Statistics.FillVolume
            If chkInclSurfaceArea.Checked Then
                Area = SurfaceAreaAtZero(TempVolumeSurface)
            Else
                Area = 0
            End If

            ' Rounding to 8 places hides drift in the Double loop counter, so a counter such as
            ' 100.19999999999999 is labelled 100.2.
            AddEntry(Math.Round(CurrentElevation, 8), Area, FillVolumeFig)

            PreviousElevation = CurrentElevation

        Next

        ' Adds a final row when the step does not land on the end. Example: 100 to 105 by 2 gives
        ' rows for 100, 102 and 104, then 105 here. The last looped value is compared after the
        ' same rounding as its row, so drift just below Stop_ adds no second row.
        If Math.Round(PreviousElevation, 8) < Stop_ Then
            vc_Trans(2) = Stop_ - oBreakline.Coordinates(2)


            oBreakline.Move(vc_Base, vc_Trans)
            TempSurface.Update()
            TempSurface.rebuild()
            TempVolumeSurface.update()
            TempVolumeSurface.rebuild()

            Dim Area As Double
            FillVolumeFig = TempVolumeSurface.Statistics.FillVolume
            If chkInclSurfaceArea.Checked Then
                Area = SurfaceAreaAtZero(TempVolumeSurface)
            Else
                Area = 0
            End If
            AddEntry(Stop_, Area, FillVolumeFig)
        End If

        ' Without a boundary entity to delete, the breakline polyline is deleted instead, and the
        ' two temporary surfaces are still deleted. All rows are collected before this point.
        Try
            TempSurface.Boundaries.Item(0).BoundaryEntity.Delete()
        Catch
            oBreakline.Delete()
        End Try

        TempSurface.Delete()
        TempVolumeSurface.Delete()

        ' CreateTable returns without a table if its point prompt is cancelled, but the CSV export
        ' below still runs with the same rows.
        CreateTable(chkInclSurfaceArea.Checked)
        If chkExportData2CSV.Checked Then
            WriteData(txtExportData2CSV.Text)
        End If

    End Sub
    ''' <summary>
    ''' Each call grows the three parallel arrays by one. Imperial drawings convert square feet to
    ''' square yards (/9) and cubic feet to cubic yards (/27). Example: 2700 cu ft is stored as 100.
    ''' The elevation is stored as invariant-culture text.
    ''' </summary>
    Public Sub AddEntry(ByVal Elevation As Double, ByVal Area As Double, ByVal Volume As Double)
        Dim Description As String = Elevation.ToString(System.Globalization.CultureInfo.InvariantCulture)
        ' ReDim Preserve sizes each array to exactly NumberEntries + 1. After a reset, the first
        ' call therefore also trims any longer arrays left from an earlier run.
        ReDim Preserve m_Descriptions(NumberEntries)
        ReDim Preserve m_Volumes(NumberEntries)
        ReDim Preserve m_Areas(NumberEntries)

        ' The unit check runs for each row against the active Civil document's settings.
        If CivilApplication.ActiveDocument.Settings.DrawingSettings.UnitZoneSettings.DrawingUnits = Autodesk.Civil.Settings.DrawingUnitType.Imperial Then
            m_Descriptions(NumberEntries) = Description
            m_Areas(NumberEntries) = Area / 9
            m_Volumes(NumberEntries) = Volume / 27
        Else
            m_Descriptions(NumberEntries) = Description
            m_Areas(NumberEntries) = Area
            m_Volumes(NumberEntries) = Volume
        End If

        ' NumberEntries returns to 0 in Load, when the surface choice changes and at the start of
        ' each run. The arrays are kept, and the next run overwrites them from index 0.
        NumberEntries += 1

    End Sub

    ''' <summary>
    ''' Prompts for a boundary polyline and returns Util's vertex array for it, or Nothing on
    ''' cancel. Passing True to AddAllowedClass limits picks to those exact classes, so 3D polylines
    ''' and derived types are refused with the reject message.
    ''' </summary>
    Private Function GetVertiiFromUserSelectedPolyline(ByRef ed As Editor) As Double()
        Dim objid As ObjectId = ObjectId.Null

        ' Ask the user to select pline
        Dim opts As New PromptEntityOptions(vbCrLf & "Please pick boundary pline:")

        opts.SetRejectMessage("This is not Polyline/LWPolyline.")
        opts.AddAllowedClass(GetType(Polyline2d), True)
        opts.AddAllowedClass(GetType(Polyline), True)

        Dim res As PromptEntityResult = ed.GetEntity(opts)
        If res.Status <> PromptStatus.OK Then
            Return Nothing
        End If

        GetVertiiFromUserSelectedPolyline = Util.GetVectexListFromPline(res.ObjectId)

    End Function

    ''' <summary>
    ''' Uses the same prompt as GetVertiiFromUserSelectedPolyline but returns a lightweight
    ''' Polyline, or Nothing on cancel. GetObject needs a transaction that the caller has open.
    ''' </summary>
    Private Function GetUserSelectedPolyline(ByRef ed As Editor) As Polyline
        Dim objid As ObjectId = ObjectId.Null

        ' Ask the user to select pline
        Dim opts As New PromptEntityOptions(vbCrLf & "Please pick boundary pline:")

        opts.SetRejectMessage("This is not Polyline/LWPolyline.")
        opts.AddAllowedClass(GetType(Polyline2d), True)
        opts.AddAllowedClass(GetType(Polyline), True)

        Dim res As PromptEntityResult = ed.GetEntity(opts)
        If res.Status <> PromptStatus.OK Then
            Return Nothing
        End If
        objid = res.ObjectId

        Dim p As Polyline
        ' An old-style 2D polyline is copied into a new in-memory Polyline by ConvertFrom, so the
        ' caller gets that copy. A lightweight pick returns the opened entity itself.
        If objid.ObjectClass.Name.ToUpper = "ACDB2DPOLYLINE" Then
            Dim old As Polyline
            Dim p2d As Polyline2d
            p2d = CType(objid.GetObject(OpenMode.ForRead), Polyline2d)

            'Avoids PlineToSpline Error
            old = New Polyline
            old.ConvertFrom(p2d, False)
            p = old
            'until here

        Else : p = CType(objid.GetObject(OpenMode.ForRead), Polyline)
        End If

        GetUserSelectedPolyline = p

    End Function

    ''' <summary>
    ''' Finds the surface named in cboSurface2 and uses its extracted plan border as the boundary.
    ''' With exactly one border entity, that entity's vertices are returned; otherwise the user
    ''' picks two corners and a rectangle is built. Returns Nothing if the name matches no surface
    ''' or a pick is cancelled.
    ''' </summary>
    Private Function GetBoundaryPointsFromSurface(ByRef ed As Editor) As Double()

        g_odocument = ceApp.AeccCOMApp.ActiveDocument.Database
        Dim TempSurface As Autodesk.AECC.Interop.Land.AeccTinSurface

        ' Names compare case-insensitively; if several surfaces match, the last one wins.
        For Each surface As Land.AeccSurface In g_odocument.Surfaces
            If surface.Name = cboSurface2.Text Then
                TempSurface = surface
            End If
        Next
        If TempSurface Is Nothing Then Return Nothing

        Dim BoundaryEdges() As Object
        BoundaryEdges = TempSurface.ExtractBorder(Autodesk.AECC.Interop.Land.AeccDisplayOrientation.aeccDisplayOrientationPlan)

        ' UBound 0 means exactly one border entity. A border in several pieces falls through to
        ' the rectangle.
        If UBound(BoundaryEdges) = 0 Then
            Dim BoundaryEntity As Autodesk.AutoCAD.Interop.Common.AcadEntity = BoundaryEdges(0)

            Dim Db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            ' The COM handle is a hex string; parsing it to Int64 lets the .NET Database find the
            ' same entity's ObjectId. Example: handle "2A" gives 42.
            Dim handVal As Int64 = Convert.ToInt64(BoundaryEntity.Handle, 16)
            Dim hand As Handle = New Handle(handVal)

            ' Passing False means no ObjectId is created when the handle is unknown.
            Dim objId As ObjectId = Db.GetObjectId(False, hand, 0)

            GetBoundaryPointsFromSurface = Util.GetVectexListFromPline(objId)

        Else
            MsgBox("Unable to get the boundary of the desired surface. You will be prompted to select the lower left and upper right of the region to process instead")


            Dim opts As New PromptPointOptions(vbCrLf & "Please pick bottom left of area to process:")
            Dim result As PromptPointResult = ed.GetPoint(opts)
            If result.Status <> PromptStatus.OK Then
                Return Nothing
            End If

            Dim pLowerLeft As Point3d = result.Value

            ' Ask the user to select second point

            Dim optCorner As New PromptCornerOptions(vbCrLf & "Please pick upper right of area to process", pLowerLeft)

            result = ed.GetCorner(optCorner)
            If result.Status <> PromptStatus.OK Then
                Return Nothing
            End If

            Dim pUperRight As Point3d = result.Value

            ' The four corners run in order from the lower-left pick, all at the first pick's Z.
            ' Example: picks (0,0) and (10,5) give (0,0), (10,0), (10,5), (0,5).
            GetBoundaryPointsFromSurface = New List(Of Double) From {
                pLowerLeft.X, pLowerLeft.Y, pLowerLeft.Z,
                pUperRight.X, pLowerLeft.Y, pLowerLeft.Z,
                pUperRight.X, pUperRight.Y, pLowerLeft.Z,
                pLowerLeft.X, pUperRight.Y, pLowerLeft.Z}.ToArray

        End If

    End Function

    ''' <summary>
    ''' Creates a TIN named "Temporary Surface" with the drawing's first surface style and first
    ''' layer. It then adds the boundary as a closed 3D polyline, once as a standard breakline and
    ''' once as an outer boundary. Every Z in the passed array is overwritten first, and since
    ''' arrays are references, the caller's array changes too.
    ''' </summary>
    Private Function CreateTempSurface(ByVal SurfaceElevation As Double, ByVal dBoundaryPoints() As Double) As Autodesk.AECC.Interop.Land.AeccTinSurface

        Dim TINCreationData As Autodesk.AECC.Interop.Land.AeccTinCreationData
        TINCreationData = New Autodesk.AECC.Interop.Land.AeccTinCreationData

        With TINCreationData
            .name = "Temporary Surface"
            .Description = "Pond Stage Storage Surface"
            .Style = g_odocument.SurfaceStyles(0).Name
            .Layer = g_odocument.Layers.Item(0).Name
            .BaseLayer = g_odocument.Layers.Item(0).Name
        End With

        Dim TempSurface As Autodesk.AECC.Interop.Land.AeccTinSurface
        TempSurface = g_odocument.Surfaces.AddTinSurface(TINCreationData)


        Dim i As Integer

        ' Stepping by 3 from the third value visits each Z. Example: 12 values set indices 2, 5, 8
        ' and 11.
        For i = LBound(dBoundaryPoints) + 2 To UBound(dBoundaryPoints) Step 3
            dBoundaryPoints(i) = SurfaceElevation
        Next

        'adding a 3D polyline as a border
        Dim oPolyLn As Autodesk.AutoCAD.Interop.Common.Acad3DPolyline = g_odocument.ModelSpace.Add3DPoly(dBoundaryPoints)
        oPolyLn.Closed = True

        'create entity array  
        Dim asEntities(0) As Autodesk.AutoCAD.Interop.Common.AcadEntity
        asEntities(0) = CType(oPolyLn, Autodesk.AutoCAD.Interop.Common.AcadEntity)

        'add a standard breakline  
        TempSurface.Breaklines.AddStandardBreakline(asEntities, "Sample Standard Break", 1)

        'add an outer boundary
        Try
            TempSurface.Boundaries.Add(CType(oPolyLn, Autodesk.AutoCAD.Interop.Common.AcadEntity), "SurfaceBoundary", Autodesk.AECC.Interop.Land.AeccBoundaryType.aeccBoundaryOuter, True, 1)
        Catch
        End Try

        CreateTempSurface = TempSurface

    End Function

    ''' <summary>
    ''' Builds a TIN volume surface named "Temporary Volume Surface", with Surface1 as base and
    ''' Surface2 as comparison, both looked up by name, on the first layer and style. No return type
    ''' is declared, so the result comes back as Object.
    ''' </summary>
    Private Function CreateTempVolumeSurface(ByVal Surface1 As String, ByVal Surface2 As String)

        Dim VolumeCreationData As Autodesk.AECC.Interop.Land.AeccTinVolumeCreationData
        VolumeCreationData = New Autodesk.AECC.Interop.Land.AeccTinVolumeCreationData

        Dim FinishSurface As Autodesk.AECC.Interop.Land.AeccTinSurface
        FinishSurface = g_odocument.Surfaces.Item(Surface1)
        Dim EGSurface As Autodesk.AECC.Interop.Land.AeccTinSurface = g_odocument.Surfaces.Item(Surface2)

        With VolumeCreationData
            .BaseSurface = FinishSurface
            .ComparisonSurface = EGSurface
            .Name = "Temporary Volume Surface"
            .Description = "Pond Stage Storage Surface"

            .Layer = g_odocument.Layers.Item(0).Name
            .BaseLayer = g_odocument.Layers.Item(0).Name
            .Style = g_odocument.SurfaceStyles.Item(0).Name
        End With

        CreateTempVolumeSurface = g_odocument.Surfaces.AddTinVolumeSurface(VolumeCreationData)


    End Function

    ''' <summary>
    ''' Sums the plan area of the volume surface where its elevation is zero or above.
    ''' OutputTriangles is read as nine values per triangle, and ProjectTriangle clips each
    ''' triangle. The shoelace formula then measures the resulting triangle or quadrilateral, and
    ''' Abs makes the result independent of vertex order.
    ''' </summary>
    Private Function SurfaceAreaAtZero(ByVal oTinVolumeSurface As Autodesk.AECC.Interop.Land.AeccTinVolumeSurface) As Double

        Dim TriangleVertices(8) As Double

        SurfaceAreaAtZero = 0

        Dim i As Long
        Dim TrianglePoints() As Double = oTinVolumeSurface.OutputTriangles

        For i = LBound(TrianglePoints) To UBound(TrianglePoints) Step 9

            TriangleVertices(0) = TrianglePoints(i)
            TriangleVertices(1) = TrianglePoints(i + 1)
            TriangleVertices(2) = TrianglePoints(i + 2)
            TriangleVertices(3) = TrianglePoints(i + 3)
            TriangleVertices(4) = TrianglePoints(i + 4)
            TriangleVertices(5) = TrianglePoints(i + 5)
            TriangleVertices(6) = TrianglePoints(i + 6)
            TriangleVertices(7) = TrianglePoints(i + 7)
            TriangleVertices(8) = TrianglePoints(i + 8)

            Dim Vertices
            Vertices = ProjectTriangle(TriangleVertices)
            ' A clip with fewer than three points comes back as -1, which is not an array, and
            ' adds nothing.
            If IsArray(Vertices) Then
                Select Case UBound(Vertices)
                    ' Three points. The names are reused: the points are (x0, y0), (z0, x1) and
                    ' (y1, z1). Example: (0,0), (4,0), (0,3) gives (0 + 4*3 + 0)/2 = 6.
                    Case 5
                        Dim x0, y0, z0, x1, y1, z1 As Double

                        x0 = Vertices(0)
                        y0 = Vertices(1)
                        z0 = Vertices(2)
                        x1 = Vertices(3)
                        y1 = Vertices(4)
                        z1 = Vertices(5)

                        Dim TriangleArea As Double = (x0 * (x1 - z1) + z0 * (z1 - y0) + y1 * (y0 - x1)) / 2
                        TriangleArea = Math.Abs(TriangleArea)

                        SurfaceAreaAtZero = SurfaceAreaAtZero + TriangleArea
                    ' Four points: (x0, y0), (z0, x1), (y1, z1) and (x2, y2), in the order
                    ' ProjectTriangle walked them. Example: the unit square (0,0), (1,0), (1,1),
                    ' (0,1) gives 2/2 = 1.
                    Case 7
                        Dim x0, y0, z0, x1, y1, z1, x2, y2 As Double

                        x0 = Vertices(0)
                        y0 = Vertices(1)
                        z0 = Vertices(2)
                        x1 = Vertices(3)
                        y1 = Vertices(4)
                        z1 = Vertices(5)
                        x2 = Vertices(6)
                        y2 = Vertices(7)

                        Dim QuadArea As Double = (x0 * x1 - y0 * z0 + (z0 * z1 - x1 * y1) _
                                 + (y1 * y2 - z1 * x2) + (x2 * y0 - y2 * x0)) / 2.0
                        QuadArea = Math.Abs(QuadArea)

                        SurfaceAreaAtZero = SurfaceAreaAtZero + QuadArea
                End Select
            End If

        Next
    End Function

    ''' <summary>
    ''' Clips one triangle to its part at or above Z zero and returns that part's plan X, Y pairs,
    ''' walking the edges V0 to V1, V1 to V2 and V2 to V0. Each vertex at or above zero is kept. A
    ''' zero crossing is inserted only where an edge's ends have strictly opposite signs, so a
    ''' vertex exactly at zero is not added twice. The result has 3 or 4 points, or -1 when fewer
    ''' remain. Example: (0,0,1), (2,0,1), (0,2,-1) yields (0,0), (2,0), (1,1), (0,1).
    ''' </summary>
    Function ProjectTriangle(ByVal TriangeVertices() As Double)

        Dim vc_V0(2) As Double, vc_V1(2) As Double, vc_V2(2) As Double, vc_NewPoint() As Double
        Dim arrPoints() As Double
        ' count is the upper bound of arrPoints. It starts at -1 and grows by 2 per point, so a
        ' count of 5 means three points.
        Dim count As Long = -1

        vc_V0(0) = TriangeVertices(0)
        vc_V0(1) = TriangeVertices(1)
        vc_V0(2) = TriangeVertices(2)

        vc_V1(0) = TriangeVertices(3)
        vc_V1(1) = TriangeVertices(4)
        vc_V1(2) = TriangeVertices(5)

        vc_V2(0) = TriangeVertices(6)
        vc_V2(1) = TriangeVertices(7)
        vc_V2(2) = TriangeVertices(8)

        If vc_V0(2) >= 0 Then
            count = count + 2
            ReDim Preserve arrPoints(count)
            arrPoints(UBound(arrPoints) - 1) = vc_V0(0)
            arrPoints(UBound(arrPoints)) = vc_V0(1)
        End If

        If (vc_V0(2) < 0 And vc_V1(2) > 0) Or (vc_V0(2) > 0 And vc_V1(2) < 0) Then
            vc_NewPoint = FindPointAtZeroElev(vc_V0(0), vc_V0(1), vc_V0(2), vc_V1(0), vc_V1(1), vc_V1(2))
            count = count + 2
            ReDim Preserve arrPoints(count)
            arrPoints(UBound(arrPoints) - 1) = vc_NewPoint(0)
            arrPoints(UBound(arrPoints)) = vc_NewPoint(1)
        End If

        If vc_V1(2) >= 0 Then
            count = count + 2
            ReDim Preserve arrPoints(count)
            arrPoints(UBound(arrPoints) - 1) = vc_V1(0)
            arrPoints(UBound(arrPoints)) = vc_V1(1)
        End If

        If (vc_V1(2) < 0 And vc_V2(2) > 0) Or (vc_V1(2) > 0 And vc_V2(2) < 0) Then
            vc_NewPoint = FindPointAtZeroElev(vc_V1(0), vc_V1(1), vc_V1(2), vc_V2(0), vc_V2(1), vc_V2(2))
            count = count + 2
            ReDim Preserve arrPoints(count)
            arrPoints(UBound(arrPoints) - 1) = vc_NewPoint(0)
            arrPoints(UBound(arrPoints)) = vc_NewPoint(1)
        End If

        If vc_V2(2) >= 0 Then
            count = count + 2
            ReDim Preserve arrPoints(count)
            arrPoints(UBound(arrPoints) - 1) = vc_V2(0)
            arrPoints(UBound(arrPoints)) = vc_V2(1)
        End If

        If (vc_V2(2) < 0 And vc_V0(2) > 0) Or (vc_V2(2) > 0 And vc_V0(2) < 0) Then
            vc_NewPoint = FindPointAtZeroElev(vc_V2(0), vc_V2(1), vc_V2(2), vc_V0(0), vc_V0(1), vc_V0(2))
            count = count + 2
            ReDim Preserve arrPoints(count)
            arrPoints(UBound(arrPoints) - 1) = vc_NewPoint(0)
            arrPoints(UBound(arrPoints)) = vc_NewPoint(1)
        End If


        If count >= 5 Then
            ProjectTriangle = arrPoints
        Else
            ProjectTriangle = -1
        End If

    End Function

    ''' <summary>
    ''' Interpolates linearly along an edge to the point where Z is zero, at a fraction -z0/(z1 -
    ''' z0) from the first end. Callers only pass ends of strictly opposite sign, so the divisor is
    ''' never zero. Example: (0,0,-2) to (4,0,2) gives (2,0,0).
    ''' </summary>
    Private Function FindPointAtZeroElev(ByVal x0 As Double, ByVal y0 As Double, ByVal z0 As Double,
                                         ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double) As Double()
        Dim El(2) As Double

        El(0) = x0 + -1 * z0 * ((x1 - x0) / (z1 - z0))
        El(1) = y0 + -1 * z0 * ((y1 - y0) / (z1 - z0))
        El(2) = 0

        Return El

    End Function

    ''' <summary>
    ''' A zero increment is refused. Otherwise IsNumeric is the only check, so a negative increment passes.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click

        If IsNumeric(txtStart.Text) = False Then
            MsgBox("The From elevation must be a valid number")
            Exit Sub
        End If
        If IsNumeric(txtEnd.Text) = False Then
            MsgBox("The End elevation must be a valid number")
            Exit Sub
        End If
        ' OrElse keeps CDbl from running on text that IsNumeric has rejected.
        If IsNumeric(txtIncrement.Text) = False OrElse CDbl(txtIncrement.Text) = 0 Then
            MsgBox("The Increment must be a valid nonzero number")
            Exit Sub
        End If

        ' The flag is set before hiding, so a later read of Formdata returns the settings.
        _UserClosedwithOKButton = True
        Me.Hide()
        ' DoEvents lets the hidden dialog clear from the screen before the drawing prompts that
        ' follow.
        System.Windows.Forms.Application.DoEvents()


        If DataOnly_or_Run <> "DataOnly" Then
            PondStageStorage()
        End If

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' The OK flag is cleared, so Formdata returns Nothing.
        _UserClosedwithOKButton = False
        Me.Hide()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click

        Dim Db As Database = ceDatabase.GetCurDwg()
        Try
            ' The help file is found through AutoCAD's file search. Any failure to find or open it
            ' is silently ignored.
            Dim helpfilepath As String = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", Db, FindFileHint.Default)
            Help.ShowHelp(cmdHelp, helpfilepath, "Pond_Volumes.htm")
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Choosing a surface resets the row count and fills From and To with that surface's minimum
    ''' and maximum elevations. It then copies the name to the boundary surface combo.
    ''' </summary>
    Private Sub cboSurface_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSurface.SelectedIndexChanged
        NumberEntries = 0

        g_odocument = ceApp.AeccCOMApp.ActiveDocument.Database
        For Each surface As Land.AeccSurface In g_odocument.Surfaces
            If surface.Name = cboSurface.Text Then
                ' Statistics is reached through late binding via CObj.
                txtStart.Text = CObj(surface).Statistics.MinElevation.ToString
                txtEnd.Text = CObj(surface).Statistics.MaxElevation.ToString
            End If
        Next

        cboSurface2.Text = cboSurface.Text

    End Sub

    ''' <summary>
    ''' Repeats the surface pick until one converts to a COM TIN surface, then puts its name in the
    ''' boundary combo only. A cancelled or otherwise failed prompt ends the loop with no change,
    ''' while a conversion error simply prompts again.
    ''' </summary>
    Private Sub cmdSelectSurface_Click(sender As Object, e As EventArgs) Handles cmdSelectSurface.Click
        Dim bAtLeastOneSurfaceProcessed As Boolean = False
        Dim AeccTinSurface As Land.AeccTinSurface = Nothing

        While Not bAtLeastOneSurfaceProcessed

            Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor

            Dim Res As PromptEntityResult = GetEntityHelper.GetEntity(New PromptEntityOptions(vbLf + "Please select a surface:"), ed, "AeccDbSurfaceTin")
            If Res.Status <> PromptStatus.OK Then
                Exit While
            End If

            Dim objid As ObjectId = Res.ObjectId

            Try
                ' OldIdPtr passes the object's pointer so the COM API can return the matching
                ' surface object.
                AeccTinSurface = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(objid.OldIdPtr)
                cboSurface2.Text = AeccTinSurface.Name
                bAtLeastOneSurfaceProcessed = True
            Catch ex As Exception

            End Try
        End While

    End Sub

    ''' <summary>
    ''' Copies each stored group's first value into its control. A missing group leaves that control
    ''' as it was, and a Nothing buffer changes nothing. A boundary method of "selectpline" selects
    ''' the polyline option and clears the boundary surface; any other stored method selects the
    ''' surface option and restores its surface name.
    ''' </summary>
    Private Sub LoadFormData()

        If _FormData Is Nothing Then
            Exit Sub
        End If

        Dim ele As ResultBuffer
        ele = ceResultBuffer.GetGroup(_FormData, "surface")
        If ele IsNot Nothing Then
            cboSurface.Text = ele.AsArray()(0).Value
        End If

        ele = ceResultBuffer.GetGroup(_FormData, "fromelevation")
        If ele IsNot Nothing Then
            txtStart.Text = ele.AsArray()(0).Value
        End If
        ele = ceResultBuffer.GetGroup(_FormData, "toelevation")
        If ele IsNot Nothing Then
            txtEnd.Text = ele.AsArray()(0).Value
        End If
        ele = ceResultBuffer.GetGroup(_FormData, "elevationincrement")
        If ele IsNot Nothing Then
            txtIncrement.Text = ele.AsArray()(0).Value
        End If

        ele = ceResultBuffer.GetGroup(_FormData, "includesurfacearea")
        If ele IsNot Nothing Then
            chkInclSurfaceArea.Checked = ele.AsArray()(0).Value
        End If


        ele = ceResultBuffer.GetGroup(_FormData, "pondboundarymethod")
        If ele IsNot Nothing Then
            If ele.AsArray()(0).Value = "selectpline" Then
                optSelPline.Checked = True
                cboSurface2.Text = ""
            Else
                optMinMax.Checked = True
                ele = ceResultBuffer.GetGroup(_FormData, "pondboundarysurface")
                If ele IsNot Nothing Then
                    cboSurface2.Text = ele.AsArray()(0).Value
                End If

            End If
        End If


        ele = ceResultBuffer.GetGroup(_FormData, "exportdatatocsv")
        If ele IsNot Nothing Then
            chkExportData2CSV.Checked = ele.AsArray()(0).Value
        End If

        ele = ceResultBuffer.GetGroup(_FormData, "exportdatatocsvfile")
        If ele IsNot Nothing Then
            txtExportData2CSV.Text = ele.AsArray()(0).Value
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the buffer from the controls, or sets it to Nothing when the dialog was not closed
    ''' with OK. The elevations and the increment are stored as Decimal; CDec would throw on
    ''' non-numeric text, which cmdOK_Click rules out before setting the OK flag. For the polyline
    ''' method, the boundary surface is stored as an empty string.
    ''' </summary>
    Private Sub SaveFormData()

        If Not _UserClosedwithOKButton Then
            _FormData = Nothing
            Exit Sub
        End If

        _FormData = New ResultBuffer

        ceResultBuffer.AddStringToResult(_FormData, "surface", cboSurface.Text)
        ceResultBuffer.AddDecimalToResult(_FormData, "fromelevation", CDec(txtStart.Text))
        ceResultBuffer.AddDecimalToResult(_FormData, "toelevation", CDec(txtEnd.Text))
        ceResultBuffer.AddDecimalToResult(_FormData, "elevationincrement", CDec(txtIncrement.Text))

        ceResultBuffer.AddBooleanToResult(_FormData, "includesurfacearea", chkInclSurfaceArea.Checked)

        If optSelPline.Checked Then
            ceResultBuffer.AddStringToResult(_FormData, "pondboundarymethod", "selectpline")
            ceResultBuffer.AddStringToResult(_FormData, "pondboundarysurface", "")
        Else
            ceResultBuffer.AddStringToResult(_FormData, "pondboundarymethod", "surfaceboundary")
            ceResultBuffer.AddStringToResult(_FormData, "pondboundarysurface", cboSurface2.Text)
        End If

        ceResultBuffer.AddBooleanToResult(_FormData, "exportdatatocsv", chkExportData2CSV.Checked)
        ceResultBuffer.AddStringToResult(_FormData, "exportdatatocsvfile", txtExportData2CSV.Text)

    End Sub

    ''' <summary>
    ''' Asks for an insertion point, then adds a COM table to model space with a title row, a header
    ''' row and one row per entry. Example: 6 entries give 8 rows, with 3 columns when areas are
    ''' included and 2 otherwise. Cancelling the point prompt adds no table.
    ''' </summary>
    Public Sub CreateTable(ByVal IncludeSurfaceArea As Boolean)

        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor

        ' Ask the user where to place the table
        Dim pos As Point3d
        Dim opts As New PromptPointOptions(vbCrLf & "Please where to place the table:")
        Dim res As PromptPointResult = ed.GetPoint(opts)
        If res.Status <> PromptStatus.OK Then
            Exit Sub
        End If

        pos = res.Value

        Dim index As Long

        Dim modSpace As Autodesk.AutoCAD.Interop.Common.AcadModelSpace
        modSpace = CType(ceApp.AcadCOMApp, Autodesk.AutoCAD.Interop.AcadApplication).ActiveDocument.ModelSpace
        Dim oTable As Autodesk.AutoCAD.Interop.Common.AcadTable

        Dim TableRows As Integer = NumberEntries + 2
        Dim TableCols As Integer

        If IncludeSurfaceArea Then
            TableCols = 3
        Else
            TableCols = 2
        End If

        Dim TableRowHeight As Double = 6
        Dim InsPnt(2) As Double
        Dim TableTitleHeight As Double = 19

        InsPnt(0) = pos.X : InsPnt(1) = pos.Y : InsPnt(2) = pos.Z

        oTable = modSpace.AddTable(InsPnt, TableRows, TableCols, TableRowHeight, TableTitleHeight)
        ' Regeneration is held off while cells are filled and switched back on at the end, so the
        ' table updates once.
        oTable.RegenerateTableSuppressed = True

        oTable.SetText(0, 0, "Pond Stage Storage Analysis")
        oTable.SetText(1, 0, "Elevation")
        oTable.SetText(1, 1, "Volume")
        If IncludeSurfaceArea Then
            oTable.SetText(1, 2, "Area")
        End If

        ' Volumes are rounded to the drawing's ambient volume precision; areas are rounded to
        ' whole numbers.
        Dim Precision As Integer = g_odocument.Settings.DrawingSettings.AmbientSettings.VolumeSettings.Precision.Value

        For index = 0 To NumberEntries - 1
            oTable.SetText(index + 2, 0, m_Descriptions(index))
            oTable.SetText(index + 2, 1, CStr(Math.Round(m_Volumes(index), Precision)))
            If IncludeSurfaceArea Then
                oTable.SetText(index + 2, 2, CStr(Math.Round(m_Areas(index))))
            End If

        Next

        oTable.SetTextHeight(2, 3)
        oTable.SetTextHeight(4, 2)
        oTable.SetTextHeight(1, 2)
        oTable.Height = 80

        oTable.RegenerateTableSuppressed = False
    End Sub
    ''' <summary>
    ''' Writes a title line, a header line and one row per entry, replacing any existing file. All
    ''' three columns are always written; when areas were not computed, the COM path stores 0.
    ''' Invariant culture keeps the decimal point as a dot, so commas only separate fields: with
    ''' precision 2, a row looks like 100.5,1234.57,820.
    ''' </summary>
    Private Sub WriteData(ByVal Filename As String)

        Dim Precision As Integer = g_odocument.Settings.DrawingSettings.AmbientSettings.VolumeSettings.Precision.Value

        Dim objWriter As New System.IO.StreamWriter(Filename)
        objWriter.WriteLine("Pond Stage Storage Analysis")

        objWriter.WriteLine("Elevation,Volume,Area")

        For index As Integer = 0 To NumberEntries - 1
            objWriter.WriteLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1},{2}",
                                              m_Descriptions(index),
                                              Math.Round(m_Volumes(index), Precision),
                                              Math.Round(m_Areas(index))
                                              ))
        Next
        objWriter.Close()


    End Sub

    Private Sub chkExportData2CSV_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExportData2CSV.CheckedChanged
        ' The path box and the Browse button follow the export check box.
        txtExportData2CSV.Enabled = chkExportData2CSV.Checked
        cmdBrowse.Enabled = chkExportData2CSV.Checked
    End Sub


    ''' <summary>
    ''' Only OK in the save dialog replaces the path; cancelling keeps the current text.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Dim SaveFileDialog1 As New System.Windows.Forms.SaveFileDialog()
        SaveFileDialog1.Filter = "Data Export CSV File(*.csv)|*.csv"
        SaveFileDialog1.Title = "Please specify your settings file:"
        SaveFileDialog1.DefaultExt = ".csv"

        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtExportData2CSV.Text = SaveFileDialog1.FileName
        End If
        SaveFileDialog1.Dispose()
        SaveFileDialog1 = Nothing

    End Sub

    ''' <summary>
    ''' Computes stages from contours instead of volume surfaces. At each elevation the chosen
    ''' surface's contours are extracted and open ones are erased; a closed contour that contains
    ''' the picked bottom point gives that stage's area. Each row's volume is the average-end-area
    ''' slice between this stage and the previous one, not a running total, and it is 0 when there
    ''' is no previous area. Example: areas 100 then 300 with increment 1 give 200 for the second
    ''' row.
    ''' </summary>
    Private Sub ProcessSurfaceViaNETFromBottomPoint()
        Dim PreviousArea As Double = 0.0
        Dim Volume As Double = 0.0
        Dim TinSurf As TinSurface
        Dim objIdSurf As ObjectId
        objIdSurf = CivilApplication.ActiveDocument.GetSurfaceObjIdByName(cboSurface.Text)

        TinSurf = objIdSurf.GetObject(OpenMode.ForRead)
        Dim Increment As Double = CDbl(txtIncrement.Text)
        Dim VolIncrement As Double = 0.0


        ' If the pick is cancelled, the point keeps its earlier value, which is NaN until the
        ' first successful pick.
        PickBottomOfBasinPoint()

        For v As Double = CDbl(txtStart.Text) To CDbl(txtEnd.Text) Step Increment

            Dim idColl As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
            idColl = TinSurf.ExtractContoursAt(v)

            For Each ObjId As ObjectId In idColl
                Dim pline As Polyline
                pline = ObjId.GetObject(OpenMode.ForWrite)
                ' Closure is decided by exact Point3d equality, so only contours whose ends
                ' coincide exactly are used.
                If Not pline.StartPoint = pline.EndPoint Then
                    pline.Erase()
                Else
                    pline.Closed = True
                    ' The bottom point is lifted to the stage elevation v before the test.
                    If pline.IsPointInside(New Point3d(BottomOfBasinPoint.X, BottomOfBasinPoint.Y, v)) Then
                        VolIncrement = pline.Area
                        If PreviousArea = 0 Then
                            Volume = 0.0
                        Else
                            Volume = (PreviousArea + VolIncrement) / 2 * Increment
                        End If
                        ' The raw area is passed here; AddEntry applies the unit conversion.
                        AddEntry(Math.Round(v, 8), pline.Area, Volume)
                        PreviousArea = pline.Area
                    End If
                    ' Every extracted contour is erased in one branch or the other, so none stays
                    ' in the drawing.
                    pline.Erase()
                End If

            Next

        Next

        CreateTable(chkInclSurfaceArea.Checked)
        If chkExportData2CSV.Checked Then
            WriteData(txtExportData2CSV.Text)
        End If


    End Sub

    ''' <summary>
    ''' Prompts for a point and stores it in BottomOfBasinPoint only when the prompt returns OK;
    ''' cancel or any other status leaves the field as it was. The transaction is never committed
    ''' and is disposed when the Using block exits, including through Exit Sub.
    ''' </summary>
    Private Sub PickBottomOfBasinPoint()

        Using tr1 As Autodesk.AutoCAD.DatabaseServices.Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction()

            Try
                Dim pr As PromptPointResult
                pr = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.GetPoint(vbCrLf + "Pick Point at Bottom of Basin: ")


                If pr.Status = PromptStatus.Cancel Then
                    Exit Sub
                ElseIf pr.Status = PromptStatus.OK Then
                    BottomOfBasinPoint = pr.Value
                    Exit Sub
                Else
                    Exit Sub
                End If
            Catch ex As Exception

            End Try
        End Using


    End Sub

    ''' <summary>
    ''' A contour-based variant bounded by a polyline. At each stage, closed contours are tested
    ''' against bndryPoly through IsInside, and the areas it accepts are summed into one stage area.
    ''' Volume is the average-end-area slice from the previous stage's sum: it is 0 for the first
    ''' stage or after a zero sum. A row is added for every stage, even when nothing was accepted.
    ''' </summary>
    Private Sub ProcessSurfaceViaNETFromOuterPolyline(ByRef bndryPoly As Polyline)

        If bndryPoly Is Nothing Then
            Exit Sub
        End If

        Dim objIdSurf As ObjectId
        objIdSurf = CivilApplication.ActiveDocument.GetSurfaceObjIdByName(cboSurface.Text)

        Dim TinSurf As TinSurface = objIdSurf.GetObject(OpenMode.ForRead)

        If TinSurf Is Nothing Then
            Exit Sub
        End If

        Dim Increment As Double = CDbl(txtIncrement.Text)

        Dim PreviousArea As Double = 0.0

        For v As Double = CDbl(txtStart.Text) To CDbl(txtEnd.Text) Step Increment

            Dim idColl As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection

            idColl = TinSurf.ExtractContoursAt(v)

            Dim SumAreas As Double = 0.0

            For Each ObjId As ObjectId In idColl
                Dim pl As Polyline
                pl = ObjId.GetObject(OpenMode.ForWrite)
                ' Open contours jump to SkipProcessing. In this variant neither open nor closed
                ' contours are erased, so they remain in the drawing.
                If Not pl.StartPoint = pl.EndPoint Then
                    GoTo SkipProcessing
                End If

                pl.Closed = True


                Dim IsInside As Boolean = False
                Dim SumOfAreasFromPline As Double = 0.0

                ' When IsInside returns True, the contour's own area counts, unless the IsInside
                ' flag is set; in that case the sum it returned is used instead.
                If bndryPoly.IsInside(pl, IsInside, SumOfAreasFromPline) Then

                    Dim AreaOfPline As Double = pl.Area

                    If IsInside Then
                        AreaOfPline = SumOfAreasFromPline
                    End If

                    SumAreas += AreaOfPline

                End If
SkipProcessing:
            Next
            Dim Volume As Double

            Volume = 0.0

            If PreviousArea = 0 Then
                Volume = 0
            Else
                ' Example: sums of 200 then 400 with increment 0.5 give (200 + 400)/2 * 0.5 = 150.
                Volume = (PreviousArea + SumAreas) / 2 * Increment
            End If

            AddEntry(Math.Round(v, 8), SumAreas, Volume)

            PreviousArea = SumAreas
        Next

        CreateTable(chkInclSurfaceArea.Checked)
        If chkExportData2CSV.Checked Then
            WriteData(txtExportData2CSV.Text)
        End If

    End Sub

End Class
