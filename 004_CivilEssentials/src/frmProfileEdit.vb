' Loads the PVIs of a Civil 3D profile picked in the drawing into a grid, where the user can edit
' their values, add, delete, insert and move stations, or copy a run of stations to a new profile.
' qF_FullUp_qGL_LsPVI picks the profile through the COM API and wraps each PVI in a qCL_PVIst,
' whose hashtable holds a raw value, display text and status per column key; qF_RefillGrid puts
' that text into rows. Each editing handler writes to the COM PVIs, calls Update, rebuilds
' qGL_LsPVI_E and refills the grid, so row i shows PVI index i. Option Compare Text makes all
' string comparisons here case-insensitive.
Option Compare Text
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Microsoft.Office.Interop
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand


''' <summary>
''' Instance fields hold the profile being edited and the flag lists that tie hashtable keys to grid
''' columns. Shared fields hold the two PVI lists, the picked point and the profile view, so they
''' outlive a single form instance until qF_Clean_qProfileChange resets them.
''' </summary>
Public Class frmProfileEdit

    Private Const qGL_ACAD_VER As String = "AutoCAD.Application.18"
    Private Const qGL_CIVIL3D_VER As String = "AeccXUiLand.AeccApplication.6.0"

    ''' <summary>
    ''' COM handles set by Civil3DObtained. q_FindAllProfiles reads the database and document from
    ''' them, so Civil3DObtained has to succeed first; qF_PickProfile calls it before searching.
    ''' </summary>
    Public g_oCivil3D As AeccApplication
    Public g_oCivil3DDoc As IAeccDocument
    Public g_oCivil3DDb As IAeccDatabase

    ''' <summary>
    ''' Wraps one PVI for the grid. The constructor fills HT with one entry per key in qGL_PVIFlags.
    ''' Each entry is an ArrayList of three items: the raw value (a Double, an enum value or the
    ''' text EMPTY), the display text, and the status string the caller passed in.
    ''' </summary>
    Public Class qCL_PVIst
        Public StObj As AeccProfilePVI
        Public StNo As Integer
        Public StNoStatus As String
        Public StNoOriginal As Integer
        Public CurveType As String
        ''' <summary>
        ''' Keys are the same strings as qGL_PVIFlags. Hashtable.Add raises ArgumentException on a
        ''' repeated key, so each setter can run only once per instance.
        ''' </summary>
        Public HT As New Hashtable
        ''' <summary>
        ''' LoopCounter is the zero-based index in the profile's PVI collection, while StNo is
        ''' one-based, so index 0 is shown as station 1 and the grid row index is StNo minus 1.
        ''' </summary>
        Public Sub New(ByVal CurrentCurve As AeccProfilePVI, ByVal LoopCounter As Integer)

            StNo = LoopCounter + 1
            StNoOriginal = LoopCounter + 1
            StNoStatus = "NonDel"
            StObj = CurrentCurve
            ' One scratch list is reused for every setter. Each setter copies the two items into a
            ' fresh ArrayList of its own, which is why the scratch list can be cleared right after
            ' each call.
            Dim qLt_ArL As New ArrayList

            'Add different hashtable flag for different type of curve
            If TypeOf StObj Is AeccProfilePVICurveAsymmetric Then
                ' Tests run from the specific curve kinds down to the plain PVI, so an object that
                ' matches several TypeOf tests takes the first, more specific branch. CurveType
                ' records which branch ran, and the update handler uses it to choose a cast.
                Dim qLt_Asimetric As AeccProfilePVICurveAsymmetric = DirectCast(StObj, AeccProfilePVICurveAsymmetric)
                CurveType = "Asymmetric"

                ' SetNo runs first in every branch so the station number is present even when a
                ' later property read fails.
                SetNo(StNo, "Enable")

                'PVI Station
                Try
                    ' If reading the COM property raises ArgumentException, nothing has been added
                    ' yet. The Catch then stores EMPTY with status Disabled, and the cell shows
                    ' blank.
                    qLt_ArL.Add(qLt_Asimetric.Station)
                    qLt_ArL.Add("Enable")
                    SetPVIStation(qLt_ArL)
                    qLt_ArL.Clear()
                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Disabled")
                    SetPVIStation(qLt_ArL)
                    qLt_ArL.Clear()
                End Try

                'PVI Elevation
                Try
                    ' The elevation follows the same pattern: the value with Enable when the read
                    ' works, and EMPTY with Disabled when it raises ArgumentException.
                    qLt_ArL.Add(qLt_Asimetric.Elevation)
                    qLt_ArL.Add("Enable")
                    SetPVIElevation(qLt_ArL)
                    qLt_ArL.Clear()
                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Disabled")
                    SetPVIElevation(qLt_ArL)
                    qLt_ArL.Clear()
                End Try

                'Grade In
                Try
                    ' The grades are stored before the grade change. SetGradeChange reads GRADE_IN
                    ' and GRADE_OUT back out of HT, and a missing key would make that lookup fail.
                    qLt_ArL.Add(qLt_Asimetric.GradeIn)
                    qLt_ArL.Add("Enable")
                    SetGradeIn(qLt_ArL)
                    qLt_ArL.Clear()
                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Disabled")
                    SetGradeIn(qLt_ArL)
                    qLt_ArL.Clear()
                End Try

                'Grade Out
                Try
                    qLt_ArL.Add(qLt_Asimetric.GradeOut)
                    qLt_ArL.Add("Enable")
                    SetGradeOut(qLt_ArL)
                    qLt_ArL.Clear()
                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Disabled")
                    SetGradeOut(qLt_ArL)
                    qLt_ArL.Clear()
                End Try

                'Grade Change
                SetGradeChange("Disabled")

                'Profile Curve Type
                Try
                    ' The curve type is kept as the enum value. SetProfileCurveType turns only
                    ' crest and sag into a label.
                    qLt_ArL.Add(qLt_Asimetric.VerticalCurveType)
                    qLt_ArL.Add("Disable")
                    SetProfileCurveType(qLt_ArL)
                    qLt_ArL.Clear()
                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Disabled")
                    SetProfileCurveType(qLt_ArL)
                    qLt_ArL.Clear()
                End Try

                'Profile Curve Length
                Try
                    ' The curve length has to be stored before the K value below, because the
                    ' Calculate request reads PROFILE_CURVE_LENGTH from HT.
                    qLt_ArL.Add(qLt_Asimetric.CurveLength)
                    qLt_ArL.Add("Disable")
                    SetProfileCurveLength(qLt_ArL)
                    qLt_ArL.Clear()
                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Disabled")
                    SetProfileCurveLength(qLt_ArL)
                    qLt_ArL.Clear()
                End Try


                'Profile K value
                qLt_ArL.Add("Calculate")
                ' The text Calculate asks SetProfileKValue to derive K from the curve length and
                ' the two grades already in HT. The asymmetric object's own properties are not
                ' read for K.
                qLt_ArL.Add("Disable")
                SetProfileKValue(qLt_ArL)
                qLt_ArL.Clear()

                'Profile Curve Raduis
                qLt_ArL.Add("EMPTY")
                ' Radius has no source for this curve kind, so it is EMPTY. The key still has to
                ' exist, because qF_RefillGrid reads every key.
                qLt_ArL.Add("Enable")
                SetProfileCurveRaduis(qLt_ArL)
                qLt_ArL.Clear()

                'Asymmetric Length 1
                Try
                    ' The two asymmetric lengths are read only in this branch. The other branches
                    ' store EMPTY under both keys.
                    qLt_ArL.Add(qLt_Asimetric.VerticalLength1)
                    qLt_ArL.Add("Disable")
                    SetProfileAsymmetricLength1(qLt_ArL)
                    qLt_ArL.Clear()
                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Disabled")
                    SetProfileAsymmetricLength1(qLt_ArL)
                    qLt_ArL.Clear()
                End Try

                'Asymmetric Length 2
                Try
                    qLt_ArL.Add(qLt_Asimetric.VerticalLength2)
                    qLt_ArL.Add("Disable")
                    SetProfileAsymmetricLength2(qLt_ArL)
                    qLt_ArL.Clear()

                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Disabled")
                    SetProfileAsymmetricLength2(qLt_ArL)
                    qLt_ArL.Clear()
                End Try

            ElseIf TypeOf StObj Is AeccProfilePVICurveParabolic Then
                ' A parabolic PVI is the only kind whose K value is read from the object itself
                ' and whose K can later be written back by the update handler.
                Dim qLt_Parabolic As AeccProfilePVICurveParabolic = DirectCast(StObj, AeccProfilePVICurveParabolic)
                CurveType = "Parabolic"

                SetNo(StNo, "Enable")


                'PVI Station
                Try
                    qLt_ArL.Add(qLt_Parabolic.Station)
                    qLt_ArL.Add("Enable")
                    SetPVIStation(qLt_ArL)
                    qLt_ArL.Clear()
                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Disabled")
                    SetPVIStation(qLt_ArL)
                    qLt_ArL.Clear()
                End Try

                'PVI Elevation
                Try
                    qLt_ArL.Add(qLt_Parabolic.Elevation)
                    qLt_ArL.Add("Enable")
                    SetPVIElevation(qLt_ArL)
                    qLt_ArL.Clear()
                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Disabled")
                    SetPVIElevation(qLt_ArL)
                    qLt_ArL.Clear()
                End Try


                'Grade In
                Try
                    qLt_ArL.Add(qLt_Parabolic.GradeIn)
                    qLt_ArL.Add("Enable")
                    SetGradeIn(qLt_ArL)
                    qLt_ArL.Clear()
                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Disabled")
                    SetGradeIn(qLt_ArL)
                    qLt_ArL.Clear()
                End Try

                'Grade Out
                Try
                    qLt_ArL.Add(qLt_Parabolic.GradeOut)
                    qLt_ArL.Add("Enable")
                    SetGradeOut(qLt_ArL)
                    qLt_ArL.Clear()
                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Disabled")
                    SetGradeOut(qLt_ArL)
                    qLt_ArL.Clear()
                End Try

                'Grade(Out - In) value
                SetGradeChange("Disabled")


                'Profile Curve Type
                Try

                    qLt_ArL.Add(qLt_Parabolic.VerticalCurveType)
                    qLt_ArL.Add("Disable")
                    SetProfileCurveType(qLt_ArL)
                    qLt_ArL.Clear()
                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Disabled")
                    SetProfileCurveType(qLt_ArL)
                    qLt_ArL.Clear()
                End Try


                'Profile Curve Length
                Try
                    qLt_ArL.Add(qLt_Parabolic.CurveLength)
                    qLt_ArL.Add("Disable")
                    SetProfileCurveLength(qLt_ArL)
                    qLt_ArL.Clear()
                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Disabled")
                    SetProfileCurveLength(qLt_ArL)
                    qLt_ArL.Clear()

                End Try

                'Profile K value
                Try
                    ' If the K read fails, the status stays Enable, unlike the other fallbacks,
                    ' which use Disabled.
                    qLt_ArL.Add(qLt_Parabolic.K)
                    qLt_ArL.Add("Enable")
                    SetProfileKValue(qLt_ArL)
                    qLt_ArL.Clear()

                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Enable")
                    SetProfileKValue(qLt_ArL)
                    qLt_ArL.Clear()

                End Try

                'Profile Curve Raduis
                Try
                    ' The radius is read from the parabolic object. A failed read keeps status
                    ' Enable with an EMPTY value.
                    qLt_ArL.Add(qLt_Parabolic.Radius)
                    qLt_ArL.Add("Enable")
                    SetProfileCurveRaduis(qLt_ArL)
                    qLt_ArL.Clear()
                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Enable")
                    SetProfileCurveRaduis(qLt_ArL)
                    qLt_ArL.Clear()

                End Try

                'Asymmetric Length 1
                qLt_ArL.Add("EMPTY")
                ' Parabolic and circular curves have no asymmetric lengths. Both keys are stored
                ' as EMPTY so every key exists for qF_RefillGrid.
                qLt_ArL.Add("Disabled")
                SetProfileAsymmetricLength1(qLt_ArL)
                qLt_ArL.Clear()


                'Asymmetric Length 2
                qLt_ArL.Add("EMPTY")
                qLt_ArL.Add("Disabled")
                SetProfileAsymmetricLength2(qLt_ArL)
                qLt_ArL.Clear()


            ElseIf TypeOf StObj Is AeccProfilePVICurveCircular Then
                ' A circular curve supplies its radius but no K. K is derived from length and
                ' grades through the Calculate request.
                Dim qLt_Circular As AeccProfilePVICurveCircular = DirectCast(StObj, AeccProfilePVICurveCircular)
                CurveType = "Circular"

                SetNo(StNo, "Enable")


                'PVI Station
                Try
                    qLt_ArL.Add(qLt_Circular.Station)
                    qLt_ArL.Add("Enable")
                    SetPVIStation(qLt_ArL)
                    qLt_ArL.Clear()
                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Disabled")
                    SetPVIStation(qLt_ArL)
                    qLt_ArL.Clear()
                End Try


                'PVI Elevation
                Try
                    qLt_ArL.Add(qLt_Circular.Elevation)
                    qLt_ArL.Add("Enable")
                    SetPVIElevation(qLt_ArL)
                    qLt_ArL.Clear()
                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Disabled")
                    SetPVIElevation(qLt_ArL)
                    qLt_ArL.Clear()
                End Try

                'Grade In
                Try
                    qLt_ArL.Add(qLt_Circular.GradeIn)
                    qLt_ArL.Add("Enable")
                    SetGradeIn(qLt_ArL)
                    qLt_ArL.Clear()
                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Disabled")
                    SetGradeIn(qLt_ArL)
                    qLt_ArL.Clear()
                End Try

                'Grade Out
                Try
                    qLt_ArL.Add(qLt_Circular.GradeOut)
                    qLt_ArL.Add("Enable")
                    SetGradeOut(qLt_ArL)
                    qLt_ArL.Clear()
                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Disabled")
                    SetGradeOut(qLt_ArL)
                    qLt_ArL.Clear()
                End Try

                'Grade(Out - In) value
                SetGradeChange("Disabled")

                'Profile Curve Type
                Try

                    qLt_ArL.Add(qLt_Circular.VerticalCurveType)
                    qLt_ArL.Add("Disable")
                    SetProfileCurveType(qLt_ArL)
                    qLt_ArL.Clear()
                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Disabled")
                    SetProfileCurveType(qLt_ArL)
                    qLt_ArL.Clear()
                End Try

                'Profile Curve Length
                Try
                    qLt_ArL.Add(qLt_Circular.CurveLength)
                    qLt_ArL.Add("Disable")
                    SetProfileCurveLength(qLt_ArL)
                    qLt_ArL.Clear()
                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Disabled")
                    SetProfileCurveLength(qLt_ArL)
                    qLt_ArL.Clear()

                End Try

                'Profile K value
                qLt_ArL.Add("Calculate")
                qLt_ArL.Add("Disable")
                SetProfileKValue(qLt_ArL)
                qLt_ArL.Clear()

                'Profile Curve Raduis
                Try
                    qLt_ArL.Add(qLt_Circular.Radius)
                    qLt_ArL.Add("Enable")
                    SetProfileCurveRaduis(qLt_ArL)
                    qLt_ArL.Clear()
                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Enable")
                    SetProfileCurveRaduis(qLt_ArL)
                    qLt_ArL.Clear()

                End Try

                'Asymmetric Length 1
                qLt_ArL.Add("EMPTY")
                qLt_ArL.Add("Disabled")
                SetProfileAsymmetricLength1(qLt_ArL)
                qLt_ArL.Clear()


                'Asymmetric Length 2
                qLt_ArL.Add("EMPTY")
                qLt_ArL.Add("Disabled")
                SetProfileAsymmetricLength2(qLt_ArL)
                qLt_ArL.Clear()

            ElseIf TypeOf StObj Is AeccProfilePVICurve Then

                ' A general curve that matched none of the specific kinds. Only station,
                ' elevation, grades, curve type and length come from the object.
                Dim qLt_Curve As AeccProfilePVICurve = DirectCast(StObj, AeccProfilePVICurve)
                CurveType = "Curve"

                SetNo(StNo, "Enable")

                'PVI Station
                Try
                    qLt_ArL.Add(qLt_Curve.Station)
                    qLt_ArL.Add("Enable")
                    SetPVIStation(qLt_ArL)
                    qLt_ArL.Clear()
                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Disabled")
                    SetPVIStation(qLt_ArL)
                    qLt_ArL.Clear()
                End Try


                'PVI Elevation
                Try
                    qLt_ArL.Add(qLt_Curve.Elevation)
                    qLt_ArL.Add("Enable")
                    SetPVIElevation(qLt_ArL)
                    qLt_ArL.Clear()
                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Disabled")
                    SetPVIElevation(qLt_ArL)
                    qLt_ArL.Clear()
                End Try


                'Grade In
                Try
                    qLt_ArL.Add(qLt_Curve.GradeIn)
                    qLt_ArL.Add("Enable")
                    SetGradeIn(qLt_ArL)
                    qLt_ArL.Clear()
                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Disabled")
                    SetGradeIn(qLt_ArL)
                    qLt_ArL.Clear()
                End Try

                'Grade Out
                Try
                    qLt_ArL.Add(qLt_Curve.GradeOut)
                    qLt_ArL.Add("Enable")
                    SetGradeOut(qLt_ArL)
                    qLt_ArL.Clear()
                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Disabled")
                    SetGradeOut(qLt_ArL)
                    qLt_ArL.Clear()
                End Try

                'Grade(Out - In) value
                SetGradeChange("Disabled")


                'Profile Curve Type
                Try

                    qLt_ArL.Add(qLt_Curve.VerticalCurveType)
                    qLt_ArL.Add("Disable")
                    SetProfileCurveType(qLt_ArL)
                    qLt_ArL.Clear()
                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Disabled")
                    SetProfileCurveType(qLt_ArL)
                    qLt_ArL.Clear()
                End Try


                'Profile Curve Length
                Try
                    qLt_ArL.Add(qLt_Curve.CurveLength)
                    qLt_ArL.Add("Disable")
                    SetProfileCurveLength(qLt_ArL)
                    qLt_ArL.Clear()
                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Disabled")
                    SetProfileCurveLength(qLt_ArL)
                    qLt_ArL.Clear()

                End Try

                'Profile K value
                qLt_ArL.Add("Calculate")
                qLt_ArL.Add("Disable")
                SetProfileKValue(qLt_ArL)
                qLt_ArL.Clear()

                'Profile Curve Raduis
                qLt_ArL.Add("EMPTY")
                qLt_ArL.Add("Enable")
                SetProfileCurveRaduis(qLt_ArL)
                qLt_ArL.Clear()

                'Asymmetric Length 1
                qLt_ArL.Add("EMPTY")
                qLt_ArL.Add("Disabled")
                SetProfileAsymmetricLength1(qLt_ArL)
                qLt_ArL.Clear()

                'Asymmetric Length 2
                qLt_ArL.Add("EMPTY")
                qLt_ArL.Add("Disabled")
                SetProfileAsymmetricLength2(qLt_ArL)
                qLt_ArL.Clear()

            ElseIf TypeOf StObj Is AeccProfilePVI Then

                ' A plain PVI carries no curve data. Curve type, length and the asymmetric lengths
                ' are EMPTY, so the Calculate request for K also yields EMPTY.
                Dim qLt_Tangent As AeccProfilePVI = Me.StObj
                CurveType = "Line"

                SetNo(StNo, "Enable")

                'PVI Station
                Try
                    qLt_ArL.Add(qLt_Tangent.Station)
                    qLt_ArL.Add("Enable")
                    SetPVIStation(qLt_ArL)
                    qLt_ArL.Clear()
                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Disabled")
                    SetPVIStation(qLt_ArL)
                    qLt_ArL.Clear()
                End Try


                'PVI Elevation
                Try
                    qLt_ArL.Add(qLt_Tangent.Elevation)
                    qLt_ArL.Add("Enable")
                    SetPVIElevation(qLt_ArL)
                    qLt_ArL.Clear()
                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Disabled")
                    SetPVIElevation(qLt_ArL)
                    qLt_ArL.Clear()
                End Try

                'Grade In
                Try
                    qLt_ArL.Add(qLt_Tangent.GradeIn)
                    qLt_ArL.Add("Enable")
                    SetGradeIn(qLt_ArL)
                    qLt_ArL.Clear()
                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Disabled")
                    SetGradeIn(qLt_ArL)
                    qLt_ArL.Clear()
                End Try

                'Grade Out
                Try
                    qLt_ArL.Add(qLt_Tangent.GradeOut)
                    qLt_ArL.Add("Enable")
                    SetGradeOut(qLt_ArL)
                    qLt_ArL.Clear()
                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Disabled")
                    SetGradeOut(qLt_ArL)
                    qLt_ArL.Clear()
                End Try

                'Grade(Out - In) value
                SetGradeChange("Disabled")

                'Profile Curve Type
                qLt_ArL.Add("EMPTY")
                qLt_ArL.Add("Disable")
                SetProfileCurveType(qLt_ArL)
                qLt_ArL.Clear()

                'Profile Curve Length
                Try
                    ' The length is EMPTY for a tangent PVI, so the key exists but the grid cell
                    ' stays blank.
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Disable")
                    SetProfileCurveLength(qLt_ArL)
                    qLt_ArL.Clear()
                Catch ex As ArgumentException
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("Disabled")
                    SetProfileCurveLength(qLt_ArL)
                    qLt_ArL.Clear()

                End Try

                'Profile K value
                qLt_ArL.Add("Calculate")
                qLt_ArL.Add("Disable")
                SetProfileKValue(qLt_ArL)
                qLt_ArL.Clear()

                'Profile Curve Raduis
                qLt_ArL.Add("EMPTY")
                qLt_ArL.Add("Enable")
                SetProfileCurveRaduis(qLt_ArL)
                qLt_ArL.Clear()

                'Asymmetric Length 1
                qLt_ArL.Add("EMPTY")
                qLt_ArL.Add("Disabled")
                SetProfileAsymmetricLength1(qLt_ArL)
                qLt_ArL.Clear()

                'Asymmetric Length 2
                qLt_ArL.Add("EMPTY")
                qLt_ArL.Add("Disabled")
                SetProfileAsymmetricLength2(qLt_ArL)
                qLt_ArL.Clear()
            Else
                ' An unknown PVI type leaves HT with no keys and CurveType as Nothing.
                ' qF_RefillGrid would then find no entries for this wrapper.
                MsgBox("Unkown type of PVI station")

            End If


        End Sub

#Region "Set Hashtables flags"
        ''' <summary>
        ''' Stores the member StNo as [number, number text, status] under key No. The first grid
        ''' column shows this text.
        ''' </summary>
        Public Sub SetNo(ByVal i As Integer, ByVal status As String)
            Dim qLt_ArL As New ArrayList
            qLt_ArL.Clear()


            qLt_ArL.Add(StNo)
            qLt_ArL.Add(StNo.ToString)
            qLt_ArL.Add(status)
            HT.Add("No", qLt_ArL)

        End Sub

        ''' <summary>
        ''' The station is first formatted with two decimals and rounded, so 1234.567 becomes
        ''' 1234.57. With qGL_Convert on, PVI_Station_Convert shows this as 12+34.57; otherwise the
        ''' text is unchanged. The unit suffix is then appended; concatenating Nothing adds no text
        ''' in VB.
        ''' </summary>
        Public Sub SetPVIStation(ByVal arr As ArrayList)
            Dim qLt_ArL As New ArrayList
            qLt_ArL.Clear()


            If TypeOf arr(0) Is Double Then
                Dim qly_str As String = String.Format("{0:0.00}", arr(0))
                qLt_ArL.Add(arr(0))
                qLt_ArL.Add(PVI_Station_Convert(qly_str, 2) & qGL_UnitSuffix)
                qLt_ArL.Add(arr(1))
            Else
                ' Any first item that is not a Double, such as the EMPTY placeholder, yields EMPTY
                ' for both value and text. The caller's status is kept.
                qLt_ArL.Add("EMPTY")
                qLt_ArL.Add("EMPTY")
                qLt_ArL.Add(arr(1))
            End If
            HT.Add("PVI_STATION", qLt_ArL)
        End Sub

        Public Sub SetPVIElevation(ByVal arr As ArrayList)
            Dim qLt_ArL As New ArrayList
            qLt_ArL.Clear()

            If TypeOf arr(0) Is Double Then
                qLt_ArL.Add(arr(0))
                ' The elevation text is cut, not rounded, to three decimals by RoundPrecStrByN, so
                ' 152.34567 is shown as 152.345.
                qLt_ArL.Add(RoundPrecStrByN(arr(0).ToString, 3) & qGL_UnitSuffix)
                qLt_ArL.Add(arr(1))
            Else
                qLt_ArL.Add("EMPTY")
                qLt_ArL.Add("EMPTY")
                qLt_ArL.Add(arr(1))
            End If
            HT.Add("PVI_ELEVATION", qLt_ArL)
        End Sub

        Public Sub SetGradeIn(ByVal arr As ArrayList)
            Dim qLt_ArL As New ArrayList
            qLt_ArL.Clear()

            If TypeOf arr(0) Is Double Then
                qLt_ArL.Add(arr(0))
                ' The fraction grade is shown as a percent. For example, 0.125 times 100 gives
                ' 12.5, which RoundPrecStrByN pads to 12.500 before the % sign is added. The raw
                ' fraction stays in element 0.
                qLt_ArL.Add(RoundPrecStrByN(arr(0) * 100R.ToString, 3) & "%")
                qLt_ArL.Add(arr(1))
            Else
                qLt_ArL.Add("EMPTY")
                qLt_ArL.Add("EMPTY")
                qLt_ArL.Add(arr(1))
            End If
            HT.Add("GRADE_IN", qLt_ArL)

        End Sub

        Public Sub SetGradeOut(ByVal arr As ArrayList)
            Dim qLt_ArL As New ArrayList
            qLt_ArL.Clear()
            If TypeOf arr(0) Is Double Then
                qLt_ArL.Add(arr(0))
                ' Grade out uses the same percent form as grade in. The update handler divides
                ' typed values by 100 to get back to this fraction.
                qLt_ArL.Add(RoundPrecStrByN(arr(0) * 100R.ToString, 3) & "%")
                qLt_ArL.Add(arr(1))
            Else
                qLt_ArL.Add("EMPTY")
                qLt_ArL.Add("EMPTY")
                qLt_ArL.Add(arr(1))
            End If
            HT.Add("GRADE_OUT", qLt_ArL)
        End Sub

        Public Sub SetGradeChange(ByVal str As String)
            Dim qLt_ArL As New ArrayList
            qLt_ArL.Clear()
            ' Both grades come from HT, so SetGradeIn and SetGradeOut must run before this. For
            ' example, in 0.125 and out -0.125 give |-0.25| x 100 = 25, shown as 25.000%. If
            ' either grade is EMPTY, the result is EMPTY.
            If TypeOf HT("GRADE_IN")(0) Is Double And TypeOf HT("GRADE_OUT")(0) Is Double Then
                Dim l_out_in As Double = Math.Abs(HT("GRADE_OUT")(0) - HT("GRADE_IN")(0)) * 100R
                qLt_ArL.Add(l_out_in)
                qLt_ArL.Add(RoundPrecStrByN(l_out_in.ToString, 3) & "%")
                qLt_ArL.Add(str)
            Else
                qLt_ArL.Add("EMPTY")
                qLt_ArL.Add("EMPTY")
                qLt_ArL.Add(str)
            End If
            HT.Add("GRADE_CHANGE", qLt_ArL)

        End Sub

        Public Sub SetProfileCurveType(ByVal arr As ArrayList)
            Dim qLt_ArL As New ArrayList
            qLt_ArL.Clear()
            ' Compares the enum's name text, so only aeccCrest and aeccSag get the labels Crest
            ' and Sag. Any other enum value, or a non-enum item such as EMPTY, stores EMPTY.
            If TypeOf arr(0) Is AeccProfileVerticalCurveType Then
                If arr(0).ToString = "aeccCrest" Then
                    qLt_ArL.Add(arr(0))
                    qLt_ArL.Add("Crest")
                    qLt_ArL.Add(arr(1))
                ElseIf arr(0).ToString = "aeccSag" Then
                    qLt_ArL.Add(arr(0))
                    qLt_ArL.Add("Sag")
                    qLt_ArL.Add(arr(1))
                Else
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add(arr(1))
                End If
            Else
                qLt_ArL.Add("EMPTY")
                qLt_ArL.Add("EMPTY")
                qLt_ArL.Add(arr(1))
            End If
            HT.Add("PROFILE_CURVE_TYPE", qLt_ArL)
        End Sub

        Public Sub SetProfileCurveLength(ByVal arr As ArrayList)
            Dim qLt_ArL As New ArrayList
            qLt_ArL.Clear()

            If TypeOf arr(0) Is Double Then
                qLt_ArL.Add(arr(0))
                ' The length text is cut to four decimals and gets the unit suffix. For example,
                ' 120.123456 is shown as 120.1234.
                qLt_ArL.Add(RoundPrecStrByN(arr(0).ToString, 4) & qGL_UnitSuffix)
                qLt_ArL.Add(arr(1))
            Else
                qLt_ArL.Add("EMPTY")
                qLt_ArL.Add("EMPTY")
                qLt_ArL.Add(arr(1))
            End If
            HT.Add("PROFILE_CURVE_LENGTH", qLt_ArL)
        End Sub

        Public Sub SetProfileKValue(ByVal arr As ArrayList)
            Dim qLt_ArL As New ArrayList
            qLt_ArL.Clear()
            ' A Double is stored as it is, with four decimals shown and no unit suffix. A string
            ' is only used when it is Calculate; any other string gives EMPTY.
            If TypeOf arr(0) Is Double Then
                qLt_ArL.Add(arr(0))
                qLt_ArL.Add(RoundPrecStrByN(arr(0).ToString, 4))
                qLt_ArL.Add(arr(1))
            ElseIf TypeOf arr(0) Is String Then
                If "Calculate" = arr(0) Then
                    ' All three inputs must already be Doubles in HT, which is why the constructor
                    ' calls this after the grade and length setters. If any of them is EMPTY, K is
                    ' EMPTY.
                    If TypeOf HT("GRADE_IN")(0) Is Double And TypeOf HT("GRADE_OUT")(0) Is Double And TypeOf HT("PROFILE_CURVE_LENGTH")(0) Is Double Then
                        ' For example, length 200 with grades 0.125 and -0.125 gives 200 / 0.25 /
                        ' 100 = 8, shown as 8.0000. The grades are fractions here, so dividing by
                        ' 100 gives length per percent of grade change.
                        Dim l_k As Double = HT("PROFILE_CURVE_LENGTH")(0) / Math.Abs(HT("GRADE_IN")(0) - HT("GRADE_OUT")(0)) / 100R
                        qLt_ArL.Add(l_k)
                        qLt_ArL.Add(RoundPrecStrByN(l_k, 4))
                        qLt_ArL.Add(arr(1))
                    Else
                        qLt_ArL.Add("EMPTY")
                        qLt_ArL.Add("EMPTY")
                        qLt_ArL.Add(arr(1))
                    End If
                Else
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add("EMPTY")
                    qLt_ArL.Add(arr(1))
                End If

            Else
                qLt_ArL.Add("EMPTY")
                qLt_ArL.Add("EMPTY")
                qLt_ArL.Add(arr(1))
            End If
            HT.Add("K_VALUE", qLt_ArL)

        End Sub

        Public Sub SetProfileCurveRaduis(ByVal arr As ArrayList)
            Dim qLt_ArL As New ArrayList
            qLt_ArL.Clear()
            ' The radius text is cut to four decimals and gets the unit suffix. Non-Double input
            ' gives EMPTY.
            If TypeOf arr(0) Is Double Then
                qLt_ArL.Add(arr(0))
                qLt_ArL.Add(RoundPrecStrByN(arr(0).ToString, 4) & qGL_UnitSuffix)
                qLt_ArL.Add(arr(1))
            Else
                qLt_ArL.Add("EMPTY")
                qLt_ArL.Add("EMPTY")
                qLt_ArL.Add(arr(1))
            End If
            HT.Add("CURVE_RADIUS", qLt_ArL)
        End Sub

        Public Sub SetProfileAsymmetricLength1(ByVal arr As ArrayList)
            Dim qlt_Arl As New ArrayList
            qlt_Arl.Clear()
            ' The first asymmetric length is formatted like the curve length: four decimals plus
            ' the unit suffix.
            If TypeOf arr(0) Is Double Then
                qlt_Arl.Add(arr(0))
                qlt_Arl.Add(RoundPrecStrByN(arr(0).ToString, 4) & qGL_UnitSuffix)
                qlt_Arl.Add(arr(1))
            Else
                qlt_Arl.Add("EMPTY")
                qlt_Arl.Add("EMPTY")
                qlt_Arl.Add(arr(1))
            End If
            HT.Add("ASYMETRIC_LENGTH_1", qlt_Arl)
        End Sub

        Public Sub SetProfileAsymmetricLength2(ByVal arr As ArrayList)
            Dim qlt_Arl As New ArrayList
            qlt_Arl.Clear()
            ' The second asymmetric length uses the same format as the first, stored under its own
            ' key.
            If TypeOf arr(0) Is Double Then
                qlt_Arl.Add(arr(0))
                qlt_Arl.Add(RoundPrecStrByN(arr(0).ToString, 4) & qGL_UnitSuffix)
                qlt_Arl.Add(arr(1))
            Else
                qlt_Arl.Add("EMPTY")
                qlt_Arl.Add("EMPTY")
                qlt_Arl.Add(arr(1))
            End If
            HT.Add("ASYMETRIC_LENGTH_2", qlt_Arl)
        End Sub
#End Region

    End Class

    'list to keep original data
    Public Shared qGL_LsPVI As New List(Of qCL_PVIst)
    'list for editing data
    Public Shared qGL_LsPVI_E As New List(Of qCL_PVIst)
    ''' <summary>
    ''' Highest zero-based PVI index, which is the count minus 1. One-based station numbers
    ''' therefore run from 1 to this value plus 1.
    ''' </summary>
    Public Shared qGL_MaxNoStaion As Integer 'will use it for find max number of station for DataGridView

    ''' <summary>
    ''' The profile being edited. Each handler writes through it and calls Update before rebuilding
    ''' the list. Move-with-copy switches it to the new profile.
    ''' </summary>
    Public qGL_Profile As AeccProfile
    Public Shared qGL_ProfileImp As Object
    ''' <summary>
    ''' Set by qF_PickProfile. q_GridInit uses it to choose the profile view whose bounding box
    ''' contains it.
    ''' </summary>
    Public Shared qGL_PickedPoint As Point3d 'Picked Point to Find Profile View
    Public Shared qGL_ProfileView As AeccProfileView

    Public Shared i_liLastClickedRow As Integer

    Private qGL_GridFlags As New List(Of String) 'Flags for Holding List of Cell Names
    ''' <summary>
    ''' Filled in Load with the twelve hashtable keys in column order. Position i names both the HT
    ''' key and grid column i.
    ''' </summary>
    Private qGL_PVIFlags As New List(Of String) 'Flag name for getting flag in LsPVI with linq
    ''' <summary>
    ''' Holds positions into qGL_PVIFlags, not keys. The update handler compares and writes only
    ''' these columns.
    ''' </summary>
    Private qGL_PVIFlagsToEdit As New List(Of Integer) ' flags to edit user
    ''' <summary>
    ''' One grid format string per column, in column order, filled in Load.
    ''' </summary>
    Private qGL_PVIFormatCell As New List(Of String) 'Format for cell (only number and string)
    ''' <summary>
    ''' Appended to station, elevation, length and radius text. qF_VarInit sets it to an empty
    ''' string, and the update handler strips apostrophes before parsing.
    ''' </summary>
    Public Shared qGL_UnitSuffix As String = "'"

    ''' <summary>
    ''' When True, PVI_Station_Convert shows stations in plus notation. When False, the default, the
    ''' two-decimal text is returned unchanged.
    ''' </summary>
    Public Shared qGL_Convert As Boolean = False

    Public Sub q_GridInit()
        ' qF_VarInit runs first so the unit suffix is set before the wrappers format their text.
        ' The profile view lookup then needs the point that qF_PickProfile records during the
        ' fill.
        qF_VarInit()
        qF_FullUp_qGL_LsPVI()
        If qGL_Profile Is Nothing Then
            Exit Sub
        End If
        qGL_ProfileView = qF_GetProfileViewByProfileAndPoint(qGL_Profile, qGL_PickedPoint)

    End Sub


    '========================================================================================
    'U Change a value in the grid (user's entry) the code need to 
    '                  - convert user entered values to real program numbers
    '                  - apply those to the active profile.
    '                  - update current program variables representing the profile
    '                  - redisplay converted values in the grid
    '                  - redisplay the profile in AutoCAD/Civil3d
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btn_UptadeProfile.Click
        ' The first pass copies every row's cell text, in qGL_PVIFlags order, into qLt_ArL_Main.
        ' The comparison below therefore uses what the user typed, even after earlier cells have
        ' already changed the profile.
        Dim i_RowCount As Integer = ProfileDataGridView.RowCount
        Dim qLt_ArL_Main As New List(Of ArrayList)
        Dim qLt_ArL_Cell As New ArrayList

        For R As Integer = 0 To i_RowCount - 1
            Dim s As String

            For c As Integer = 0 To qGL_PVIFlags.Count - 1
                Try
                    ' A cell whose Value is Nothing raises on ToString and is recorded as EMPTY. A
                    ' blank cell that was EMPTY before therefore matches its old text and counts
                    ' as unchanged.
                    s = ProfileDataGridView(ProfileDataGridView.Columns(qGL_PVIFlags(c)).Index, R).Value.ToString

                    qLt_ArL_Cell.Add(s)
                Catch ex As Exception
                    qLt_ArL_Cell.Add("EMPTY")
                End Try

            Next
            ' A copy is stored because qLt_ArL_Cell is cleared and reused for the next row.
            qLt_ArL_Main.Add(New ArrayList(qLt_ArL_Cell))
            qLt_ArL_Cell.Clear()
        Next

        ' The second pass walks the wrappers by index and assumes grid row i shows qGL_LsPVI_E(i),
        ' which qF_RefillGrid guarantees.
        For qLt_Counter As Integer = 0 To qGL_LsPVI_E.Count - 1

            For qLt_Cell As Integer = 0 To qGL_PVIFlagsToEdit.Count - 1
                ' The old text is element 1, the display string, of the wrapper's entry for this
                ' editable column. The new text is the matching cell from the first pass.
                Dim qLt_old As String = qGL_LsPVI_E(qLt_Counter).HT(qGL_PVIFlags(qGL_PVIFlagsToEdit(qLt_Cell)))(1).ToString
                Dim qLt_new As String = qLt_ArL_Main(qLt_Counter)(qGL_PVIFlagsToEdit(qLt_Cell)).ToString

                ' Only a changed, non-empty cell is applied. Apostrophes and plus signs are
                ' removed so a station shown as 12+34.57 with a suffix reads as 1234.57, and % is
                ' removed from grades.
                If qLt_old <> qLt_new And qLt_new <> "" Then
                    qLt_old = qLt_old.Replace("'", "")
                    qLt_old = qLt_old.Replace("+", "")

                    qLt_new = qLt_new.Replace("'", "")
                    qLt_new = qLt_new.Replace("+", "")
                    qLt_new = qLt_new.Replace("%", "")
                    If qLt_old = "EMPTY" Then
                        qLt_old = "0"
                    End If

                    Dim qLt_difference As String = qLt_new - qLt_old.Replace("%", "")

                    ' Element 0 receives the number written to the COM PVI. Grade columns are
                    ' divided by 100, so typing 2.5 stores 0.025.
                    qGL_LsPVI_E(qLt_Counter).HT(qGL_PVIFlags(qGL_PVIFlagsToEdit(qLt_Cell)))(0) = qF_SetValuesGridScale1(qGL_PVIFlags(qGL_PVIFlagsToEdit(qLt_Cell)), qLt_new)
                    ' This display entry is only temporary. The rebuild at the end of the handler
                    ' replaces every wrapper from the profile.
                    qGL_LsPVI_E(qLt_Counter).HT(qGL_PVIFlags(qGL_PVIFlagsToEdit(qLt_Cell)))(1) = qF_SetValuesGridScale(qGL_PVIFlags(qGL_PVIFlagsToEdit(qLt_Cell)), qLt_ArL_Main(qLt_Counter)(qGL_PVIFlagsToEdit(qLt_Cell)))

                    'Get Profile PVI 
                    Dim qLt_PVI As AeccProfilePVI = qGL_LsPVI_E(qLt_Counter).StObj

                    ' Declare and Ansign New value to profile
                    Select Case qGL_PVIFlags(qGL_PVIFlagsToEdit(qLt_Cell))
                        ' Each case writes one property to the COM PVI. If the value is rejected,
                        ' a message is shown, but Update still runs and the loop moves on to the
                        ' next edited cell.
                        Case "PVI_STATION"

                            Try
                                qLt_PVI.Station = CDbl(qGL_LsPVI_E(qLt_Counter).HT(qGL_PVIFlags(qGL_PVIFlagsToEdit(qLt_Cell)))(0))

                            Catch ex As Exception
                                MsgBox("PVI Station Value is out of range")
                            End Try
                            qGL_Profile.Update()
                        Case "PVI_ELEVATION"


                            Try
                                qLt_PVI.Elevation = CDbl(qGL_LsPVI_E(qLt_Counter).HT(qGL_PVIFlags(qGL_PVIFlagsToEdit(qLt_Cell)))(0))
                            Catch ex As Exception
                                MsgBox("PVI Elevation Value is out of range")
                            End Try
                            qGL_Profile.Update()

                        Case "GRADE_IN"
                            Try
                                qLt_PVI.GradeIn = CDbl(qGL_LsPVI_E(qLt_Counter).HT(qGL_PVIFlags(qGL_PVIFlagsToEdit(qLt_Cell)))(0))
                            Catch ex As Exception
                                MsgBox("Grade In Value is out of range")
                            End Try
                            qGL_Profile.Update()

                        Case "GRADE_OUT"
                            Try
                                qLt_PVI.GradeOut = CDbl(qGL_LsPVI_E(qLt_Counter).HT(qGL_PVIFlags(qGL_PVIFlagsToEdit(qLt_Cell)))(0))
                            Catch ex As Exception
                                MsgBox("Grade Out Value is out of range")
                            End Try
                            qGL_Profile.Update()

                        ' Only parabolic PVIs accept a K edit. For other types the typed K stays
                        ' in the wrapper but is not written, and the rebuild shows the profile's
                        ' own value again.
                        Case "K_VALUE"
                            If qGL_LsPVI_E(qLt_Counter).CurveType = "Parabolic" Then
                                Dim qLt_Parabolic As AeccProfilePVICurveParabolic = DirectCast(qLt_PVI, AeccProfilePVICurveParabolic)

                                Try
                                    qLt_Parabolic.K = CDbl(qGL_LsPVI_E(qLt_Counter).HT(qGL_PVIFlags(qGL_PVIFlagsToEdit(qLt_Cell)))(0))
                                Catch ex As Exception
                                    MsgBox("K Value out is of range")
                                End Try

                                qGL_Profile.Update()
                            End If

                        Case "PROFILE_CURVE_LENGTH"
                            ' The CurveType recorded by the constructor chooses the cast. A Line
                            ' PVI matches no case, so a typed length for it is not written.
                            Dim qLt_Type As String = qGL_LsPVI_E(qLt_Counter).CurveType

                            Select Case qLt_Type

                                Case "Asymmetric"
                                    Dim qLt_Asimetric As AeccProfilePVICurveAsymmetric = DirectCast(qLt_PVI, AeccProfilePVICurveAsymmetric)
                                    Try
                                        qLt_Asimetric.CurveLength = CDbl(qGL_LsPVI_E(qLt_Counter).HT(qGL_PVIFlags(qGL_PVIFlagsToEdit(qLt_Cell)))(0))
                                    Catch ex As Exception
                                        MsgBox("Curve Length Value is out of range")
                                    End Try

                                    qGL_Profile.Update()
                                Case "Parabolic"
                                    Dim qLt_Parabolic As AeccProfilePVICurveParabolic = DirectCast(qLt_PVI, AeccProfilePVICurveParabolic)
                                    Try
                                        qLt_Parabolic.CurveLength = CDbl(qGL_LsPVI_E(qLt_Counter).HT(qGL_PVIFlags(qGL_PVIFlagsToEdit(qLt_Cell)))(0))
                                    Catch ex As Exception
                                        MsgBox("Curve Length Value is out of range")
                                    End Try

                                    qGL_Profile.Update()
                                Case "Circular"
                                    Dim qLt_Circular As AeccProfilePVICurveCircular = DirectCast(qLt_PVI, AeccProfilePVICurveCircular)
                                    Try
                                        qLt_Circular.CurveLength = CDbl(qGL_LsPVI_E(qLt_Counter).HT(qGL_PVIFlags(qGL_PVIFlagsToEdit(qLt_Cell)))(0))
                                    Catch ex As Exception
                                        MsgBox("Curve Length Value is out of range")
                                    End Try

                                    qGL_Profile.Update()
                                Case "Curve"
                                    Dim qLt_Curve As AeccProfilePVICurve = DirectCast(qLt_PVI, AeccProfilePVICurve)
                                    Try
                                        qLt_Curve.CurveLength = CDbl(qGL_LsPVI_E(qLt_Counter).HT(qGL_PVIFlags(qGL_PVIFlagsToEdit(qLt_Cell)))(0))
                                    Catch ex As Exception
                                        MsgBox("Curve Length Value is out of range")
                                    End Try

                                    qGL_Profile.Update()
                            End Select

                    End Select


                End If
            Next

        Next

        'reload the data into the design (generate stuff from the original data):
        '                  - refill datagrid again, to update grade change.
        qF_ReFullUp_qGL_LsPVI()
        ' The rebuild comes before the refill so derived cells such as grade change and K are
        ' recomputed from the updated profile.
        qF_RefillGrid()

    End Sub

    '========================================================
    'SECTION code for importing and accessing COM profile objects
    '=========================================================
    Public Sub qF_FullUp_qGL_LsPVI()
        Dim qLt_ii As Integer
        Dim qLt_PVIs As AeccProfilePVIs
        Dim qLt_PVI As AeccProfilePVI


        'This gets you the profile
        qGL_Profile = qF_PickProfile() 'This return a profile

        ' If no profile was picked, all loaded state is reset and both lists stay empty.
        If qGL_Profile Is Nothing Then
            qF_Clean_qProfileChange()
            Return
        End If

        'This gets the PI count for you
        qLt_PVIs = qGL_Profile.PVIs
        ' The PVI count is read once. Each index up to this bound is wrapped, so the list order
        ' follows the COM collection order.
        qGL_MaxNoStaion = qLt_PVIs.Count - 1

        'To recover Station of the curve do this
        For qLt_ii = 0 To qGL_MaxNoStaion
            qLt_PVI = qLt_PVIs.Item(qLt_ii) 'This gets you the PVI object for index qLt_ii
            ' Both lists get separate wrappers built from the same PVI object, so they share the
            ' COM reference but not the hashtable. The lists are Shared and only
            ' qF_Clean_qProfileChange empties them, so it needs to have run before a second fill.
            qGL_LsPVI.Add(New frmProfileEdit.qCL_PVIst(qLt_PVI, qLt_ii)) 'add to list of original data and flag the original
            qGL_LsPVI_E.Add(New frmProfileEdit.qCL_PVIst(qLt_PVI, qLt_ii)) 'add to list of editing data and NO FLAG

        Next

    End Sub

    ''' <summary>
    ''' Rebuilds only the editing list from the current profile's PVIs; the original list stays as
    ''' it was first loaded. Each old hashtable is cleared before the list is emptied.
    ''' </summary>
    Public Sub qF_ReFullUp_qGL_LsPVI()
        Dim qLt_ii As Integer
        Dim qLt_PVIs As AeccProfilePVIs
        Dim qLt_PVI As AeccProfilePVI

        For qLt_ii = 0 To qGL_LsPVI_E.Count - 1
            qGL_LsPVI_E(qLt_ii).HT.Clear()
        Next
        qGL_LsPVI_E.Clear()

        'This gets the PI count for you
        qLt_PVIs = qGL_Profile.PVIs
        qGL_MaxNoStaion = qLt_PVIs.Count - 1

        'To recover Station of the curve do this
        For qLt_ii = 0 To qGL_MaxNoStaion
            qLt_PVI = qLt_PVIs.Item(qLt_ii) 'This gets you the PVI object for index qLt_ii
            qGL_LsPVI_E.Add(New frmProfileEdit.qCL_PVIst(qLt_PVI, qLt_ii)) 'add to list
        Next

    End Sub

    ''' <summary>
    ''' Returns Nothing when Civil3DObtained fails, when the prompt ends without a pick, or when no
    ''' COM profile matches the picked entity's handle.
    ''' </summary>
    Public Function qF_PickProfile() As AeccProfile

        Dim selected As Boolean = True
        Dim q_Profile As AeccProfile
        Dim qLt_PP As PromptEntityResult
        Dim qLt_Trans As Transaction

        Dim q_R As AeccProfile = Nothing

        If Me.Civil3DObtained Then
            ' Loops until a prompt ends without OK or a profile entity is picked. Picking another
            ' entity type shows a message and prompts again.
            While selected = True
                Try
                    qLt_PP = Application.DocumentManager.MdiActiveDocument.Editor.GetEntity(vbCrLf + "Pick Profile or Esc or right Click to Quit")
                    If qLt_PP.Status <> PromptStatus.OK Then
                        selected = False
                    Else
                        If qLt_PP.ObjectId.ObjectClass.DxfName = "AECC_PROFILE" Then

                            ' The pick point is kept so q_GridInit can find the profile view under
                            ' it.
                            qGL_PickedPoint = qLt_PP.PickedPoint
                            selected = False
                            ' The transaction only opens the managed object to read its handle.
                            ' The COM profile is then found by that handle.
                            qLt_Trans = Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction
                            Using qLt_Trans
                                Dim qLt_CoreObj As DBObject = qLt_Trans.GetObject(qLt_PP.ObjectId, OpenMode.ForRead)
                                Dim qLt_List As New List(Of AeccProfile)
                                qLt_List = q_FindAllProfiles()

                                If qLt_List.Count > 0 Then
                                    For qCt_i As Integer = 0 To qLt_List.Count - 1
                                        ' The COM Handle is a hexadecimal string, and Hex of the
                                        ' managed handle value gives the same form, e.g. 10687
                                        ' becomes 29BF. Option Compare Text makes the match
                                        ' case-insensitive.
                                        If qLt_List(qCt_i).Handle = Hex(qLt_CoreObj.Handle.Value) Then
                                            q_R = qLt_List(qCt_i)
                                        End If
                                    Next
                                End If

                                qLt_CoreObj.Dispose()
                                qLt_Trans.Dispose()
                            End Using
                        Else
                            MsgBox("This is not a Profile" + vbCrLf + "Please try again" + vbCrLf + "Or press right click for quit")
                        End If

                    End If

                Catch ex As System.Exception
                    ' Any exception is shown. If it happens after a profile was picked, selected
                    ' is already False, so the loop ends and the function returns whatever match
                    ' was found, possibly Nothing.
                    MsgBox(ex.ToString)
                End Try

            End While
            qLt_PP = Nothing
            q_Profile = q_R

        End If
        Return q_Profile
    End Function

    ''' <summary>
    ''' Caches the COM application, its active document and its database in the g_ fields. Returns
    ''' False with a message when the COM application is Nothing.
    ''' </summary>
    Public Function Civil3DObtained() As Boolean
        Dim q_Acad As AcadApplication = Application.AcadApplication
        Dim qLt_Bol As Boolean

        g_oCivil3D = ceApp.AeccCOMApp

        If g_oCivil3D Is Nothing Then
            MsgBox("Error creating AeccXUiLand.AeccApplication.6.0, exit.")
            qLt_Bol = False
        Else
            g_oCivil3DDoc = g_oCivil3D.ActiveDocument
            g_oCivil3DDb = g_oCivil3D.ActiveDocument.Database
            qLt_Bol = True
        End If
        Return qLt_Bol
    End Function

    ''' <summary>
    ''' Gathers profiles from the alignments of every site, then from siteless alignments. Returns
    ''' Nothing, not an empty list, when there are none or when any COM call raises, in which case
    ''' the exception is shown first.
    ''' </summary>
    Public Function q_FindAllProfiles() As List(Of AeccProfile)
        Dim qLt_AeccSites As AeccSites
        Dim qLt_AeccAligns As AeccAlignments

        Dim qLt_AeccProfs As AeccProfiles
        Dim qLt_ii, qLt_jj, qLt_kk As Integer
        Dim qLt_LS_Profile As List(Of AeccProfile)
        Dim qLt_AlignsSitless As AeccAlignmentsSiteless
        Try
            'Go for site
            qLt_AeccSites = g_oCivil3DDb.Sites 'if any
            qLt_LS_Profile = New List(Of AeccProfile)
            If qLt_AeccSites.Count > 0 Then
                For qLt_ii = 0 To (qLt_AeccSites.Count - 1)
                    'go for normal OBjects
                    qLt_AeccAligns = qLt_AeccSites.Item(qLt_ii).Alignments
                    If qLt_AeccAligns.Count > 0 Then
                        For qLt_jj = 0 To qLt_AeccAligns.Count - 1
                            qLt_AeccProfs = qLt_AeccAligns.Item(qLt_jj).Profiles

                            If qLt_AeccProfs.Count > 0 Then
                                For qLt_kk = 0 To qLt_AeccProfs.Count - 1
                                    qLt_LS_Profile.Add(qLt_AeccProfs.Item(qLt_kk))
                                Next

                            End If
                        Next
                    End If
                Next
            End If

            'Go for normal
            qLt_AlignsSitless = g_oCivil3DDoc.AlignmentsSiteless
            If qLt_AlignsSitless.Count > 0 Then
                'if any alignment at this level, go for it
                For qLt_ii = 0 To (qLt_AlignsSitless.Count - 1)
                    'for PROFILEs
                    qLt_AeccProfs = qLt_AlignsSitless.Item(qLt_ii).Profiles
                    If qLt_AeccProfs.Count > 0 Then

                        For qLt_kk = 0 To qLt_AeccProfs.Count - 1
                            qLt_LS_Profile.Add(qLt_AeccProfs.Item(qLt_kk))
                        Next

                    End If
                Next
            End If

            If qLt_LS_Profile.Count = 0 Then
                Return Nothing
            End If

            Return qLt_LS_Profile

        Catch ex As Exception
            MsgBox(ex.ToString)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Adds the lowercase column names on each call. qF_Clean_qProfileChange clears this list, so
    ''' calling this again without that step repeats the entries.
    ''' </summary>
    Public Sub qF_VarInit()
        qGL_GridFlags.Add("no")
        qGL_GridFlags.Add("pvi_station")
        qGL_GridFlags.Add("pvi_elevation")
        qGL_GridFlags.Add("grade_in")
        qGL_GridFlags.Add("grade_out")
        qGL_GridFlags.Add("a_grade_change")
        qGL_GridFlags.Add("profile_curve_type")
        qGL_GridFlags.Add("profile_curve_length")
        qGL_GridFlags.Add("k_value")
        qGL_GridFlags.Add("curve_radius")
        qGL_GridFlags.Add("asymmetric_length_1")
        qGL_GridFlags.Add("asymmetric_length_2")
        'this is suffix for values which have units. For engineering and ft's set value "'", otherwise set ""     
        qGL_UnitSuffix = ""
    End Sub

    Private Sub qProfileChange_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        qF_Clean_qProfileChange()

    End Sub


#Region "DataGrid Fuction"
    ''' <summary>
    ''' Row i is built from qGL_LsPVI_E(i), with HT(flag i)(1) placed in column i, so the column
    ''' order has to follow qGL_PVIFlags. EMPTY text becomes a blank cell.
    ''' </summary>
    Private Sub qF_RefillGrid()
        Dim qLt_Lenght_Array As Integer
        Dim qLt_Count As Integer
        ProfileDataGridView.Rows.Clear()

        qLt_Lenght_Array = qGL_LsPVI_E.Count - 1

        For qLt_Count = 0 To qLt_Lenght_Array
            ' The array is sized to the column count, and Rows.Insert uses it as the row's cell
            ' values. Slots beyond the flag count stay Nothing.
            Dim qLt_Item_str(ProfileDataGridView.Columns.Count - 1) As String
            For qLt_Count_Child As Integer = 0 To qGL_PVIFlags.Count - 1

                ' Every wrapper needs all twelve keys here. A missing key returns Nothing, and
                ' indexing Nothing raises.
                If qGL_LsPVI_E(qLt_Count).HT(qGL_PVIFlags(qLt_Count_Child))(1) <> "EMPTY" Then
                    qLt_Item_str(qLt_Count_Child) = qGL_LsPVI_E(qLt_Count).HT(qGL_PVIFlags(qLt_Count_Child))(1)
                Else
                    qLt_Item_str(qLt_Count_Child) = ""
                End If
            Next
            ProfileDataGridView.Rows.Insert(qLt_Count, qLt_Item_str)
        Next

    End Sub

    ''' <summary>
    ''' Resets everything the form loaded: wrapper hashtables and PVI references, both Shared lists,
    ''' the flag lists, the COM handles, the picked point and the view. qGL_PVIFlags is refilled
    ''' only by the Load handler.
    ''' </summary>
    Public Sub qF_Clean_qProfileChange()
        For i As Integer = 0 To qGL_LsPVI.Count - 1
            qGL_LsPVI(i).HT.Clear()
            qGL_LsPVI(i).StObj = Nothing

        Next

        For i As Integer = 0 To qGL_LsPVI_E.Count - 1
            qGL_LsPVI_E(i).HT.Clear()
            qGL_LsPVI_E(i).StObj = Nothing

        Next

        qGL_LsPVI.Clear()
        qGL_LsPVI_E.Clear()

        ' Assigning Nothing to an Integer gives 0, and assigning it to the Point3d below gives its
        ' default, the origin.
        qGL_MaxNoStaion = Nothing
        qGL_UnitSuffix = Nothing
        qGL_Profile = Nothing

        qGL_PVIFlags.Clear()
        qGL_GridFlags.Clear()
        qGL_PVIFlagsToEdit.Clear()

        'Clear Civil3D variables
        g_oCivil3D = Nothing
        g_oCivil3DDoc = Nothing
        g_oCivil3DDb = Nothing

        'Clear
        qGL_ProfileImp = Nothing
        qGL_PickedPoint = Nothing
        qGL_ProfileView = Nothing
    End Sub

    ''' <summary>
    ''' With qGL_Convert False, the input is returned as it is. Otherwise the whole part is split
    ''' before its last two digits, and the fraction is cut or zero-padded to RoundN digits: 1234.57
    ''' gives 12+34.57, 5.1 gives 0+5.10, and 7 gets .0000 appended, then cut to 0+7.00.
    ''' </summary>
    Public Shared Function PVI_Station_Convert(ByVal q_str As String, ByVal RoundN As Integer) As String
        If qGL_Convert Then
            If q_str.LastIndexOf(".") < 0 Then
                q_str = q_str & ".0000"
            End If
            Dim qLt_str_arr() As String = q_str.Split(New Char() {"."})
            Dim qLt_str_dec As String
            Dim qLt_str_interger As String
            Dim qLt_str_After_Dot As String

            'Check value before point 
            'if value > 2 digit after point need add it to 'dec' string and first part to 'integer'
            'else first value add to 'dec' string and 'integer' = "0" 
            If qLt_str_arr(0).Length > 2 Then
                qLt_str_interger = qLt_str_arr(0).Remove(qLt_str_arr(0).Length - 2, 2)
                qLt_str_dec = qLt_str_arr(0).Remove(0, qLt_str_arr(0).Length - 2)
            Else
                qLt_str_interger = "0"
                If qLt_str_arr(0) = "" Then
                    qLt_str_dec = "0"
                Else
                    qLt_str_dec = qLt_str_arr(0)
                End If
            End If

            If qLt_str_arr(1).Length > RoundN Then
                qLt_str_After_Dot = qLt_str_arr(1).Remove(RoundN, qLt_str_arr(1).Length - RoundN)
            Else
                qLt_str_After_Dot = qLt_str_arr(1)
                For i As Integer = 0 To RoundN - qLt_str_arr(1).Length - 1
                    qLt_str_After_Dot = qLt_str_After_Dot & "0"
                Next
            End If
            Return qLt_str_interger & "+" & qLt_str_dec & "." & qLt_str_After_Dot
        Else
            Return q_str
        End If
    End Function

    ''' <summary>
    ''' Works on text only, so the input needs a dot as its decimal mark. It appends .0000 when
    ''' there is no dot, uses 0 for an empty whole part, and cuts or pads the fraction to RoundN
    ''' digits without rounding: 3.14159 with 3 gives 3.141, and .5 with 3 gives 0.500.
    ''' </summary>
    Public Shared Function RoundPrecStrByN(ByVal q_str As String, ByVal RoundN As Integer) As String
        'This function just RoundN value after .
        If q_str.LastIndexOf(".") < 0 Then
            q_str = q_str & ".0000"
        End If
        Dim qLt_str_arr() As String = q_str.Split(New Char() {"."})
        Dim qLt_str_dec As String
        Dim qLt_str_After_Dot As String
        If qLt_str_arr(0) = "" Then
            qLt_str_dec = "0"
        Else
            qLt_str_dec = qLt_str_arr(0)
        End If

        If qLt_str_arr(1).Length > RoundN Then
            qLt_str_After_Dot = qLt_str_arr(1).Remove(RoundN, qLt_str_arr(1).Length - RoundN)
        Else
            qLt_str_After_Dot = qLt_str_arr(1)
            For i As Integer = 0 To RoundN - qLt_str_arr(1).Length - 1
                qLt_str_After_Dot = qLt_str_After_Dot & "0"
            Next
        End If
        Return qLt_str_dec & "." & qLt_str_After_Dot
    End Function

#End Region


#Region "Add Station"

    ''' <summary>
    ''' Shows the add-station dialog again and again until a PVI is added or the dialog is
    ''' cancelled. A value the profile rejects shows a message and the dialog opens again.
    ''' </summary>
    Private Sub BTN_AddStation_Click(sender As Object, e As EventArgs) Handles BTN_AddStation.Click
        Dim q_Fl As Boolean = True
        Dim q_No As Integer = 0


        While q_Fl
            Dim q_AddStationF As New frmProfileEditAddStation

            q_AddStationF.btn_OK.DialogResult = System.Windows.Forms.DialogResult.OK
            q_AddStationF.btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel

            'Maximum value for Station number = number of the last station + 1
            q_AddStationF.numB_StationNumber.Maximum = CDec(qGL_MaxNoStaion) + 1

            ' If the current row is past the first, its one-based number is suggested, which
            ' inserts the new PVI just before that row's station. For the first row the dialog's
            ' own default is kept.
            If Me.ProfileDataGridView.CurrentCell.RowIndex >= 1 Then
                q_AddStationF.numB_StationNumber.Value = CDec(Me.ProfileDataGridView.CurrentCell.RowIndex + 1)
            End If


            Try
                If q_AddStationF.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    'inserts a new PVI just before the PVI in the collection with the specified station number.
                    q_No = CInt(q_AddStationF.numB_StationNumber.Value)

                    ' The new PVI goes midway between stations q_No-1 and q_No (list indexes
                    ' q_No-2 and q_No-1), raised by 20% of their elevation difference. For
                    ' example, stations 100 and 200 at elevations 50 and 60 give station 150,
                    ' elevation 55 + 2 = 57. With q_No 1 or past the last PVI, the index raises
                    ' and the outer Catch ends the loop.
                    Dim q_NewStationFromUser_Station As Double = (qGL_LsPVI_E(q_No - 2).StObj.Station + qGL_LsPVI_E(q_No - 1).StObj.Station) / 2
                    Dim q_NewStationFromUser_Elevation As Double = (qGL_LsPVI_E(q_No - 2).StObj.Elevation + qGL_LsPVI_E(q_No - 1).StObj.Elevation) / 2 _
                        + Math.Abs(qGL_LsPVI_E(q_No - 2).StObj.Elevation - qGL_LsPVI_E(q_No - 1).StObj.Elevation) * 0.2

                    '1>------------------>
                    If q_AddStationF.rbtn_Asymmetric.Checked Then
                        Try
                            ' An asymmetric curve takes the two lengths from the dialog. The
                            ' profile may reject lengths that do not fit between the neighbours.
                            qGL_Profile.PVIs.Add(q_NewStationFromUser_Station, q_NewStationFromUser_Elevation, AeccProfilePVICurveType.aeccAsymmetric, CDbl(q_AddStationF.numB_Length1.Value), CDbl(q_AddStationF.numB_Length2.Value))
                            q_Fl = False
                            ' On success q_Fl is cleared and execution jumps to the refresh. On
                            ' failure it jumps there with q_Fl still True, which skips the refresh
                            ' and shows the dialog again.
                            GoTo QuitForLoop
                        Catch ex As Exception
                            MsgBox("Lengths Values are Out of Range")
                            GoTo QuitForLoop
                        End Try
                    End If


                    '2>------------------>
                    If q_AddStationF.rbtn_Circular.Checked Then
                        Try
                            qGL_Profile.PVIs.Add(q_NewStationFromUser_Station, q_NewStationFromUser_Elevation, AeccProfilePVICurveType.aeccProfileArc, CDbl(q_AddStationF.numB_Radius.Value))
                            q_Fl = False
                            GoTo QuitForLoop
                        Catch ex As Exception
                            MsgBox("Radius Value is out of range")
                            GoTo QuitForLoop
                        End Try

                    End If

                    '3>------------------>
                    If q_AddStationF.rbtn_Line.Checked Then
                        Try
                            qGL_Profile.PVIs.Add(q_NewStationFromUser_Station, q_NewStationFromUser_Elevation, AeccProfilePVICurveType.aeccProfileTangent)
                            q_Fl = False
                            GoTo QuitForLoop
                        Catch ex As Exception
                            MsgBox("Impossible to insert this station")
                            GoTo QuitForLoop
                        End Try
                    End If


                    '4>------------------>
                    If q_AddStationF.rbtn_Parabolic.Checked Then
                        Try
                            ' A parabola takes the dialog's curve length as its last argument. On
                            ' success, execution falls through to the label without a jump.
                            qGL_Profile.PVIs.Add(q_NewStationFromUser_Station, q_NewStationFromUser_Elevation, AeccProfilePVICurveType.aeccParabola, CDbl(q_AddStationF.numB_CurveLength.Value))

                            q_Fl = False
                        Catch ex As Exception
                            MsgBox("K Value is out of range")
                            GoTo QuitForLoop
                        End Try
                    End If


' Reached after any branch. If no curve type option is checked, q_Fl stays True and the dialog is
' shown again.
QuitForLoop:

                    If Not q_Fl Then
                        qGL_Profile.Update()
                        'this refresh the data and knowlege of the current global variable
                        qF_ReFullUp_qGL_LsPVI()
                        'this display changes if any into the window
                        qF_RefillGrid()
                    End If
                    '---------------
                Else
                    q_Fl = False

                End If
            Catch ex As Exception
                MsgBox(ex.ToString)
                q_Fl = False
                q_No = 0
            Finally
                ' The dialog is disposed on every pass, and a new one is built on the next.
                q_AddStationF.Dispose()
                q_AddStationF = Nothing
            End Try

        End While
    End Sub

#End Region

#Region "Delete Station"

    ''' <summary>
    ''' Clears all loaded state before hiding, so the Shared lists are empty for the next fill.
    ''' </summary>
    Private Sub btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click
        qF_Clean_qProfileChange()

        Me.Hide()

    End Sub

    Private Sub btn_DeleteStation_Click(sender As Object, e As EventArgs) Handles btn_DeleteStation.Click

        ' Selected cells become sorted, distinct one-based station numbers. They are joined with
        ' commas for a Yes/No prompt whose default button is No.
        Dim q_arr() As Integer = qF_GetSelectedRowsIndecesUniquePlus1(Me.ProfileDataGridView)
        Dim q_str_Stations As String
        Dim q_str_forAlert As String

        If q_arr.Length > 0 Then
            q_str_Stations = q_arr(0).ToString
            If q_arr.Length > 1 Then
                For i As Integer = 1 To q_arr.Length - 1
                    q_str_Stations = q_str_Stations & "," & q_arr(i).ToString
                Next
            End If
            q_str_forAlert = q_str_Stations
        End If


        If MessageBox.Show("Do you want to delete stations No " & q_str_forAlert, "Alert", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2, MessageBoxOptions.RightAlign, False) = System.Windows.Forms.DialogResult.Yes Then

            'Remove Staion from different 
            If q_arr.Length > 0 Then
                Dim qLt_PVI_Tobe_Delete As AeccProfilePVI
                ' Deletes from the highest number down. qGL_LsPVI_E is not rebuilt until after the
                ' loop, so each number still finds the PVI shown in its row. A failed removal
                ' shows a message, and the remaining stations are still tried.
                For i As Integer = q_arr.Length - 1 To 0 Step -1
                    qLt_PVI_Tobe_Delete = qGL_LsPVI_E(q_arr(i) - 1).StObj

                    Try
                        qGL_Profile.PVIs.Remove(qLt_PVI_Tobe_Delete)
                    Catch ex As Exception
                        MsgBox("Impossible to delete station No " & q_arr(i).ToString)
                    End Try
                Next

                ' ReFill Grid
                qGL_Profile.Update()
                qF_ReFullUp_qGL_LsPVI()
                qF_RefillGrid()
            Else
                MsgBox("Please select station in left column")
            End If
        End If
    End Sub

#End Region

#Region "Move Staion"

    ''' <summary>
    ''' Shows the move dialog again, prefilled with the last stations, direction and shift, for as
    ''' long as q_Message is not empty. The text X marks a failed move whose message qF_MoveStations
    ''' has already shown.
    ''' </summary>
    Private Sub btn_MoveStations_Click(sender As Object, e As EventArgs) Handles btn_MoveStations.Click
        Dim q_Str_Stations As String = ""
        Dim q_Str_Direction As String = ""
        Dim q_Shift As Double = 0
        Dim q_This_Is_COPY_Check As Boolean = False
        Dim q_OriginalProfile As AeccProfile
        Dim q_NewProfile As AeccProfile

        Dim q_str_Selected As String
        ' The current grid selection, as one-based numbers, prefills the station field the first
        ' time the dialog opens.
        Dim q_arr() As Integer = qF_GetSelectedRowsIndecesUniquePlus1(Me.ProfileDataGridView)
        If q_arr.Length > 0 Then
            q_str_Selected = q_arr(0).ToString
            If q_arr.Length > 1 Then
                For i As Integer = 1 To q_arr.Length - 1
                    q_str_Selected = q_str_Selected & "," & q_arr(i).ToString
                Next
            End If
            q_Str_Stations = q_str_Selected
        End If

        Dim q_Message As String

        Do
            q_Message = ""

            Dim q_MoveStationF As New frmProfileEditMoveStation

            'Set Dialog Result
            q_MoveStationF.btn_OK.DialogResult = System.Windows.Forms.DialogResult.OK
            q_MoveStationF.btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel


            Try


                Dim q_ShiftArray(1) As Double
                If q_Str_Stations <> "" Then
                    q_MoveStationF.txtB_Station2Move.Text = q_Str_Stations
                End If
                If q_Str_Direction = "Left" Then
                    q_MoveStationF.rB_Left.Checked = True

                ElseIf q_Str_Direction = "Right" Then
                    q_MoveStationF.rB_Right.Checked = True

                ElseIf q_Str_Direction = "Up" Then
                    q_MoveStationF.rB_Up.Checked = True

                ElseIf q_Str_Direction = "Down" Then
                    q_MoveStationF.rB_Down.Checked = True

                End If

                If q_Shift <> 0 Then
                    q_MoveStationF.nUD_ShiftValue.Value = q_Shift
                End If


                If q_MoveStationF.ShowDialog = System.Windows.Forms.DialogResult.OK Then

                    q_Str_Stations = q_MoveStationF.txtB_Station2Move.Text
                    ' Stations are typed as comma-separated numbers. If a part does not convert to
                    ' Integer, a message is set, and the entries from that part onward stay 0.
                    Dim q_str_arr() As String = q_Str_Stations.Split(",")
                    Dim q_Int_arr(q_str_arr.Length - 1) As Integer
                    Try
                        For i As Integer = 0 To q_str_arr.Length - 1
                            q_Int_arr(i) = q_str_arr(i)
                        Next
                    Catch ex As Exception
                        q_Message = "Wrong Input for Stations"
                    End Try


                    ' Copy mode builds a new profile on the same alignment from the selected PVIs,
                    ' then applies the move to that copy instead of the original.
                    If (q_MoveStationF.chkB_CopyProfile.Checked) Then
                        'copy profile
                        '----------------------------------------------------------------------

                        Dim q_NameNewProfile As String = q_MoveStationF.txtBoxNameNewProfile.Text

                        ' A copy needs at least two stations, because the first and last selected
                        ' PVIs form its ends, and it needs a name.
                        If q_Int_arr.Length < 2 Then
                            q_Message = "For Copy  Profile should be selected at least 2 stations "
                        ElseIf q_NameNewProfile = "" Then
                            q_Message = "Please Enter Name Of Profile"
                        Else

                            Dim qLt_List As New List(Of AeccProfile)
                            qLt_List = q_FindAllProfiles()
                            For Each qLt_Profile As AeccProfile In qLt_List
                                ' Names are compared in upper case against every profile in the
                                ' drawing, so a name that differs only in case is rejected.
                                If q_NameNewProfile.ToUpper = qLt_Profile.Name.ToUpper Then
                                    q_Message = "Name of Profile is not unique." & vbLf & "Please change it" ' for pop-up msgBox
                                End If
                            Next

                            If q_Message = "" Then
                                Try
                                    ' The first and last selected PVIs are added as tangents. Each
                                    ' inner one is then added with its own curve data: asymmetric
                                    ' lengths, parabolic length or circular radius; any other type
                                    ' becomes a tangent.
                                    q_NewProfile = qGL_Profile.Alignment.Profiles.Add(q_NameNewProfile, qGL_Profile.Type, qGL_Profile.Style)
                                    q_NewProfile.PVIs.Add(qGL_Profile.PVIs.Item(q_Int_arr(0) - 1).Station, qGL_Profile.PVIs.Item(q_Int_arr(0) - 1).Elevation, AeccProfilePVICurveType.aeccProfileTangent)
                                    q_NewProfile.PVIs.Add(qGL_Profile.PVIs.Item(q_Int_arr(q_Int_arr.Length - 1) - 1).Station, qGL_Profile.PVIs.Item(q_Int_arr(q_Int_arr.Length - 1) - 1).Elevation, AeccProfilePVICurveType.aeccProfileTangent)

                                    For i = 1 To q_Int_arr.Length - 2


                                        Dim q_PVI As AeccProfilePVI = qGL_Profile.PVIs.Item(q_Int_arr(i) - 1)
                                        Dim q_Station As Double = q_PVI.Station
                                        Dim q_Elevation As Double = q_PVI.Elevation
                                        'Convert one by one
                                        If TypeOf q_PVI Is AeccProfilePVICurveAsymmetric Then
                                            Dim q_PVIAsym As AeccProfilePVICurveAsymmetric = DirectCast(q_PVI, AeccProfilePVICurveAsymmetric)
                                            q_NewProfile.PVIs.Add(q_Station, q_Elevation, AeccProfilePVICurveType.aeccAsymmetric, q_PVIAsym.VerticalLength1, q_PVIAsym.VerticalLength2)
                                        ElseIf TypeOf q_PVI Is AeccProfilePVICurveParabolic Then
                                            Dim q_PVIParab As AeccProfilePVICurveParabolic = DirectCast(q_PVI, AeccProfilePVICurveParabolic)
                                            q_NewProfile.PVIs.Add(q_Station, q_Elevation, AeccProfilePVICurveType.aeccParabola, q_PVIParab.CurveLength)
                                        ElseIf TypeOf q_PVI Is AeccProfilePVICurveCircular Then
                                            Dim q_PVICircular As AeccProfilePVICurveCircular = DirectCast(q_PVI, AeccProfilePVICurveCircular)
                                            q_NewProfile.PVIs.Add(q_Station, q_Elevation, AeccProfilePVICurveType.aeccProfileArc, q_PVICircular.Radius)
                                        Else
                                            q_NewProfile.PVIs.Add(q_Station, q_Elevation, AeccProfilePVICurveType.aeccProfileTangent)
                                        End If
                                    Next

                                    q_NewProfile.Name = q_MoveStationF.txtBoxNameNewProfile.Text
                                    q_NewProfile.Style = qGL_Profile.Style

                                    q_NewProfile.Type = qGL_Profile.Type
                                    q_NewProfile.Update()

                                    ' The original profile is kept in q_OriginalProfile so a later
                                    ' failure can delete the copy and switch back.
                                    q_OriginalProfile = qGL_Profile

                                    qGL_Profile = Nothing
                                    qGL_Profile = q_NewProfile

                                    q_This_Is_COPY_Check = True



                                    qGL_Profile.Update()
                                    qF_ReFullUp_qGL_LsPVI()

                                    qGL_Profile.Update()
                                    '----------------------------------------------------------------------
                                    'Recover Selected
                                    For i As Integer = 0 To q_Int_arr.Length - 1
                                        ' The copy holds only the selected PVIs, so they are
                                        ' renumbered 1 to n. With {3,5,9}, the move then targets
                                        ' {1,2,3}.
                                        q_Int_arr(i) = i + 1
                                    Next

                                Catch ex As Exception
                                    ' Before the switch, the half-built copy is deleted here.
                                    ' After the switch, the rollback further down deletes it
                                    ' instead.
                                    If Not q_This_Is_COPY_Check Then
                                        q_NewProfile.Delete()
                                    End If
                                    q_Message = "Impossible to copy profile with these settings"
                                End Try

                            End If
                        End If
                    End If


                    ' A zero shift is refused unless copying. A copy with zero shift and no
                    ' direction checked is accepted as a plain copy.
                    q_Shift = CDbl(q_MoveStationF.nUD_ShiftValue.Value)

                    If q_Shift = 0 And Not q_MoveStationF.chkB_CopyProfile.Checked Then
                        q_Message = "Shift shouldn't be equal to 0"
                    End If

                    If q_MoveStationF.rB_Left.Checked Then
                        ' Index 0 is the station shift and index 1 the elevation shift. Left and
                        ' Down negate the value, so Left by 10 gives (-10, 0).
                        q_ShiftArray(0) = -1 * q_Shift
                        q_ShiftArray(1) = 0
                        q_Str_Direction = "Left"
                    ElseIf q_MoveStationF.rB_Right.Checked Then
                        q_ShiftArray(0) = q_Shift
                        q_ShiftArray(1) = 0
                        q_Str_Direction = "Right"
                    ElseIf q_MoveStationF.rB_Up.Checked Then
                        q_ShiftArray(0) = 0
                        q_ShiftArray(1) = q_Shift
                        q_Str_Direction = "Up"
                    ElseIf q_MoveStationF.rB_Down.Checked Then
                        q_ShiftArray(0) = 0
                        q_ShiftArray(1) = -1 * q_Shift
                        q_Str_Direction = "Down"
                    Else
                        If q_This_Is_COPY_Check Then
                            If q_Shift = 0 Then
                                q_ShiftArray(0) = 0
                                q_ShiftArray(1) = 0
                            Else
                                q_Message = "Please choose direction"
                            End If
                        Else
                            q_Message = "Please choose direction"
                        End If

                    End If

                    If q_Message = "" Then
                        'check wind cut and move
                        If Not qF_MoveStations(q_Int_arr, q_ShiftArray, q_This_Is_COPY_Check) Then
                            ' A failed move sets X, which keeps the loop going. For a copy, the
                            ' block below also deletes the copy and returns to the original.
                            q_Message = "X"
                        End If

                    Else
                        ' Rollback for a copy: delete the new profile, make the original current
                        ' again, update it and rebuild the list before showing the message.
                        If q_This_Is_COPY_Check Then
                            qGL_Profile.Delete()
                            qGL_Profile = Nothing
                            qGL_Profile = q_OriginalProfile
                            qGL_Profile.Update()
                            qF_ReFullUp_qGL_LsPVI()
                            MsgBox("Impossible to copy profile with these settings")
                        Else
                            MsgBox(q_Message)
                        End If

                    End If

                    If q_Message = "X" And q_This_Is_COPY_Check Then
                        qGL_Profile.Delete()
                        qGL_Profile = Nothing
                        qGL_Profile = q_OriginalProfile
                        qGL_Profile.Update()
                        qF_ReFullUp_qGL_LsPVI()
                        MsgBox("Impossible to copy profile with these settings")
                    End If

                End If

            Catch ex As Exception
                MsgBox(ex.ToString)
            Finally
                q_MoveStationF.Dispose()
                q_MoveStationF = Nothing
            End Try

        Loop While q_Message <> ""

    End Sub

    ''' <summary>
    ''' Checks the shift against the alignment limits, the neighbouring stations and the profile
    ''' view, then adds it to each selected PVI, updates the profile and refreshes the grid. Returns
    ''' False after showing a message when a check fails. The station numbers are one-based and
    ''' expected in ascending order.
    ''' </summary>
    Public Function qF_MoveStations(ByVal q_StationIntArr() As Integer _
                                    , ByVal q_shift() As Double, ByVal CopyCheck As Boolean) As Boolean

        Dim qLt_LastElement As Integer = q_StationIntArr.Length - 1
        Dim qLt_Count As Integer
        Dim qLt_Element As Integer
        Dim q_Message As String = ""
        Dim q_Fl As Boolean = True
        ' The shifts are held as Double, so fractional values from the dialog are kept.
        Dim q_shift_X As Double = q_shift(0)
        Dim q_shift_Y As Double = q_shift(1)
        Dim q_shift_Sign As Integer

        ' The sign of the station shift picks the direction used for the neighbour test: +1 for
        ' right, -1 for left, 0 for none.
        If q_shift_X > 0 Then
            q_shift_Sign = 1
        ElseIf q_shift_X < 0 Then
            q_shift_Sign = -1
        Else
            q_shift_Sign = 0
        End If

        Try
            ' And binds tighter than Or, so the shift <> 0 condition applies only to the
            ' ending-station test. An exception in this check stops the move with a message.
            If qGL_Profile.Alignment.StartingStation > qGL_Profile.PVIs.Item(q_StationIntArr(0) - 1).Station + q_shift_X _
                Or qGL_Profile.Alignment.EndingStation < qGL_Profile.PVIs.Item(q_StationIntArr(q_StationIntArr.Length - 1) - 1).Station + q_shift_X _
                And 0 <> q_shift_X Then

                ' Example: an alignment starting at 0, with the first selected station at 20 and a
                ' shift of -30, gives -10, which is before the start.
                q_Message = "Horizontal shift is out of Alignment limits." & vbLf & "Please change Shift"
            End If
        Catch ex As Exception
            q_Message = "Wrong Input for Stations"
        End Try

        If q_Message = "" Then

            If Not CopyCheck Then
                ' Copy mode skips the neighbour test, because the renumbered selection covers
                ' every PVI of the copy, so no unselected neighbour can be passed.
                If q_shift_X <> 0 Then
                    Dim q_WindCutDirection As String
                    Dim q_WindCutArr As Array
                    If q_shift_Sign > 0 Then

                        q_WindCutDirection = "Right"
                    ElseIf q_shift_Sign < 0 Then

                        q_WindCutDirection = "Left"
                    End If

                    ' qF_WindCut keeps only the leading station of each run of consecutive numbers
                    ' in the direction of the move. Only those stations can reach an unselected
                    ' neighbour.
                    q_WindCutArr = qF_WindCut(q_StationIntArr, q_WindCutDirection)
                    For i As Integer = 0 To q_WindCutArr.Length - 1
                        qLt_Element = q_WindCutArr.GetValue(i)

                        Dim q_Temp As Integer = qLt_Element + q_shift_Sign
                        ' Only station 1 moving left and the last station moving right have no
                        ' neighbour to test.
                        If Not (qLt_Element = 1 And q_shift_Sign = -1) Then
                            If Not (qLt_Element = qGL_MaxNoStaion + 1 And q_shift_Sign = 1) Then
                                ' Moving right, the new station must not go past the next station;
                                ' moving left, it must not fall below the previous one. Landing
                                ' exactly on the neighbour's station passes. For example, station
                                ' 5 at 150 moved right by 60, with station 6 at 200, gives 210,
                                ' which overlaps.
                                If qGL_LsPVI_E(qLt_Element - 1).StObj.Station + q_shift_X > qGL_LsPVI_E(qLt_Element - 1 + q_shift_Sign).StObj.Station And q_shift_X > 0 _
                                    Or qGL_LsPVI_E(qLt_Element - 1).StObj.Station + q_shift_X < qGL_LsPVI_E(qLt_Element - 1 + q_shift_Sign).StObj.Station And q_shift_X < 0 Then

                                    q_Message = "Station " & qLt_Element.ToString & " overlap station " & (qLt_Element + q_shift_Sign).ToString & ". Please change a shift"
                                End If
                            End If

                        End If

                    Next
                End If
            End If

            'check  Vertical shift

            If q_Message = "" And q_shift_Y <> 0 Then ' if =0 dont need to do nothing
                Dim q_MinLim As Double
                Dim q_MaxLim As Double

                ' The limits come from the profile view found under the picked point. Each station
                ' whose new elevation reaches either limit is listed, and the user can still
                ' accept the move.
                q_MinLim = qGL_ProfileView.ElevationMin
                q_MaxLim = qGL_ProfileView.ElevationMax

                For i As Integer = 0 To q_StationIntArr.Length - 1
                    If qGL_LsPVI_E(q_StationIntArr(i) - 1).StObj.Elevation + q_shift_Y >= q_MaxLim _
                    Or qGL_LsPVI_E(q_StationIntArr(i) - 1).StObj.Elevation + q_shift_Y <= q_MinLim Then
                        q_Message = q_Message & q_StationIntArr(i).ToString & ", "
                    End If
                Next
                If q_Message <> "" Then
                    q_Message = "Station " & q_Message & " Out of ProfileView. " & vbLf & "ProfileView will be change. " & vbLf & "Do you want procced?"
                    If MessageBox.Show(q_Message, "Alert", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2, MessageBoxOptions.RightAlign, False) = System.Windows.Forms.DialogResult.Yes Then
                        q_Message = ""
                    Else
                        q_Message = "Please change Vertical Shift"
                    End If
                End If

            End If

            If q_Message = "" Then
                Try

                    ' Each selected PVI gets both shifts through its COM object. If this raises,
                    ' the message names the station, but q_Message stays empty, so the update and
                    ' refresh still run.
                    For qLt_Count = 0 To q_StationIntArr.Length - 1
                        'for funsy things like to move by X or Y value set as = 0.

                        If q_shift_X <> 0 Then
                            qGL_LsPVI_E(q_StationIntArr(qLt_Count) - 1).StObj.Station = qGL_LsPVI_E(q_StationIntArr(qLt_Count) - 1).StObj.Station + q_shift_X
                        End If

                        If q_shift_Y <> 0 Then
                            qGL_LsPVI_E(q_StationIntArr(qLt_Count) - 1).StObj.Elevation = qGL_LsPVI_E(q_StationIntArr(qLt_Count) - 1).StObj.Elevation + q_shift_Y

                        End If

                    Next

                Catch ex As Exception
                    MsgBox("Impossible move station number " + q_StationIntArr(qLt_Count).ToString)
                End Try


            End If

            If q_Message = "" Then
                'this change at the level of the Civil 3D measure 
                qGL_Profile.Update()
                'this refresh the data and knowlege of the current global variable

                qF_ReFullUp_qGL_LsPVI()
                'this display changes if any into the window
                qF_RefillGrid()

            End If

        End If


        If q_Message <> "" Then
            MsgBox(q_Message)
            q_Fl = False

        End If

        Return q_Fl

    End Function

    ''' <summary>
    ''' Returns the last profile view of the profile's alignment whose bounding box contains the
    ''' point, or Nothing when none does. X is tested inclusively and Y strictly, so a box from
    ''' (0,0) to (100,50) contains (100,25) but not (50,50).
    ''' </summary>
    Public Function qF_GetProfileViewByProfileAndPoint(ByVal q_Profile As AeccProfile, ByVal q_Point As Point3d) As AeccProfileView
        Dim qLt_listOfPV As New List(Of AeccProfileView)
        Dim qLt_ii As Integer
        Dim qLt_R As AeccProfileView
        Dim q_X As Double
        Dim q_Y As Double
        For qLt_ii = 0 To q_Profile.Alignment.ProfileViews.Count - 1
            qLt_listOfPV.Add(q_Profile.Alignment.ProfileViews.Item(qLt_ii))
        Next
        q_X = q_Point.Coordinate(0)

        q_Y = q_Point.Coordinate(1)

        For i As Integer = 0 To qLt_listOfPV.Count - 1
            Dim q_MinPoint As Object = Nothing
            Dim q_MaxPoint As Object = Nothing
            qLt_listOfPV(i).GetBoundingBox(q_MinPoint, q_MaxPoint)
            Dim arr_Min As Array = CType(q_MinPoint, Array)
            Dim arr_Max As Array = CType(q_MaxPoint, Array)

            If arr_Min(0) <= q_X And q_X <= arr_Max(0) And arr_Min(1) < q_Y And q_Y < arr_Max(1) Then
                qLt_R = qLt_listOfPV(i)
            End If
        Next

        Return qLt_R
    End Function

    ''' <summary>
    ''' Returns the leading station of each run in the given direction. For {3,4,5,8}: right gives
    ''' {5,8}, which are checked against 6 and 9; left gives {3,8}, which are checked against 2 and
    ''' 7. Any other direction text gives an empty array.
    ''' </summary>
    Public Shared Function qF_WindCut(ByVal IntArr() As Integer, ByVal q_WindDirection As String) As Array
        Dim q_Array As New ArrayList
        If q_WindDirection.ToUpper = "LEFT" Then
            q_Array.Add(IntArr(0))
            For i = IntArr.Length - 1 To 1 Step -1
                If IntArr(i) - IntArr(i - 1) > 1 Then
                    q_Array.Add(IntArr(i))
                End If

            Next
        ElseIf q_WindDirection.ToUpper = "RIGHT" Then
            q_Array.Add(IntArr(IntArr.Length - 1))
            For i = 0 To IntArr.Length - 2
                If Math.Abs(IntArr(i) - IntArr(i + 1)) > 1 Then
                    q_Array.Add(IntArr(i))
                End If
            Next
        End If
        q_Array.Sort()

        Return q_Array.ToArray
    End Function

    ''' <summary>
    ''' Converts a stored fraction grade to the percent shown in the grid, e.g. 0.025 becomes 2.5.
    ''' Other flags pass through unchanged. The Double result is returned as text.
    ''' </summary>
    Public Function qF_SetValuesGridScale(ByVal q_FlagName As String, ByVal q_Value As Double) As String
        If q_FlagName = "GRADE_OUT" Or q_FlagName = "GRADE_IN" Then
            q_Value = q_Value * 100
        End If
        Return q_Value
    End Function

    ''' <summary>
    ''' The inverse of the percent display for grades: 2.5 becomes 0.025. Other flags are returned
    ''' as the parsed number.
    ''' </summary>
    Public Function qF_SetValuesGridScale1(ByVal q_FlagName As String, ByVal q_Value As Double) As Double
        If q_FlagName = "GRADE_OUT" Or q_FlagName = "GRADE_IN" Then
            q_Value = q_Value / 100
        End If
        Return q_Value

    End Function


#End Region


    '=========================
    Private Sub btn_InsertByGrade_Click(sender As Object, e As EventArgs) Handles btn_InsertByGrade.Click
        ' Insert by grade works on exactly one selected station, and that station must have a next
        ' PVI.
        Dim qLt_StationArrayIndex() As Integer = qF_GetSelectedRowsIndecesUniquePlus1(Me.ProfileDataGridView)

        If qLt_StationArrayIndex.Length = 0 Then
            MsgBox("Please Select station")
            Return
        End If


        If qLt_StationArrayIndex.Length > 1 Then
            MsgBox("Please Select one station")
            Return
        End If

        ' A count equal to the selected one-based number means the last station is selected. It
        ' has no following PVI to supply the end values.
        If Not qGL_Profile.PVIs.Count <> qLt_StationArrayIndex(0) Then
            MsgBox("Last Station can't be selected for Insert by Grade")
            Return
        End If

        'Open dialog with values of previous station and this station
        Dim q_InsertByGradeF As New IntPtOf2Stations


        ' The dialog gets the selected PVI as its start and the next PVI as its end. The next
        ' PVI's list index equals the selected one-based number.
        q_InsertByGradeF.qGL_StBegin = qGL_Profile.PVIs.Item(qLt_StationArrayIndex(0) - 1).Station
        q_InsertByGradeF.qGL_ElevBegin = qGL_Profile.PVIs.Item(qLt_StationArrayIndex(0) - 1).Elevation
        q_InsertByGradeF.qGL_StEnd = qGL_Profile.PVIs.Item(qLt_StationArrayIndex(0)).Station
        q_InsertByGradeF.qGL_ElevEnd = qGL_Profile.PVIs.Item(qLt_StationArrayIndex(0)).Elevation

        Dim Station As Double? = Nothing
        Dim Elevation As Double? = Nothing
        Dim Grade1 As Double? = Nothing
        Dim Grade2 As Double? = Nothing

        Try
            q_InsertByGradeF.Init()
            If q_InsertByGradeF.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Station = CDbl(q_InsertByGradeF.numCtrlStInt.Value)
                Elevation = CDbl(q_InsertByGradeF.numCtrlElevInt.Value)
                Grade1 = CDbl(q_InsertByGradeF.numCtrSlope1.Value)
                Grade2 = CDbl(q_InsertByGradeF.numCtrSlope2.Value)

                Dim PviCount As Integer = qGL_Profile.PVIs.Count

                Try
                    ' The point from the dialog is added as a tangent PVI at the chosen station
                    ' and elevation.
                    qGL_Profile.PVIs.Add(Station, Elevation, AeccProfilePVICurveType.aeccProfileTangent)

                    qGL_Profile.Update()
                    qF_ReFullUp_qGL_LsPVI()
                    qF_RefillGrid()

                    ' If the count is unchanged after Update, the profile did not keep the PVI.
                    ' The grid has already been refreshed in either case.
                    If PviCount = qGL_Profile.PVIs.Count Then
                        MsgBox("Station has not been inserted." & vbCrLf & "It could be happen because slope on outside station is equal to new one.")
                        Return
                    End If

                Catch ex As Exception
                    MsgBox("Impossible to Insert Station." & vbCrLf & "Please check grades for previous and next stations")
                End Try


            End If

        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            q_InsertByGradeF.Dispose()
            q_InsertByGradeF = Nothing
        End Try

    End Sub

    Private Sub frmProfileEdit_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Keys in grid column order, which is the order qF_RefillGrid and the update handler index
        ' by. Position 5, GRADE_CHANGE, is derived and not editable.
        qGL_PVIFlags.Add("No")
        qGL_PVIFlags.Add("PVI_STATION")
        qGL_PVIFlags.Add("PVI_ELEVATION")
        qGL_PVIFlags.Add("GRADE_IN")
        qGL_PVIFlags.Add("GRADE_OUT")
        qGL_PVIFlags.Add("GRADE_CHANGE")
        qGL_PVIFlags.Add("PROFILE_CURVE_TYPE")
        qGL_PVIFlags.Add("PROFILE_CURVE_LENGTH")
        qGL_PVIFlags.Add("K_VALUE")
        qGL_PVIFlags.Add("CURVE_RADIUS")
        qGL_PVIFlags.Add("ASYMETRIC_LENGTH_1")
        qGL_PVIFlags.Add("ASYMETRIC_LENGTH_2")

        'this is flag of cells which can be edited
        qGL_PVIFlagsToEdit.Add(1)
        ' Editable positions 1, 2, 3, 4, 7 and 8 map to station, elevation, grade in, grade out,
        ' curve length and K.
        qGL_PVIFlagsToEdit.Add(2)
        qGL_PVIFlagsToEdit.Add(3)
        qGL_PVIFlagsToEdit.Add(4)
        qGL_PVIFlagsToEdit.Add(7)
        qGL_PVIFlagsToEdit.Add(8)

        ' One format per column, in column order. The loop below indexes this list by column, so
        ' it needs an entry for every grid column.
        qGL_PVIFormatCell.Add("###")

        qGL_PVIFormatCell.Add("###,###,###0.000")
        qGL_PVIFormatCell.Add("###,###,###0.000")
        qGL_PVIFormatCell.Add("###,###,###0.000")
        qGL_PVIFormatCell.Add("###,###,###0.000")
        qGL_PVIFormatCell.Add("###,###,###0.000")
        qGL_PVIFormatCell.Add("")
        qGL_PVIFormatCell.Add("###,###,###0.0000")
        qGL_PVIFormatCell.Add("###,###,###0.0000")
        qGL_PVIFormatCell.Add("###,###,###0.000")
        qGL_PVIFormatCell.Add("###,###,###0.000")
        qGL_PVIFormatCell.Add("###,###,###0.000")


        'Column align and number convertar
        Dim i As Integer = 0
        ' Columns whose format starts with # get Decimal values, so the grid converts typed text
        ' and displays it with the format. The curve type column, whose format is empty, stays
        ' text.
        While i <= ProfileDataGridView.Columns.Count - 1
            With Me.ProfileDataGridView
                'Alignement
                .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                'for number convertar 
                If Me.qGL_PVIFormatCell(i).StartsWith("#") Then
                    .Columns(i).ValueType = GetType(System.Decimal)
                End If

                .Columns(i).DefaultCellStyle.Format = Me.qGL_PVIFormatCell(i)

            End With
            i = i + 1
        End While

        'Set Colums Reade only or editable
        For Each qLt_ColumnEditid As Integer In qGL_PVIFlagsToEdit
            ' Only the listed columns are made editable. The other columns keep the ReadOnly
            ' setting they already had.
            ProfileDataGridView.Columns(qLt_ColumnEditid).ReadOnly = False
        Next

        qF_RefillGrid()

    End Sub

    ''' <summary>
    ''' Raised when the grid cannot convert a cell's text to the column's value type, such as
    ''' letters in a Decimal column. The message points the user to Ctrl+Z to undo.
    ''' </summary>
    Private Sub ProfileDataGridView_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles ProfileDataGridView.DataError
        MsgBox("This is not accepteable format for this. Please type a new value or press ctrl+Z to return to prevoius value")
    End Sub


#Region "Get Selected cells indeces"
    ''' <summary>
    ''' Returns the distinct zero-based row indexes of the selected cells, sorted. Cells selected in
    ''' rows 4, 2 and 4 give {2,4}.
    ''' </summary>
    Private Function qF_GetSelectedRowsIndecesUnique(ByVal q_DataGrid As DataGridView) As Integer()
        Dim qLt_SelODGV As DataGridViewSelectedCellCollection = Me.ProfileDataGridView.SelectedCells
        Dim qLt_S As New List(Of Integer)


        For q_Count As Integer = 0 To qLt_SelODGV.Count - 1

            If Not qLt_S.Contains(qLt_SelODGV(q_Count).RowIndex) Then
                qLt_S.Add(qLt_SelODGV(q_Count).RowIndex)
            End If


        Next
        qLt_S.Sort()
        Return (qLt_S.ToArray)
    End Function

    ''' <summary>
    ''' The same as the function above, but adds 1 to each index, so the result matches the
    ''' one-based StNo numbers. Rows 4, 2 and 4 give {3,5}.
    ''' </summary>
    Private Function qF_GetSelectedRowsIndecesUniquePlus1(ByVal q_DataGrid As DataGridView) As Integer()
        Dim qLt_SelODGV As DataGridViewSelectedCellCollection = Me.ProfileDataGridView.SelectedCells
        Dim qLt_S As New List(Of Integer)


        For q_Count As Integer = 0 To qLt_SelODGV.Count - 1

            If Not qLt_S.Contains(qLt_SelODGV(q_Count).RowIndex + 1) Then
                qLt_S.Add(qLt_SelODGV(q_Count).RowIndex + 1)
            End If


        Next
        qLt_S.Sort()
        Return (qLt_S.ToArray)
    End Function
#End Region

End Class
