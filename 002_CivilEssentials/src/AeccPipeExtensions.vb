' Extension methods on the COM pipe type AeccPipe that answer questions about a pipe's ends,
' neighbours, part data and direction, and that change its size. Most methods compare the start
' and end Z values to pick the high or low end, then derive structures, stations, points or
' inverts from that end. Many calls go from the COM pipe to the managed Pipe through
' DBObject.FromAcadObject and ObjectId.GetObject, which needs an open transaction. Only the resize
' method opens its own transaction; the others rely on the caller's. User-defined property reads
' and writes find their field through GetContextByDescription, which keeps its matches in the
' module-wide DescriptionToContext cache.
Imports System.Reflection
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.Land

Module AeccPipeExtensions

    <Runtime.CompilerServices.Extension()> _
    Public Function ToPipeImportExportItem(ByVal pipe As PipeRunPipe) As PipeImportExportItem
        ' Wraps the single run pipe in a one-element list, because PipeImportExportItem is built
        ' from a list of run pipes.
        Dim list As New List(Of PipeRunPipe)
        list.Add(pipe)
        Return New PipeImportExportItem(list)
    End Function

    <Runtime.CompilerServices.Extension()> _
    Public Function ToPipeImportExportItem(ByVal pipe As AeccPipe) As PipeImportExportItem
        Dim list As New List(Of PipeRunPipe)
        ' The COM overload first wraps the AeccPipe in a PipeRunPipe, so both overloads yield the
        ' same one-item shape.
        list.Add(New PipeRunPipe(pipe))
        Return New PipeImportExportItem(list)
    End Function


    ''' <summary>
    ''' Extension to get the alignment name of a pipe.
    ''' </summary>
    ''' <param name="pipe"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()> _
    Public Function GetAlignmentName(ByVal pipe As AeccPipe) As String
        ' A pipe with no alignment yields an empty string rather than Nothing, so callers can
        ' concatenate the result directly.
        If Not pipe.Alignment Is Nothing Then
            Return pipe.Alignment.Name
        Else
            Return ""
        End If

    End Function

#Region "Deflection Angle"

    ''' <summary>
    ''' Gets the deflection angle if the pipe is deflected from one structure to another.
    ''' </summary>
    ''' <param name="pipe"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()> _
    Public Function GetDeflectionAngle(ByVal pipe As AeccPipe) As String


        ' Any exception in the search, such as a failed open without a transaction, is swallowed
        ' and ends in "N/A", the same as finding no matching pipe.
        Try

            ' When the start is higher the reference is the end structure, and otherwise the start
            ' structure. A flat pipe therefore uses its start structure. A is this pipe's far end
            ' and B is the end at the reference structure, so the angle is measured at that
            ' structure.
            Dim pipeIsTurnedAtHighEndStructure As Boolean = pipe.StartPoint.Z > pipe.EndPoint.Z

            Dim referenceStructure As AeccStructure
            Dim ax As Double
            Dim ay As Double
            Dim bx As Double
            Dim by As Double

            If pipeIsTurnedAtHighEndStructure Then
                'know the high end structure to start
                referenceStructure = pipe.EndStructure
                ax = pipe.StartPoint.X
                ay = pipe.StartPoint.Y
                'find the pipe that is deflecting at the high end to this one
                bx = pipe.EndPoint.X
                by = pipe.EndPoint.Y
            Else
                'know the high end structure to begin with
                referenceStructure = pipe.StartStructure
                ax = pipe.EndPoint.X
                ay = pipe.EndPoint.Y
                bx = pipe.StartPoint.X
                by = pipe.StartPoint.Y
            End If
            ' A pipe not connected at the chosen end has no neighbour to measure against.
            If referenceStructure Is Nothing Then Return "N/A"

            ' get the other pipe connected to the structure, and not this pipe
            Dim objID As ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(pipe)

            ' The managed pipe is opened only to read its Name, which is how this pipe is
            ' recognised and skipped among the structure's connected pipes.
            Dim mPipe As Pipe = DirectCast(objID.GetObject(OpenMode.ForRead), Pipe)

            ' The structure's default indexer returns its connected pipes. The first neighbour
            ' that meets either condition below decides the result, and later ones are not
            ' checked.
            For i As Integer = 0 To referenceStructure.ConnectedPipesCount - 1

                If referenceStructure(i).Name = mPipe.Name Then
                    'skip this pipe itself
                    Continue For
                End If

                Dim otherPipe As AeccPipe = referenceStructure(i)
                Dim otherNetPipe As Pipe = DirectCast(Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(referenceStructure(i)).GetObject(OpenMode.ForRead), Pipe)

                ' The neighbour qualifies when its start sits on the reference structure and that
                ' start is its higher end, so it leaves the structure going downhill. Point C is
                ' then the neighbour's far (end) point.
                If otherPipe.IsStructureStartByName(referenceStructure.Name) And otherNetPipe.StartPoint.Z > otherNetPipe.EndPoint.Z Then
                    ' found the other pipe that we need the other portion of the ray, as this pipe is deflected.

                    'get the angle between the 2 rays
                    Dim deflectionAngle As Double = AeccPipeExtensions.GetAngle(ax, ay, bx, by, otherNetPipe.EndPoint.X, otherNetPipe.EndPoint.Y) * 180 / Math.PI

                    ' The radians from GetAngle are turned into degrees and formatted to four
                    ' decimals. Example: A(0,0), B(10,0), C(20,0) gives 180.0000 for a straight
                    ' run, and A(0,0), B(10,0), C(10,10) gives 90.0000.
                    Return deflectionAngle.ToString("0.0000")

                ElseIf otherPipe.IsStructureEndByName(referenceStructure.Name) And otherNetPipe.EndPoint.Z > otherNetPipe.StartPoint.Z Then
                    ' found the other pipe that we need the other portion of the ray, as this pipe is deflected.

                    'get the angle between the 2 rays
                    Dim deflectionAngle As Double = AeccPipeExtensions.GetAngle(ax, ay, bx, by, otherNetPipe.StartPoint.X, otherNetPipe.StartPoint.Y) * 180 / Math.PI

                    Return deflectionAngle.ToString("0.0000")

                End If
            Next

        Catch ex As Exception

        End Try

        Return "N/A"


    End Function

    <Runtime.CompilerServices.Extension()> _
    Public Function GetAngle(ByVal Ax As Double, ByVal Ay As Double, ByVal Bx As Double, ByVal By As Double, ByVal Cx As Double, ByVal Cy As Double) As Double
        'calculates the angle ABC in radians by the law of cosines
        'length of a side = Math.Sqrt(x^2+y^2)

        Dim ba As Double = Math.Sqrt(Math.Pow(Ax - Bx, 2) + Math.Pow(Ay - By, 2))
        ' ca is the side opposite B, so it is the one subtracted in the law of cosines below.
        Dim ca As Double = Math.Sqrt(Math.Pow(Ax - Cx, 2) + Math.Pow(Ay - Cy, 2))
        Dim bc As Double = Math.Sqrt(Math.Pow(Cx - Bx, 2) + Math.Pow(Cy - By, 2))

        ' The result lies between 0 and π. If A or C coincides with B, a side is zero and the
        ' division is 0/0, which gives NaN. Example: ba=10, bc=10, ca=√200 gives (100+100−200)/200
        ' = 0, so the result is π/2.
        Dim ang As Double = Math.Acos((Math.Pow(bc, 2) + Math.Pow(ba, 2) - Math.Pow(ca, 2)) / (2 * bc * ba))
        Return ang
    End Function

    ''' <summary>
    ''' Returns the dot product of vector AB with vector BC. It is positive when BC keeps going the
    ''' way AB went, zero when they are perpendicular, and negative when BC turns back. Example:
    ''' A(0,0), B(1,0), C(2,0) gives 1·1+0·0 = 1.
    ''' </summary>
    Private Function DotProduct(ByVal Ax As Double, ByVal Ay As Double, ByVal Bx As Double, ByVal By As Double, ByVal Cx As Double, ByVal Cy As Double) As Double
        ' AB Dot BC

        Dim Bx2 As Double
        Dim By2 As Double
        Dim Cx2 As Double
        Dim Cy2 As Double

        Bx2 = (Bx - Ax)
        By2 = (By - Ay)
        Cx2 = (Cx - Bx)
        Cy2 = (Cy - By)


        Dim dotVal As Double = Bx2 * Cx2 + By2 * Cy2

        Return dotVal

    End Function

    ''' <summary>
    ''' Returns the absolute z part of AB × BC, which is the area of the parallelogram the two
    ''' vectors span and is zero when A, B and C are collinear. Example: A(0,0), B(2,0), C(2,3)
    ''' gives |2·3 − 0·0| = 6.
    ''' </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function CrossProductLengthJR(ByVal Ax As Double, ByVal Ay As Double, ByVal Bx As Double, ByVal By As Double, ByVal Cx As Double, ByVal Cy As Double) As Single
        ' A as BAC refer to 3 points that give you 2 vectors
        'find bx - ax and by - ay =  x1 and y1
        'find cx - bx and cy - by = x2 and y2

        Dim Bx2 As Single
        Dim By2 As Single
        Dim Cx2 As Single
        Dim Cy2 As Single

        ' The differences are computed in Double but stored in Single, so each one keeps only
        ' about seven significant digits before the cross product is taken.
        Bx2 = (Bx - Ax)
        By2 = (By - Ay)
        Cx2 = (Cx - Bx)
        Cy2 = (Cy - By)

        'find length 
        Dim len As Double = Math.Abs(Bx2 * Cy2 - By2 * Cx2)

        Return len

    End Function

    <Runtime.CompilerServices.Extension()> _
    Public Function ATan2JR(ByVal opp As Double, ByVal adj As Double) As Double


        Dim returnVal As Double = 0

        Dim tempVal2 As Object = Nothing

        ' A zero adjacent value short-cuts to π/2, the arccosine of 0.
        If adj = 0 Then
            tempVal2 = Math.PI / 2

        Else

            Dim tempVal As Object = adj / opp

            ' This evaluates the arccosine of t = adj/opp through the identity acos(t) =
            ' atan(−t/√(1−t²)) + π/2, where 2·Atan(1) is π/2. Example: adj=1, opp=2 gives t=0.5,
            ' atan(−0.577) = −π/6, and adding π/2 gives π/3. When |t| ≥ 1, the square root is zero
            ' or NaN, and so is the result. The Object-typed temporaries make these operations
            ' late-bound.
            tempVal2 = Math.Atan(-tempVal / Math.Sqrt(-tempVal * tempVal + 1)) + 2 * Math.Atan(1)


        End If

        returnVal = tempVal2

        Return returnVal

    End Function

    <Runtime.CompilerServices.Extension()> _
    Public Function HasAreaXData(ByVal pipe As AeccPipe) As Boolean

        Dim vVar As Object = Nothing
        Dim values As Object = Nothing

        ' GetXData fills its second output with the xdata type codes and its third with the
        ' values. Here vVar gets the types and values gets the data, so the check below tests
        ' whether any "LDS_PIPE" xdata is attached at all.
        pipe.GetXData("LDS_PIPE", vVar, values)
        If values Is Nothing Then Return False


        Return True

    End Function


    <Runtime.CompilerServices.Extension()> _
    Public Function GetDownStreamPipe(ByVal pipe As AeccPipe, pipes As List(Of AeccPipe)) As AeccPipe


        ' No downstream pipe is returned unless several things hold. The end structure must exist,
        ' its PartType must be 101 or 102, and more than one pipe must be connected to it. The
        ' pipe must also have a start structure. "Downstream" here means at the end structure,
        ' whatever the elevations.
        If pipe.EndStructure Is Nothing Then
            Return Nothing
        ElseIf Not pipe.EndStructure.PartType = 101 And Not pipe.EndStructure.PartType = 102 Then
            Return Nothing
        ElseIf pipe.EndStructure.ConnectedPipesCount = 1 Then
            Return Nothing
        ElseIf pipe.StartStructure Is Nothing Then
            Return Nothing
        End If

        ' Returns the first other pipe on the end structure that is also in the caller's list. The
        ' pipe itself is skipped by name comparison, and pipes not in the list are ignored.
        For i As Integer = 0 To pipe.EndStructure.ConnectedPipesCount - 1

            If pipe.EndStructure(i).Name = pipe.Name Then
                Continue For

            ElseIf pipes.Contains(pipe.EndStructure(i)) Then
                Return pipe.EndStructure(i)

            End If
        Next

        Return Nothing


    End Function

    <Runtime.CompilerServices.Extension()> _
    Public Function GetUpStreamPipe(ByVal pipe As AeccPipe, pipes As List(Of AeccPipe)) As AeccPipe


        ' Mirror of GetDownStreamPipe on the start structure, with the same PartType 101/102
        ' filter, the same more-than-one-pipe rule and the requirement that the opposite structure
        ' exist.
        If pipe.StartStructure Is Nothing Then
            Return Nothing
        ElseIf Not pipe.StartStructure.PartType = 101 And Not pipe.StartStructure.PartType = 102 Then
            Return Nothing
        ElseIf pipe.StartStructure.ConnectedPipesCount = 1 Then
            Return Nothing
        ElseIf pipe.EndStructure Is Nothing Then
            Return Nothing
        End If

        For i As Integer = 0 To pipe.StartStructure.ConnectedPipesCount - 1
            If pipe.StartStructure(i).Name = pipe.Name Then
                Continue For
            ElseIf pipes.Contains(pipe.StartStructure(i)) Then
                Return pipe.StartStructure(i)
            End If
        Next

        Return Nothing


    End Function

#End Region

#Region "UDP Metrics"

    ''' <summary>
    ''' Process-wide cache that is never cleared. Entries are kept per drawing and part family,
    ''' so a field name and context are reused only for pipes of the same family. Keys
    ''' end with the description exactly as passed, but the match below ignores case and surrounding
    ''' spaces. "Slope" and " slope " therefore make two entries for one field. Failed lookups
    ''' are not cached and are searched again on every call.
    ''' </summary>
    Property DescriptionToContext As Dictionary(Of String, PartDataFieldInfo)

    <Runtime.CompilerServices.Extension()>
    Public Function GetContextByDescription(ByVal pipe As AeccPipe, ByVal description As String) As PartDataFieldInfo

        ' The key joins the drawing's native database pointer, the part family GUID and the raw
        ' description. An example is "<pointer>|<guid>|Slope", so the same description in another
        ' drawing or family is looked up again.
        Dim cacheKey As String = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(pipe).Database.UnmanagedObject.ToString & "|" & pipe.PartFamily.Guid & "|" & description
        ' On the very first call the dictionary is only created, and the lookup is skipped because
        ' it would be empty anyway.
        If DescriptionToContext Is Nothing Then
            DescriptionToContext = New Dictionary(Of String, PartDataFieldInfo)
        Else
            Dim pInfo As PartDataFieldInfo = Nothing
            If DescriptionToContext.TryGetValue(cacheKey, pInfo) Then
                Return pInfo
            End If

        End If

        Dim ObjId As ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(pipe)
        Dim pipePartDataRecord As AeccPartDataRecord = pipe.PartDataRecord
        ' Opening the managed pipe needs the caller's transaction. Outside one, the exception is
        ' thrown here, before the Try, and reaches the caller.
        Dim mPipe As Pipe = DirectCast(ObjId.GetObject(OpenMode.ForRead), Pipe)
        Dim myPartData As PartDataRecord = mPipe.PartData


        Try
            For Each pDataField As PartDataField In myPartData.GetAllDataFields
                ' Descriptions match after trimming and upper-casing both sides, and the first
                ' matching field wins. Only a successful match is added to the cache, which is why
                ' a field appended later by SetUDP can still be found on a retry.
                If pDataField.Description.Trim().ToUpper = description.Trim.ToUpper Then
                    Dim partInfo As New PartDataFieldInfo
                    partInfo.Context = pDataField.ContextString
                    partInfo.Name = pDataField.Name
                    partInfo.Description = pDataField.Description
                    DescriptionToContext.Add(cacheKey, partInfo)
                    Return partInfo
                End If
            Next

            ' Failed. So return nothing.
            Return Nothing
        Catch
            Return Nothing
        End Try


    End Function

#End Region

#Region "Pipe Stations and Elevations"

    <Runtime.CompilerServices.Extension()> _
    Public Function GetLowestPipeElevation(pipe As AeccPipe) As Double
        ' Endpoint Z is read as the centreline elevation, which
        ' GetInvertElevationFromCenterlineElev relies on. On equal Z the start value is returned.
        If pipe.StartPoint.Z > pipe.EndPoint.Z Then
            Return pipe.EndPoint.Z
        Else
            Return pipe.StartPoint.Z
        End If

    End Function

    <Runtime.CompilerServices.Extension()> _
    Public Function GetLowestInvertElevation(ByRef currentPipe As AeccPipe) As Double

        ' Takes the lower centreline Z and subtracts half the inner size to reach the invert at
        ' that end.
        Return GetInvertElevationFromCenterlineElev(currentPipe, GetLowestPipeElevation(currentPipe))

    End Function


    <Runtime.CompilerServices.Extension()> _
    Public Function GetHighestInvertElevation(ByRef currentPipe As AeccPipe) As Double

        Return GetInvertElevationFromCenterlineElev(currentPipe, GetHighestPipeElevation(currentPipe))

    End Function

    <Runtime.CompilerServices.Extension()> _
    Private Function GetInvertElevationFromCenterlineElev(ByRef currentPipe As AeccPipe, ByRef centerElev As Double) As Double

        ' Swept shape 3 subtracts half the inner height, and every other shape subtracts half the
        ' inner diameter or width. Example: a centreline of 100.0 with inner diameter 0.6 gives
        ' 99.7, while shape 3 with inner height 1.2 gives 99.4.
        Dim lowInvert As Double = centerElev

        If currentPipe.SweptShape = 3 Then
            'Arch 
            lowInvert = centerElev - (currentPipe.InnerHeight / 2)
        Else
            'Pipe or Box
            lowInvert = centerElev - (currentPipe.InnerDiameterOrWidth / 2)
        End If
        Return lowInvert

    End Function


    <Runtime.CompilerServices.Extension()> _
    Public Function GetHighestPipeElevation(pipe As AeccPipe) As Double
        ' Mirror of GetLowestPipeElevation. On equal Z the start value is returned.
        If pipe.StartPoint.Z < pipe.EndPoint.Z Then
            Return pipe.EndPoint.Z
        Else
            Return pipe.StartPoint.Z
        End If

    End Function


    <Runtime.CompilerServices.Extension()> _
    Public Function GetLowestPipeStation(ByVal pipe As AeccPipe, ByVal alignToUse As AeccAlignment, ByRef currentSta As Double) As Double


        Try
            ' With no alignment the caller's current station comes back unchanged, which is also
            ' what happens when StationOffset throws.
            If alignToUse Is Nothing Then Return currentSta

            Dim pipeStation As Double
            Dim pipeOffset As Double

            ' Projects the lower endpoint's XY onto the alignment and keeps only the station,
            ' discarding the offset. A flat pipe uses its start point.
            If pipe.StartPoint.Z > pipe.EndPoint.Z Then
                alignToUse.StationOffset(pipe.EndPoint.X, pipe.EndPoint.Y, pipeStation, pipeOffset)
                Return pipeStation

            Else
                alignToUse.StationOffset(pipe.StartPoint.X, pipe.StartPoint.Y, pipeStation, pipeOffset)
                Return pipeStation

            End If

        Catch ex As Exception

        End Try

        Return currentSta

    End Function


    <Runtime.CompilerServices.Extension()> _
    Public Function GetHighestPipeStation(ByVal pipe As AeccPipe, ByVal staAlign As AeccAlignment, ByRef currentSta As Double) As Double
        ' There is no null check on the alignment here, so a missing alignment or a failed
        ' projection reaches the fallback below.
        Try
            Dim pipeStation As Double
            Dim pipeOffset As Double

            If pipe.StartPoint.Z < pipe.EndPoint.Z Then
                'end is the highest
                staAlign.StationOffset(pipe.EndPoint.X, pipe.EndPoint.Y, pipeStation, pipeOffset)
                Return pipeStation

            Else
                'start is highest 
                staAlign.StationOffset(pipe.StartPoint.X, pipe.StartPoint.Y, pipeStation, pipeOffset)
                Return pipeStation

            End If

        Catch ex As Exception


        End Try
        ' The fallback advances the caller's ByRef station by the pipe's plan length and returns
        ' it. Example: currentSta=100 and Length2D=35 return 135, and the caller's variable
        ' becomes 135 too. This differs from GetLowestPipeStation, which leaves the station
        ' untouched.
        currentSta += pipe.Length2D
        Return currentSta

    End Function

    <Runtime.CompilerServices.Extension()> _
    Public Function GetHighEndStructure(ByVal pipe As AeccPipe) As AeccStructure
        ' On equal Z this returns the end structure, and so does GetLowEndStructure, so a flat
        ' pipe reports the same structure as both high and low end.
        If pipe.StartPoint.Z > pipe.EndPoint.Z Then
            'start point is higher
            Return pipe.StartStructure

        Else
            'end point is higher
            Return pipe.EndStructure

        End If

    End Function


    <Runtime.CompilerServices.Extension()> _
    Public Function GetLowEndStructure(ByVal pipe As AeccPipe) As AeccStructure

        If pipe.Name = "CB306W-ST306" Then
            Dim lk As String = pipe.Name

        End If

        ' The start structure is returned only when the start is strictly lower, and the end
        ' structure in every other case, flat pipes included. Either can be Nothing if that end is
        ' unconnected.
        If pipe.StartPoint.Z < pipe.EndPoint.Z Then
            'start is lower
            If pipe.StartStructure IsNot Nothing Then
                Dim lk As String = pipe.StartStructure.Name
            End If
            Return pipe.StartStructure

        Else
            If pipe.EndStructure IsNot Nothing Then
                Dim lk As String = pipe.EndStructure.Name
            End If
            Return pipe.EndStructure

        End If

    End Function

    <Runtime.CompilerServices.Extension()> _
    Public Function GetLowEndPoint2d(ByVal pipe As AeccPipe) As Point2d

        ' A flat pipe gives its end point, as does GetHighEndPoint2d. Z is dropped.
        If pipe.StartPoint.Z < pipe.EndPoint.Z Then
            'start is lower
            Return New Point2d(pipe.StartPoint.X, pipe.StartPoint.Y)

        Else
            Return New Point2d(pipe.EndPoint.X, pipe.EndPoint.Y)

        End If

    End Function

    <Runtime.CompilerServices.Extension()> _
    Public Function GetHighEndPoint2d(ByVal pipe As AeccPipe) As Point2d

        If pipe.StartPoint.Z > pipe.EndPoint.Z Then
            'start is higher
            Return New Point2d(pipe.StartPoint.X, pipe.StartPoint.Y)

        Else
            Return New Point2d(pipe.EndPoint.X, pipe.EndPoint.Y)

        End If

    End Function


#End Region

#Region "Pipe Methods (Non-Database)"

    <System.Runtime.CompilerServices.Extension()> _
    Public Function IsFlowingToStructure(ByVal pipe As AeccPipe, ByVal oStructure As AeccStructure) As Boolean


        ' The structure must sit at the strictly lower end, matched by name, so a flat pipe never
        ' counts as flowing to either structure. A Nothing structure throws here, since there is
        ' no Try.
        If pipe.StartPoint.Z < pipe.EndPoint.Z And pipe.IsStructureStartByName(oStructure.Name) Then
            ' start point is the lower outfall
            Return True
        End If

        If pipe.EndPoint.Z < pipe.StartPoint.Z And pipe.IsStructureEndByName(oStructure.Name) Then
            ' end point is the lower outfall
            Return True
        End If

        Return False
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function GetMinPoint(ByVal pipe As AeccPipe, ByVal paddingValue As Double) As Point3d

        Dim xValue As Double
        ' X and Y are chosen independently from the two endpoints, so the result is the lower-left
        ' corner of the endpoint box, pushed out by the padding, at Z 0. Example: start (10,5),
        ' end (4,8) and padding 1 give (3,4,0).
        If pipe.StartPoint.X < pipe.EndPoint.X Then
            'start location is lower
            xValue = pipe.StartPoint.X - paddingValue


        Else
            ' end using end location
            xValue = pipe.EndPoint.X - paddingValue

        End If

        Dim yValue As Double
        If pipe.StartPoint.Y < pipe.EndPoint.Y Then
            'start location is lower
            yValue = pipe.StartPoint.Y - paddingValue


        Else
            'end location is lower
            yValue = pipe.EndPoint.Y - paddingValue

        End If

        Return New Point3d(xValue, yValue, 0)

    End Function


    <System.Runtime.CompilerServices.Extension()> _
    Public Function GetMaxPoint(ByVal pipe As AeccPipe, ByVal paddingValue As Double) As Point3d

        Dim xValue As Double
        ' Upper-right counterpart of GetMinPoint. With the same example, start (10,5), end (4,8)
        ' and padding 1 give (11,9,0). Both corners come from the endpoints only.
        If pipe.StartPoint.X > pipe.EndPoint.X Then
            'start location is higher
            xValue = pipe.StartPoint.X + paddingValue

        Else
            ' end using end location
            xValue = pipe.EndPoint.X + paddingValue

        End If

        Dim yValue As Double
        If pipe.StartPoint.Y > pipe.EndPoint.Y Then
            'start location is higher
            yValue = pipe.StartPoint.Y + paddingValue

        Else
            yValue = pipe.EndPoint.Y + paddingValue

        End If

        Return New Point3d(xValue, yValue, 0)

    End Function

#End Region

#Region "Pipe Methods (UDP)"

    <System.Runtime.CompilerServices.Extension()> _
    Public Function GetPipeRunName(ByVal pipe As AeccPipe) As String

        Dim rname As String = ""
        Dim values As Object = Nothing
        Dim vVar As Object = Nothing
        ' Unlike HasAreaXData, the outputs here go types-then-values, so vVar receives the data
        ' values.
        pipe.GetXData("runname", values, vVar)

        If Not vVar Is Nothing Then
            ' Element 0 of the returned arrays is the registered application name. The run name is
            ' therefore the first data value at index 1, and it is read only when at least two
            ' elements exist.
            If UBound(vVar) > 0 Then
                rname = vVar(1).ToString()
            End If
        End If

        Return rname

    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function GetUDP(ByVal pipe As AeccPipe, ByRef udp As String) As String

        ' A description that matches no field leaves pInfo as Nothing, so its Context access
        ' throws. That failure, and a missing tag, both return "Not Set", which cannot be told
        ' apart from a field whose value really is "Not Set".
        Try


            Dim pipePartDataRecord As AeccPartDataRecord = pipe.PartDataRecord
            Dim pInfo As PartDataFieldInfo = pipe.GetContextByDescription(udp)
            ' The managed description search supplies the context string, and the COM record is
            ' then searched by that context to read the field's Tag.
            Dim partField As AeccPartDataField = pipePartDataRecord.FindByContext(pInfo.Context)
            Return partField.Tag.ToString
        Catch
            Return "Not Set"
        End Try

    End Function


    <System.Runtime.CompilerServices.Extension()> _
    Public Function GetFlowRate(ByVal pipe As AeccPipe) As Double
        Dim ObjId As ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(pipe)
        ' Opening for read needs a transaction; the value is only read.
        Dim mPipe As Pipe = DirectCast(ObjId.GetObject(OpenMode.ForRead), Pipe)
        Return mPipe.FlowRate
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function SetUDP(ByVal pipe As AeccPipe, ByRef udpDesc As String, ByVal udpValue As String) As Boolean

        ' A Nothing value is stored as an empty string.
        If udpValue Is Nothing Then udpValue = ""

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Dim ObjId As ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(pipe)
        ' Opens the pipe for write inside the caller's transaction. This open is outside the Try,
        ' so a missing transaction or a locked object throws to the caller.
        Dim mPipe As Pipe = DirectCast(ObjId.GetObject(OpenMode.ForWrite), Pipe)
        Dim myPartData As PartDataRecord = mPipe.PartData

        Try
            Dim pInfo As PartDataFieldInfo = pipe.GetContextByDescription(udpDesc)
            Dim pField As PartDataField = myPartData.GetDataFieldBy(pInfo.Name)
            pField.Value = udpValue
            ' The edited record is assigned back to the pipe to apply the new value.
            mPipe.PartData = myPartData

            Return True
        Catch
            Try
                ' Fallback when the field does not exist yet: the COM record appends a field for
                ' the description at the next index. The managed record is then re-read so that
                ' the new field is visible to the lookup below.
                pipe.PartDataRecord.Append(udpDesc, pipe.PartDataRecord.Count)
                myPartData = mPipe.PartData

                ' GetContextByDescription did not cache the earlier miss, so this call searches
                ' the refreshed fields again rather than returning a stale Nothing.
                Dim pInfo As PartDataFieldInfo = pipe.GetContextByDescription(udpDesc)
                Dim pField As PartDataField = myPartData.GetDataFieldBy(pInfo.Name)
                pField.Value = udpValue
                mPipe.PartData = myPartData
                Return True

            Catch
                ' Both attempts failed. The pipe name is reported on the command line and False
                ' tells the caller the value was not stored.
                Util.Print_To_Command_Line(Environment.NewLine & "Could not set the UDP value for " & mPipe.Name)
                Return False
            End Try

        End Try



    End Function

#End Region

#Region "Pipe Methods (Other)"

    <System.Runtime.CompilerServices.Extension()> _
    Public Function IsStructureStartByName(ByVal pipe As AeccPipe, ByRef structureName As String) As Boolean

        If pipe.StartStructure Is Nothing Then Return False
        Return pipe.StartStructure.Name = structureName

    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function IsStructureEndByName(ByVal pipe As AeccPipe, ByRef structureName As String) As Boolean

        If pipe.EndStructure Is Nothing Then Return False
        Return pipe.EndStructure.Name = structureName

    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function GetManningsValue(ByVal pipe As AeccPipe) As Double
        Try
            Dim pipePartDataRecord As AeccPartDataRecord = pipe.PartDataRecord
            ' Reads the field named "ACMan" from the COM record. A missing field, a null tag or
            ' text that does not parse with the current culture all lead to 0.0.
            Dim partField As AeccPartDataField = pipePartDataRecord.Find("ACMan")
            Dim mVal As Double = 0.0
            If Double.TryParse(partField.Tag.ToString, mVal) Then
                Return mVal
            End If


        Catch ex As Exception

        End Try

        Return 0.0

    End Function


#End Region

#Region "Pipe Resizing"

    <Runtime.CompilerServices.Extension()> _
    Public Sub ResizeByInnerDiaOrWidthViaSwapPart(pipeCOM As AeccPipe, dInnerDiaOrWidth As Double, bUseClosestSize As Boolean, Optional dInnerHeight As Double = 0.0)
        DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - starting ")
        DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - Pipe:" & pipeCOM.Name & " new diam:" & dInnerDiaOrWidth.ToString & "  UseClosest:" & bUseClosestSize.ToString)
        Dim acCurDB As Database = HostApplicationServices.WorkingDatabase
        With acCurDB
            ' The resize runs in its own transaction on the working database. If any step throws
            ' before Commit, disposing the transaction aborts every change made here and the
            ' exception propagates.
            Using acTrans As Transaction = .TransactionManager.StartTransaction
                Dim pNetPartValues As New PipeNetworkPartValues(True)

                Dim bxguid As String = pipeCOM.PartFamily.Guid

                DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - pipe part info: ObjectID:" & pipeCOM.PartFamily.ObjectID.ToString & " GUID:" & bxguid)

                Dim oCivDoc As CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument

                ' The managed swap path handles every shape except 3 and always exits after
                ' committing. The COM call further down is therefore reached only for shape 3.
                ' This path always asks for the next larger size and ignores bUseClosestSize.
                If pipeCOM.SweptShape <> 3 Then
                    DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - attempting managed swap with sweptshape <> 3 ")

                    Dim pid As ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(pipeCOM)
                    Dim pipeNET As Pipe = pid.GetObject(OpenMode.ForWrite)


                    ' The family is fetched late-bound through reflection. That reflected object's
                    ' ObjectId is the one used for the size lookup and the swap below.
                    Dim prtFam As Object = pipeCOM.GetType.InvokeMember("PartFamily",
                                                          BindingFlags.GetProperty, Nothing,
                                                          pipeCOM, New Object() {})

                    Dim Bprtfam As AeccPartFamily = pipeCOM.PartFamily


                    DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - Bprtfam:" & Bprtfam.Name & " : " & Bprtfam.ToString & " GUID:" & Bprtfam.Guid.ToString)
                    Dim bprtFamId As ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(Bprtfam)
                    DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - Bprtfam:" & bprtFamId.ToString)
                    Dim partSizeFromFam As ObjectId = pNetPartValues.GetPartSizeIdByInnerDiameter(bprtFamId, dInnerDiaOrWidth, "LARGER")

                    Dim prtFamId As ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(prtFam)
                    DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - prtfam:" & prtFamId.ToString & " GUID:" & prtFam.Guid.ToString)
                    Dim partSizeObjId As ObjectId
                    partSizeObjId = pNetPartValues.GetPartSizeIdByInnerDiameter(prtFamId, dInnerDiaOrWidth, "LARGER")
                    DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - partSizeObjId:" & partSizeObjId.ToString)
                    Dim prtSize As PartSize

                    prtSize = TryCast(partSizeObjId.GetObject(OpenMode.ForRead), PartSize)

                    DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - prtSize:" & prtSize.ToString & " " & prtSize.Name & " ")

                    ' The style is captured before the swap and written back after it, so the pipe
                    ' keeps its current style. The rule set, by contrast, is taken from the new
                    ' size.
                    Dim stylID As ObjectId = pipeNET.StyleId


                    pipeNET.SwapPartFamilyAndSize(prtFamId, partSizeObjId)
                    pipeNET.StyleId = stylID

                    pipeNET.RuleSetStyleId = prtSize.RulesStyleId


                    DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - ending ")
                    acTrans.Commit()
                    Exit Sub
                End If

                ' For shape 3 with a known inner height, the size is looked up by height and width
                ' together. The returned item carries its own family id, so the swap may move the
                ' pipe to that family.
                If pipeCOM.SweptShape = 3 And dInnerHeight > 0 Then
                    DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - attempting managed swap with sweptshape = 3 ")

                    Dim pid As ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(pipeCOM)
                    Dim pipeNET As Pipe = pid.GetObject(OpenMode.ForWrite)


                    Dim ob As Object = pipeCOM.GetType.InvokeMember("PartFamily",
                                                BindingFlags.GetProperty, Nothing,
                                                pipeCOM, New Object() {})
                    Dim ob2 As ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(ob)

                    Dim partSizeItem As PartSizeItem = pNetPartValues.GetPartSizeIdByInnerDiameterAndInnerWidth(ob2, dInnerHeight, dInnerDiaOrWidth, False)
                    ' When no size matches, the code falls through to the COM resize below instead
                    ' of exiting.
                    If Not partSizeItem Is Nothing Then
                        Dim prtSize As PartSize = TryCast(partSizeItem.ObjId.GetObject(OpenMode.ForRead), PartSize)
                        Dim stylID As ObjectId = pipeNET.StyleId


                        pipeNET.SwapPartFamilyAndSize(partSizeItem.FamilyObjId, partSizeItem.ObjId)
                        pipeNET.StyleId = stylID
                        pipeNET.RuleSetStyleId = prtSize.RulesStyleId
                        acTrans.Commit()
                        DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - ending swept pipe ")
                        Exit Sub
                    End If
                End If
                ' Reached only for shape 3, either with no inner height given or with no matching
                ' managed size. The COM resize uses the family GUID and honours bUseClosestSize,
                ' while keeping the style as the managed path does.
                DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - reached COM pipe swap ")
                If pipeCOM.SweptShape = 3 Then
                    Dim psty As AeccPipeStyle = pipeCOM.Style
                    pipeCOM.ResizeByInnerDiaOrWidth(bxguid, dInnerDiaOrWidth, bUseClosestSize)
                    pipeCOM.Style = psty
                Else
                    Dim psty As AeccPipeStyle = pipeCOM.Style
                    pipeCOM.ResizeByInnerDiaOrWidth(bxguid, dInnerDiaOrWidth, bUseClosestSize)
                    pipeCOM.Style = psty
                End If

                acTrans.Commit()
            End Using
        End With

    End Sub


    <Runtime.CompilerServices.Extension()> _
    Public Function GetPipeDiamterValueForPipeEdit(pipe As AeccPipe) As String

        'Handles pipes that have width + height for their swept shape
        If pipe.SweptShape = 3 Then
            '"3 = aeccArchedCulvert"
            'Pipes with Width + Height
            ''Used for pipe edit forms

            Return pipe.InnerDiameterOrWidth.ToString & "x" & pipe.InnerHeight.ToString

        Else
            Return pipe.InnerDiameterOrWidth.ToString

        End If

    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function GetPipeInnerDepth(ByVal pipe As AeccPipe) As Double

        ' Boxes report InnerHeight. Every other shape reports InnerDiameterOrWidth.
        If pipe.SweptShape = 3 Then
            '"3 = eShapeBox"
            'Pipes with Width + Height
            ''Used for pipe edit forms

            Return pipe.InnerHeight

        Else
            Return pipe.InnerDiameterOrWidth

        End If

    End Function

#End Region

#Region "Pipe Methods (DB Section)"

    <System.Runtime.CompilerServices.Extension()> _
    Public Function GetNETPipe(ByVal pipeCOM As AeccPipe) As Pipe
        'Get the ObjectID of the pipe from the COM part.
        Dim pipeCOMObjectID As ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(pipeCOM)
        'Get the DB pipe from the COM part.
        Dim pipeNET As Pipe = pipeCOMObjectID.GetObject(OpenMode.ForWrite)
        Return pipeNET

    End Function


    <System.Runtime.CompilerServices.Extension()> _
    Public Function GetDeflectionAngleBetweenPipes(ByVal pipe As AeccPipe, ByRef pipeRef As AeccPipe) As Double
        'set up 3 points, 2 create a ray. The 3rd will be inserted in thus this angle.

        Try


            Dim startPtRef As New Point3d(pipeRef.StartPoint.X, pipeRef.StartPoint.Y, 0)
            Dim endPtRef As New Point3d(pipeRef.EndPoint.X, pipeRef.EndPoint.Y, 0)

            Dim startPt As New Point3d(pipe.StartPoint.X, pipe.StartPoint.Y, 0)
            Dim endPt As New Point3d(pipe.EndPoint.X, pipe.EndPoint.Y, 0)

            ' Both vectors point from the pipe's higher end to its lower end. A flat pipe points
            ' from start to end, and Z is dropped so the angle is measured in plan.
            Dim bVector As Vector3d = If(pipeRef.StartPoint.Z < pipeRef.EndPoint.Z, startPtRef - endPtRef, endPtRef - startPtRef)
            Dim pipeVector As Vector3d = If(pipe.StartPoint.Z < pipe.EndPoint.Z, startPt - endPt, endPt - startPt)

            ' A new polyline lies in the XY plane, so its Normal is the +Z axis. The two vertices
            ' do not change it. The result is the counter-clockwise angle in radians, from 0 up to
            ' 2π, from this pipe's downhill direction to the reference pipe's. Example: (1,0) to
            ' (0,1) gives π/2.
            Using curvePipeTestPoly As New Polyline
                curvePipeTestPoly.AddVertexAt(curvePipeTestPoly.NumberOfVertices, If(pipeRef.StartPoint.Z < pipeRef.EndPoint.Z, endPtRef.ToPoint2d, startPtRef.ToPoint2d), 0, 0, 0)
                curvePipeTestPoly.AddVertexAt(curvePipeTestPoly.NumberOfVertices, If(pipeRef.StartPoint.Z < pipeRef.EndPoint.Z, startPtRef.ToPoint2d, endPtRef.ToPoint2d), 0, 0, 0)
                Return pipeVector.GetAngleTo(bVector, curvePipeTestPoly.Normal)
            End Using

        Catch ex As Exception

        End Try

        ' Double.MinValue is the sentinel for any failure, since no real angle from GetAngleTo is
        ' negative.
        Return Double.MinValue

    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function GetDeflectionAngleByPoints(ByVal pipe As AeccPipe, startPt As Point3d, endPt As Point3d) As Double
        'set up 3 points, 2 create a ray. The 3rd will be inserted in thus this angle.

        Try

            ' The comparison vector points from endPt to startPt. The polyline below exists only
            ' to supply the +Z normal used as the reference axis.
            Dim bVector As Vector3d = startPt - endPt

            Dim pipeVector As Vector3d

            Using curvePipeTestPoly As New Polyline
                curvePipeTestPoly.AddVertexAt(curvePipeTestPoly.NumberOfVertices, startPt.ToPoint2d, 0, 0, 0)
                curvePipeTestPoly.AddVertexAt(curvePipeTestPoly.NumberOfVertices, endPt.ToPoint2d, 0, 0, 0)


                ' A pipe with zero radius is straight, so its downhill plan vector is used as in
                ' GetDeflectionAngleBetweenPipes.
                If pipe.Radius.ApproximatelyEquals(0) Then
                    Dim startPtRef As New Point3d(pipe.StartPoint.X, pipe.StartPoint.Y, 0)
                    Dim endPtRef As New Point3d(pipe.EndPoint.X, pipe.EndPoint.Y, 0)

                    pipeVector = If(pipe.StartPoint.Z < pipe.EndPoint.Z, startPtRef - endPtRef, endPtRef - startPtRef)
                    Return pipeVector.GetAngleTo(bVector, curvePipeTestPoly.Normal)

                End If

                Dim curvePipeTestPt1 As Point2d
                Dim curvePipeTestPt2 As Point2d
                ' For a curved pipe, pipeVector is built from the two points passed ByRef to
                ' GetCurvePipeTestDirectionPoints.
                GetCurvePipeTestDirectionPoints(pipe, curvePipeTestPt1, curvePipeTestPt2)
                pipeVector = curvePipeTestPt1.ToPoint3d - curvePipeTestPt2.ToPoint3d
                Return pipeVector.GetAngleTo(bVector, curvePipeTestPoly.Normal)

            End Using

        Catch ex As Exception

        End Try

        Return Double.MinValue

    End Function

    <Runtime.CompilerServices.Extension()> _
    Public Sub GetCurvePipeTestDirectionPoints(ByVal pipe As AeccPipe, ByRef startPt As Point2d, ByRef endPt As Point2d)
        Dim pipeNet As Pipe = pipe.GetNETPipe
        ' The three-point arc runs from the pipe's lower end, through the point at half the
        ' parameter span, to its higher end, so its start lies at the low end.
        Using curvePipe As New CircularArc2d(If(pipe.StartPoint.Z < pipe.EndPoint.Z, pipeNet.StartPoint.ToPoint2d, pipeNet.EndPoint.ToPoint2d),
                                             pipeNet.GetPointAtParam((pipeNet.EndParam - pipeNet.StartParam) / 2).ToPoint2d,
                                             If(pipeNet.StartPoint.Z < pipeNet.EndPoint.Z, pipeNet.EndPoint.ToPoint2d, pipeNet.StartPoint.ToPoint2d))
            Dim testPt As Point2d = modGLOBAL.PolarPoint(curvePipe.StartPoint.ToPoint3d, curvePipe.StartAngle, 1.0).ToPoint2d
        End Using
    End Sub

#End Region


End Module
