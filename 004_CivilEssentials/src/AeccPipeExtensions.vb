' Gathers helpers for Civil 3D COM pipes (AeccPipe). They read geometry, attached structures, part
' data, XData and alignment stations, and they resize pipes by swapping part sizes. Flow direction
' is never read from a property: most functions take the end with the higher Z as upstream, and
' ties go to different ends depending on each comparison. Many functions reach the managed Civil
' Pipe through DBObject.FromAcadObject and ObjectId.GetObject, which needs a transaction open on
' the working database; only ResizeByInnerDiaOrWidthViaSwapPart starts its own. GetUDP and SetUDP
' turn a property description into a field through GetContextByDescription and its module-wide
' DescriptionToContext cache.
Option Compare Text

Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Geometry

Module AeccPipeExtensions


     ''' <summary>
     ''' Wraps one pipe in a one-element run list, the form the PipeImportExportItem constructor
     ''' takes.
     ''' </summary>
     Public Function ToPipeImportExportItem(ByVal pipe As PipeRunPipe) As PipeImportExportItem
        Dim tmpList As New List(Of PipeRunPipe)
        tmpList.Add(pipe)
        Dim pipeItem As New PipeImportExportItem(tmpList)
        Return pipeItem
    End Function
     ''' <summary>
     ''' Same as the overload above, but the COM pipe is first wrapped in a new PipeRunPipe.
     ''' </summary>
     Public Function ToPipeImportExportItem(ByVal pipe As Autodesk.AECC.Interop.Pipe.AeccPipe) As PipeImportExportItem
        Dim tmpList As New List(Of PipeRunPipe)
        tmpList.Add(New PipeRunPipe(pipe))
        Dim pipeItem As New PipeImportExportItem(tmpList)
        Return pipeItem
    End Function


    ''' <summary>
    ''' Returns an empty string instead of Nothing when no alignment is set, so callers can
    ''' concatenate the result without a null check.
    ''' </summary>
    Public Function GetAlignmentName(pipe As Autodesk.AECC.Interop.Pipe.AeccPipe) As String
        If pipe.Alignment IsNot Nothing Then
            Return pipe.Alignment.Name
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Returns the plan angle at a structure, in degrees, between this pipe and another pipe at
    ''' that structure that drains away from it. The angle is measured at the structure-side point.
    ''' A straight run gives 180.0000 and a right-angle turn gives 90.0000. Returns "N/A" when the
    ''' needed structure is missing, when no other pipe qualifies, or when any call throws.
    ''' </summary>
    Public Function GetDeflectionAngle(pipe As Autodesk.AECC.Interop.Pipe.AeccPipe) As String
        Try
            Dim curStruct As Autodesk.AECC.Interop.Pipe.AeccStructure
            Dim Ax As Double
            Dim Ay As Double
            Dim Cx As Double
            Dim Cy As Double

            ' If the start is higher, the pipe flows into its end structure. Otherwise the pipe is
            ' treated as leaving its start structure, and a level pipe also takes this branch.
            Dim bIn As Boolean = pipe.StartPoint.Z > pipe.EndPoint.Z
            If bIn Then
                'doing incoming check
                If Not pipe.EndStructure Is Nothing Then
                    curStruct = pipe.EndStructure
                    ' A is the pipe's far point and C is its point at the structure, so GetAngle
                    ' puts its vertex at C.
                    Ax = pipe.StartPoint.X
                    Ay = pipe.StartPoint.Y
                    Cx = pipe.EndPoint.X
                    Cy = pipe.EndPoint.Y
                Else
                    'incoming check but no end structure
                    Return "N/A"
                End If
            Else
                'doing outgoing check
                If Not pipe.StartStructure Is Nothing Then
                    curStruct = pipe.StartStructure
                    Ax = pipe.EndPoint.X
                    Ay = pipe.EndPoint.Y
                    Cx = pipe.StartPoint.X
                    Cy = pipe.StartPoint.Y
                Else
                    'outgoing check but no start structure
                    Return "N/A"
                End If
            End If

            ' Opens the managed pipe only to read its Name, which needs an open transaction; a
            ' failure is caught below.
            Dim objID As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(pipe)
            Dim curPipe As Autodesk.Civil.DatabaseServices.Pipe
            curPipe = objID.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            For i As Integer = 0 To curStruct.ConnectedPipesCount - 1
                ' Skips this pipe itself. Under Option Compare Text the name check ignores case.
                If curStruct(i).Name <> curPipe.Name Then
                    Dim connectedPipe As Autodesk.AECC.Interop.Pipe.AeccPipe = curStruct(i)
                    Dim connectedWorkingPipe As Autodesk.Civil.DatabaseServices.Pipe

                    Dim connectedObjID As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(curStruct(i))
                    connectedWorkingPipe = connectedObjID.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                    ' Accepts the first other pipe whose end at curStruct is its higher end,
                    ' meaning it flows away from the structure, and uses that pipe's far end as
                    ' the third point. And evaluates both sides even when the first is False.
                    If IsStructureStartByName(connectedPipe, curStruct.Name) And connectedWorkingPipe.StartPoint.Z > connectedWorkingPipe.EndPoint.Z Then
                        Dim x As Double = GetAngle(Ax, Ay, Cx, Cy, connectedWorkingPipe.EndPoint.X, connectedWorkingPipe.EndPoint.Y)
                        ' Converts radians to degrees, e.g. π/2 becomes 90, which
                        ' ToString("0.0000") renders as "90.0000".
                        Dim y As Double = x * 180 / Math.PI
                        Return y.ToString("0.0000")
                    ElseIf IsStructureEndByName(connectedPipe, curStruct.Name) And connectedWorkingPipe.EndPoint.Z > connectedWorkingPipe.StartPoint.Z Then
                        Dim x As Double = GetAngle(Ax, Ay, Cx, Cy, connectedWorkingPipe.StartPoint.X, connectedWorkingPipe.StartPoint.Y)
                        Dim y As Double = x * 180 / Math.PI
                        Return y.ToString("0.0000")
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
        ' Reached when no connected pipe matched or when any call above threw.
        Return "N/A"
    End Function

    ''' <summary>
    ''' Uses the law of cosines to give the angle at vertex B, in radians, between B→A and B→C. With
    ''' A(0,0), B(10,0), C(10,10): c=10, b=√200 and a=10, so (100+100−200)/200=0 and Acos gives π/2.
    ''' If A or C coincides with B, the division is 0/0 and the result is NaN.
    ''' </summary>
    Public Function GetAngle(Ax As Double, Ay As Double, Bx As Double, By As Double, Cx As Double, Cy As Double) As Double
        Dim c As Double = (Math.Sqrt((Ax - Bx) ^ 2 + (Ay - By) ^ 2))
        Dim b As Double = (Math.Sqrt((Ax - Cx) ^ 2 + (Ay - Cy) ^ 2))
        Dim a As Double = (Math.Sqrt((Cx - Bx) ^ 2 + (Cy - By) ^ 2))

        Return Math.Acos((a ^ 2 + c ^ 2 - b ^ 2) / (2 * a * c))
    End Function

    ''' <summary>
    ''' Dot product of the leg A→B with the leg B→C. It is positive when the path keeps going
    ''' roughly forward at B and zero at a right-angle turn. For A(0,0), B(1,0), C(2,0) it gives
    ''' (1,0)·(1,0)=1.
    ''' </summary>
    Private Function DotProduct(Ax As Double, Ay As Double, Bx As Double, By As Double, Cx As Double, Cy As Double) As Double
        Dim BAx As Double = Bx - Ax
        Dim BAy As Double = By - Ay
        Dim CBx As Double = Cx - Bx
        Dim CBy As Double = Cy - By

        Return BAx * CBx + BAy * CBy
    End Function
    ''' <summary>
    ''' Magnitude of the 2D cross product of B−A and C−B, which equals twice the area of triangle
    ''' ABC. For A(0,0), B(2,0), C(2,3) it gives |2·3−0·0|=6. The differences are narrowed to Single
    ''' before multiplying, so the result has Single precision.
    ''' </summary>
    Public Function CrossProductLengthJR(Ax As Double, Ay As Double, Bx As Double, By As Double, Cx As Double, Cy As Double) As Single
        Dim Length As Single
        Dim BAx As Single = CSng(Bx - Ax)
        Dim BAy As Single = CSng(By - Ay)
        Dim CBx As Single = CSng(Cx - Bx)
        Dim CBy As Single = CSng(Cy - By)

        Length = CSng(Math.Abs(BAx * CBy - BAy * CBx))

        Return Length
    End Function
    ''' <summary>
    ''' Returns arccos(adj/opp) in radians. For adj=1 and opp=2 the ratio is 0.5, so the result is
    ''' π/3 ≈ 1.0472. A ratio of exactly ±1 gives 0 or π, and a ratio beyond ±1, or opp=0 with
    ''' nonzero adj, gives NaN.
    ''' </summary>
    Public Function ATan2JR(ByVal opp As Double, ByVal adj As Double) As Double

        Dim drAngle As Object = Nothing

        ' A zero adj returns π/2 directly, which also equals arccos(0).
        If adj = 0 Then
            'bug check.
            drAngle = 1.570796326794895
            'was PI() but that's in excel.  make sure it's in radians
        Else
            Dim aSlope As Object
            aSlope = adj / opp
            ' Uses the identity arccos(s) = atan(−s/√(1−s²)) + π/2. The variables are Object, so
            ' this arithmetic is late-bound.
            drAngle = Math.Atan(-aSlope / Math.Sqrt(-aSlope * aSlope + 1)) + 2 * Math.Atan(1)
        End If

        ATan2JR = drAngle

    End Function

    ''' <summary>
    ''' True only when GetXData fills its third argument for the application name "LDS_PIPE",
    ''' meaning the pipe carries XData under that name.
    ''' </summary>
    Public Function HasAreaXData(pipe As Autodesk.AECC.Interop.Pipe.AeccPipe) As Boolean
        Dim data As Object = Nothing
        Dim type As Object = Nothing
        pipe.GetXData("LDS_PIPE", data, type)
        Return type IsNot Nothing
    End Function

    ''' <summary>
    ''' Follows the pipe to its end structure and returns another pipe there that is in the caller's
    ''' list. The match is by start/end connection, not by Z. When several pipes qualify, the first
    ''' in connection order is returned.
    ''' </summary>
    Public Function GetDownStreamPipe(pipe As Autodesk.AECC.Interop.Pipe.AeccPipe, pipes As List(Of Autodesk.AECC.Interop.Pipe.AeccPipe)) As Autodesk.AECC.Interop.Pipe.AeccPipe
        If pipe.EndStructure Is Nothing Then
            Return Nothing
        End If
        ' Gives up unless the end structure's PartType is 101 or 102 and more than this one pipe
        ' is attached. Or evaluates every part of the test.
        If Not (pipe.EndStructure.PartType = 101 Or pipe.EndStructure.PartType = 102) Or pipe.EndStructure.ConnectedPipesCount = 1 Then
            Return Nothing
        End If

        ' A pipe without a start structure also yields Nothing, even when its end side qualifies.
        If pipe.StartStructure Is Nothing Then
            Return Nothing
        End If

        For i As Integer = 0 To pipe.EndStructure.ConnectedPipesCount - 1
            ' The name check ignores case, and Contains limits the result to pipes the caller
            ' supplied.
            If pipe.EndStructure(i).Name <> pipe.Name And
                pipes.Contains(pipe.EndStructure(i)) Then
                Return pipe.EndStructure(i)
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Mirror of GetDownStreamPipe: looks through the start structure, and requires an end
    ''' structure to be present.
    ''' </summary>
    Public Function GetUpStreamPipe(pipe As Autodesk.AECC.Interop.Pipe.AeccPipe, pipes As List(Of Autodesk.AECC.Interop.Pipe.AeccPipe)) As Autodesk.AECC.Interop.Pipe.AeccPipe
        'where the start structure is of certain types.
        If pipe.StartStructure Is Nothing Then
            Return Nothing
        End If
        If Not (pipe.StartStructure.PartType = 101 Or pipe.StartStructure.PartType = 102) Or pipe.StartStructure.ConnectedPipesCount = 1 Then
            Return Nothing
        End If

        If pipe.EndStructure Is Nothing Then
            Return Nothing
        End If

        For i As Integer = 0 To pipe.StartStructure.ConnectedPipesCount - 1
            If pipe.StartStructure(i).Name <> pipe.Name And
                pipes.Contains(pipe.StartStructure(i)) Then
                Return pipe.StartStructure(i)
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Module-wide cache filled by GetContextByDescription, which uses the backing field
    ''' _DescriptionToContext directly. Setting the property to Nothing makes the next lookup start
    ''' with an empty dictionary.
    ''' </summary>
    Public Property DescriptionToContext As Dictionary(Of String, PartDataFieldInfo)
    ''' <summary>
    ''' Scans the managed part data record for a field whose description matches. It returns that
    ''' field's context string, name and description, or Nothing when no field matches or the scan
    ''' throws.
    ''' </summary>
    Public Function GetContextByDescription(ByVal pipe As Autodesk.AECC.Interop.Pipe.AeccPipe, ByVal description As String) As PartDataFieldInfo
        ' The cache is module-wide. Entries are kept per drawing and part family, so a field name
        ' is reused only for pipes of the same family. Misses are not stored, and an unknown
        ' description rescans the part data on each call.
        Dim cacheKey As String = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(pipe).Database.GetHashCode.ToString & "|" & pipe.PartFamily.Guid & "|" & description
        ' The first call creates the dictionary and skips the lookup, because the new dictionary
        ' is empty.
        If _DescriptionToContext Is Nothing Then
            _DescriptionToContext = New Dictionary(Of String, PartDataFieldInfo)
        Else
            Dim val As PartDataFieldInfo = Nothing
            ' Keys end with the description exactly as passed. Option Compare Text does not reach the
            ' Dictionary comparer, so "Diameter" and " diameter" are separate keys even though the
            ' scan below treats them as equal.
            If _DescriptionToContext.TryGetValue(cacheKey, val) Then
                Return val
            End If
        End If
        Dim objID As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(pipe)
        Dim pipeData As Autodesk.AECC.Interop.Pipe.AeccPartDataRecord = pipe.PartDataRecord
        ' The fields come from the managed pipe, opened for read, so a transaction must be open.
        Dim pipeData2 As Autodesk.Civil.DatabaseServices.PartDataRecord = (CType(objID.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Pipe)).PartData
        Try
            ' Both sides are trimmed and upper-cased, so " diameter" matches a field described as
            ' "Diameter"; the first such field wins.
            For Each df As Autodesk.Civil.DatabaseServices.PartDataField In pipeData2.GetAllDataFields()
                If df.Description.Trim().ToUpper() = description.Trim.ToUpper() Then
                    Dim pd = New PartDataFieldInfo()
                    pd.Context = df.ContextString
                    pd.Name = df.Name
                    pd.Description = df.Description
                    ' Add cannot meet a duplicate here, because a cached hit would already have
                    ' returned above.
                    _DescriptionToContext.Add(cacheKey, pd)
                    Return pd
                End If
            Next
            Return Nothing
        Catch
        End Try

        ' Reached only when the scan throws. Such a failure is not cached either.
        Return Nothing
    End Function

    ''' <summary>
    ''' Smaller of the two end Z values; when they are equal the start Z is returned, which is the
    ''' same number.
    ''' </summary>
    Public Function GetLowestPipeElevation(pipe As Autodesk.AECC.Interop.Pipe.AeccPipe) As Double
        If pipe.StartPoint.Z > pipe.EndPoint.Z Then
            Return pipe.EndPoint.Z
        Else
            Return pipe.StartPoint.Z
        End If
    End Function

    ''' <summary>
    ''' Lowest invert: the lower end's Z minus half the inner size. The ByRef argument is not
    ''' reassigned.
    ''' </summary>
    Public Function GetLowestInvertElevation(ByRef currentPipe As Autodesk.AECC.Interop.Pipe.AeccPipe) As Double
        Dim lowestCenterline As Double = GetLowestPipeElevation(currentPipe)

        Return GetInvertElevationFromCenterlineElev(currentPipe, lowestCenterline)
    End Function

    Public Function GetHighestInvertElevation(ByRef currentPipe As Autodesk.AECC.Interop.Pipe.AeccPipe) As Double
        Dim highestCenterline As Double = GetHighestPipeElevation(currentPipe)
        Return GetInvertElevationFromCenterlineElev(currentPipe, highestCenterline)
    End Function

    ''' <summary>
    ''' Subtracts half the inner height for SweptShape 3 and half the inner diameter or width
    ''' otherwise. For example, 100.0 with an inner diameter of 0.6 gives 99.7.
    ''' </summary>
    Private Function GetInvertElevationFromCenterlineElev(ByRef currentPipe As Autodesk.AECC.Interop.Pipe.AeccPipe, ByRef centerElev As Double) As Double
        Dim invertElev As Double = centerElev
        If currentPipe.SweptShape = 3 Then
            invertElev = centerElev - currentPipe.InnerHeight / 2
        Else
            invertElev = centerElev - currentPipe.InnerDiameterOrWidth / 2
        End If
        Return invertElev
    End Function

    ''' <summary>
    ''' Larger of the two end Z values; a level pipe returns the start Z.
    ''' </summary>
    Public Function GetHighestPipeElevation(pipe As Autodesk.AECC.Interop.Pipe.AeccPipe) As Double
        If pipe.StartPoint.Z < pipe.EndPoint.Z Then
            Return pipe.EndPoint.Z
        Else
            Return pipe.StartPoint.Z
        End If
    End Function

    ''' <summary>
    ''' Projects the lower end onto the alignment with StationOffset and returns its station; the
    ''' offset is discarded. currentSta is returned unchanged when the alignment is Nothing or
    ''' StationOffset throws. Unlike GetHighestPipeStation, this method never writes to currentSta.
    ''' </summary>
    Public Function GetLowestPipeStation(pipe As Autodesk.AECC.Interop.Pipe.AeccPipe, alignToUse As Autodesk.AECC.Interop.Land.AeccAlignment, ByRef currentSta As Double) As Double
        Try

            If alignToUse Is Nothing Then
                Return currentSta
            End If
            ' A level pipe projects its start point.
            If pipe.StartPoint.Z > pipe.EndPoint.Z Then
                Dim staOut As Double
                Dim OffOut As Double
                alignToUse.StationOffset(pipe.EndPoint.X, pipe.EndPoint.Y, staOut, OffOut)
                Return staOut
            Else
                Dim staOut As Double
                Dim OffOut As Double
                alignToUse.StationOffset(pipe.StartPoint.X, pipe.StartPoint.Y, staOut, OffOut)
                Return staOut
            End If
        Catch ex As Exception

        End Try

        Return currentSta
    End Function

    ''' <summary>
    ''' Returns the station of the higher end, or of the start point on a level pipe. It does not
    ''' check for a Nothing alignment; that case throws and lands in the Catch.
    ''' </summary>
    Public Function GetHighestPipeStation(pipe As Autodesk.AECC.Interop.Pipe.AeccPipe, ByVal staAlign As Autodesk.AECC.Interop.Land.AeccAlignment, ByRef currentSta As Double) As Double
        Try
            If pipe.StartPoint.Z < pipe.EndPoint.Z Then

                Dim staOut As Double
                Dim OffOut As Double
                staAlign.StationOffset(pipe.EndPoint.X, pipe.EndPoint.Y, staOut, OffOut)
                Return staOut
            Else
                Dim staOut As Double
                Dim OffOut As Double
                staAlign.StationOffset(pipe.StartPoint.X, pipe.StartPoint.Y, staOut, OffOut)
                Return staOut
            End If
        Catch ex As Exception
            ' On failure, the caller's running station is advanced by the pipe's plan length and
            ' also written back through ByRef. For example, currentSta 100 and Length2D 35.5 give
            ' 135.5 in both places.
            currentSta = currentSta + pipe.Length2D
            Return currentSta

        End Try
    End Function

    ''' <summary>
    ''' Structure at the higher end. On a level pipe this and GetLowEndStructure both return
    ''' EndStructure. The result is Nothing when no structure is attached there.
    ''' </summary>
    Public Function GetHighEndStructure(pipe As Autodesk.AECC.Interop.Pipe.AeccPipe) As Autodesk.AECC.Interop.Pipe.AeccStructure
        If pipe.StartPoint.Z > pipe.EndPoint.Z Then
            Return pipe.StartStructure
        Else
            Return pipe.EndStructure
        End If
    End Function

    ''' <summary>
    ''' Structure at the lower end, chosen by the same Z comparison as GetLowEndPoint2d.
    ''' </summary>
    Public Function GetLowEndStructure(pipe As Autodesk.AECC.Interop.Pipe.AeccPipe) As Autodesk.AECC.Interop.Pipe.AeccStructure
        If pipe.StartPoint.Z < pipe.EndPoint.Z Then
            Return pipe.StartStructure
        Else
            Return pipe.EndStructure
        End If
    End Function

    ''' <summary>
    ''' Plan position of the lower end, with Z dropped. A level pipe returns the end point, as
    ''' GetHighEndPoint2d also does.
    ''' </summary>
    Public Function GetLowEndPoint2d(pipe As Autodesk.AECC.Interop.Pipe.AeccPipe) As Geometry.Point2d
        If pipe.StartPoint.Z < pipe.EndPoint.Z Then
            Return New Geometry.Point2d(pipe.StartPoint.X, pipe.StartPoint.Y)
        Else
            Return New Geometry.Point2d(pipe.EndPoint.X, pipe.EndPoint.Y)
        End If
    End Function
    Public Function GetHighEndPoint2d(pipe As Autodesk.AECC.Interop.Pipe.AeccPipe) As Geometry.Point2d
        If pipe.StartPoint.Z > pipe.EndPoint.Z Then
            Return New Geometry.Point2d(pipe.StartPoint.X, pipe.StartPoint.Y)
        Else
            Return New Geometry.Point2d(pipe.EndPoint.X, pipe.EndPoint.Y)
        End If
    End Function

    ''' <summary>
    ''' True when oStructure, matched by name without regard to case, sits at the pipe's lower end.
    ''' A level pipe always returns False.
    ''' </summary>
    Public Function IsFlowingToStructure(pipe As Autodesk.AECC.Interop.Pipe.AeccPipe, oStructure As Autodesk.AECC.Interop.Pipe.AeccStructure) As Boolean
        Dim bIsLowToHigh As Boolean = pipe.StartPoint.Z < pipe.EndPoint.Z
        Dim bIsStartStruc As Boolean = IsStructureStartByName(pipe, oStructure.Name)
        If bIsLowToHigh And bIsStartStruc Then
            Return True
        End If

        Dim bIsHighToLow As Boolean = pipe.EndPoint.Z < pipe.StartPoint.Z
        Dim bIsEndStruc As Boolean = IsStructureEndByName(pipe, oStructure.Name)
        If bIsHighToLow And bIsEndStruc Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Lower-left corner of the plan box around the two end points, pushed out by paddingValue,
    ''' with Z=0. Start (10,5), end (4,8) and padding 1 give (3,4,0), and GetMaxPoint gives
    ''' (11,9,0). Only the end points are used.
    ''' </summary>
    Public Function GetMinPoint(pipe As Autodesk.AECC.Interop.Pipe.AeccPipe, paddingValue As Double) As Geometry.Point3d
        Dim X As Double
        If pipe.StartPoint.X < pipe.EndPoint.X Then
            X = pipe.StartPoint.X - paddingValue
        Else
            X = pipe.EndPoint.X - paddingValue
        End If
        Dim Y As Double
        If pipe.StartPoint.Y < pipe.EndPoint.Y Then
            Y = pipe.StartPoint.Y - paddingValue
        Else
            Y = pipe.EndPoint.Y - paddingValue
        End If
        Return New Geometry.Point3d(X, Y, 0)
    End Function
    Public Function GetMaxPoint(pipe As Autodesk.AECC.Interop.Pipe.AeccPipe, paddingValue As Double) As Geometry.Point3d
        Dim X As Double
        If pipe.StartPoint.X > pipe.EndPoint.X Then
            X = pipe.StartPoint.X + paddingValue
        Else
            X = pipe.EndPoint.X + paddingValue
        End If
        Dim Y As Double
        If pipe.StartPoint.Y > pipe.EndPoint.Y Then
            Y = pipe.StartPoint.Y + paddingValue
        Else
            Y = pipe.EndPoint.Y + paddingValue
        End If
        Return New Geometry.Point3d(X, Y, 0)
    End Function

    ''' <summary>
    ''' Reads XData registered under "runname" and returns the second element of the array returned
    ''' in the third GetXData argument. It returns "" when no XData exists or the array has fewer
    ''' than two entries.
    ''' </summary>
    Public Function GetPipeRunName(pipe As Autodesk.AECC.Interop.Pipe.AeccPipe) As String
        Dim pipeName As String = ""

        Dim data As Object = Nothing
        Dim type As Object = Nothing
        pipe.GetXData("runname", data, type)
        If Not type Is Nothing AndAlso UBound(type) > 0 Then pipeName = type(1).ToString

        Return pipeName
    End Function

    ''' <summary>
    ''' Resolves the description to a context through the cache, finds the COM field with that
    ''' context and returns its Tag as text. An unknown description makes pdf Nothing. That, and any
    ''' other failure, yields "Not Set".
    ''' </summary>
    Public Function GetUDP(pipe As Autodesk.AECC.Interop.Pipe.AeccPipe, ByRef udp As String) As String
        Try
            'GEOGRAPHIC\Lines and Curves  = layer name
            '_SQ_PS_PIPE_GENERAL\Description  = pipe desc.

            Dim partData = pipe.PartDataRecord
            Dim pdf = GetContextByDescription(pipe, udp)
            Dim field = partData.FindByContext(pdf.Context)
            Return field.Tag.ToString()
        Catch
            Return "Not Set"
        End Try
    End Function

    ''' <summary>
    ''' GetObject is outside any Try, so its exceptions reach the caller.
    ''' </summary>
    Public Function GetFlowRate(pipe As Autodesk.AECC.Interop.Pipe.AeccPipe) As Double
        Dim civNETPipe As Autodesk.Civil.DatabaseServices.Pipe
        Dim objID As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(pipe)
        ' GetObject works in the top transaction of the working database, so a transaction must be
        ' open. The pipe is opened for read, as only FlowRate is read.
        civNETPipe = objID.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

        Return civNETPipe.FlowRate
    End Function
    ''' <summary>
    ''' Sets a part data value found by description on the managed pipe, which is opened for write;
    ''' this open must happen inside a transaction and is not guarded. If the first attempt fails,
    ''' the description is appended as a new COM field and the attempt is repeated once. Returns
    ''' False, after printing a message, when both attempts fail.
    ''' </summary>
    Public Function SetUDP(pipe As Autodesk.AECC.Interop.Pipe.AeccPipe, ByRef udpDesc As String, udpValue As String) As Boolean
        ' A Nothing value is stored as an empty string.
        If udpValue Is Nothing Then udpValue = ""
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database
        db = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase


        Dim civNetPipe As Autodesk.Civil.DatabaseServices.Pipe
        Dim objID As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(pipe)
        civNetPipe = objID.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

        Dim nPD As Autodesk.Civil.DatabaseServices.PartDataRecord = civNetPipe.PartData
        Try

            Dim udpInfo = GetContextByDescription(pipe, udpDesc)
            Dim f_desc As Autodesk.Civil.DatabaseServices.PartDataField = nPD.GetDataFieldBy(udpInfo.Name)
            f_desc.Value = udpValue
            ' The edited record is assigned back to PartData before True is returned; the retry
            ' path does the same.
            civNetPipe.PartData = nPD
            Return True
        Catch
            Try

                ' Appends the description at index Count, the end of the COM record. The managed
                ' record is then read again so the new field is visible. GetContextByDescription
                ' rescans it, because the earlier miss was not cached.
                pipe.PartDataRecord.Append(udpDesc, pipe.PartDataRecord.Count)
                nPD = civNetPipe.PartData

                Dim udpInfo = GetContextByDescription(pipe, udpDesc)
                Dim f_desc As Autodesk.Civil.DatabaseServices.PartDataField = nPD.GetDataFieldBy(udpInfo.Name)
                f_desc.Value = udpValue
                civNetPipe.PartData = nPD
                Return True
            Catch
                ' Both failures end up here. The pipe name comes from the managed pipe already
                ' opened above.
                Util.Print_To_Command_Line(Environment.NewLine() & "Could not set the UDP value for " & civNetPipe.Name)
            End Try

            Return False
        End Try



    End Function

    ''' <summary>
    ''' Case-insensitive name test under Option Compare Text. It is False when the pipe has no start
    ''' structure, and the ByRef name is only read.
    ''' </summary>
    Public Function IsStructureStartByName(pipe As Autodesk.AECC.Interop.Pipe.AeccPipe, ByRef structureName As String) As Boolean
        If pipe.StartStructure Is Nothing Then Return False
        If pipe.StartStructure.Name = structureName Then Return True

        Return False
    End Function
    ''' <summary>
    ''' Same test against the end structure.
    ''' </summary>
    Public Function IsStructureEndByName(pipe As Autodesk.AECC.Interop.Pipe.AeccPipe, ByRef structureName As String) As Boolean
        If pipe.EndStructure Is Nothing Then Return False
        If pipe.EndStructure.Name = structureName Then Return True

        Return False
    End Function

    ''' <summary>
    ''' Reads the COM field named "ACMan" and parses its Tag as a Double in the current culture. It
    ''' returns 0 when the field is missing, the Tag is not numeric, or anything throws.
    ''' </summary>
    Public Function GetManningsValue(pipe As Autodesk.AECC.Interop.Pipe.AeccPipe) As Double
        Try
            'Explicit cast for Managed .Net
            Dim f1 As Autodesk.AECC.Interop.Pipe.AeccPartDataField = CType(pipe.PartDataRecord(), Autodesk.AECC.Interop.Pipe.AeccPartDataRecord).Find("ACMan")
            Dim manningsN As Double = 0
            Dim successful As Boolean = Double.TryParse(f1.Tag().ToString(), manningsN)
            If successful Then
                Return manningsN
            End If

        Catch ex As Exception

        End Try
        Return 0

    End Function

    ''' <summary>
    ''' Runs in its own transaction and takes one of three paths. A pipe whose SweptShape is not 3
    ''' is swapped to the size in its family that the lookup picks with "LARGER"; bUseClosestSize
    ''' and dInnerHeight are ignored there. A SweptShape 3 pipe with a positive dInnerHeight is
    ''' swapped to a size found by height and width. Otherwise the COM ResizeByInnerDiaOrWidth call
    ''' is used.
    ''' </summary>
    Public Sub ResizeByInnerDiaOrWidthViaSwapPart(pipeCOM As Autodesk.AECC.Interop.Pipe.AeccPipe,
                                                  dInnerDiaOrWidth As Double, bUseClosestSize As Boolean, Optional dInnerHeight As Double = 0)

        DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - starting ")
        DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - Pipe:" & pipeCOM.Name & " new diam:" & dInnerDiaOrWidth.ToString & "  UseClosest:" & bUseClosestSize.ToString)


        ' Each path calls Commit before leaving. An exception skips Commit, and disposing an
        ' uncommitted transaction rolls back the changes.
        Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction =
                  Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase.TransactionManager.
                      StartTransaction()
            Dim pipeLib As New PipeNetworkPartValues(True)
            Dim sGuid As String = pipeCOM.PartFamily.Guid
            DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - pipe part info: ObjectID:" & pipeCOM.PartFamily.ObjectID.ToString & " GUID:" & sGuid)

            Dim cdoc As Autodesk.Civil.ApplicationServices.CivilDocument =
                    Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument

            ' Not applies to the whole comparison, so this branch covers every SweptShape other
            ' than 3.
            If Not pipeCOM.SweptShape = 3 Then
                DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - attempting managed swap with sweptshape <> 3 ")

                Dim pipeObjId As Autodesk.AutoCAD.DatabaseServices.ObjectId =
                        Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(pipeCOM)

                Dim NETPipe As Autodesk.Civil.DatabaseServices.Pipe =
                        pipeObjId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)


                ' Reads PartFamily through late-bound reflection; the object is converted to an
                ' ObjectId below.
                Dim prtfamObj As Object =
                               pipeCOM.GetType().InvokeMember("PartFamily", Reflection.BindingFlags.GetProperty,
                                                              Nothing, pipeCOM, New [Object]() {})


                Dim prtfam As Autodesk.AECC.Interop.Pipe.AeccPartFamily = pipeCOM.PartFamily

                DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - Bprtfam:" & prtfam.Name & " : " & prtfam.ToString & " GUID:" & prtfam.Guid.ToString)

                Dim acpfobjid As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(prtfam)
                DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - Bprtfam:" & acpfobjid.ToString)

                pipeLib.GetPartSizeIdByInnerDiameter(acpfobjid, dInnerDiaOrWidth, "LARGER")


                ' This family id is the one passed to the size lookup and to
                ' SwapPartFamilyAndSize, so the pipe keeps its current family.
                Dim prtfamoID As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(prtfamObj)
                DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - prtfam:" & prtfamoID.ToString & " GUID:" & prtfamObj.Guid.ToString)

                Dim partSizeObjId As Autodesk.AutoCAD.DatabaseServices.ObjectId =
                        pipeLib.GetPartSizeIdByInnerDiameter(prtfamoID, dInnerDiaOrWidth, "LARGER")

                DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - partSizeObjId:" & partSizeObjId.ToString)

                Dim prtSize As Autodesk.Civil.DatabaseServices.Styles.PartSize =
                        TryCast(partSizeObjId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Styles.PartSize)
                DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - prtSize:" & prtSize.ToString & " " & prtSize.Name & " ")


                ' The style id is captured before the swap and reassigned after it, so the pipe
                ' ends with the style it had, whatever the swap does to StyleId.
                Dim pipestyle = NETPipe.StyleId
                NETPipe.SwapPartFamilyAndSize(prtfamoID, partSizeObjId)

                NETPipe.StyleId = pipestyle
                ' The rule set comes from the new part size, so the pipe's rules follow the size
                ' it now has.
                NETPipe.RuleSetStyleId = prtSize.RulesStyleId
                DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - ending ")

                tr.Commit()

                Exit Sub
            End If

            ' And evaluates both conditions. A non-positive dInnerHeight skips the managed swap.
            If pipeCOM.SweptShape = 3 And dInnerHeight > 0 Then
                DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - attempting managed swap with sweptshape = 3 ")

                Dim pipeObjId As Autodesk.AutoCAD.DatabaseServices.ObjectId =
                        Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(pipeCOM)

                Dim NETPipe As Autodesk.Civil.DatabaseServices.Pipe =
                       pipeObjId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)


                pipeObjId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(
                               pipeCOM.GetType().InvokeMember("PartFamily", Reflection.BindingFlags.GetProperty,
                                                              Nothing, pipeCOM, New [Object]() {}))


                ' Height is passed before width. The result carries both the size id and a family
                ' id.
                Dim partSizeInfo As PartSizeItem = pipeLib.GetPartSizeIdByInnerDiameterAndInnerWidth(pipeObjId, dInnerHeight, dInnerDiaOrWidth, False)


                ' When no size matches, the code falls through to the COM resize below.
                If partSizeInfo IsNot Nothing Then


                    Dim prtSize As Autodesk.Civil.DatabaseServices.Styles.PartSize =
               TryCast(partSizeInfo.ObjId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Styles.PartSize)

                    Dim pipestyle = NETPipe.StyleId
                    ' Swaps to the family returned with the size, which need not be the pipe's
                    ' current family.
                    NETPipe.SwapPartFamilyAndSize(partSizeInfo.FamilyObjId, partSizeInfo.ObjId)


                    NETPipe.StyleId = pipestyle
                    NETPipe.RuleSetStyleId = prtSize.RulesStyleId
                    tr.Commit()
                    DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - ending swept pipe ")
                    Exit Sub
                End If

            End If

            ' Reached when the SweptShape 3 managed swap was skipped or found no size. The COM
            ' resize takes the current family GUID and is the only path that honours
            ' bUseClosestSize.
            DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - reached COM pipe swap ")
            If pipeCOM.SweptShape = 3 Then
                Dim tmpStyle As Autodesk.AECC.Interop.Pipe.AeccPipeStyle = pipeCOM.Style
                ' Style is saved before the COM resize and put back after it.
                pipeCOM.ResizeByInnerDiaOrWidth(sGuid, dInnerDiaOrWidth, bUseClosestSize)
                pipeCOM.Style = tmpStyle
            Else
                Dim tmpStyle As Autodesk.AECC.Interop.Pipe.AeccPipeStyle = pipeCOM.Style
                pipeCOM.ResizeByInnerDiaOrWidth(sGuid, dInnerDiaOrWidth, bUseClosestSize)
                pipeCOM.Style = tmpStyle
            End If
            'NOTE: This did not work in one test.  The family did not swap correctly. 
            'need to follow the other resize code.

            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' SweptShape 3 gives "width x height", e.g. "1.2x0.9", with numbers formatted in the current
    ''' culture. Other shapes give the inner diameter alone.
    ''' </summary>
    Public Function GetPipeDiamterValueForPipeEdit(pipe As Autodesk.AECC.Interop.Pipe.AeccPipe) As String
        If pipe.SweptShape = 3 Then
            Return pipe.InnerDiameterOrWidth.ToString + "x" + pipe.InnerHeight.ToString
        End If
        Return pipe.InnerDiameterOrWidth.ToString
    End Function

    ''' <summary>
    ''' Vertical inner size: InnerHeight for SweptShape 3, otherwise InnerDiameterOrWidth.
    ''' </summary>
    Public Function GetPipeInnerDepth(pipe As Autodesk.AECC.Interop.Pipe.AeccPipe) As Double
        If pipe.SweptShape = 3 Then
            Return pipe.InnerHeight
        End If
        Return pipe.InnerDiameterOrWidth

    End Function

    ''' <summary>
    ''' Opens the managed pipe for write in the caller's transaction. The object is usable only
    ''' while that transaction lasts.
    ''' </summary>
    Public Function GetNETPipe(pipeCOM As Autodesk.AECC.Interop.Pipe.AeccPipe) As Autodesk.Civil.DatabaseServices.Pipe
        Dim civNETPipe As Autodesk.Civil.DatabaseServices.Pipe
        Dim objID As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(pipeCOM)
        civNETPipe = objID.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
        Return civNETPipe
    End Function

    ''' <summary>
    ''' Angle in radians from this pipe's flow vector to the reference pipe's flow vector, in plan.
    ''' Each vector runs from the higher end toward the lower end. Two pipes both flowing east give
    ''' 0. Double.MinValue is the failure result callers must test for.
    ''' </summary>
    Public Function GetDeflectionAngleBetweenPipes(pipe As Autodesk.AECC.Interop.Pipe.AeccPipe, ByRef pipeRef As Autodesk.AECC.Interop.Pipe.AeccPipe) As Double
        Try

            'ignoring the elevation because inverts most likely are not the same.
            Dim refStart As New Geometry.Point3d(pipeRef.StartPoint.X, pipeRef.StartPoint.Y, 0)
            Dim refEnd As New Geometry.Point3d(pipeRef.EndPoint.X, pipeRef.EndPoint.Y, 0)

            Dim testStart As New Geometry.Point3d(pipe.StartPoint.X, pipe.StartPoint.Y, 0)
            Dim testEnd As New Geometry.Point3d(pipe.EndPoint.X, pipe.EndPoint.Y, 0)

            ' When start Z < end Z, start − end points toward the start, the lower end. Otherwise
            ' end − start points toward the end, so a level pipe points toward its end.
            Dim refVector = If(pipeRef.StartPoint.Z < pipeRef.EndPoint.Z, refStart - refEnd, refEnd - refStart)
            Dim testVector = If(pipe.StartPoint.Z < pipe.EndPoint.Z, testStart - testEnd, testEnd - testStart)

            ' The temporary polyline only supplies the Normal that GetAngleTo uses as its
            ' reference axis. Using disposes it.
            Using p As New Autodesk.AutoCAD.DatabaseServices.Polyline
                p.AddVertexAt(p.NumberOfVertices, If(pipeRef.StartPoint.Z < pipeRef.EndPoint.Z, refEnd.ToPoint2d(), refStart.ToPoint2d()), 0, 0, 0)
                p.AddVertexAt(p.NumberOfVertices, If(pipeRef.StartPoint.Z < pipeRef.EndPoint.Z, refStart.ToPoint2d(), refEnd.ToPoint2d()), 0, 0, 0)
                Return testVector.GetAngleTo(refVector, p.Normal)
            End Using

        Catch ex As Exception
        End Try
        Return Double.MinValue
    End Function

    ''' <summary>
    ''' Angle in radians from the pipe's flow direction to the vector from endPt to startPt. A
    ''' straight pipe uses its ends, flattened to Z=0. A pipe whose Radius is not approximately 0
    ''' uses the points from GetCurvePipeTestDirectionPoints instead. Returns Double.MinValue on
    ''' failure.
    ''' </summary>
    Public Function GetDeflectionAngleByPoints(pipe As Autodesk.AECC.Interop.Pipe.AeccPipe, startPt As Geometry.Point3d, endPt As Geometry.Point3d) As Double
        Try

            Dim testVector = startPt - endPt

            Using p As New Autodesk.AutoCAD.DatabaseServices.Polyline
                p.AddVertexAt(p.NumberOfVertices, startPt.ToPoint2d, 0, 0, 0)
                p.AddVertexAt(p.NumberOfVertices, endPt.ToPoint2d, 0, 0, 0)
                If pipe.Radius.ApproximatelyEquals(0) Then
                    Dim linStart As New Geometry.Point3d(pipe.StartPoint.X, pipe.StartPoint.Y, 0)
                    Dim linEnd As New Geometry.Point3d(pipe.EndPoint.X, pipe.EndPoint.Y, 0)
                    ' Points toward the lower end, matching the rule in
                    ' GetDeflectionAngleBetweenPipes.
                    Dim linVector = If(pipe.StartPoint.Z < pipe.EndPoint.Z, linStart - linEnd, linEnd - linStart)
                    Return linVector.GetAngleTo(testVector, p.Normal)
                Else
                    Dim chordStart As Geometry.Point2d
                    Dim chordEnd As Geometry.Point2d
                    ' Both points arrive through ByRef. They are used as a chord from chordEnd
                    ' toward chordStart.
                    GetCurvePipeTestDirectionPoints(pipe, chordStart, chordEnd)
                    Return (chordStart.ToPoint3d - chordEnd.ToPoint3d).GetAngleTo(testVector, p.Normal)
                End If

            End Using

        Catch ex As Exception
        End Try
        Return Double.MinValue
    End Function

    ''' <summary>
    ''' Builds a plan arc through the pipe's lower end, its point at half the parameter span, and
    ''' its higher end, opening the managed pipe for write through GetNETPipe. That call needs an
    ''' open transaction.
    ''' </summary>
    Public Sub GetCurvePipeTestDirectionPoints(pipe As Autodesk.AECC.Interop.Pipe.AeccPipe, ByRef startPt As Geometry.Point2d, ByRef endPt As Geometry.Point2d)

        Dim curvePipe = GetNETPipe(pipe)
        ' The first end is chosen by the COM pipe's Z values and the third by the managed pipe's;
        ' both describe the same pipe.
        Dim arcPipe As New Geometry.CircularArc2d(If(pipe.StartPoint.Z < pipe.EndPoint.Z, curvePipe.StartPoint.ToPoint2d, curvePipe.EndPoint.ToPoint2d),
                                                  curvePipe.GetPointAtParam((curvePipe.EndParam - curvePipe.StartParam) / 2).ToPoint2d,
                                                  If(curvePipe.StartPoint.Z < curvePipe.EndPoint.Z, curvePipe.EndPoint.ToPoint2d, curvePipe.StartPoint.ToPoint2d)
                                                )
        Try
            ' Passes PolarPoint the arc's start point, its StartAngle and a distance of 1.
            Dim testEnd = PolarPoint(arcPipe.StartPoint.ToPoint3d, arcPipe.StartAngle, 1).ToPoint2d
        Finally

            ' Disposes the native arc in Finally, so it is released even if PolarPoint throws.
            If arcPipe IsNot Nothing Then CType(arcPipe, IDisposable).Dispose()
        End Try

    End Sub

End Module
