' Builds and refreshes MText labels that list the invert elevation of each pipe connected to a
' Civil 3D structure, one line per pipe. A LISP-callable function records a link between a parent
' object, an MText and an optional profile view, along with label options, and hands it to the
' link manager. UpdateInvertLabel reads the structure behind the parent, computes each pipe's
' invert, direction and station, sorts the per-pipe strings by station, and writes them into the
' MText. Label options round-trip as XML through InvertLabelInformation.
Imports System.IO
Imports System.Text
Imports System.Xml.Serialization
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles

Public Class InvertLabelInformation
    Public Property RotationAngle As Double
    Public Property DirectionAdjustment As Double
    Public Property UsePipeDirectionAsSuffix As Boolean
    Public Property UseIncludePipeSize As Boolean
    Public Property IncludeSpaces As Boolean
    Public Property IsLabelInPlan As Boolean
    Public Property IsLabelInProfile As Boolean
    Public Property SuffixText As String

    ''' <summary>
    ''' Reads the XML written by ToString. Any failure, such as malformed XML or a Nothing string
    ''' rejected by StringReader, is swallowed and returns a default instance with zero angles,
    ''' False flags and a Nothing suffix.
    ''' </summary>
    Public Shared Function GetInvertLabelInfo(invertLblInfo As String) As InvertLabelInformation
        Try
            Dim serializer As Object = New XmlSerializer(GetType(InvertLabelInformation))
            Using reader As StringReader = New StringReader(invertLblInfo)
                Return TryCast(serializer.Deserialize(reader), InvertLabelInformation)
            End Using
        Catch ex As System.Exception
            Return New InvertLabelInformation
        End Try
    End Function


    ''' <summary>
    ''' Serializes every public read/write property to XML, so GetInvertLabelInfo can rebuild the
    ''' same options from the result.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim s = New XmlSerializer(GetType(InvertLabelInformation))
        Dim builder = New StringBuilder()
        Using writer = New StringWriter(builder)
            s.Serialize(writer, Me)
            Return builder.ToString()
        End Using

    End Function
End Class

Public Class InvertLabelLinkedItem
    Inherits LinkedItem


    ''' <summary>
    ''' XmlIgnore leaves the options out when the link item itself is XML-serialized, so that
    ''' serialization does not restore them.
    ''' </summary>
    <XmlIgnore()> _
    Public Property InvertLabelInfo As InvertLabelInformation
    Public Property MtextObjId As ObjectId
    Public Property ProfViewObjId As ObjectId

    ''' <summary>
    ''' Expects ParentObjId to open as a ProfileViewPart whose model part is a Structure. Everything
    ''' runs in one transaction that is committed only at the end. Any exception is logged through
    ''' ddebug before the commit, so the transaction is disposed uncommitted and the MText edit is
    ''' not kept.
    ''' </summary>
    Public Sub UpdateInvertLabel()
        Dim doc = HostApplicationServices.WorkingDatabase
        Try
            Using trans = doc.TransactionManager.StartTransaction()
                Dim profViewPart = TryCast(ParentObjId.GetObject(OpenMode.ForRead), ProfileViewPart)
                Dim struct = TryCast(profViewPart.ModelPartId.GetObject(OpenMode.ForRead), [Structure])

                ' True when the profile view style graphs right to left. It is passed on as
                ' shouldReverse, so the station order is reversed for flipped views.
                Dim isFlipped As Boolean = False
                If Not ProfViewObjId.IsNull Then
                    Dim profView = TryCast(ProfViewObjId.GetObject(OpenMode.ForRead), ProfileView)
                    Dim profViewStyle = TryCast(profView.StyleId.GetObject(OpenMode.ForRead), ProfileViewStyle)
                    isFlipped = profViewStyle.GraphStyle.Direction = GraphDirectionType.Right_To_Left
                End If

                ' With a linked profile view, stations come from that view's alignment. Otherwise
                ' they come from the structure's reference alignment.
                Dim align = TryCast(
                    If(Not ProfViewObjId.IsNull,
                       TryCast(ProfViewObjId.GetObject(OpenMode.ForRead), ProfileView).AlignmentId.GetObject(OpenMode.ForRead),
                       struct.RefAlignmentId.GetObject(OpenMode.ForRead)),
                Alignment)

                Dim pointOfMH As Point3d = struct.Location
                Dim netName As String = struct.NetworkName
                Dim netId As ObjectId = struct.NetworkId
                Dim lst As New List(Of PipeInvertLabel)
                ' One label per connected pipe. A structure with no pipes gives an empty list, and
                ' the MText is then set to an empty string.
                For p = 0 To struct.ConnectedPipesCount - 1
                    Dim pipeInvLabel = ProcessPipeInformation(struct.ConnectedPipe(p), struct, align)
                    lst.Add(pipeInvLabel)
                Next

                lst = ProcessLabelInfoAndUpdate(isFlipped, lst)
                trans.Commit()
            End Using
        Catch ex As System.Exception
            ddebug(1, "UpdateInvertLabel", ex)
        End Try


    End Sub

    ''' <summary>
    ''' Must run inside the caller's open transaction, because the MText is opened for write through
    ''' ObjectId.GetObject. LINQ Order By is stable, so pipes with equal stations keep their
    ''' connection order. For example, stations 120.5 and 98.0 put the 98.0 line first, or last when
    ''' shouldReverse is True.
    ''' </summary>
    Private Function ProcessLabelInfoAndUpdate(ByVal shouldReverse As Boolean, ByVal pipeInvLabels As List(Of PipeInvertLabel)) As List(Of PipeInvertLabel)
        Dim mt = TryCast(MtextObjId.GetObject(OpenMode.ForWrite), MText)

        pipeInvLabels = (From p In pipeInvLabels Select p Order By p.StationAtManhole).
                        ToList

        If shouldReverse Then
            pipeInvLabels.Reverse()
        End If
        Dim lblItems = (From p In pipeInvLabels Select p.LabelString).
                            ToList

        ' Newline-joined, so each pipe's text is its own MText line in the final order.
        Dim finalLabelString = String.Join(Environment.NewLine, lblItems)
        mt.Contents = finalLabelString
        Return pipeInvLabels
    End Function

    ''' <summary>
    ''' The invert at each end is the centerline Z minus half the inner diameter. For example, an
    ''' inner diameter of 0.6 at Z 101.3 gives radius 0.3 and invert 101.0. Of the two ends, the one
    ''' nearer the structure in plan supplies the invert. The angle points from that end toward the
    ''' far end.
    ''' </summary>
    Private Function ProcessPipeInformation(ByRef pipeObjId As ObjectId, ByRef mhObj As [Structure], ByRef align As Alignment) As PipeInvertLabel
        Dim pipeInvLabel As PipeInvertLabel = New PipeInvertLabel()
        Dim pipeConnectedToMH = TryCast(pipeObjId.GetObject(OpenMode.ForRead), Pipe)

        pipeInvLabel.Radius = pipeConnectedToMH.InnerDiameterOrWidth * 0.5
        Dim startPt = pipeConnectedToMH.StartPoint
        Dim startPtInvert = New Point3d(startPt.X, startPt.Y, startPt.Z - pipeInvLabel.Radius)
        Dim endPt = pipeConnectedToMH.EndPoint
        Dim endPtInvert = New Point3d(endPt.X, endPt.Y, endPt.Z - pipeInvLabel.Radius)
        Dim pointNearMH As Point3d
        ' Compared in 2D so elevation differences don't affect which end counts as near. On a tie,
        ' the start point is used.
        If endPtInvert.ToPoint2d.GetDistanceTo(mhObj.Location.ToPoint2d) < startPtInvert.ToPoint2d.GetDistanceTo(mhObj.Location.ToPoint2d) Then
            pipeInvLabel.Angle = endPtInvert.ToPoint2d.GetVectorTo(startPtInvert.ToPoint2d).Angle
            pointNearMH = PolarPoint(endPtInvert, pipeInvLabel.Angle, 1)
            pipeInvLabel.Invert = endPtInvert.Z
        Else
            pipeInvLabel.Angle = startPtInvert.ToPoint2d.GetVectorTo(endPtInvert.ToPoint2d).Angle
            pointNearMH = PolarPoint(startPtInvert, pipeInvLabel.Angle, 1)
            pipeInvLabel.Invert = startPtInvert.Z
        End If

        ' StationOffset writes the station into StationAtManhole and the offset into stationAtMh.
        ' With no alignment, every pipe keeps station 0, so the sort leaves them in connection
        ' order.
        Dim stationAtMh As Double = 0
        If align IsNot Nothing Then
            Dim horizAlign = align
            horizAlign.StationOffset(pointNearMH.X, pointNearMH.Y, pipeInvLabel.StationAtManhole, stationAtMh)
        End If

        ' Must come after Angle and Invert are set, since the label text is built from Direction,
        ' Invert and Radius.
        pipeInvLabel.FillLabelString(InvertLabelInfo)

        Return pipeInvLabel

    End Function


    ''' <summary>
    ''' True as soon as any of the four referenced objects is erased.
    ''' </summary>
    Public Function ShouldRemoveWatch() As Boolean
        Return ParentObjId.IsErased Or ChildObjId.IsErased Or MtextObjId.IsErased Or ProfViewObjId.IsErased
    End Function

#Region "Equals and GetHashCode implementation"
    ''' <summary>
    ''' Two links match when parent, child, link type, MText and profile view ids all match. The
    ''' label options are not compared, so links that differ only in options are equal.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        'Check for null and compare run-time types.
        If obj Is Nothing Then
            Return False
        End If

        Dim linkobj As InvertLabelLinkedItem = TryCast(obj, InvertLabelLinkedItem)
        If linkobj Is Nothing Then
            Return False
        Else
            If linkobj.ParentObjId = ParentObjId And
                linkobj.ChildObjId = ChildObjId And
                linkobj.Type = Type And
                linkobj.MtextObjId = MtextObjId And
                linkobj.ProfViewObjId = ProfViewObjId Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return MyBase.GetHashCode()
    End Function
#End Region
End Class

Public Class PipeInvertLabel
    Public Property Radius As Double
    Public Property Invert As Double
    Public Property StationAtManhole As Double
    Public Property LabelString As String

    Public ReadOnly Property Direction As String
        Get
            Return _direction
        End Get
    End Property

    ''' <summary>
    ''' Setting the angle also recomputes DirectionWhole and Direction, so both always reflect the
    ''' last value assigned.
    ''' </summary>
    Public Property Angle As Double
        Get
            Return _angle
        End Get
        Set(value As Double)
            _angle = value

            _directionWhole = CEUtil.FormatDirection(_angle, Autodesk.AECC.Interop.Land.AeccAngleUnitType.aeccAngleUnitDegree, 6, Autodesk.AECC.Interop.Land.AeccRoundingType.aeccRoundingNormal, Autodesk.AECC.Interop.Land.AeccFormatType.aeccFormatDecimalDegreeMinuteSecond, Autodesk.AECC.Interop.Land.AeccDirectionType.aeccDirectionShortNameSpaced, Autodesk.AECC.Interop.Land.AeccCapitalizationType.aeccCapitalizationUpperCase, Autodesk.AECC.Interop.Land.AeccSignType.aeccSignAlways, Autodesk.AECC.Interop.Land.AeccMeasurementType.aeccMeasurementBearings, Autodesk.AECC.Interop.Land.AeccBearingQuadrantType.aeccBearingQuadrantNorthEast)
            ' Direction starts as the first and last characters of DirectionWhole. The octant
            ' tests below replace it for any angle from 0 to 2π, which is the range Vector2d.Angle
            ' returns.
            _direction = DirectionWhole.Chars(0) & DirectionWhole.Chars(DirectionWhole.Length - 1)
            Dim _angleDegrees = _angle * 180 / Math.PI
            ' Shifts by 180° and maps each 45° band to a compass letter. For example, 0 rad (east)
            ' becomes 180° and gives "E". 90° becomes 270° and gives "N". 45° becomes 225° and
            ' gives "NE".
            If _angleDegrees < 180 Then _angleDegrees += 180 Else _angleDegrees -= 180
            If _angleDegrees >= 22.5 And _angleDegrees < 67.5 Then _direction = "SW"
            If _angleDegrees >= 67.5 And _angleDegrees < 112.5 Then _direction = "S"
            If _angleDegrees >= 112.5 And _angleDegrees < 157.5 Then _direction = "SE"
            If _angleDegrees >= 157.5 And _angleDegrees < 202.5 Then _direction = "E"
            If _angleDegrees >= 202.5 And _angleDegrees < 247.5 Then _direction = "NE"
            If _angleDegrees >= 247.5 And _angleDegrees < 292.5 Then _direction = "N"
            If _angleDegrees >= 292.5 And _angleDegrees < 337.5 Then _direction = "NW"
            If _angleDegrees >= 337.5 And _angleDegrees <= 360 Then _direction = "W"
            If _angleDegrees >= 0 And _angleDegrees < 22.5 Then _direction = "W"
        End Set
    End Property
    Private _direction As String
    Private _angle As Double
    Public ReadOnly Property DirectionWhole As String
        Get
            Return _directionWhole
        End Get
    End Property
    Private _directionWhole As String
    Public Property StartPoint As Point3d
    Public Property EndPoint As Point3d
    Public Property StartPointInvert As Point3d
    Public Property EndPointInvert As Point3d

    ''' <summary>
    ''' There are four branches, one for each combination of UsePipeDirectionAsSuffix and
    ''' empty-or-set SuffixText. When the flag is set, the direction follows the invert; otherwise
    ''' it comes first. SuffixText always sits directly before the number. The invert is rounded to
    ''' two places. For example, invert 101.004, direction "E", suffix "INV " and the flag set give
    ''' "INV 101.00E".
    ''' </summary>
    Public Sub FillLabelString(ByVal InvertLabelInfo As InvertLabelInformation)
        Dim sbLabelStringBuilder As New List(Of String)
        Dim Dir As String = ""
        Dir = Direction
        If InvertLabelInfo.UsePipeDirectionAsSuffix And String.IsNullOrEmpty(InvertLabelInfo.SuffixText) Then
            sbLabelStringBuilder.Add(Math.Round(Invert, 2).ToString("0.00") & Dir)
        ElseIf InvertLabelInfo.UsePipeDirectionAsSuffix And Not (String.IsNullOrEmpty(InvertLabelInfo.SuffixText)) Then
            sbLabelStringBuilder.Add(InvertLabelInfo.SuffixText & Math.Round(Invert, 2).ToString("0.00") & Dir)
        ElseIf Not InvertLabelInfo.UsePipeDirectionAsSuffix And String.IsNullOrEmpty(InvertLabelInfo.SuffixText) Then
            sbLabelStringBuilder.Add(Dir & Math.Round(Invert, 2).ToString("0.00"))
        ElseIf Not InvertLabelInfo.UsePipeDirectionAsSuffix And Not (String.IsNullOrEmpty(InvertLabelInfo.SuffixText)) Then
            sbLabelStringBuilder.Add(Dir & InvertLabelInfo.SuffixText & Math.Round(Invert, 2).ToString("0.00"))
        End If

        ' The diameter is Radius × 2. Metric drawings multiply by 1000 and add "mm", so radius 0.3
        ' gives "600mm". Other drawings multiply by 12 and add an inch mark, so radius 0.5 gives
        ' 12".
        If InvertLabelInfo.UseIncludePipeSize Then
            Dim doc = CivilApplication.ActiveDocument
            If doc.IsMetricDrawing Then
                'pipe size is metric, thus inside Radius is also metric
                sbLabelStringBuilder.Add(Math.Round(Radius * 2 * 1000, 0).ToString & "mm")
            Else
                sbLabelStringBuilder.Add(Math.Round((Radius * 2) * 12, 0).ToString & """")
            End If
        End If

        ' Parts are the invert text and the optional size. With spaces, the example above becomes
        ' "INV 101.00E 600mm".
        If InvertLabelInfo.IncludeSpaces Then
            LabelString = String.Join(" ", sbLabelStringBuilder)
        Else
            LabelString = String.Join("", sbLabelStringBuilder)
        End If
    End Sub

End Class
Public Class InvertLabels

    ''' <summary>
    ''' Expects at least eleven arguments: parent id, MText id, an optional profile view id, then
    ''' the ten options in order. Arguments 5 and 8 are True only for the text "True". Arguments 6,
    ''' 7 and 9 are True only for "1". Only AutoCAD runtime exceptions become a nil result; other
    ''' exceptions, such as a short argument list, are not caught here.
    ''' </summary>
    <LispFunction("NET_InvertLabelAddLink")>
    Public Function NET_AddLink(args As ResultBuffer) As ResultBuffer

        Dim argsArray As List(Of TypedValue)

        Try
            argsArray = args.AsArray.ToList

            Dim parentObjId As ObjectId = argsArray(0).Value
            Dim childObjId As ObjectId = argsArray(1).Value
            Dim neObjId As ObjectId
            If argsArray(2).Value IsNot Nothing Then neObjId = argsArray(2).Value

            Dim InvertLabelInfo As New InvertLabelInformation
            If argsArray(3).Value IsNot Nothing Then InvertLabelInfo.RotationAngle = (argsArray(3).Value.ToString.ToDouble)
            If argsArray(4).Value IsNot Nothing Then InvertLabelInfo.DirectionAdjustment = (argsArray(4).Value.ToString.ToDouble)
            If argsArray(5).Value IsNot Nothing Then InvertLabelInfo.UsePipeDirectionAsSuffix = argsArray(5).Value.ToString = "True"
            If argsArray(6).Value IsNot Nothing Then InvertLabelInfo.UseIncludePipeSize = (argsArray(6).Value.ToString = "1")
            If argsArray(7).Value IsNot Nothing Then InvertLabelInfo.IncludeSpaces = (argsArray(7).Value.ToString = "1")
            If argsArray(8).Value IsNot Nothing Then InvertLabelInfo.IsLabelInPlan = argsArray(8).Value.ToString = "True"
            If argsArray(9).Value IsNot Nothing Then InvertLabelInfo.IsLabelInProfile = (argsArray(9).Value.ToString = "1")
            If argsArray(10).Value IsNot Nothing Then InvertLabelInfo.SuffixText = argsArray(10).Value.ToString

            Dim ndwLink As New InvertLabelLinkedItem
            ndwLink.Type = LinkedItem.LinkType.InvertLabel
            ndwLink.ParentObjId = parentObjId
            ' The optional third argument fills both ChildObjId and ProfViewObjId, while the
            ' second argument becomes the MText id.
            ndwLink.ChildObjId = neObjId
            ndwLink.MtextObjId = childObjId
            ndwLink.InvertLabelInfo = InvertLabelInfo
            ndwLink.ProfViewObjId = neObjId
            ' The new link is registered first, then SaveToDatabase is called, so the saved state
            ' includes it.
            Initialization.m_linkManager.CreateLink(ndwLink)
            Initialization.m_linkManager.SaveToDatabase()

            Dim results As ResultBuffer = Nothing
            ' Returns the text "Success" to the calling LISP code.
            results = New ResultBuffer(New TypedValue(Convert.ToInt32(LispDataType.Text), "Success"))
            Return results
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return New ResultBuffer(New TypedValue(LispDataType.Nil))
        End Try

    End Function

End Class
