''' <summary>
''' Wraps a Civil 3D profile view, optionally with its alignment, and converts station and elevation
''' pairs into drawing coordinates. A wrapper is filled in by a constructor, by Pick_From_Drawing,
''' which prompts for an entity and updates the fields in place, or by Get_All_ProfileView, which
''' walks every site alignment and then every siteless alignment. The point-based lookups reuse that
''' list and test each view's bounding box against a point. Calculate_Point reads the scale,
''' direction and origin properties live from the wrapped view on every call, so _COMProfileView
''' must be set before it is used.
''' </summary>
Public Class ceProfileView

    Private _Name As String
    Private _COMProfileView As Autodesk.AECC.Interop.Land.AeccProfileView
    Private _COMAlignment As Autodesk.AECC.Interop.Land.AeccAlignment

    Public ReadOnly Property Name As String
        Get
            Return _Name
        End Get
    End Property

    Public ReadOnly Property COMProfileView As Autodesk.AECC.Interop.Land.AeccProfileView
        Get
            Return _COMProfileView
        End Get
    End Property

    Public ReadOnly Property COMAlignment As Autodesk.AECC.Interop.Land.AeccAlignment
        Get
            Return _COMAlignment
        End Get
    End Property


    ''' <summary>
    ''' Vertical scale read from the view on each call; Calculate_Point multiplies elevation offsets
    ''' by it.
    ''' </summary>
    Public ReadOnly Property ve As Double
        Get
            Return _COMProfileView.VerticalScale
        End Get
    End Property

    ''' <summary>
    ''' True when the style's graph runs right to left, in which case Calculate_Point measures
    ''' stations leftward from the base point; the style is re-read on every call.
    ''' </summary>
    Public ReadOnly Property mirr As Boolean
        Get
            Dim AeccProfileViewStyle As Autodesk.AECC.Interop.Land.AeccProfileViewStyle = _COMProfileView.Style
            Dim AeccGraphDirectionType As Autodesk.AECC.Interop.Land.AeccGraphDirectionType = AeccProfileViewStyle.GraphStyle.Direction
            Return AeccGraphDirectionType = Autodesk.AECC.Interop.Land.AeccGraphDirectionType.aeccRightToLeft
        End Get
    End Property

    ''' <summary>
    ''' xDgn and yDgn are the station and elevation of the view's lower start corner, which
    ''' Calculate_Point uses as the origin for offsets.
    ''' </summary>
    Public ReadOnly Property xDgn As Double
        Get
            Return _COMProfileView.StationStart
        End Get
    End Property

    Public ReadOnly Property yDgn As Double
        Get
            Return _COMProfileView.ElevationMin
        End Get
    End Property

    ''' <summary>
    ''' baseX and baseZ are the drawing X and Y of that same corner, found through
    ''' FindXYAtStationAndElevation; baseZ returns the Y coordinate, and each property makes its own
    ''' COM query.
    ''' </summary>
    Public ReadOnly Property baseX As Double
        Get
            Dim X, Y As Double
            _COMProfileView.FindXYAtStationAndElevation(_COMProfileView.StationStart, _COMProfileView.ElevationMin, X, Y)
            Return X
        End Get
    End Property

    Public ReadOnly Property baseZ As Double
        Get
            Dim X, Y As Double
            _COMProfileView.FindXYAtStationAndElevation(_COMProfileView.StationStart, _COMProfileView.ElevationMin, X, Y)
            Return Y
        End Get
    End Property

    ''' <summary>
    ''' Leaves every field Nothing, so properties that read _COMProfileView fail until a
    ''' Pick_From_Drawing call succeeds.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' The alignment stays Nothing with this overload.
    ''' </summary>
    Public Sub New(myProfileView As Autodesk.AECC.Interop.Land.AeccProfileView)
        _COMProfileView = myProfileView
        _Name = _COMProfileView.Name
    End Sub

    Public Sub New(myProfileView As Autodesk.AECC.Interop.Land.AeccProfileView, myAlignment As Autodesk.AECC.Interop.Land.AeccAlignment)
        _COMAlignment = myAlignment
        _COMProfileView = myProfileView
        _Name = _COMProfileView.Name
    End Sub

    Public Function Pick_From_Drawing() As Boolean

        Return m_Pick_From_Drawing("Please pick a Profile View : ")

    End Function

    Public Function Pick_From_Drawing(Prompt As String) As Boolean

        Return m_Pick_From_Drawing(Prompt)

    End Function

    ''' <summary>
    ''' Fields are replaced only after a successful pick, so a cancelled pick leaves the object
    ''' unchanged; the alignment is taken from the view's Parent.
    ''' </summary>
    Private Function m_Pick_From_Drawing(Prompt As String) As Boolean

        Dim My_Profile_View As Autodesk.AECC.Interop.Land.AeccProfileView = m_Pick_From_Drawing_Shared(Prompt)
        If My_Profile_View Is Nothing Then Return False
        _COMProfileView = My_Profile_View
        _Name = _COMProfileView.Name
        _COMAlignment = _COMProfileView.Parent
        Return True

    End Function

    ''' <summary>
    ''' Re-prompts until the picked entity converts to a COM profile view, returning Nothing as soon
    ''' as the prompt ends with any status other than OK.
    ''' </summary>
    Private Shared Function m_Pick_From_Drawing_Shared(Prompt As String) As Autodesk.AECC.Interop.Land.AeccProfileView

        Dim Is_Valid As Boolean = False
        Dim My_Profile_View As Autodesk.AECC.Interop.Land.AeccProfileView = Nothing

        While Not Is_Valid
            Dim Editor As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            Dim Options As Autodesk.AutoCAD.EditorInput.PromptEntityOptions = New Autodesk.AutoCAD.EditorInput.PromptEntityOptions(vbLf & Prompt)
            Dim PromptResult As Autodesk.AutoCAD.EditorInput.PromptEntityResult = GetEntityHelper.GetEntity(Options, Editor, "AeccDbGraphProfile")
            Select Case PromptResult.Status
                Case Autodesk.AutoCAD.EditorInput.PromptStatus.OK
                    Dim Alignment As Autodesk.AutoCAD.DatabaseServices.ObjectId = PromptResult.ObjectId
                    Try
                        ' OldIdPtr lets the COM document resolve the picked ObjectId; an AutoCAD
                        ' exception here is swallowed, so Is_Valid stays False and the loop
                        ' prompts again.
                        My_Profile_View = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(Alignment.OldIdPtr)
                        Is_Valid = True
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    End Try
                Case Else
                    Return Nothing
            End Select
        End While
        Return My_Profile_View

    End Function

    ''' <summary>
    ''' Returns the last view in Get_All_ProfileView order whose bounding box contains the picked
    ''' point in X and Y, so among overlapping views the later one wins; returns Nothing on cancel
    ''' or when no box contains the point.
    ''' </summary>
    Public Shared Function Pick_From_Drawing_Point() As ceProfileView

        Dim ED As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim PO As Autodesk.AutoCAD.EditorInput.PromptPointOptions = New Autodesk.AutoCAD.EditorInput.PromptPointOptions(vbCrLf & "Please pick profile:")
        Dim PR As Autodesk.AutoCAD.EditorInput.PromptPointResult = ED.GetPoint(PO)

        Select Case PR.Status
            Case Autodesk.AutoCAD.EditorInput.PromptStatus.OK
                Dim p2d As Autodesk.AutoCAD.Geometry.Point3d = PR.Value
                Dim tmp_Profile As ceProfileView = Nothing
                Dim All_ProfileView As ArrayList = Get_All_ProfileView()
                For Each rc As Object In All_ProfileView
                    Dim p_ProfileView As ceProfileView = rc
                    Dim bbMin As Object = Nothing
                    Dim bbMax As Object = Nothing
                    p_ProfileView.COMProfileView.GetBoundingBox(bbMin, bbMax)
                    Dim bbXYMin As Autodesk.AutoCAD.Geometry.Point3d = New Autodesk.AutoCAD.Geometry.Point3d(bbMin)
                    Dim bbXYMax As Autodesk.AutoCAD.Geometry.Point3d = New Autodesk.AutoCAD.Geometry.Point3d(bbMax)
                    ' Comparisons are strict, so a point exactly on a box edge matches nothing; Z
                    ' is ignored.
                    If p2d.X > bbXYMin.X And p2d.Y > bbXYMin.Y And p2d.X < bbXYMax.X And p2d.Y < bbXYMax.Y Then tmp_Profile = p_ProfileView
                Next
                Return tmp_Profile
            Case Else
                Return Nothing
        End Select

    End Function

    ''' <summary>
    ''' Counts every view whose box contains pt and returns a view directly only when exactly one
    ''' matches.
    ''' </summary>
    Public Shared Function Get_ProfileView_From_Point(pt As Autodesk.AutoCAD.Geometry.Point2d, AllowPrompt As Boolean, Prompt As String) As Autodesk.AECC.Interop.Land.AeccProfileView

        Dim tmp_ProfileView As Autodesk.AECC.Interop.Land.AeccProfileView = Nothing
        Dim tmp_ProfileViewNbr As Integer = 0

        Dim All_ProfileView As ArrayList = Get_All_ProfileView()
        For Each rc As Object In All_ProfileView
            Dim p_ProfileView As ceProfileView = rc
            Dim bbMin As Object = Nothing
            Dim bbMax As Object = Nothing
            p_ProfileView.COMProfileView.GetBoundingBox(bbMin, bbMax)
            Dim bbXYMin As Autodesk.AutoCAD.Geometry.Point3d = New Autodesk.AutoCAD.Geometry.Point3d(bbMin)
            Dim bbXYMax As Autodesk.AutoCAD.Geometry.Point3d = New Autodesk.AutoCAD.Geometry.Point3d(bbMax)
            If pt.X > bbXYMin.X And pt.Y > bbXYMin.Y And pt.X < bbXYMax.X And pt.Y < bbXYMax.Y Then
                tmp_ProfileView = p_ProfileView.COMProfileView
                tmp_ProfileViewNbr = tmp_ProfileViewNbr + 1
            End If
        Next

        ' For example, a point inside two overlapping views gives a count of 2, and a point
        ' outside all of them gives 0; either case falls through to the prompt when AllowPrompt is
        ' True, and to Nothing otherwise.
        If tmp_ProfileViewNbr = 1 Then Return tmp_ProfileView

        If tmp_ProfileViewNbr <> 1 And AllowPrompt = True Then Return m_Pick_From_Drawing_Shared(Prompt)
        If tmp_ProfileViewNbr <> 1 And AllowPrompt = False Then Return Nothing

        Return Nothing

    End Function

    ''' <summary>
    ''' Site alignments come first, then siteless ones, and each wrapper carries the alignment it
    ''' was found under; the list is empty when there are none.
    ''' </summary>
    Public Shared Function Get_All_ProfileView() As ArrayList

        Dim All_ProfileView As ArrayList = New ArrayList

        Dim Acad_Doc As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        Dim My_Alignments As Autodesk.AECC.Interop.Land.AeccAlignments
        Dim My_Sites As Autodesk.AECC.Interop.Land.AeccSites = Acad_Doc.Sites
        Dim My_ProfileView As Autodesk.AECC.Interop.Land.AeccProfileViews
        Dim tmp_ProfileView As ceProfileView


        If My_Sites.Count > 0 Then
            For Each mySite As Autodesk.AECC.Interop.Land.AeccSite In My_Sites
                My_Alignments = mySite.Alignments
                If My_Alignments.Count > 0 Then
                    For Each myAlignment As Autodesk.AECC.Interop.Land.AeccAlignment In My_Alignments
                        My_ProfileView = myAlignment.ProfileViews

                        If My_ProfileView.Count > 0 Then
                            For Each Item As Autodesk.AECC.Interop.Land.AeccProfileView In My_ProfileView
                                tmp_ProfileView = New ceProfileView(Item, myAlignment)
                                All_ProfileView.Add(tmp_ProfileView)
                            Next
                        End If

                    Next
                End If
            Next
        End If

        Dim My_Alignments_Siteless As Autodesk.AECC.Interop.Land.AeccAlignmentsSiteless = Acad_Doc.AlignmentsSiteless
        If My_Alignments_Siteless.Count > 0 Then
            For Each myAlignment As Autodesk.AECC.Interop.Land.AeccAlignment In My_Alignments_Siteless
                My_ProfileView = myAlignment.ProfileViews
                If My_ProfileView.Count > 0 Then
                    For Each Item As Autodesk.AECC.Interop.Land.AeccProfileView In My_ProfileView
                        tmp_ProfileView = New ceProfileView(Item, myAlignment)
                        All_ProfileView.Add(tmp_ProfileView)
                    Next
                End If

            Next
        End If

        Return All_ProfileView

    End Function

    ''' <summary>
    ''' No horizontal scale factor is applied, so one station unit maps to one drawing unit. For
    ''' example, with base (1000, 500), StationStart 0, ElevationMin 100 and ve 10, station 50 at
    ''' elevation 105 gives (1050, 550), or (950, 550) when mirr is True.
    ''' </summary>
    Public Function Calculate_Point(station As Double, elev As Double) As Autodesk.AutoCAD.Geometry.Point3d

        ' IIf evaluates both branch expressions before choosing one.
        Dim pX As Double = baseX + IIf(mirr, (xDgn - station), (station - xDgn))
        Dim pY As Double = (elev - yDgn) * ve + baseZ
        Dim pt As Autodesk.AutoCAD.Geometry.Point3d = New Autodesk.AutoCAD.Geometry.Point3d(pX, pY, 0)
        Return pt

    End Function

End Class
