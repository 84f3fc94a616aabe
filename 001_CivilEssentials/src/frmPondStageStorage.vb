' Builds a pond stage-storage table from a Civil 3D TIN surface: for each elevation from a start
' value to an end value at a fixed increment it records the stored volume and, optionally, the
' plan area under water, then draws a drawing table and can write a CSV file. The OK button leads
' to PondStageStorage, which gets a boundary as a flat x,y,z array, either from a surface border
' or from a picked polyline. ProcessSurfaceViaCOM then builds a flat temporary surface on that
' boundary, raises it one step at a time, and reads fill volumes from a temporary volume surface
' compared against the selected ground. Rows collect in parallel arrays through AddEntry and are
' read by CreateTable and WriteData, so NumberEntries must be reset before each run. Two further
' routines derive rows from extracted contours with the average end-area rule, and the form's
' settings round-trip through a ResultBuffer via the Formdata property.
Imports System
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports cApplication = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices
Imports AECCLAND = Autodesk.AECC.Interop.Land

Partial Public Class frmPondStageStorage
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' When this holds "DataOnly", the OK button only records the settings and skips the
    ''' calculation; any other value runs the analysis right after the form hides.
    ''' </summary>
    Public DataOnly_or_Run As String
    ''' <summary>
    ''' Set only by the OK and Cancel handlers; SaveFormData reads it to decide whether Formdata
    ''' returns the control values or Nothing.
    ''' </summary>
    Private _UserClosedwithOKButton = False

    ''' <summary>
    ''' Reading this property rebuilds the buffer from the current controls, and writing it pushes
    ''' the buffer's values into the controls. Assign it before showing the form so the fields are
    ''' pre-filled, and read it after the form hides.
    ''' </summary>
    Public Property Formdata As ResultBuffer
        Get
            SaveFormData()
            Return _FormData
        End Get
        Set(value As ResultBuffer)
            _FormData = value
            LoadFormData()
        End Set
    End Property
    ''' <summary>
    ''' Starts as NaN in X and Y to mark that no point has been picked, and is set by
    ''' PickBottomOfBasinPoint for the contour-based bottom-point routine.
    ''' </summary>
    Private BottomOfBasinPoint As Point3d
    Dim _FormData As ResultBuffer
    ''' <summary>
    ''' m_Descriptions, m_Areas and m_Volumes are parallel arrays. Index k holds row k of the
    ''' report, and only indexes below NumberEntries are meaningful.
    ''' </summary>
    Dim m_Descriptions() As String
    Dim m_Areas() As Double
    Dim m_Volumes() As Double
    ''' <summary>
    ''' Row count for the parallel arrays; AddEntry uses it as the next write index and CreateTable
    ''' and WriteData loop up to it.
    ''' </summary>
    Dim NumberEntries As Long
    ''' <summary>
    ''' COM land database of the active document. It is refreshed on load, on surface selection and
    ''' during boundary extraction, and the temporary surface, table precision and CSV precision all
    ''' read from it.
    ''' </summary>
    Dim g_odocument As AECCLAND.AeccDatabase

    Private Sub frmPondStageStorage_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim Filename As String

        ' Clears any rows left from a previous use of the form before surfaces are listed.
        NumberEntries = 0
        g_odocument = ceApp.AeccCOMApp.ActiveDocument.Database
        For Each mySurface As AECCLAND.AeccSurface In g_odocument.Surfaces

            ' Only TIN surfaces are offered in either list, because later code casts the chosen
            ' surface to AeccTinSurface.
            If mySurface.Type = AECCLAND.AeccSurfaceType.aecckTinSurface Then

                cboSurface.Items.Add(mySurface.Name)
                cboSurface2.Items.Add(mySurface.Name)

            End If
        Next

        'adding initialization of bottom point
        BottomOfBasinPoint = New Point3d(Double.NaN, Double.NaN, 0.0)


        'Set CSV file variables
        Filename = cApplication.GetSystemVariable("DWGPREFIX")

        txtExportData2CSV.Enabled = True
        cmdBrowse.Enabled = True
        ' DWGPREFIX is the drawing's folder with a trailing separator, so the default export path
        ' is pond.csv beside the drawing.
        txtExportData2CSV.Text = $"{Filename}pond.csv"

    End Sub

    ''' <summary>
    ''' Entry point for the calculation. Each branch produces a flat x,y,z boundary array; when the
    ''' user cancels or no boundary is found, the array is Nothing and no surface, table or file is
    ''' created.
    ''' </summary>
    Public Sub PondStageStorage()
        Dim ed As Editor
        Dim Dummy(11) As Double
        Dim dBoundaryPoints() As Double
        Dummy = Nothing

        ed = cApplication.DocumentManager.MdiActiveDocument.Editor
        ' Restarts the row count so the arrays are overwritten from index 0 instead of being
        ' appended to the previous run.
        NumberEntries = 0

        If optMinMax.Checked Then
            ' Uses the border of the surface chosen in the second list, or two picked corners if
            ' that border cannot be read as a single entity.
            dBoundaryPoints = GetBoundaryPointsFromSurface(ed)

            If dBoundaryPoints IsNot Nothing Then
                ProcessSurfaceViaCOM(dBoundaryPoints)
            End If

        ElseIf optSelPline.Checked Then

            ' The user picks a 2D or lightweight polyline, and its vertices come back as the same
            ' flat x,y,z array.
            dBoundaryPoints = GetVertiiFromUserSelectedPolyline(ed)


            If dBoundaryPoints IsNot Nothing Then
                ProcessSurfaceViaCOM(dBoundaryPoints)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Groups a flat array into points, three values per point in x,y,z order. The length must be a
    ''' multiple of three, otherwise i+1 or i+2 runs past the end.
    ''' </summary>
    Private Function ConvertDoublePointsToPoint3d(dBoundaryPoints As Double()) As List(Of Point3d)
        Dim lstPt3d As List(Of Point3d)
        lstPt3d = New List(Of Point3d)
        For i As Integer = 0 To dBoundaryPoints.Length - 1 Step 3
            lstPt3d.Add(New Point3d(dBoundaryPoints(i), dBoundaryPoints(i + 1), dBoundaryPoints(i + 2)))

        Next
        Return lstPt3d
    End Function

    ''' <summary>
    ''' Builds an in-memory closed lightweight polyline from the points. Z is dropped and each
    ''' segment is straight with zero width, so the shape is the plan outline of the input.
    ''' </summary>
    Private Function ConvertPtsToPolyline(ByVal pts As List(Of Point3d)) As Polyline
        Dim plineTemp As Polyline
        plineTemp = New Polyline(pts.Count)

        For i As Integer = 0 To pts.Count - 1
            plineTemp.AddVertexAt(i, pts.Item(i).ToPoint2d, 0, 0, 0)
        Next
        plineTemp.Closed = True

        Return plineTemp
    End Function

    ''' <summary>
    ''' Core of the COM path. A flat temporary surface is created on the boundary, and a volume
    ''' surface compares the selected ground (base) with that plane (comparison). The plane is moved
    ''' to each stage elevation, and the volume surface's fill volume is recorded as the storage at
    ''' that stage.
    ''' </summary>
    Private Sub ProcessSurfaceViaCOM(ByRef dBoundaryPoints() As Double)
        Dim FromElev As Double
        Dim ToElev As Double
        Dim Increment As Double
        Dim CurrElev As Double
        Dim FillVolumeAtZero As Double
        Dim SurfaceAreaAtZero As Double
        Dim tmpTINSurface As AECCLAND.AeccTinSurface
        Dim tmpTINVolumeSurface As AECCLAND.AeccTinVolumeSurface
        Dim SurfaceElevation As Double
        Dim currentSurfaceName As String
        ' Holds the last elevation written by the loop. The sentinel -9999 lets the check after
        ' the loop add a single row at the end elevation when the loop never runs, for example
        ' when the start is above the end with a positive increment.
        Dim priorElevation As Double = -9999.0

        Dim o3DPolyline As Autodesk.AutoCAD.Interop.Common.Acad3DPolyline

        ' Start, end and increment are converted implicitly from text. cmdOK_Click has already
        ' checked that they are numeric and that the increment is not zero.
        currentSurfaceName = cboSurface.Text
        FromElev = txtStart.Text
        ToElev = txtEnd.Text
        Increment = txtIncrement.Text

        'create temporary surface
        tmpTINSurface = CreateTempSurface(SurfaceElevation, dBoundaryPoints)

        'create volume surface
        tmpTINVolumeSurface = CreateTempVolumeSurface(currentSurfaceName, tmpTINSurface.Name)

        ' oT1Point stays at the origin, and only the Z of oT2Point is set, so every Move below is
        ' a pure vertical shift.
        Dim oT1Point(2) As Double
        Dim oT2Point(2) As Double
        ' The temporary surface is defined only by this one 3D polyline breakline, so moving the
        ' polyline raises or lowers the whole flat plane.
        o3DPolyline = tmpTINSurface.Breaklines.Item(0).BreaklineEntities(0)

        ' Each pass shifts the plane by the difference between the target elevation and the
        ' polyline's first vertex Z. Example: the plane sits at 0 and the target is 101.5, so the
        ' shift is +101.5; on the next pass, with a target of 102.0, the shift is +0.5.
        For CurrElev = FromElev To ToElev Step Increment
            oT2Point(2) = CurrElev - o3DPolyline.Coordinates(2)
            o3DPolyline.Move(oT1Point, oT2Point)
            ' Both surfaces are updated and rebuilt in this order: the volume surface depends on
            ' the temporary surface, so its statistics are current only after the temporary
            ' surface has been rebuilt.
            tmpTINSurface.Update()
            tmpTINSurface.Rebuild()
            tmpTINVolumeSurface.Update()
            tmpTINVolumeSurface.Rebuild()
            FillVolumeAtZero = tmpTINVolumeSurface.Statistics.FillVolume

            If chkInclSurfaceArea.Checked Then
                SurfaceAreaAtZero = Me.SurfaceAreaAtZero(tmpTINVolumeSurface)
            Else
                SurfaceAreaAtZero = 0.0
            End If

            ' Rounding to 8 decimals removes the drift that builds up when a fractional step is
            ' added over and over, so that 0.1 steps print as 100.3 and not as 100.30000000000001.
            AddEntry(Math.Round(CurrElev, 8), SurfaceAreaAtZero, FillVolumeAtZero)
            priorElevation = CurrElev
        Next

        ' A stepped loop can stop short of the end value. Example: from 100 to 105 by 2 gives 100,
        ' 102 and 104, and this block then adds a row at exactly 105.
        If (Math.Round(priorElevation, 8) < ToElev) Then
            oT2Point(2) = ToElev - o3DPolyline.Coordinates(2)
            o3DPolyline.Move(oT1Point, oT2Point)
            tmpTINSurface.Update()
            tmpTINSurface.Rebuild()
            tmpTINVolumeSurface.Update()
            tmpTINVolumeSurface.Rebuild()
            FillVolumeAtZero = tmpTINVolumeSurface.Statistics.FillVolume

            If chkInclSurfaceArea.Checked Then
                SurfaceAreaAtZero = Me.SurfaceAreaAtZero(tmpTINVolumeSurface)
            Else
                SurfaceAreaAtZero = 0.0
            End If

            AddEntry(ToElev, SurfaceAreaAtZero, FillVolumeAtZero)
        End If

        'delete temp surface
        'prevent error in the base surface has outer boundary

        Try
            ' The boundary entity is the same 3D polyline that serves as the breakline. If adding
            ' the boundary failed in CreateTempSurface, Item(0) throws and the polyline is deleted
            ' directly, so the model-space polyline is removed either way.
            tmpTINSurface.Boundaries.Item(0).BoundaryEntity.Delete()
        Catch
            o3DPolyline.Delete()

        End Try


        ' The temporary surfaces are removed before any output is made, so only the table and the
        ' CSV remain in the drawing.
        tmpTINSurface.Delete()
        tmpTINVolumeSurface.Delete()

        ' The table prompts for a location. Cancelling that prompt skips only the table; the CSV
        ' below is still written.
        CreateTable(chkInclSurfaceArea.Checked)
        If chkExportData2CSV.Checked Then
            WriteData(txtExportData2CSV.Text)
        End If

    End Sub

    ''' <summary>
    ''' The elevation is stored as invariant-culture text.
    ''' </summary>
    Sub AddEntry(ByVal Elevation As Double, ByVal Area As Double, ByVal Volume As Double)
        ' ReDim Preserve grows each array by one slot and keeps earlier rows. After a reset to
        ' zero it also shrinks the arrays, which drops stale rows from earlier runs.
        Dim Description As String = Elevation.ToString(System.Globalization.CultureInfo.InvariantCulture)
        ReDim Preserve m_Descriptions(NumberEntries)
        ReDim Preserve m_Volumes(NumberEntries)
        ReDim Preserve m_Areas(NumberEntries)
        ' In drawings with feet units, areas are divided by 9 (square feet per square yard) and
        ' volumes by 27 (cubic feet per cubic yard), so results are stored in yards. Example: 2700
        ' cubic feet is stored as 100. Other unit settings store the values unchanged.
        If Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument.Settings.DrawingSettings.UnitZoneSettings.DrawingUnits = Autodesk.Civil.Settings.DrawingUnitType.Feet Then
            m_Descriptions(NumberEntries) = Description
            m_Areas(NumberEntries) = Area / (3 * 3)
            m_Volumes(NumberEntries) = Volume / (3 * 3 * 3)
        Else
            m_Descriptions(NumberEntries) = Description
            m_Areas(NumberEntries) = Area
            m_Volumes(NumberEntries) = Volume
        End If
        NumberEntries = NumberEntries + 1
    End Sub

    ''' <summary>
    ''' Returns Nothing when the pick is cancelled; otherwise it passes the picked entity to
    ''' Util.GetVectexListFromPline to get the flat x,y,z vertex array.
    ''' </summary>
    Private Function GetVertiiFromUserSelectedPolyline(ByRef ed As Editor) As Double()

        Dim ObjId As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ObjId = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null

        Dim options As Autodesk.AutoCAD.EditorInput.PromptEntityOptions
        options = New Autodesk.AutoCAD.EditorInput.PromptEntityOptions(vbCrLf & "Please pick boundary pline:")
        options.SetRejectMessage("This is not Polyline/LWPolyline.")
        ' The second argument makes the filter exact, so only these two polyline classes can be
        ' picked; 3D polylines are rejected with the message above.
        options.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.Polyline2d), True)
        options.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.Polyline), True)

        Dim result As Autodesk.AutoCAD.EditorInput.PromptEntityResult
        result = ed.GetEntity(options)

        If result.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            Return Nothing
        End If

        Return Util.GetVectexListFromPline(result.ObjectId)

    End Function

    ''' <summary>
    ''' Same pick as GetVertiiFromUserSelectedPolyline, but it returns a lightweight Polyline, which
    ''' the contour-based outer-polyline routine takes as its boundary.
    ''' </summary>
    Private Function GetUserSelectedPolyline(ByRef ed As Editor) As Polyline

        Dim ObjId As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ObjId = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null

        Dim options As Autodesk.AutoCAD.EditorInput.PromptEntityOptions
        options = New Autodesk.AutoCAD.EditorInput.PromptEntityOptions(vbCrLf & _
            "Please pick boundary pline:")
        options.SetRejectMessage("This is not Polyline/LWPolyline.")
        options.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.Polyline2d), True)
        options.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.Polyline), True)

        Dim result As Autodesk.AutoCAD.EditorInput.PromptEntityResult
        result = ed.GetEntity(options)

        If result.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            Return Nothing
        End If

        ObjId = result.ObjectId

        ' An old-style 2D polyline is copied into a new in-memory lightweight polyline.
        ' ConvertFrom with False keeps the drawing's original entity in place, and a lightweight
        ' polyline is returned as it is.
        If ObjId.ObjectClass.Name.ToUpper = "ACDB2DPOLYLINE" Then
            Dim ply As Polyline
            ply = New Polyline

            Dim ply2D As Autodesk.AutoCAD.DatabaseServices.Polyline2d
            ply2D = TryCast(ObjId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead),  _
                    Autodesk.AutoCAD.DatabaseServices.Polyline2d)
            ply.ConvertFrom(ply2D, False)
            GetUserSelectedPolyline = ply
        Else
            GetUserSelectedPolyline = TryCast(ObjId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead),  _
                                        Autodesk.AutoCAD.DatabaseServices.Polyline)
        End If

    End Function

    ''' <summary>
    ''' Finds the TIN named in the second surface list; when several surfaces share that name, the
    ''' last match wins. Returns Nothing when no such surface exists.
    ''' </summary>
    Private Function GetBoundaryPointsFromSurface(ByRef ed As Editor) As Double()

        g_odocument = ceApp.AeccCOMApp.ActiveDocument.Database
        Dim oTinSurface As AECCLAND.AeccTinSurface
        For Each mySurface As AECCLAND.AeccSurface In g_odocument.Surfaces
            If mySurface.Name = cboSurface2.Text Then
                oTinSurface = CType(mySurface, AECCLAND.AeccTinSurface)
            End If
        Next
        If oTinSurface Is Nothing Then Return Nothing

        Dim byvalue As Object()
        ' ExtractBorder returns an array of the drawing entities created for the border.
        byvalue = oTinSurface.ExtractBorder(1)

        ' Only a border made of exactly one entity is used. Its hex handle string is parsed to a
        ' Handle and then to an ObjectId, and the ObjectId goes to Util.GetVectexListFromPline.
        If UBound(byvalue) = 0 Then

            Dim sh As Autodesk.AutoCAD.Interop.Common.AcadEntity = byvalue(0)
            Return Util.GetVectexListFromPline(Autodesk.AutoCAD.ApplicationServices.Core.Application. _
                    DocumentManager.MdiActiveDocument.Database.GetObjectId(False, New Autodesk.AutoCAD.DatabaseServices.Handle(Convert.ToInt64(sh.Handle, 16)), 0))
        Else
            ' Any other border result falls back to a rectangle that the user picks corner by
            ' corner; cancelling either prompt returns Nothing.
            MsgBox("Unable to get the boundary of the desired surface. " & _
                   "You will be prompted to select the lower left and upper right of the region " & _
                   "to process instead")

            Dim ptBottomLeft As Autodesk.AutoCAD.Geometry.Point3d
            Dim ptUpperRight As Autodesk.AutoCAD.Geometry.Point3d

            Dim ppr_ptBottomLeft As Autodesk.AutoCAD.EditorInput.PromptPointResult
            Dim ppro_ptUpperRight As Autodesk.AutoCAD.EditorInput.PromptCornerOptions
            Dim ppr_ptUpperRight As Autodesk.AutoCAD.EditorInput.PromptPointResult
            Dim ppo_ptBottomLeft As Autodesk.AutoCAD.EditorInput.PromptPointOptions

            ppo_ptBottomLeft = New Autodesk.AutoCAD.EditorInput.PromptPointOptions(vbCrLf & _
                "Please pick bottom left of area to process:")
            ppr_ptBottomLeft = ed.GetPoint(ppo_ptBottomLeft)

            If ppr_ptBottomLeft.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                Return Nothing
            End If

            ptBottomLeft = ppr_ptBottomLeft.Value
            ppro_ptUpperRight = New Autodesk.AutoCAD.EditorInput.PromptCornerOptions(vbCrLf & _
                "Please pick upper right of area to process", ptBottomLeft)
            ppr_ptUpperRight = ed.GetCorner(ppro_ptUpperRight)
            If ppr_ptUpperRight.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                Return Nothing
            End If
            ptUpperRight = ppr_ptUpperRight.Value
            ' The rectangle runs bottom-left, bottom-right, upper-right, upper-left, and every
            ' corner takes the Z of the first pick. Example: picks (0,0,5) and (10,20,7) give
            ' (0,0,5), (10,0,5), (10,20,5) and (0,20,5) as twelve values.
            Return (New List(Of Double) From {ptBottomLeft.X, ptBottomLeft.Y, ptBottomLeft.Z, ptUpperRight.X, ptBottomLeft.Y, ptBottomLeft.Z, ptUpperRight.X, ptUpperRight.Y, ptBottomLeft.Z, ptBottomLeft.X, ptUpperRight.Y, ptBottomLeft.Z}).ToArray
        End If

    End Function

    ''' <summary>
    ''' Creates a TIN that uses the drawing's first surface style and first layer, then defines it
    ''' by a closed 3D polyline on the boundary at a single elevation, so the surface is a flat
    ''' plane clipped to the boundary.
    ''' </summary>
    Private Function CreateTempSurface(ByVal SurfaceElevation As Double, ByVal dBoundaryPoints As Double()) As AECCLAND.AeccTinSurface

        Dim oTinSurfaceCreationData As AECCLAND.AeccTinCreationData
        Dim oTinSurface As AECCLAND.AeccTinSurface

        oTinSurfaceCreationData = New AECCLAND.AeccTinCreationData
        oTinSurfaceCreationData.Name = "Temporary Surface"
        oTinSurfaceCreationData.Description = "Pond Stage Storage Surface"
        oTinSurfaceCreationData.Style = g_odocument.SurfaceStyles().Item(0).Name
        oTinSurfaceCreationData.Layer = g_odocument.Layers.Item(0).Name
        oTinSurfaceCreationData.BaseLayer = g_odocument.Layers.Item(0).Name
        ' Surfaces are looked up by name later, so this name is what CreateTempVolumeSurface
        ' receives as its second surface.
        oTinSurface = g_odocument.Surfaces.AddTinSurface(oTinSurfaceCreationData)

        ' Sets every third value (indexes 2, 5, 8 and so on), which is each vertex's Z. Arrays are
        ' reference types, so the caller's array is changed in place even though it is passed
        ' ByVal.
        For i As Integer = LBound(dBoundaryPoints) + 2 To UBound(dBoundaryPoints) Step 3
            dBoundaryPoints(i) = SurfaceElevation
        Next

        Dim o3DPolyline As Autodesk.AutoCAD.Interop.Common.Acad3DPolyline
        o3DPolyline = g_odocument.ModelSpace.Add3DPoly(dBoundaryPoints)
        o3DPolyline.Closed = True

        Dim oEntities(0) As Autodesk.AutoCAD.Interop.Common.AcadEntity
        oEntities(0) = o3DPolyline
        oTinSurface.Breaklines.AddStandardBreakline(oEntities, "Sample Standard Break", 1.0)
        ' Adding the polyline as a clip boundary keeps the plane from extending beyond the
        ' outline. If this fails, the error is ignored and the surface stays defined by the
        ' breakline alone.
        Try
            oTinSurface.Boundaries.Add(o3DPolyline, "SurfaceBoundary", AECCLAND.AeccBoundaryType.aeccBoundaryDataClip, True, 1.0)
        Catch

        End Try


        CreateTempSurface = oTinSurface


    End Function

    ''' <summary>
    ''' Builds a volume surface that uses the selected ground as base and the temporary plane as
    ''' comparison, on the first layer and the first surface style. Both surfaces are found by name.
    ''' </summary>
    Private Function CreateTempVolumeSurface(ByVal Surface1 As String, ByVal Surface2 As String)
        Dim oTinVolumeSurfaceCreationData As AECCLAND.AeccTinVolumeCreationData
        Dim TINVolBase As AECCLAND.AeccTinSurface
        Dim TINVolComparison As AECCLAND.AeccTinSurface

        oTinVolumeSurfaceCreationData = New AECCLAND.AeccTinVolumeCreationData
        TINVolBase = g_odocument.Surfaces.Item(Surface1)
        TINVolComparison = g_odocument.Surfaces.Item(Surface2)
        oTinVolumeSurfaceCreationData.BaseSurface = TINVolBase
        oTinVolumeSurfaceCreationData.ComparisonSurface = TINVolComparison
        oTinVolumeSurfaceCreationData.Name = "Temporary Volume Surface"
        oTinVolumeSurfaceCreationData.Description = "Pond Stage Storage Surface"
        oTinVolumeSurfaceCreationData.Layer = g_odocument.Layers().Item(0).Name
        oTinVolumeSurfaceCreationData.BaseLayer = g_odocument.Layers().Item(0).Name
        oTinVolumeSurfaceCreationData.Style = g_odocument.SurfaceStyles.Item(0).Name
        CreateTempVolumeSurface = g_odocument.Surfaces.AddTinVolumeSurface(oTinVolumeSurfaceCreationData)

    End Function

    ''' <summary>
    ''' Sums the plan area where the volume surface's elevation difference is zero or above.
    ''' OutputTriangles holds nine values per triangle (three x,y,z vertices); each triangle is
    ''' clipped to its non-negative part and the area of that part is added.
    ''' </summary>
    Private Function SurfaceAreaAtZero(ByVal oTinVolumeSurface As AECCLAND.AeccTinVolumeSurface) As Double
        Dim Vertices(8) As Double
        Dim srfAreaAtZero As Double = 0
        Dim i As Long
        Dim OutputTriangles() As Double = oTinVolumeSurface.OutputTriangles
        Dim returnedSurface

        ' Steps through the array nine values at a time, one triangle per pass; the array length
        ' is assumed to be a multiple of nine.
        For i = LBound(OutputTriangles) To UBound(OutputTriangles) Step 9
            Vertices(0) = OutputTriangles(i)
            Vertices(1) = OutputTriangles(i + 1)
            Vertices(2) = OutputTriangles(i + 2)
            Vertices(3) = OutputTriangles(i + 3)
            Vertices(4) = OutputTriangles(i + 4)
            Vertices(5) = OutputTriangles(i + 5)
            Vertices(6) = OutputTriangles(i + 6)
            Vertices(7) = OutputTriangles(i + 7)
            Vertices(8) = OutputTriangles(i + 8)

            returnedSurface = ProjectTriangle(Vertices)


            ' ProjectTriangle returns -1, which is not an array, when fewer than three points
            ' remain; such triangles add nothing.
            If (IsArray(returnedSurface)) Then

                Dim returnedValue As Double
                Select Case UBound(returnedSurface)

                    Case 5 ' the projected part is a triangle


                        Dim x0 As Double = returnedSurface(0)
                        Dim y0 As Double = returnedSurface(1)
                        Dim x1 As Double = returnedSurface(2)
                        Dim y1 As Double = returnedSurface(3)
                        Dim x2 As Double = returnedSurface(4)
                        Dim y2 As Double = returnedSurface(5)
                        ' Shoelace formula for a triangle. Example: (0,0), (2,0), (0,2) gives
                        ' (0*(0-2) + 2*(2-0) + 0*(0-0))/2 = 2.
                        returnedValue = (x0 * (y1 - y2) + x1 * (y2 - y0) + x2 * (y0 - y1)) / 2
                        returnedValue = Math.Abs(returnedValue)
                        srfAreaAtZero = srfAreaAtZero + returnedValue

                    Case 7 ' the triangle is projected into a quadrilateral
                        Dim x0 As Double = returnedSurface(0)
                        Dim y0 As Double = returnedSurface(1)
                        Dim x1 As Double = returnedSurface(2)
                        Dim y1 As Double = returnedSurface(3)
                        Dim x2 As Double = returnedSurface(4)
                        Dim y2 As Double = returnedSurface(5)
                        Dim x3 As Double = returnedSurface(6)
                        Dim y3 As Double = returnedSurface(7)
                        ' Shoelace formula for four points. It holds because ProjectTriangle emits
                        ' points in boundary order. Example: (0,0), (2,0), (1,1), (0,1) gives (0 +
                        ' 2 + 1 + 0)/2 = 1.5.
                        returnedValue = (x0 * y1 - y0 * x1 + (x1 * y2 - y1 * x2) + (x2 * y3 - y2 * x3) + (x3 * y0 - y3 * x0)) / 2
                        returnedValue = Math.Abs(returnedValue)
                        srfAreaAtZero = srfAreaAtZero + returnedValue
                End Select

            End If
        Next
        Return srfAreaAtZero
    End Function



    ''' <summary>
    ''' Clips one triangle to its z &gt;= 0 part and returns that part's plan x,y values. It walks
    ''' the triangle's edges in the order vertex 0, edge 0-1, vertex 1, edge 1-2, vertex 2, edge
    ''' 2-0, which keeps the output in boundary order. Vertices at or above zero are kept, and an
    ''' edge whose ends have strictly opposite signs contributes its zero crossing.
    ''' </summary>
    Public Function ProjectTriangle(ByVal TriangeVertices() As Double)
        Dim TriangeVerticesReturn() As Double
        ' point-1-vertix  - the lowest one
        ' point-3-vertix  - the highest one
        Dim DownPoint(2) As Double
        Dim InterPoint(2) As Double
        Dim UpPoint(2) As Double
        Dim ZeroXYPoint() As Double
        ' i is the upper bound of the output array; each kept point adds 2 to it, so 3 points give
        ' 5 and 4 points give 7.
        Dim i As Long = -1    ' setup the index of valid points found    - no points so far
        DownPoint(0) = TriangeVertices(0)
        DownPoint(1) = TriangeVertices(1)
        DownPoint(2) = TriangeVertices(2)
        InterPoint(0) = TriangeVertices(3)
        InterPoint(1) = TriangeVertices(4)
        InterPoint(2) = TriangeVertices(5)
        UpPoint(0) = TriangeVertices(6)
        UpPoint(1) = TriangeVertices(7)
        UpPoint(2) = TriangeVertices(8)

        ' Example: the vertices (0,0,1), (2,0,1) and (0,2,-1) keep (0,0) and (2,0), then add
        ' crossings at (1,1) and (0,1). That makes a quadrilateral with area 1.5, which is the
        ' full triangle's area of 2 minus the submerged corner of 0.5.
        If (DownPoint(2) >= 0.0) Then
            ' the point is above the surface -> add into the output 
            i = i + 2
            ReDim Preserve TriangeVerticesReturn(i)
            TriangeVerticesReturn(UBound(TriangeVerticesReturn) - 1) = DownPoint(0)   'x
            TriangeVerticesReturn(UBound(TriangeVerticesReturn)) = DownPoint(1)   'y
        End If


        ' the Down point is under the surface and the Middle one is above 
        ' OR
        ' The Down point is above the surface and the Middle one is under 
        ' -> find point_x_y_at_zero
        If ((DownPoint(2) < 0.0 And InterPoint(2) > 0.0) Or (DownPoint(2) > 0.0 And InterPoint(2) < 0.0)) Then

            ' The crossing is taken only when the signs are strictly opposite, so the
            ' interpolation never divides by a zero elevation difference. A vertex exactly at zero
            ' is kept once, as a vertex.
            ZeroXYPoint = FindPointAtZeroElev(DownPoint(0), DownPoint(1), DownPoint(2), InterPoint(0), InterPoint(1), InterPoint(2))
            i = i + 2
            ReDim Preserve TriangeVerticesReturn(i)
            TriangeVerticesReturn(UBound(TriangeVerticesReturn) - 1) = ZeroXYPoint(0)   'x
            TriangeVerticesReturn(UBound(TriangeVerticesReturn)) = ZeroXYPoint(1)   'y
        End If

        ' the Middle point is above the surface -> add into the output
        If (InterPoint(2) >= 0.0) Then
            i = i + 2
            ReDim Preserve TriangeVerticesReturn(i)
            TriangeVerticesReturn(UBound(TriangeVerticesReturn) - 1) = InterPoint(0)   'x
            TriangeVerticesReturn(UBound(TriangeVerticesReturn)) = InterPoint(1)   'y
        End If


        ' the Middle point is under the surface and the UP one is above 
        ' OR
        ' The Middle point is above the surface and the Up one is under 
        ' -> find point_x_y_at_zero
        If ((InterPoint(2) < 0.0 And UpPoint(2) > 0.0) Or (InterPoint(2) > 0.0 And UpPoint(2) < 0.0)) Then

            ZeroXYPoint = FindPointAtZeroElev(InterPoint(0), InterPoint(1), InterPoint(2), UpPoint(0), UpPoint(1), UpPoint(2))
            i = i + 2
            ReDim Preserve TriangeVerticesReturn(i)
            TriangeVerticesReturn(UBound(TriangeVerticesReturn) - 1) = ZeroXYPoint(0)   'x
            TriangeVerticesReturn(UBound(TriangeVerticesReturn)) = ZeroXYPoint(1)   'y
        End If
        ' the High point is above the surface -> add into the output
        If (UpPoint(2) >= 0.0) Then
            i = i + 2
            ReDim Preserve TriangeVerticesReturn(i)
            TriangeVerticesReturn(UBound(TriangeVerticesReturn) - 1) = UpPoint(0)   'x
            TriangeVerticesReturn(UBound(TriangeVerticesReturn)) = UpPoint(1)   'y
        End If
        ' the High point is under the surface and the Down one is above 
        ' OR
        ' The High point is above the surface and the Down one is under 
        ' -> find point_x_y_at_zero
        If ((UpPoint(2) < 0.0 And DownPoint(2) > 0.0) Or (UpPoint(2) > 0.0 And DownPoint(2) < 0.0)) Then
            ZeroXYPoint = FindPointAtZeroElev(UpPoint(0), UpPoint(1), UpPoint(2), DownPoint(0), DownPoint(1), DownPoint(2))
            i = i + 2
            ReDim Preserve TriangeVerticesReturn(i)
            TriangeVerticesReturn(UBound(TriangeVerticesReturn) - 1) = ZeroXYPoint(0)   'x
            TriangeVerticesReturn(UBound(TriangeVerticesReturn)) = ZeroXYPoint(1)   'y
        End If

        ' Fewer than three points means nothing above zero, or a single touching point or edge,
        ' which has no area. Clipping a triangle by a plane gives at most four points, so the
        ' caller handles only upper bounds 5 and 7.
        If ((i >= 5)) Then
            ProjectTriangle = TriangeVerticesReturn
        Else
            ProjectTriangle = -1
        End If

    End Function

    ''' <summary>
    ''' Linear interpolation along the edge to the point where z reaches zero; the fraction of the
    ''' way from point 0 is -z0/(z1-z0). Example: z0 = 1 and z1 = -1 give 0.5, the midpoint. The
    ''' caller must ensure z0 and z1 differ.
    ''' </summary>
    Private Function FindPointAtZeroElev(ByVal x0 As Double, ByVal y0 As Double, ByVal z0 As Double, ByVal x1 As Double, _
                    ByVal y1 As Double, ByVal z1 As Double) As Double()
        ' find point_x_y_at_zero
        Dim ZeroXYPoint(2) As Double

        ZeroXYPoint(0) = x0 + -1.0 * z0 * ((x1 - x0) / (z1 - z0))
        ZeroXYPoint(1) = y0 + -1.0 * z0 * ((y1 - y0) / (z1 - z0))
        ZeroXYPoint(2) = 0.0

        Return ZeroXYPoint
    End Function

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        'Process pond
        'Make sure we can continue
        If Not IsNumeric(txtStart.Text) Then
            ' Each check returns early and leaves the form open, so the user can correct the
            ' value.
            MsgBox("The From elevation must be a valid number")
            Exit Sub
        End If

        If Not IsNumeric(txtEnd.Text) Then
            MsgBox("The End elevation must be a valid number")
            Exit Sub
        End If

        ' The increment must be nonzero, because a For loop with Step 0 would never end in either
        ' processing loop.
        If Not IsNumeric(txtIncrement.Text) OrElse CDbl(txtIncrement.Text) = 0 Then
            MsgBox("The Increment must be a valid nonzero number")
            Exit Sub
        End If

        'Save form data
        _UserClosedwithOKButton = True

        ' The form is hidden before the calculation, and DoEvents lets the hide take effect so the
        ' drawing is free for the point and entity prompts.
        Me.Hide()
        System.Windows.Forms.Application.DoEvents()
        If DataOnly_or_Run <> "DataOnly" Then
            Call PondStageStorage()
        End If

    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' Clearing the flag makes Formdata return Nothing, which tells the caller the dialog was
        ' cancelled.
        _UserClosedwithOKButton = False
        Me.Hide()
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Dim cdb As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg

        Try
            ' Looks up the help file through the host's search paths. Any failure, including a
            ' missing file, is caught and simply shows no help.
            Dim sHelpFile As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", cdb, FindFileHint.Default)
            Help.ShowHelp(cmdHelp, sHelpFile, "Pond_Volumes.htm")
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Choosing the ground surface presets the start and end fields to its lowest and highest
    ''' elevations and mirrors the name into the boundary-surface list.
    ''' </summary>
    Private Sub cboSurface_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSurface.SelectedIndexChanged

        NumberEntries = 0
        g_odocument = ceApp.AeccCOMApp.ActiveDocument.Database
        For Each mySurface As AECCLAND.AeccSurface In g_odocument.Surfaces
            If mySurface.Name = cboSurface.Text Then
                txtStart.Text = mySurface.Statistics.MinElevation.ToString
                txtEnd.Text = mySurface.Statistics.MaxElevation.ToString
            End If
        Next
        ' Makes the surface border the default boundary for the surface just chosen; the user can
        ' still change the second list.
        cboSurface2.Text = cboSurface.Text

    End Sub

    ''' <summary>
    ''' Repeats the prompt until a surface is picked that converts to a COM TIN surface. A cancelled
    ''' or failed prompt ends the loop and leaves the list unchanged.
    ''' </summary>
    Private Sub cmdSelectSurface_Click(sender As Object, e As EventArgs) Handles cmdSelectSurface.Click
        Dim myEntityId As ObjectId
        Dim PointEntAcedGetEntity As PromptEntityResult
        Dim oPointEntity As AECCLAND.AeccTinSurface
        Dim ed As Editor
        Dim SelectionMade As Boolean

        SelectionMade = False

        While Not SelectionMade
            ed = cApplication.DocumentManager.MdiActiveDocument.Editor

            ' The entity pick is restricted to the class name AeccDbSurfaceTin.
            PointEntAcedGetEntity = GetEntityHelper.GetEntity(New PromptEntityOptions(vbLf & "Please select a surface:"), ed, "AeccDbSurfaceTin")

            If PointEntAcedGetEntity.Status <> PromptStatus.OK Then
                Exit While
            End If

            myEntityId = PointEntAcedGetEntity.ObjectId

            Try
                ' Converts the .NET ObjectId to the COM object through its raw pointer. A failed
                ' conversion is caught, and the loop prompts again.
                oPointEntity = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(myEntityId.OldIdPtr)
                cboSurface2.Text = oPointEntity.Name
                SelectionMade = True
            Catch ex As System.Exception
                'nothing
            End Try
        End While

    End Sub

    ''' <summary>
    ''' Copies stored settings into the controls. Each key is optional, and a missing group leaves
    ''' that control's current value. The keys must match those written by SaveFormData.
    ''' </summary>
    Private Sub LoadFormData()
        Dim ThisGroup As ResultBuffer

        If _FormData IsNot Nothing Then
            ThisGroup = ceResultBuffer.GetGroup(_FormData, "surface")
            If ThisGroup IsNot Nothing Then
                cboSurface.Text = CStr(ThisGroup.AsArray(0).Value)
            End If

            ThisGroup = ceResultBuffer.GetGroup(_FormData, "fromelevation")
            If ThisGroup IsNot Nothing Then
                txtStart.Text = CStr(ThisGroup.AsArray(0).Value)
            End If

            ThisGroup = ceResultBuffer.GetGroup(_FormData, "toelevation")
            If ThisGroup IsNot Nothing Then
                txtEnd.Text = CStr(ThisGroup.AsArray(0).Value)
            End If

            ThisGroup = ceResultBuffer.GetGroup(_FormData, "elevationincrement")
            If ThisGroup IsNot Nothing Then
                txtIncrement.Text = CStr(ThisGroup.AsArray(0).Value)
            End If

            ThisGroup = ceResultBuffer.GetGroup(_FormData, "includesurfacearea")
            If ThisGroup IsNot Nothing Then
                chkInclSurfaceArea.Checked = CBool(ThisGroup.AsArray(0).Value)
            End If

            ThisGroup = ceResultBuffer.GetGroup(_FormData, "pondboundarymethod")
            If ThisGroup IsNot Nothing Then
                ' Only the exact value "selectpline" selects the polyline method and clears the
                ' boundary surface. Any other value selects the surface-border method and restores
                ' the saved boundary surface name.
                If ThisGroup.AsArray(0).Value = "selectpline" Then
                    optSelPline.Checked = True
                    cboSurface2.Text = ""
                Else
                    optMinMax.Checked = True
                    ThisGroup = ceResultBuffer.GetGroup(_FormData, "pondboundarysurface")
                    If ThisGroup IsNot Nothing Then
                        cboSurface2.Text = CStr(ThisGroup.AsArray(0).Value)
                    End If
                End If
            End If

            ThisGroup = ceResultBuffer.GetGroup(_FormData, "exportdatatocsv")
            If ThisGroup IsNot Nothing Then
                chkExportData2CSV.Checked = CBool(ThisGroup.AsArray(0).Value)
            End If

            ThisGroup = ceResultBuffer.GetGroup(_FormData, "exportdatatocsvfile")
            If ThisGroup IsNot Nothing Then
                txtExportData2CSV.Text = CStr(ThisGroup.AsArray(0).Value)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Writes the controls into a new buffer only after OK; otherwise the buffer becomes Nothing.
    ''' The elevations and increment are stored as decimals, so the fields must hold numbers, which
    ''' cmdOK_Click has checked.
    ''' </summary>
    Private Sub SaveFormData()

        If Not _UserClosedwithOKButton Then
            _FormData = Nothing
            Exit Sub
        End If

        'if reached, we are save the form state
        _FormData = New ResultBuffer

        ' Order and keys here mirror LoadFormData. An empty boundary surface name is stored for
        ' the polyline method so both keys always exist.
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
    ''' Asks for an insertion point and draws a table with a title row, a header row and one row per
    ''' entry, with 3 columns when area is included and 2 otherwise. If the prompt is cancelled, no
    ''' table is made.
    ''' </summary>
    Public Sub CreateTable(ByVal IncludeSurfaceArea As Boolean)
        Dim oPointResult As PromptPointResult
        Dim Location As Point3d
        Dim i As Long
        Dim oTable As Autodesk.AutoCAD.Interop.Common.AcadTable
        Dim oPromptPoint As PromptPointOptions
        Dim ed As Editor

        ed = cApplication.DocumentManager.MdiActiveDocument.Editor
        oPromptPoint = New PromptPointOptions(vbCrLf & _
            "Please where to place the table:")
        oPointResult = ed.GetPoint(oPromptPoint)

        If oPointResult.Status <> PromptStatus.OK Then
            Exit Sub
        End If

        Location = oPointResult.Value
        Dim autoDoc As Autodesk.AutoCAD.Interop.AcadDocument = CType(ceApp.AcadCOMApp, Autodesk.AutoCAD.Interop.AcadApplication).ActiveDocument


        Dim oMspace As Autodesk.AutoCAD.Interop.Common.AcadModelSpace

        oMspace = autoDoc.ModelSpace

        ' AddTable takes the insertion point, rows, columns, row height 6 and column width 19.
        ' Example: 5 entries with area give a 7 by 3 table.
        oTable = oMspace.AddTable(New Double() {Location.X, Location.Y, Location.Z}, NumberEntries + 2, If(IncludeSurfaceArea, 3, 2), 6, 19)

        ' Regeneration is suppressed while cells are filled, so the table is rebuilt once at the
        ' end rather than after every SetText.
        oTable.RegenerateTableSuppressed = True
        oTable.SetText(0, 0, "Pond Stage Storage Analysis")
        oTable.SetText(1, 0, "Elevation")
        oTable.SetText(1, 1, "Volume")
        If IncludeSurfaceArea Then
            oTable.SetText(1, 2, "Area")
        End If

        ' Volumes are rounded to the drawing's ambient volume precision, while areas below are
        ' rounded to whole units.
        Dim dPrecision As Integer = g_odocument.Settings.DrawingSettings.AmbientSettings.VolumeSettings.Precision.Value

        For i = 0 To NumberEntries - 1
            oTable.SetText(i + 2, 0, m_Descriptions(i))
            oTable.SetText(i + 2, 1, Math.Round(m_Volumes(i), dPrecision))
            If IncludeSurfaceArea Then
                oTable.SetText(i + 2, 2, Math.Round(m_Areas(i)))
            End If
        Next
        ' The first argument is a row-type mask: title rows get height 3, header rows 2 and data
        ' rows 2.
        oTable.SetTextHeight(2, 3)
        oTable.SetTextHeight(4, 2)
        oTable.SetTextHeight(1, 2)
        oTable.Height = 80


        oTable.RegenerateTableSuppressed = False
    End Sub

    ''' <summary>
    ''' Writes the rows to a CSV file and replaces any existing file at that path. The header always
    ''' lists three columns; when area was not computed, the Area column holds 0.
    ''' </summary>
    Private Sub WriteData(ByVal Filename As String)
        Dim File As System.IO.StreamWriter
        Dim i As Integer
        Dim dPrecision As Integer

        dPrecision = g_odocument.Settings.DrawingSettings.AmbientSettings.VolumeSettings.Precision.Value
        File = New System.IO.StreamWriter(Filename)
        File.WriteLine("Pond Stage Storage Analysis")
        File.WriteLine("Elevation,Volume,Area")
        For i = 0 To NumberEntries - 1
            ' Invariant culture keeps the decimal separator a dot, so it cannot clash with the
            ' comma delimiter on systems that use a decimal comma.
            File.WriteLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1},{2}", m_Descriptions(i), Math.Round(m_Volumes(i), dPrecision), Math.Round(m_Areas(i))))
        Next
        File.Close()

    End Sub

    Private Sub chkExportData2CSV_CheckedChanged(sender As Object, e As EventArgs) Handles chkExportData2CSV.CheckedChanged
        'enable?
        txtExportData2CSV.Enabled = chkExportData2CSV.Checked
        ' The path field and the browse button are usable only while export is checked.
        cmdBrowse.Enabled = chkExportData2CSV.Checked
    End Sub


    Private Sub cmdBrowse_Click(sender As Object, e As EventArgs) Handles cmdBrowse.Click
        Dim SaveFileDialog1 As New SaveFileDialog()

        SaveFileDialog1.Filter = "Data Export CSV File(*.csv)|*.csv"
        SaveFileDialog1.Title = "Please specify your settings file:"
        SaveFileDialog1.DefaultExt = ".csv"
        ' The path changes only when the dialog is confirmed; cancelling keeps the previous path.
        If SaveFileDialog1.ShowDialog = DialogResult.OK Then
            txtExportData2CSV.Text = SaveFileDialog1.FileName
        End If
        SaveFileDialog1.Dispose()
        SaveFileDialog1 = Nothing
    End Sub
    ''' <summary>
    ''' Contour-based variant. At each stage it extracts contours, keeps the closed contour that
    ''' contains the bottom-of-basin point, and records its area and the slice volume between it and
    ''' the previous kept contour by the average end-area rule.
    ''' </summary>
    Private Sub ProcessSurfaceViaNETFromBottomPoint()
        Dim Prior_runArea As Double = 0

        Dim TinSurface As TinSurface
        Dim Increment As Double
        Dim FromElev As Double
        Dim ToElev As Double
        Dim CurrElev As Double
        Dim Area As Double
        Dim Volume As Double

        ' Resolves the surface named in the first list to a .NET TinSurface; TryCast gives Nothing
        ' if the object is not a TIN.
        TinSurface =
            TryCast(CivilDocumentExtensions.GetSurfaceObjIdByName(
                                   Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument, cboSurface.Text).GetObject _
            (OpenMode.ForRead), TinSurface)
        Increment = CDbl(txtIncrement.Text)
        Area = 0.0

        PickBottomOfBasinPoint()

        FromElev = CDbl(txtStart.Text)
        ToElev = CDbl(txtEnd.Text)

        Dim contourObjIds As ObjectIdCollection

        For CurrElev = FromElev To ToElev Step Increment

            ' Contours are created as drawing polylines, so each one is erased after it has been
            ' inspected.
            contourObjIds = TinSurface.ExtractContoursAt(CurrElev)
            For Each eId As ObjectId In contourObjIds
                Dim poly As Polyline

                poly = CType _
                    (eId.GetObject(OpenMode.ForWrite), Polyline)

                ' An open contour (start and end points differ) cannot enclose the basin, so it is
                ' erased and skipped.
                If poly.StartPoint <> poly.EndPoint Then poly.Erase() : Continue For

                poly.Closed = True
                'Deep compare and see if the polyline is within basin
                'If so, get the area of it.
                If PolylineExtensions.IsPointInside(poly, New Point3d(BottomOfBasinPoint.X, BottomOfBasinPoint.Y, CurrElev)) Then
                    ' A row is added only when a contour encloses the point, so elevations without
                    ' such a contour produce no row. If several closed contours enclose it, each
                    ' adds a row.
                    Area = poly.Area
                    ' The first kept contour has no lower contour to pair with, so its slice
                    ' volume is 0.
                    If Prior_runArea = 0 Then
                        Volume = 0.0
                    Else
                        ' Average end-area slice volume, not a running total. Example: areas 100
                        ' and 300 with an increment of 2 give (100 + 300)/2 * 2 = 400.
                        Volume = (Prior_runArea + Area) / 2 * Increment
                    End If
                    AddEntry(Math.Round(CurrElev, 8), poly.Area, Volume)
                    Prior_runArea = Area
                End If

                ' Erasing here also covers contours that do not enclose the point, so every closed
                ' contour is removed after the test.
                poly.Erase()

            Next

        Next

        CreateTable(chkInclSurfaceArea.Checked)
        If chkExportData2CSV.Checked Then
            WriteData(txtExportData2CSV.Text)
        End If

    End Sub

    ''' <summary>
    ''' Prompts for the basin point inside a transaction. Cancel leaves immediately, a result of OK
    ''' stores the point, and any other status keeps the previous value, which may still be NaN.
    ''' </summary>
    Private Sub PickBottomOfBasinPoint()
        'BottomOfBasinPoint
        Using tx As Transaction = cApplication.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction
            Try
                Dim ppr As PromptPointResult = cApplication.DocumentManager.MdiActiveDocument.Editor.GetPoint(vbCrLf & _
                    "Pick Point at Bottom of Basin: ")
                If ppr.Status = PromptStatus.Cancel Then Exit Sub

                If ppr.Status = PromptStatus.OK Then
                    BottomOfBasinPoint = ppr.Value
                End If

            Catch ex As System.Exception
                'catching graphics screen shift
            End Try
        End Using

    End Sub

    Private Sub ProcessSurfaceViaNETFromOuterPolyline(ByRef bndryPoly As Polyline)

        'verify we have a polyline
        If bndryPoly Is Nothing Then Exit Sub

        ' Outer-polyline variant. At each stage it sums the areas of all closed contours inside
        ' the boundary polyline and records the slice volume between consecutive sums by the
        ' average end-area rule.
        Dim TinSurface As TinSurface
        Dim ObjIdTinSurface As ObjectId
        Dim Increment As Double
        Dim FromElev As Double
        Dim ToElev As Double
        Dim CurrElev As Double
        Dim Area As Double
        Dim Volume As Double
        Dim runArea As Double = 0
        Dim ContourAreas As Double = 0

        ObjIdTinSurface = CivilDocumentExtensions.GetSurfaceObjIdByName(Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument, cboSurface.Text)
        TinSurface = TryCast(ObjIdTinSurface.GetObject(OpenMode.ForRead), TinSurface)

        'if null then get out
        If TinSurface Is Nothing Then Exit Sub

        ' The loop uses the same start, end and increment as the COM path, but without the extra
        ' end-elevation row.
        FromElev = CDbl(txtStart.Text)
        ToElev = CDbl(txtEnd.Text)
        Increment = CDbl(txtIncrement.Text)
        runArea = 0.0

        Dim contourObjIds As ObjectIdCollection

        For CurrElev = FromElev To ToElev Step Increment

            'For each contour, get the area, summing them all up...
            contourObjIds = TinSurface.ExtractContoursAt(CurrElev)
            ' The sum is reset at each elevation, so ContourAreas holds only the current stage's
            ' total.
            ContourAreas = 0
            For Each eId As ObjectId In contourObjIds
                Dim poly As Polyline

                poly = CType _
                    (eId.GetObject(OpenMode.ForWrite), Polyline)

                If poly.StartPoint = poly.EndPoint Then

                    poly.Closed = True
                    'Deep compare and see if the polyline is within basin
                    'If so, get the area of it.

                    Dim WasTouching As Boolean = False
                    Dim AreaWasDerivedFromTouching As Double = 0.0

                    ' IsInside also reports, through its ByRef arguments, whether the contour
                    ' touched the boundary and an area to use in that case.
                    If PolylineExtensions.IsInside(bndryPoly, poly, WasTouching,
                                                  AreaWasDerivedFromTouching) Then
                        Area = poly.Area

                        ' When a contour touches the boundary, the area reported by IsInside
                        ' replaces the contour's own area.
                        If WasTouching = True Then
                            Area = AreaWasDerivedFromTouching
                        End If

                        ContourAreas = ContourAreas + Area
                    End If

                End If
            Next

            'Add it all up...
            Volume = 0.0

            ' Gives a slice volume of 0 on the first stage and after any stage whose total area
            ' was 0, since there is no lower area to average with.
            If runArea = 0 Then
                Volume = 0.0
            Else
                ' Example: a previous total of 500, a current total of 700 and an increment of 0.5
                ' give (500 + 700)/2 * 0.5 = 300.
                Volume = (runArea + ContourAreas) / 2 * Increment
            End If

            'Write a row in the report
            AddEntry(Math.Round(CurrElev, 8), ContourAreas, Volume)

            ' The current total becomes the lower area for the next stage. A row is written at
            ' every elevation here, even when the area is 0.
            runArea = ContourAreas

        Next

        CreateTable(chkInclSurfaceArea.Checked)
        If chkExportData2CSV.Checked Then
            WriteData(txtExportData2CSV.Text)
        End If

    End Sub

End Class 'end class
