' Wraps a Civil 3D profile view and turns station and elevation pairs into drawing coordinates. A
' wrapper is filled by a constructor from a COM view, with or without its alignment, or by
' Pick_From_Drawing, which prompts until a picked entity resolves to a COM profile view.
' Get_All_ProfileView walks the alignments of every site and the siteless alignments to collect
' views, and the point-based lookups test a point against each view's bounding box.
' Calculate_Point combines the view's start station, minimum elevation, vertical scale, direction
' and drawing origin, so _COMProfileView must be set before it is called.
Imports Autodesk
Imports Autodesk.AutoCAD.Geometry
Imports System.Runtime.InteropServices

Public Class ceProfileView
    'Get these by COM API
    Private _Name As String
    Public ReadOnly Property Name As String
        Get
            Return _Name
        End Get
    End Property

    Private _COMProfileView As Autodesk.AECC.Interop.Land.AeccProfileView
    Public ReadOnly Property COMProfileView() As Autodesk.AECC.Interop.Land.AeccProfileView
        Get
            Return _COMProfileView
        End Get
    End Property


    Private _COMAlignment As AECC.Interop.Land.AeccAlignment
    Public ReadOnly Property COMAlignment() As Autodesk.AECC.Interop.Land.AeccAlignment
        Get
            Return _COMAlignment
        End Get
    End Property

    ''' <summary>
    ''' Read from the view's VerticalScale on every access; Calculate_Point multiplies elevation
    ''' differences by it.
    ''' </summary>
    Public ReadOnly Property ve() As Double
        Get
            Return _COMProfileView.VerticalScale
        End Get
    End Property
    ''' <summary>
    ''' True when the graph style's Direction equals 1; Calculate_Point then subtracts the station
    ''' from xDgn, so stations advance in the opposite X direction.
    ''' </summary>
    Public ReadOnly Property mirr() As Boolean
        Get
            Return _COMProfileView.Style.GraphStyle.Direction = 1
        End Get
    End Property
    ''' <summary>
    ''' StationStart and ElevationMin together form the datum pair that baseX and baseZ place in the
    ''' drawing.
    ''' </summary>
    Public ReadOnly Property xDgn() As Double
        Get
            Return _COMProfileView.StationStart
        End Get
    End Property
    Public ReadOnly Property yDgn() As Double
        Get
            Return _COMProfileView.ElevationMin
        End Get
    End Property
    ''' <summary>
    ''' Drawing X of the point at (StationStart, ElevationMin). The COM lookup runs again on each
    ''' read, and baseZ repeats the same call.
    ''' </summary>
    Public ReadOnly Property baseX() As Double
        Get
            Dim X, Y As Double
            _COMProfileView.FindXYAtStationAndElevation(_COMProfileView.StationStart, _COMProfileView.ElevationMin, X, Y)
            Return X
        End Get
    End Property
    ''' <summary>
    ''' Returns the Y out-value of that same datum point, which Calculate_Point uses as the vertical
    ''' base.
    ''' </summary>
    Public ReadOnly Property baseZ() As Double
        Get
            Dim X, Y As Double
            _COMProfileView.FindXYAtStationAndElevation(_COMProfileView.StationStart, _COMProfileView.ElevationMin, X, Y)
            Return Y
        End Get
    End Property

    ''' <summary>
    ''' Leaves every field Nothing, so Pick_From_Drawing has to succeed before ve, mirr, xDgn, yDgn,
    ''' baseX, baseZ or Calculate_Point are used.
    ''' </summary>
    Public Sub New()

    End Sub


    'Constructor
    Public Sub New(ByVal myProfileView As Autodesk.AECC.Interop.Land.AeccProfileView)
        _COMProfileView = myProfileView
        _Name = _COMProfileView.Name
    End Sub

    'Constructor
    Public Sub New(ByVal myProfileView As Autodesk.AECC.Interop.Land.AeccProfileView, ByVal myAlignment As Autodesk.AECC.Interop.Land.AeccAlignment)
        _COMAlignment = myAlignment
        _COMProfileView = myProfileView
        _Name = _COMProfileView.Name
    End Sub

    Public Function Pick_From_Drawing() As Boolean
        Return m_Pick_From_Drawing("Please pick a Profile View : ")
    End Function
    Public Function Pick_From_Drawing(ByVal Prompt As String) As Boolean
        Return m_Pick_From_Drawing(Prompt)
    End Function

    ''' <summary>
    ''' On success all three fields are replaced, and the alignment comes from the view's Parent. On
    ''' cancel the previous state is kept and False is returned.
    ''' </summary>
    Private Function m_Pick_From_Drawing(ByVal Prompt As String) As Boolean

        Dim proView As Autodesk.AECC.Interop.Land.AeccProfileView = m_Pick_From_Drawing_Shared(Prompt)

        If proView Is Nothing Then
            Return False
        Else
            _COMProfileView = proView
            _Name = proView.Name
            _COMAlignment = proView.Parent
            Return True
        End If
    End Function

    ''' <summary>
    ''' Keeps prompting until a picked object converts to a COM profile view. The class-name
    ''' argument is passed to GetEntityHelper with the options, and any prompt status other than OK,
    ''' such as a cancel, returns Nothing at once.
    ''' </summary>
    Private Shared Function m_Pick_From_Drawing_Shared(ByVal Prompt As String) As Autodesk.AECC.Interop.Land.AeccProfileView

        Dim IsOK As Boolean = False
        Dim out As Autodesk.AECC.Interop.Land.AeccProfileView = Nothing

        While IsOK = False

            Dim Editor As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor

            Dim PromptEntityResult As Autodesk.AutoCAD.EditorInput.PromptEntityResult = GetEntityHelper.GetEntity(New Autodesk.AutoCAD.EditorInput.PromptEntityOptions(vbLf & Prompt), Editor, "AeccDbGraphProfile")

            If PromptEntityResult.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                Return Nothing
            End If

            Dim DbObjId As Autodesk.AutoCAD.DatabaseServices.ObjectId = PromptEntityResult.ObjectId

            Try
                ' OldIdPtr gives the native object id that the COM document takes. If the
                ' conversion throws an AutoCAD runtime exception, IsOK stays False and the loop
                ' prompts again without a message.
                out = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(DbObjId.OldIdPtr)
                IsOK = True

            Catch ex As Autodesk.AutoCAD.Runtime.Exception


            End Try

        End While


        Return out
    End Function

    ''' <summary>
    ''' Prompts for a free point rather than an entity and returns the view whose bounding box
    ''' contains it. When several views contain it, the last one enumerated wins; when none do, or
    ''' the prompt is cancelled, Nothing is returned.
    ''' </summary>
    Public Shared Function Pick_From_Drawing_Point() As ceProfileView

        Dim editor As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim GetPoint_PromptPointOptions As New Autodesk.AutoCAD.EditorInput.PromptPointOptions(vbCrLf & "Please pick profile:")
        Dim GetPoint_PromptPointResult As Autodesk.AutoCAD.EditorInput.PromptPointResult = editor.GetPoint(GetPoint_PromptPointOptions)
        If Not GetPoint_PromptPointResult.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            'Failure
            Return Nothing
        Else
            'Success
            Dim spt3d As Autodesk.AutoCAD.Geometry.Point3d = GetPoint_PromptPointResult.Value

            Dim out As ceProfileView = Nothing

            Dim proViewArr As ArrayList = ceProfileView.Get_All_ProfileView
            For Each myProView As ceProfileView In proViewArr
                Dim minPntObj As Object = Nothing
                Dim maxPntObj As Object = Nothing
                myProView.COMProfileView.GetBoundingBox(minPntObj, maxPntObj)

                ' GetBoundingBox returns its corners as Object out-parameters, which are converted
                ' to Point3d here so their coordinates can be compared.
                Dim minPntTEMP As Autodesk.AutoCAD.Geometry.Point3d = New Point3d(minPntObj)
                Dim maxPntTEMP As Autodesk.AutoCAD.Geometry.Point3d = New Point3d(maxPntObj)

                ' The comparisons are strict, so a point exactly on an edge counts as outside, and
                ' Z is ignored.
                If (spt3d.X > minPntTEMP.X) And (spt3d.Y > minPntTEMP.Y) And (spt3d.X < maxPntTEMP.X) And (spt3d.Y < maxPntTEMP.Y) Then
                    out = myProView
                End If

            Next

            Return out


        End If

    End Function
    ''' <summary>
    ''' Returns a view only when exactly one bounding box contains pt. For example, if pt lies
    ''' inside two overlapping views, GoodProfileViews ends at 2, so the user is prompted when
    ''' AllowPrompt is True and Nothing is returned otherwise. With exactly one hit, that view is
    ''' returned without a prompt.
    ''' </summary>
    Public Shared Function Get_ProfileView_From_Point(ByVal pt As Autodesk.AutoCAD.Geometry.Point2d, ByVal AllowPrompt As Boolean, ByVal Prompt As String) As Autodesk.AECC.Interop.Land.AeccProfileView
        Dim out As Autodesk.AECC.Interop.Land.AeccProfileView = Nothing

        Dim GoodProfileViews As Integer = 0

        Dim proViewArr As ArrayList = ceProfileView.Get_All_ProfileView
        For Each myProView As ceProfileView In proViewArr
            Dim minPntObj As Object = Nothing
            Dim maxPntObj As Object = Nothing
            myProView.COMProfileView.GetBoundingBox(minPntObj, maxPntObj)

            Dim minPntTEMP As Autodesk.AutoCAD.Geometry.Point3d = New Point3d(minPntObj)
            Dim maxPntTEMP As Autodesk.AutoCAD.Geometry.Point3d = New Point3d(maxPntObj)

            If (pt.X > minPntTEMP.X) And (pt.Y > minPntTEMP.Y) And (pt.X < maxPntTEMP.X) And (pt.Y < maxPntTEMP.Y) Then
                out = myProView.COMProfileView
                GoodProfileViews += 1
            End If


        Next

        ' The prompt can itself return Nothing if the user cancels.
        If (GoodProfileViews <> 1) And (AllowPrompt) Then
            out = m_Pick_From_Drawing_Shared(Prompt)
        End If
        ' With zero hits out is already Nothing; this clears the last match when two or more views
        ' contained the point.
        If (GoodProfileViews <> 1) And (AllowPrompt = False) Then
            out = Nothing
        End If

        Return out

    End Function

    ''' <summary>
    ''' Each view is paired with the alignment it was found under, so COMAlignment is set on every
    ''' entry. Views under site alignments are added first, then those under siteless alignments,
    ''' and an empty list is returned when there are none.
    ''' </summary>
    Public Shared Function Get_All_ProfileView() As ArrayList
        Dim out As New ArrayList

        Dim myDocument As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument

        If myDocument.Sites.Count > 0 Then
            For Each myProfileView As Autodesk.AECC.Interop.Land.AeccSite In myDocument.Sites
                Dim myAlignments As AECC.Interop.Land.AeccAlignments = myProfileView.Alignments
                If myAlignments.Count > 0 Then
                    For Each myAlignment As AECC.Interop.Land.AeccAlignment In myAlignments
                        Dim myProfileViews As AECC.Interop.Land.AeccProfileViews = myAlignment.ProfileViews
                        If myProfileViews.Count > 0 Then
                            For Each _COMProfileView As Autodesk.AECC.Interop.Land.AeccProfileView In myProfileViews
                                Dim proView As New ceProfileView(_COMProfileView, myAlignment)
                                out.Add(proView)
                            Next
                        End If
                    Next
                End If
            Next
        End If

        Dim myAlignmentsSiteless As Autodesk.AECC.Interop.Land.AeccAlignmentsSiteless = myDocument.AlignmentsSiteless

        If myAlignmentsSiteless.Count > 0 Then
            For Each myAlignment As AECC.Interop.Land.AeccAlignment In myAlignmentsSiteless
                Dim myProfileViews As AECC.Interop.Land.AeccProfileViews = myAlignment.ProfileViews
                If myProfileViews.Count > 0 Then
                    For Each _COMProfileView As Autodesk.AECC.Interop.Land.AeccProfileView In myProfileViews
                        Dim proView As New ceProfileView(_COMProfileView, myAlignment)
                        out.Add(proView)
                    Next
                End If
            Next
        End If


        Return out
    End Function

    ''' <summary>
    ''' Horizontal distance is taken 1:1 and only elevation is scaled. Example: with baseX 1000,
    ''' baseZ 500, xDgn 100, yDgn 50 and ve 10, station 150 at elevation 55 gives PVx = 1000 + (150
    ''' - 100) = 1050 and PVy = (55 - 50) * 10 + 500 = 550. With mirr True, PVx = 1000 + (100 - 150)
    ''' = 950.
    ''' </summary>
    Public Function Calculate_Point(ByVal station As Double, ByVal elev As Double) As Point3d
        Dim PVx As Double = Me.baseX + IIf(Me.mirr, Me.xDgn - station, station - Me.xDgn)
        Dim PVy As Double = (elev - Me.yDgn) * Me.ve + Me.baseZ
        Return New Point3d(PVx, PVy, 0)
    End Function

End Class
