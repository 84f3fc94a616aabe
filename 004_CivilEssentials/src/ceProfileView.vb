' Wraps a Civil 3D COM profile view, and optionally its alignment, and converts station and
' elevation pairs into drawing coordinates. Instances come from the constructors, from an
' interactive entity pick that fills the wrapper's fields, or from Get_All_ProfileView, which
' walks the alignments of every site and then the siteless alignments. The point-based lookups
' test the user's point against the bounding box of each view in that full list. Calculate_Point
' and the geometry properties read the start station, minimum elevation, vertical scale and graph
' direction live from the COM view, so a COM view must be set before they are used.
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AeccDbMgd
Imports AECC = Autodesk.AECC
Imports Autodesk.AECC.Interop.Land
Public Class ceProfileView

    Public ReadOnly Property Name As String
        Get
            Return _Name
        End Get
    End Property
    Public ReadOnly Property COMProfileView As AeccProfileView
        Get
            Return _COMProfileView
        End Get
    End Property
    Public ReadOnly Property COMAlignment As AeccAlignment
        Get
            Return _COMAlignment
        End Get
    End Property
    ''' <summary>
    ''' Vertical exaggeration, read from the view on each call, so later edits to the view are
    ''' picked up.
    ''' </summary>
    Public ReadOnly Property ve As Double
        Get
            Return _COMProfileView.VerticalScale
        End Get
    End Property
    ''' <summary>
    ''' True when the graph style draws stations right to left, which makes stations grow toward
    ''' smaller X.
    ''' </summary>
    Public ReadOnly Property mirr As Boolean
        Get
            Return _COMProfileView.Style.GraphStyle.Direction = AECC.Interop.Land.AeccGraphDirectionType.aeccRightToLeft
        End Get
    End Property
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
    ''' Drawing X of the view's origin corner, at the start station and minimum elevation; baseZ
    ''' makes the same call and returns its Y instead.
    ''' </summary>
    Public ReadOnly Property baseX As Double
        Get
            Dim X As Double
            Dim Y As Double
            _COMProfileView.FindXYAtStationAndElevation(_COMProfileView.StationStart, _COMProfileView.ElevationMin, X, Y)
            Return X
        End Get
    End Property
    Public ReadOnly Property baseZ As Double
        Get
            Dim X As Double
            Dim Y As Double
            _COMProfileView.FindXYAtStationAndElevation(_COMProfileView.StationStart, _COMProfileView.ElevationMin, X, Y)
            Return Y
        End Get
    End Property
    ''' <summary>
    ''' Leaves every field Nothing until Pick_From_Drawing succeeds.
    ''' </summary>
    Public Sub New()

    End Sub
    Public Sub New(myProfileView As AeccProfileView)
        Me._COMProfileView = myProfileView
        Me._Name = _COMProfileView.Name
    End Sub
    Public Sub New(myProfileView As AeccProfileView, myAlignment As AeccAlignment)
        Me._COMAlignment = myAlignment
        Me._COMProfileView = myProfileView
        Me._Name = _COMProfileView.Name
    End Sub
    Private _Name As String
    Private _COMProfileView As AeccProfileView
    Private _COMAlignment As AeccAlignment
    Public Function Pick_From_Drawing() As Boolean
        Return Me.m_Pick_From_Drawing("Please pick a Profile View : ")
    End Function
    Public Function Pick_From_Drawing(Prompt As String) As Boolean
        Return Me.m_Pick_From_Drawing(Prompt)
    End Function
    ''' <summary>
    ''' On success this replaces all three fields and takes the alignment from the view's Parent; on
    ''' cancel it leaves them unchanged and returns False.
    ''' </summary>
    Private Function m_Pick_From_Drawing(Prompt As String) As Boolean
        Dim returnValue As AeccProfileView = m_Pick_From_Drawing_Shared(Prompt)
        If returnValue Is Nothing Then
            Return False
        Else
            Me._COMProfileView = returnValue
            Me._Name = returnValue.Name
            Me._COMAlignment = returnValue.Parent
            Return True
        End If
    End Function
    ''' <summary>
    ''' Keeps prompting while converting the picked entity to COM throws an AutoCAD runtime
    ''' exception; any non-OK prompt status, such as a cancel, returns Nothing at once.
    ''' </summary>
    Private Shared Function m_Pick_From_Drawing_Shared(Prompt As String) As AeccProfileView
        Dim flag As Boolean = False
        Dim retVal As AeccProfileView = Nothing
        While flag = False
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            Dim SSPrompt As PromptEntityResult
            Dim SSOPt As PromptEntityOptions

            SSOPt = New PromptEntityOptions(vbLf & Prompt)
            SSPrompt = GetEntityHelper.GetEntity(SSOPt, ed, "AeccDbGraphProfile")

            If SSPrompt.Status <> PromptStatus.OK Then

                Return Nothing
            End If
            Dim entID As ObjectId = SSPrompt.ObjectId
            Try
                ' Gets the COM object from the ObjectId's old pointer, cast to Long.
                retVal = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(CLng(entID.OldIdPtr))
                flag = True
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                'NOP
            End Try
        End While
        Return retVal
    End Function
    ''' <summary>
    ''' Returns the last listed view whose bounding box contains the point, or Nothing if none does.
    ''' When views overlap, the later one in Get_All_ProfileView order wins. Only X and Y are
    ''' compared.
    ''' </summary>
    Public Shared Function Pick_From_Drawing_Point() As ceProfileView
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim PNTPrompt As New PromptPointOptions(vbCrLf & "Please pick profile:")
        Dim PNTRes As PromptPointResult = ed.GetPoint(PNTPrompt)
        If PNTRes.Status <> PromptStatus.OK Then
            Return Nothing
        End If
        'Now, try to hit test
        Dim pt As Point3d = PNTRes.Value
        Dim returnValue As ceProfileView = Nothing
        Dim c As ArrayList = Get_All_ProfileView()
        For Each cPV As ceProfileView In c
            Dim minObj As Object = Nothing
            Dim maxObj As Object = Nothing
            cPV.COMProfileView.GetBoundingBox(minObj, maxObj)
            Dim minPT As New Point3d(CType(minObj, Double()))
            Dim maxPT As New Point3d(CType(maxObj, Double()))
            ' The comparisons are strict, so a point exactly on a box edge misses.
            If pt.X > minPT.X And pt.Y > minPT.Y And
            pt.X < maxPT.X And pt.Y < maxPT.Y Then
                returnValue = cPV
            End If
        Next

        Return returnValue
    End Function
    ''' <summary>
    ''' Counts the views whose boxes contain the point, and returns the hit only when exactly one
    ''' does. For example, a point inside two overlapping views gives cnt = 2, so the user is
    ''' prompted if AllowPrompt is set, otherwise Nothing is returned.
    ''' </summary>
    Public Shared Function Get_ProfileView_From_Point(pt As Point2d, AllowPrompt As Boolean, Prompt As String) As AeccProfileView
        Dim returnValue As AeccProfileView = Nothing
        'Now, try to hit test
        Dim cnt As Integer = 0
        Dim c As ArrayList = Get_All_ProfileView()
        For Each cPV As ceProfileView In c
            Dim minObj As Object = Nothing
            Dim maxObj As Object = Nothing
            cPV.COMProfileView.GetBoundingBox(minObj, maxObj)
            Dim minPT As New Point3d(CType(minObj, Double()))
            Dim maxPT As New Point3d(CType(maxObj, Double()))
            If pt.X > minPT.X And pt.Y > minPT.Y And
            pt.X < maxPT.X And pt.Y < maxPT.Y Then
                returnValue = cPV.COMProfileView
                cnt += 1
            End If
        Next
        If cnt <> 1 And AllowPrompt = True Then
            returnValue = m_Pick_From_Drawing_Shared(Prompt)
        End If
        If cnt <> 1 And AllowPrompt = False Then
            returnValue = Nothing
        End If
        Return returnValue
    End Function
    ''' <summary>
    ''' Returns ceProfileView items, with site alignments first and siteless ones after; callers
    ''' must cast the untyped ArrayList elements.
    ''' </summary>
    Public Shared Function Get_All_ProfileView() As ArrayList
        Dim retVal As New ArrayList
        Dim doc As AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument()
        Dim mySites As AeccSites = doc.Sites
        If mySites.Count > 0 Then
            For Each mySite As AeccSite In mySites
                Dim myAligns As AeccAlignments = mySite.Alignments
                If myAligns.Count > 0 Then
                    For Each myAlign As AeccAlignment In myAligns
                        Dim myPVs As AeccProfileViews = myAlign.ProfileViews
                        If myPVs.Count > 0 Then
                            For Each myPV As AeccProfileView In myPVs
                                Dim ms As New ceProfileView(myPV, myAlign)
                                retVal.Add(ms)
                            Next
                        End If

                    Next
                End If

            Next
        End If
        Dim myAlignsSiteless As AeccAlignmentsSiteless = doc.AlignmentsSiteless
        If myAlignsSiteless.Count > 0 Then
            For Each myAlign As AeccAlignment In myAlignsSiteless
                Dim myPVs As AeccProfileViews = myAlign.ProfileViews
                If myPVs.Count > 0 Then
                    For Each myPV As AeccProfileView In myPVs
                        Dim ms As New ceProfileView(myPV, myAlign)
                        retVal.Add(ms)
                    Next
                End If
            Next
        End If
        Return retVal
    End Function
    ''' <summary>
    ''' Example: with baseX 1000, xDgn 100 and station 150, x is 1050, or 950 when mirrored. With
    ''' elev 20, yDgn 10, ve 10 and baseZ 500, z is 600. The elevation goes into the point's Y and Z
    ''' stays 0.
    ''' </summary>
    Public Function Calculate_Point(station As Double, elev As Double) As Point3d
        Dim x As Double = Me.baseX + IIf(mirr, (xDgn - station), (station - xDgn))
        Dim z As Double = (elev - yDgn) * ve + baseZ
        Return New Point3d(x, z, 0)
    End Function
End Class
