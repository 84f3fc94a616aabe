Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode
Imports Autodesk.AutoCAD.DatabaseServices.TextVerticalMode
Imports Autodesk.AutoCAD.Geometry
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.Internal

Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.Pipe

Module AeccPipeExtensions
    ''' <summary>
    ''' This cache is shared by every pipe for the life of the module. Keys are the description
    ''' exactly as passed, but matching trims and ignores case, so "Size " and "SIZE" become
    ''' separate entries for the same field.
    ''' </summary>
    Dim _DescriptionToContext As Dictionary(Of String, PartDataFieldInfo) = Nothing
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToPipeImportExportItem(ByVal pipe As PipeRunPipe) As PipeImportExportItem
        ' The pipe is wrapped as a one-element run, so it can use the list-based constructor.
        Dim lst As New List(Of PipeRunPipe)
        lst.Add(pipe)
        Return New PipeImportExportItem(lst)
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToPipeImportExportItem(ByVal pipe As Autodesk.AECC.Interop.Pipe.AeccPipe) As PipeImportExportItem
        Dim lst As New List(Of PipeRunPipe)
        lst.Add(New PipeRunPipe(pipe))
        Return New PipeImportExportItem(lst)
    End Function
    ''' <summary>
    ''' Gets the name of the pipe's alignment, or an empty string if it has none.
    ''' </summary>
    ''' <param name="pipe"></param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetAlignmentName(ByVal pipe As AeccPipe) As String
        If pipe.Alignment IsNot Nothing Then
            Return pipe.Alignment.Name
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Tries to find the angle to the start of end structure that has the lowest elevation. N/A value returned if failure.
    ''' </summary>
    ''' <param name="pipe"></param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetDeflectionAngle(ByVal pipe As AeccPipe) As String
        Try
            ' True when the start end sits higher, so the branch below uses the end structure. In
            ' both branches structToUse is the lower-end structure, (x1, y1) is the upper end and
            ' (x2, y3) is the lower end.
            Dim startIsLowest As Boolean = pipe.StartPoint.Z > pipe.EndPoint.Z

            Dim structToUse As AeccStructure
            Dim x1, y1, x2, y3 As Double
            If startIsLowest Then
                structToUse = pipe.EndStructure
                x1 = pipe.StartPoint.X
                y1 = pipe.StartPoint.Y
                x2 = pipe.EndPoint.X
                y3 = pipe.EndPoint.Y
            Else
                structToUse = pipe.StartStructure
                x1 = pipe.EndPoint.X
                y1 = pipe.EndPoint.Y
                x2 = pipe.StartPoint.X
                y3 = pipe.StartPoint.Y
            End If
            ' A missing structure at the lower end returns N/A.
            If structToUse Is Nothing Then Return "N/A"
            Dim oIDptr As ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(pipe)
            Dim oPipe As Pipe = oIDptr.GetObject(OpenMode.ForRead)
            For i As Integer = 0 To structToUse.ConnectedPipesCount - 1
                ' Pipes are told apart by Name, not by object identity.
                If structToUse.ConnectedPipe(i).Name <> oPipe.Name Then
                    Dim thisPipe As AeccPipe = structToUse.ConnectedPipe(i)
                    Dim oID2ptr As ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(structToUse.ConnectedPipe(i))
                    Dim oPipe2 As Pipe = oID2ptr.GetObject(OpenMode.ForRead)
                    ' Only pipes that leave this structure and run downhill away from it are
                    ' measured, and the first one found wins. A connected pipe with equal end
                    ' elevations matches neither test.
                    If IsStructureStartByName(thisPipe, structToUse.Name) And oPipe2.StartPoint.Z > oPipe2.EndPoint.Z Then
                        ' The result is in degrees with four decimals: a pipe continuing straight
                        ' through gives "180.0000" and a right-angle turn gives "90.0000".
                        Return (GetAngle(x1, y1, x2, y3, oPipe2.EndPoint.X, oPipe2.EndPoint.Y) * 180 / Math.PI).ToString("0.0000")
                    End If
                    If IsStructureEndByName(thisPipe, structToUse.Name) And oPipe2.EndPoint.Z > oPipe2.StartPoint.Z Then
                        Return (GetAngle(x1, y1, x2, y3, oPipe2.StartPoint.X, oPipe2.StartPoint.Y) * 180 / Math.PI).ToString("0.0000")
                    End If

                End If
            Next
        Catch ex As Exception

        End Try

        ' Any exception, or no outgoing pipe at the structure, ends here.
        Return "N/A"

    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetAngle(ByVal Ax As Double, ByVal Ay As Double, ByVal Bx As Double, ByVal By As Double, ByVal Cx As Double, ByVal Cy As Double) As Double
        Dim BC As Double = Math.Sqrt((Ax - Bx) ^ 2 + (Ay - By) ^ 2)
        Dim AC As Double = Math.Sqrt((Ax - Cx) ^ 2 + (Ay - Cy) ^ 2)
        Dim AB As Double = Math.Sqrt((Cx - Bx) ^ 2 + (Cy - By) ^ 2)
        ' This is the law of cosines for the angle at vertex B, between B to A and B to C, in
        ' radians from 0 to π. For A(0,0), B(1,0), C(2,0) the cosine is -1, giving π; with C(1,1)
        ' it is 0, giving π/2. If B coincides with A or C, the divisor is zero and the result is
        ' NaN rather than an exception.
        Dim angleAbc As Double = Math.Acos(((AB ^ 2) + (BC ^ 2) - (AC ^ 2)) / (2 * AB * BC))
        Return angleAbc
    End Function

    Private Function DotProduct(ByVal Ax As Double, ByVal Ay As Double, ByVal Bx As Double, ByVal By As Double, ByVal Cx As Double, ByVal Cy As Double) As Double
        ' This is the dot product of A to B with B to C: positive when the turn at B is under 90°.
        ' For example, A(0,0), B(1,0), C(2,0) gives 1.
        Dim BAx As Double = Bx - Ax
        Dim BAy As Double = By - Ay
        Dim BCx As Double = Cx - Bx
        Dim BCy As Double = Cy - By

        ' Calculate dot product.
        Dim dotProductValue As Double = BAx * BCx + BAy * BCy
        Return dotProductValue
    End Function


    <System.Runtime.CompilerServices.Extension()>
    Public Function CrossProductLengthJR(ByVal Ax As Double, ByVal Ay As Double, ByVal Bx As Double, ByVal By As Double, ByVal Cx As Double, ByVal Cy As Double) As Single

        ' The differences are computed in Double and then narrowed to Single, so only about seven
        ' significant digits remain.
        Dim BAx As Single = Bx - Ax
        Dim BAy As Single = By - Ay
        Dim BCx As Single = Cx - Bx
        Dim BCy As Single = Cy - By

        ' Calculate cross product length.
        Dim cross As Single = Math.Abs(BAx * BCy - BAy * BCx)
        Return cross

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function ATan2JR(ByVal opp As Double, ByVal adj As Double) As Double
        Dim theta As Object = Nothing
        If adj = 0 Then
            theta = Math.PI / 2
        Else
            Dim tanX As Object = (adj / opp)
            ' This is the arctangent form of arccosine, with 2 * Atan(1) = π/2, so the result is
            ' Acos(adj / opp). For opp 2 and adj 1 it gives π/3 ≈ 1.0472. The ratio must lie
            ' within -1..1, otherwise the square root yields NaN. theta and tanX are Object, so
            ' this arithmetic is late-bound.
            theta = (Math.Atan((-tanX) / Math.Sqrt(-tanX * tanX + 1))) + 2 * Math.Atan(1)
        End If
        Return theta
    End Function

    ''' <summary>
    ''' Check if pipe has area XData
    ''' </summary>
    ''' <param name="pipe"></param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function HasAreaXData(ByVal pipe As AeccPipe) As Boolean
        Dim raType As Object = Nothing
        Dim raData As Object = Nothing
        ' Only the presence of XData under this application name is tested; its content is not
        ' read.
        pipe.GetXData("LDS_PIPE", raType, raData)
        If raType Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' GetDownStreamPipe will return the first connected pipe at the end structure
    ''' If the structure at the end of the pipe is a junction then this function will return Nothing.
    ''' </summary>
    ''' <param name="pipe"></param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetDownStreamPipe(ByVal pipe As AeccPipe, ByVal pipes As List(Of AeccPipe)) As AeccPipe
        If pipe.EndStructure Is Nothing Then Return Nothing
        ' A pipe is returned only when the end structure's part type is eEndSectionStart and more
        ' than one pipe connects there. A missing start structure also returns Nothing.
        If pipe.EndStructure.PartType <> AeccPartSubType.eEndSectionStart Or pipe.EndStructure.ConnectedPipesCount = 1 Then Return Nothing
        If pipe.StartStructure Is Nothing Then Return Nothing
        For i As Integer = 0 To pipe.EndStructure.ConnectedPipesCount - 1
            ' The candidate must be another pipe by name and must also compare equal to an entry
            ' of pipes. The first one in connection order is returned.
            If pipe.EndStructure.ConnectedPipe(i).Name <> pipe.Name And pipes.Contains(pipe.EndStructure.ConnectedPipe(i)) Then
                Dim downStreamPipe As AeccPipe = pipe.EndStructure.ConnectedPipe(i)
                Return downStreamPipe
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' GetUpStreamPipe will return the first connected pipe at the start structure
    ''' If the structure at the start of the pipe is a junction then this function will return Nothing.
    ''' </summary>
    ''' <param name="pipe"></param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetUpStreamPipe(ByVal pipe As AeccPipe, ByVal pipes As List(Of AeccPipe)) As AeccPipe
        If pipe.StartStructure Is Nothing Then Return Nothing
        ' This mirrors GetDownStreamPipe: it requires the eEndSectionStart part type, more than
        ' one connection and an end structure.
        If pipe.StartStructure.PartType <> AeccPartSubType.eEndSectionStart Or pipe.StartStructure.ConnectedPipesCount = 1 Then Return Nothing
        If pipe.EndStructure Is Nothing Then Return Nothing
        For i As Integer = 0 To pipe.StartStructure.ConnectedPipesCount - 1
            If pipe.StartStructure.ConnectedPipe(i).Name <> pipe.Name And pipes.Contains(pipe.StartStructure.ConnectedPipe(i)) Then
                Dim upStreamPipe As AeccPipe = pipe.StartStructure.ConnectedPipe(i)
                Return upStreamPipe
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Gets the context string for a part data record for display in a dataset table by the udp's description.
    ''' Results are cached.
    ''' </summary>
    ''' <param name="pipe">Pipe to use to retrieve the part data field's information.</param>
    ''' <param name="description">Description to search for.</param>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetContextByDescription(ByVal pipe As AeccPipe,
                                         ByVal description As String) As PartDataFieldInfo

        Dim dataFieldContext As PartDataFieldInfo
        ' The first call only creates the empty dictionary. Descriptions that match no field are
        ' never stored, so each miss scans the part data again. Entries are kept per drawing and
        ' part family, so a field name is reused only for pipes of the same family.
        Dim cacheKey As String = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(pipe).Database.GetHashCode.ToString & "|" & pipe.PartFamily.Guid & "|" & description
        If _DescriptionToContext Is Nothing Then
            _DescriptionToContext = New Dictionary(Of String, PartDataFieldInfo)
        Else
            If _DescriptionToContext.TryGetValue(cacheKey, dataFieldContext) Then
                Return dataFieldContext
            End If
        End If
        'Not in dictionary need to find it

        Dim oIDptr As ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(pipe)
        Dim aeccPDR As AeccPartDataRecord = pipe.PartDataRecord
        Dim oPipe As Pipe = oIDptr.GetObject(OpenMode.ForRead)
        Dim pdr As PartDataRecord = oPipe.PartData
        Try
            Dim partDataFields() As PartDataField = pdr.GetAllDataFields()
            For Each pdf As PartDataField In partDataFields
                ' The first field whose trimmed description matches, ignoring case, wins.
                If pdf.Description.Trim().ToUpper() = description.Trim().ToUpper() Then
                    Dim pdfInfo As PartDataFieldInfo = New PartDataFieldInfo()
                    pdfInfo.Context = pdf.ContextString
                    pdfInfo.Name = pdf.Name
                    pdfInfo.Description = pdf.Description
                    _DescriptionToContext.Add(cacheKey, pdfInfo)
                    Return pdfInfo
                End If
            Next
            Return Nothing

        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Finds the lowest pipe end's z value.
    ''' </summary>
    ''' <param name="pipe"></param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetLowestPipeElevation(ByVal pipe As AeccPipe) As Double
        ' On a flat pipe the start elevation is returned, as it also is in
        ' GetHighestPipeElevation.
        If pipe.StartPoint.Z > pipe.EndPoint.Z Then
            Return pipe.EndPoint.Z
        Else
            Return pipe.StartPoint.Z
        End If
    End Function

    ''' <summary>
    ''' Gets the pipe's invert elevation at its lowest end.
    ''' </summary>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetLowestInvertElevation(ByRef currentPipe As AeccPipe) As Double
        Dim elev As Double = GetLowestPipeElevation(currentPipe)
        Return GetInvertElevationFromCenterlineElev(currentPipe, elev)
    End Function

    ''' <summary>
    ''' Gets the pipe's invert elevation at its highest end.
    ''' </summary>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetHighestInvertElevation(ByRef currentPipe As AeccPipe) As Double
        Dim elev As Double = GetHighestPipeElevation(currentPipe)
        Return GetInvertElevationFromCenterlineElev(currentPipe, elev)
    End Function

    ''' <summary>
    ''' Gets the pipe's invert elevation based on the given pipe centerline elevation.
    ''' </summary>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension()>
    Private Function GetInvertElevationFromCenterlineElev(ByRef currentPipe As AeccPipe, ByRef centerElev As Double) As Double
        Dim invertElev As Double = centerElev
        If currentPipe.SweptShape = AeccSweptShape.eShapeBox Then
            ' For example, a centerline at 100.50 with a 0.60 inner diameter gives an invert of
            ' 100.20; a box with a 1.20 inner height gives 99.90.
            invertElev = centerElev - currentPipe.InnerHeight / 2
        Else
            invertElev = centerElev - currentPipe.InnerDiameterOrWidth / 2
        End If
        Return invertElev
    End Function

    ''' <summary>
    ''' Finds the highest pipe end's z value.
    ''' </summary>
    ''' <param name="pipe"></param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetHighestPipeElevation(ByVal pipe As AeccPipe) As Double
        If pipe.StartPoint.Z < pipe.EndPoint.Z Then
            Return pipe.EndPoint.Z
        Else
            Return pipe.StartPoint.Z
        End If
    End Function

    ''' <summary>
    ''' Finds the lowest pipe end's station.
    ''' </summary>
    ''' <param name="pipe"></param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetLowestPipeStation(ByVal pipe As AeccPipe, ByVal alignToUse As AeccAlignment, ByRef currentSta As Double) As Double
        Try
            ' Without an alignment, the current station is returned unchanged, which is also what
            ' happens on any error.
            If alignToUse Is Nothing Then Return currentSta
            Dim sta As Double
            Dim offset As Double
            ' StationOffset projects the lower end's plan position onto the alignment; the offset
            ' is discarded.
            If pipe.StartPoint.Z > pipe.EndPoint.Z Then
                alignToUse.StationOffset(pipe.EndPoint.X, pipe.EndPoint.Y, sta, offset)
                Return sta
            Else
                alignToUse.StationOffset(pipe.StartPoint.X, pipe.StartPoint.Y, sta, offset)
                Return sta
            End If
        Catch ex As Exception

        End Try

        Return currentSta
    End Function

    ''' <summary>
    ''' Finds the highest pipe end's station.
    ''' </summary>
    ''' <param name="pipe"></param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetHighestPipeStation(ByVal pipe As AeccPipe, ByVal staAlign As AeccAlignment, ByRef currentSta As Double) As Double
        Try
            Dim sta As Double
            Dim offset As Double
            If pipe.StartPoint.Z < pipe.EndPoint.Z Then
                staAlign.StationOffset(pipe.EndPoint.X, pipe.EndPoint.Y, sta, offset)
                Return sta
            Else
                staAlign.StationOffset(pipe.StartPoint.X, pipe.StartPoint.Y, sta, offset)
                Return sta
            End If

        Catch ex As Exception

        End Try
        ' When the alignment is Nothing or StationOffset throws, the station advances by the
        ' pipe's plan length instead. Because currentSta is ByRef, the caller's variable moves
        ' too: 100.0 plus a Length2D of 45.2 gives 145.2, both returned and stored.
        currentSta += pipe.Length2D
        Return currentSta

    End Function
    ''' <summary>
    ''' Finds the highest pipe end's structure.
    ''' </summary>
    ''' <param name="pipe"></param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetHighEndStructure(ByVal pipe As AeccPipe) As AeccStructure
        ' On a flat pipe this returns the end structure, which GetLowEndStructure also returns.
        ' The same tie rule holds for GetLowEndPoint2d and GetHighEndPoint2d.
        If pipe.StartPoint.Z > pipe.EndPoint.Z Then
            Return pipe.StartStructure
        Else
            Return pipe.EndStructure
        End If
    End Function


    ''' <summary>
    ''' Finds the lowest pipe end's structure.
    ''' </summary>
    ''' <param name="pipe"></param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetLowEndStructure(ByVal pipe As AeccPipe) As AeccStructure
        If pipe.StartPoint.Z < pipe.EndPoint.Z Then
            Return pipe.StartStructure
        Else
            Return pipe.EndStructure
        End If
    End Function

    ''' <summary>
    ''' Finds the lowest pipe end's point 2D.
    ''' </summary>
    ''' <param name="pipe"></param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetLowEndPoint2d(ByVal pipe As AeccPipe) As Point2d
        If pipe.StartPoint.Z < pipe.EndPoint.Z Then
            Return New Point2d(pipe.StartPoint.X, pipe.StartPoint.Y)
        Else
            Return New Point2d(pipe.EndPoint.X, pipe.EndPoint.Y)
        End If
    End Function

    ''' <summary>
    ''' Finds the highest pipe end's point 2D.
    ''' </summary>
    ''' <param name="pipe"></param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetHighEndPoint2d(ByVal pipe As AeccPipe) As Point2d
        If pipe.StartPoint.Z > pipe.EndPoint.Z Then
            Return New Point2d(pipe.StartPoint.X, pipe.StartPoint.Y)
        Else
            Return New Point2d(pipe.EndPoint.X, pipe.EndPoint.Y)
        End If
    End Function

    ''' <summary>
    ''' Returns true if the pipe is flowing to the structure instead of from for the given structure.
    ''' </summary>
    ''' <param name="pipe">Pipe to be checked.</param>
    ''' <param name="oStructure">Structure to be checked.</param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function IsFlowingToStructure(ByVal pipe As AeccPipe, ByVal oStructure As AeccStructure) As Boolean
        ' True only when the structure is at the pipe's lower end, matched by name. A flat pipe
        ' always gives False.
        If pipe.StartPoint.Z < pipe.EndPoint.Z And IsStructureStartByName(pipe, oStructure.Name) = True Then
            Return True
        End If
        If pipe.EndPoint.Z < pipe.StartPoint.Z And IsStructureEndByName(pipe, oStructure.Name) = True Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Finds the min point for the pipe accounting for padding.
    ''' </summary>
    ''' <param name="pipe">Pipe used to find min point.</param>
    ''' <param name="paddingValue">Amount of padding needed to obtain the min point for the pipe.</param>
    ''' <returns>A point3d object representing the min point.</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetMinPoint(ByVal pipe As AeccPipe, ByVal paddingValue As Double) As Point3d
        Dim minX As Double
        ' Padding is applied on every side and Z is fixed at 0. For a start at (10,20), an end at
        ' (5,30) and a padding of 2, this gives (3,18) and GetMaxPoint gives (12,32).
        If pipe.StartPoint.X < pipe.EndPoint.X Then minX = pipe.StartPoint.X - paddingValue Else minX = pipe.EndPoint.X - paddingValue
        Dim minY As Double
        If pipe.StartPoint.Y < pipe.EndPoint.Y Then minY = pipe.StartPoint.Y - paddingValue Else minY = pipe.EndPoint.Y - paddingValue
        Return New Point3d(minX, minY, 0.0)
    End Function

    ''' <summary>
    ''' Finds the max point for the pipe accounting for padding.
    ''' </summary>
    ''' <param name="pipe">Pipe used to find max point.</param>
    ''' <param name="paddingValue">Amount of padding needed to obtain the max point for the pipe.</param>
    ''' <returns>A point3d object representing the max point.</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetMaxPoint(ByVal pipe As AeccPipe, ByVal paddingValue As Double) As Point3d
        Dim maxX As Double
        If pipe.StartPoint.X > pipe.EndPoint.X Then maxX = pipe.StartPoint.X + paddingValue Else maxX = pipe.EndPoint.X + paddingValue
        Dim maxY As Double
        If pipe.StartPoint.Y > pipe.EndPoint.Y Then maxY = pipe.StartPoint.Y + paddingValue Else maxY = pipe.EndPoint.Y + paddingValue
        Return New Point3d(maxX, maxY, 0.0)
    End Function

    ''' <summary>
    ''' Gets the pipe's run name obtained from xdata.
    ''' </summary>
    ''' <param name="pipe">Pipe used to find the pipe run name.</param>
    ''' <returns>Returns the pipe's run name.</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetPipeRunName(ByVal pipe As AeccPipe) As String
        Dim pipeRunName As String = ""
        Dim xDataTypeArray As Object = Nothing
        Dim xDataValueArray As Object = Nothing
        pipe.GetXData("runname", xDataTypeArray, xDataValueArray)
        ' In XData arrays element 0 is the application name record, so the run name is the first
        ' value after it. With no XData, "" is returned.
        If xDataValueArray IsNot Nothing AndAlso UBound(xDataValueArray) > 0 Then
            pipeRunName = xDataValueArray(1).ToString()
        End If
        Return pipeRunName
    End Function

    ''' <summary>
    ''' Gets the value of a pipe's udp for dataset tables.
    ''' </summary>
    ''' <param name="pipe">Pipe to be used.</param>
    ''' <param name="udp">The udp description to be searched.</param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetUDP(ByVal pipe As AeccPipe,
                           ByRef udp As String) As String
        Try
            Dim aeccPDR As AeccPartDataRecord = pipe.PartDataRecord

            Dim dataFieldz As PartDataFieldInfo = GetContextByDescription(pipe, udp)

            ' Any failure, whether an unmatched description, a missing context or a Nothing tag,
            ' becomes "Not Set". A stored value of "Not Set" cannot be told apart from that.
            Dim retVal As Object = aeccPDR.FindByContext(dataFieldz.Context).Tag

            Return retVal.ToString()
        Catch
            Return "Not Set"
        End Try
    End Function

    ''' <summary>
    ''' Gets the value for a pipe's flow data element.
    ''' </summary>
    ''' <param name="pipe">Pipe to be used.</param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetFlowRate(ByVal pipe As AeccPipe) As Double
        Dim oIDptr As ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(pipe)
        ' The pipe is opened for read through the caller's transaction, since none is started
        ' here; the value is only read.
        Dim oPipe As Pipe = oIDptr.GetObject(OpenMode.ForRead)
        Return oPipe.FlowRate
    End Function

    ''' <summary>
    ''' Sets the udp value for a given pipe.
    ''' </summary>
    ''' <param name="pipe">Pipe to be changed.</param>
    ''' <param name="udpDesc">Udp description used to find the value to change.</param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function SetUDP(ByVal pipe As AeccPipe,
                           ByRef udpDesc As String,
                           ByVal udpValue As String) As Boolean

        If udpValue Is Nothing Then udpValue = ""

        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim oIDptr As ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(pipe)
        Dim oPipe As Pipe = oIDptr.GetObject(OpenMode.ForWrite)

        Dim pdr As PartDataRecord = oPipe.PartData
        Try
            Dim pdfInfo As PartDataFieldInfo = GetContextByDescription(pipe, udpDesc)
            ' The field is looked up by its cached Name, not by its description.
            pdr.GetDataFieldBy(pdfInfo.Name).Value = udpValue
            oPipe.PartData = pdr
            Return True
        Catch
            Try
                ' If the field cannot be set, a new one is appended under the description at the
                ' end of the record, then the lookup and write are retried. False and a
                ' command-line message result only when both attempts fail.
                pipe.PartDataRecord.Append(udpDesc, pipe.PartDataRecord.Count)
                pdr = oPipe.PartData
                Dim pdfInfo As PartDataFieldInfo = GetContextByDescription(pipe, udpDesc)
                pdr.GetDataFieldBy(pdfInfo.Name).Value = udpValue
                oPipe.PartData = pdr
                Return True
            Catch
                Util.Print_To_Command_Line(Environment.NewLine & "Could not set the UDP value for " & oPipe.Name)
                Return False
            End Try
        End Try

    End Function

    ''' <summary>
    ''' Returns true if the given structure is the pipe's start structure and is not Nothing.
    ''' </summary>
    ''' <param name="pipe">Pipe to check.</param>
    ''' <param name="structureName">Structure's name to check.</param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function IsStructureStartByName(ByVal pipe As AeccPipe, ByRef structureName As String) As Boolean
        If pipe.StartStructure Is Nothing Then Return False
        ' Names are compared as plain strings, and a missing structure gives False rather than an
        ' exception.
        Return pipe.StartStructure.Name = structureName
    End Function
    ''' <summary>
    ''' Returns true if the given structure is the pipe's end structure and is not Nothing.
    ''' </summary>
    ''' <param name="pipe">Pipe to check.</param>
    ''' <param name="structureName">Structure's name to check.</param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension()>
    Public Function IsStructureEndByName(ByVal pipe As AeccPipe, ByRef structureName As String) As Boolean
        If pipe.EndStructure Is Nothing Then Return False
        Return pipe.EndStructure.Name = structureName
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetManningsValue(pipe As AeccPipe) As Double
        Try
            Dim aeccNotFoundDataField As AeccPartDataField = pipe.PartDataRecord().Find("ACMan")
            Dim resultDouble As Double = 0
            ' TryParse uses the current culture. A missing field, a non-numeric tag or any error
            ' all return 0, so 0 also means "not found".
            If Double.TryParse(aeccNotFoundDataField.Tag.ToString(), resultDouble) Then
                Return resultDouble
            End If
        Catch ex As Exception

        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Cache for concurrent GetContextByDescription calls
    ''' </summary>
    ''' <returns></returns>
    Public Property DescriptionToContext As Dictionary(Of String, PartDataFieldInfo)
        Get
            Return _DescriptionToContext
        End Get
        Set
            ' Assigning Nothing empties the cache, and the next lookup creates a new dictionary.
            _DescriptionToContext = Value
        End Set
    End Property
    <System.Runtime.CompilerServices.Extension()>
    Public Sub ResizeByInnerDiaOrWidthViaSwapPart(pipeCOM As AeccPipe, dInnerDiaOrWidth As Double, bUseClosestSize As Boolean, Optional dInnerHeight As Double = 0)

        DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - starting ")
        DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - Pipe:" & pipeCOM.Name & " new diam:" & dInnerDiaOrWidth.ToString & "  UseClosest:" & bUseClosestSize.ToString)

        Using trans As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
            Dim part As New PipeNetworkPartValues(True)
            Dim sGuid As String = pipeCOM.PartFamily.Guid
            DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - pipe part info: ObjectID:" & pipeCOM.PartFamily.ObjectID.ToString & " GUID:" & sGuid)

            Dim civilDoc As CivilDocument = CivilApplication.ActiveDocument
            If pipeCOM.SweptShape <> AeccSweptShape.eShapeBox Then
                DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - attempting managed swap with sweptshape <> 3 ")
                Dim oIDptrB As ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(pipeCOM)
                Dim oPipeB As Pipe = oIDptrB.GetObject(OpenMode.ForWrite)
                Dim prtfam As Object = pipeCOM.GetType.InvokeMember("PartFamily", Reflection.BindingFlags.GetProperty, Nothing, pipeCOM, {})
                Dim bprtfam As AeccPartFamily = pipeCOM.PartFamily
                DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - Bprtfam:" & bprtfam.Name & " : " & bprtfam.ToString & " GUID:" & bprtfam.Guid.ToString)
                Dim prtfamObjId As ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(bprtfam)
                DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - Bprtfam:" & prtfamObjId.ToString)

                part.GetPartSizeIdByInnerDiameter(prtfamObjId, dInnerDiaOrWidth, "LARGER")
                Dim partFamilyObjId As ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(prtfam)
                DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - prtfam:" & partFamilyObjId.ToString & " GUID:" & prtfam.Guid.ToString)

                ' On this path the size is always chosen as "LARGER", so bUseClosestSize has no
                ' effect. It is honoured only by the COM resize further down.
                Dim partsizeObjId As ObjectId = part.GetPartSizeIdByInnerDiameter(partFamilyObjId, dInnerDiaOrWidth, "LARGER")
                DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - partSizeObjId:" & partsizeObjId.ToString)

                Dim pipePrtSize As PartSize = TryCast(partsizeObjId.GetObject(OpenMode.ForRead), PartSize)
                DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - prtSize:" & pipePrtSize.ToString & " " & pipePrtSize.Name & " ")
                ' The style is read before the swap and written back after it, so the pipe keeps
                ' its style across the size change.
                Dim OldStyleId As ObjectId = CType(oPipeB, Autodesk.Civil.DatabaseServices.Entity).StyleId
                oPipeB.SwapPartFamilyAndSize(partFamilyObjId, partsizeObjId)
                oPipeB.StyleId = OldStyleId

                ' The rule set is taken from the new size's rules style, not kept from the old
                ' part.
                oPipeB.RuleSetStyleId = pipePrtSize.RulesStyleId
                DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - ending ")
                trans.Commit()
                Exit Sub
            ElseIf pipeCOM.SweptShape = AeccSweptShape.eShapeBox And dInnerHeight > 0 Then
                DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - attempting managed swap with sweptshape = 3 ")

                Dim oIDptrB As ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(pipeCOM)
                Dim oPipeB As Pipe = oIDptrB.GetObject(OpenMode.ForWrite)
                Dim prtfamObjId As ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(pipeCOM.GetType.InvokeMember("PartFamily", Reflection.BindingFlags.GetProperty, Nothing, pipeCOM, {}))
                Dim swapItem As PartSizeItem = part.GetPartSizeIdByInnerDiameterAndInnerWidth(prtfamObjId, dInnerHeight, dInnerDiaOrWidth, False)
                If swapItem IsNot Nothing Then
                    Dim pipePrtSize As PartSize = TryCast(swapItem.ObjId.GetObject(OpenMode.ForRead), PartSize)
                    Dim OldStyleId As ObjectId = CType(oPipeB, Autodesk.Civil.DatabaseServices.Entity).StyleId
                    oPipeB.SwapPartFamilyAndSize(swapItem.FamilyObjId, swapItem.ObjId)
                    oPipeB.StyleId = OldStyleId
                    oPipeB.RuleSetStyleId = pipePrtSize.RulesStyleId
                    trans.Commit()
                    DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - ending swept pipe ")
                    ' Exit Sub inside Using still disposes the transaction after the commit.
                    Exit Sub
                End If
            End If
            DebugProc.ddebug(1, "ResizeByInnerDiaOrWidthViaSwapPart - reached COM pipe swap ")

            ' Both branches are the same. The style is saved and restored around
            ' ResizeByInnerDiaOrWidth, and the transaction is committed even though the edit goes
            ' through COM.
            If pipeCOM.SweptShape = AeccSweptShape.eShapeBox Then
                Dim oldStyle As AeccPipeStyle = pipeCOM.Style
                pipeCOM.ResizeByInnerDiaOrWidth(sGuid, dInnerDiaOrWidth, bUseClosestSize)
                pipeCOM.Style = oldStyle
            Else
                Dim oldStyle As AeccPipeStyle = pipeCOM.Style
                pipeCOM.ResizeByInnerDiaOrWidth(sGuid, dInnerDiaOrWidth, bUseClosestSize)
                pipeCOM.Style = oldStyle
            End If
            trans.Commit()
        End Using

    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetPipeDiamterValueForPipeEdit(pipe As AeccPipe) As String

        If pipe.SweptShape = AeccSweptShape.eShapeBox Then
            ' Box sizes read as width "x" height, for example "1.2x0.9". Numbers are formatted in
            ' the current culture.
            Return pipe.InnerDiameterOrWidth.ToString & "x" & pipe.InnerHeight.ToString
        Else
            Return pipe.InnerDiameterOrWidth.ToString
        End If

    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetPipeInnerDepth(ByVal pipe As AeccPipe) As Double

        If pipe.SweptShape = AeccSweptShape.eShapeBox Then
            ' Box pipes report inner height and other shapes report inner diameter, the same
            ' choice GetInvertElevationFromCenterlineElev makes.
            Return pipe.InnerHeight
        Else
            Return pipe.InnerDiameterOrWidth
        End If

    End Function
    ''' <summary>
    ''' This function returns the managed object from the COM pipe object
    ''' </summary>
    ''' <param name="pipeCOM"></param>
    ''' <returns></returns>

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetNETPipe(pipeCOM As AeccPipe) As Pipe
        Dim oIDptr As ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(pipeCOM)
        ' The returned object is open for write and is tied to the caller's transaction.
        Return oIDptr.GetObject(OpenMode.ForWrite)
    End Function


    ''' <summary>
    ''' The angle returned will be between 0 and π, inclusive.
    ''' </summary>
    ''' <param name="pipe">The pipe to calculate the angle from.</param>
    ''' <param name="pipeRef">The reference pipe used to find the angle between.</param>
    ''' <returns>
    ''' Return double.MinValue if there was a failure to find the angle between the pipes.
    ''' </returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetDeflectionAngleBetweenPipes(ByVal pipe As AeccPipe, ByRef pipeRef As AeccPipe) As Double
        Try
            Dim CtoB As Vector3d
            Dim BAx As Vector3d
            Dim sPnt As Point3d = New Point3d(pipeRef.StartPoint.X, pipeRef.StartPoint.Y, 0)
            Dim ePnt As Point3d = New Point3d(pipeRef.EndPoint.X, pipeRef.EndPoint.Y, 0)
            Dim sPntMy As Point3d = New Point3d(pipe.StartPoint.X, pipe.StartPoint.Y, 0)
            Dim ePntMy As Point3d = New Point3d(pipe.EndPoint.X, pipe.EndPoint.Y, 0)
            ' Both vectors point from the higher end to the lower end in plan, with Z flattened to
            ' 0. A pipe with equal end elevations is taken as running from start to end.
            If pipeRef.StartPoint.Z < pipeRef.EndPoint.Z Then CtoB = sPnt - ePnt Else CtoB = ePnt - sPnt
            If pipe.StartPoint.Z < pipe.EndPoint.Z Then BAx = sPntMy - ePntMy Else BAx = ePntMy - sPntMy
            ' The polyline is used only for its Normal. A new polyline's normal is the world Z
            ' axis, so the angle is measured about a fixed plan axis.
            Using pLine As Polyline = New Polyline()
                pLine.AddVertexAt(pLine.NumberOfVertices, If(pipeRef.StartPoint.Z < pipeRef.EndPoint.Z, ePnt.ToPoint2d(), sPnt.ToPoint2d()), 0, 0, 0)
                pLine.AddVertexAt(pLine.NumberOfVertices, If(pipeRef.StartPoint.Z < pipeRef.EndPoint.Z, sPnt.ToPoint2d(), ePnt.ToPoint2d()), 0, 0, 0)
                Dim angleBetween As Double = BAx.GetAngleTo(CtoB, pLine.Normal)
                Return angleBetween
            End Using
        Catch ex As Exception
        End Try
        ' Double.MinValue is a failure sentinel, and callers must test for it before treating the
        ' value as an angle.
        Return Double.MinValue
    End Function


    ''' <summary>
    ''' The angle returned will be between 0 and π, inclusive.
    ''' </summary>
    ''' <param name="pipe">The pipe to calculate the angle from.</param>
    ''' <param name="startPt">Start point of the reference direction.</param>
    ''' <param name="endPt">End point of the reference direction.</param>
    ''' <returns>
    ''' Return double.MinValue if there was a failure to find the angle.
    ''' </returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetDeflectionAngleByPoints(ByVal pipe As AeccPipe, ByVal startPt As Point3d, ByVal endPt As Point3d) As Double
        Try
            ' The reference vector points from endPt back toward startPt.
            Dim CtoB As Vector3d = startPt - endPt
            Using pLine As Polyline = New Polyline()
                pLine.AddVertexAt(pLine.NumberOfVertices, startPt.ToPoint2d(), 0, 0, 0)
                pLine.AddVertexAt(pLine.NumberOfVertices, endPt.ToPoint2d(), 0, 0, 0)
                ' Straight pipes use the same higher-to-lower plan vector as
                ' GetDeflectionAngleBetweenPipes. Curved pipes take their direction points from
                ' GetCurvePipeTestDirectionPoints.
                If pipe.Radius.ApproximatelyEquals(0) Then
                    Dim sPntMy As Point3d = New Point3d(pipe.StartPoint.X, pipe.StartPoint.Y, 0)
                    Dim ePntMy As Point3d = New Point3d(pipe.EndPoint.X, pipe.EndPoint.Y, 0)
                    Dim BAx As Vector3d = If(pipe.StartPoint.Z < pipe.EndPoint.Z, sPntMy - ePntMy, ePntMy - sPntMy)
                    Dim angleBetween As Double = BAx.GetAngleTo(CtoB, pLine.Normal)
                    Return angleBetween
                Else
                    Dim StartRefPt As Point2d
                    Dim EndRefPt As Point2d
                    GetCurvePipeTestDirectionPoints(pipe, StartRefPt, EndRefPt)
                    Dim angleBetween As Double = (StartRefPt.ToPoint3d() - EndRefPt.ToPoint3d()).GetAngleTo(CtoB, pLine.Normal)
                    Return angleBetween
                End If
            End Using
        Catch ex As Exception
        End Try
        Return Double.MinValue
    End Function

    ''' <summary>
    ''' <para>
    ''' This function is to be used only when pipe.Radius != 0.
    ''' Builds an arc from the pipe's lower end through the pipe's midpoint and computes a polar point from the arc's start.
    ''' </para>
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub GetCurvePipeTestDirectionPoints(ByVal pipe As AeccPipe, ByRef startPt As Point2d, ByRef endPt As Point2d)
        ' The managed pipe is opened for write, so an open transaction is required.
        Dim civPipe As Pipe = GetNETPipe(pipe)
        Using halfHalfArc As CircularArc2d = New CircularArc2d(If(pipe.StartPoint.Z < pipe.EndPoint.Z,
                                                civPipe.StartPoint.ToPoint2d(),
                                                civPipe.EndPoint.ToPoint2d()),
                                                civPipe.GetPointAtParam((civPipe.EndParam - civPipe.StartParam) / 2).ToPoint2d(),
                                                If(civPipe.StartPoint.Z < civPipe.EndPoint.Z,
                                                civPipe.EndPoint.ToPoint2d(),
                                                civPipe.StartPoint.ToPoint2d()))

            Dim arcOrig As Point3d = halfHalfArc.StartPoint.ToPoint3d()
            Dim arcAngle As Double = halfHalfArc.StartAngle
            modGLOBAL.PolarPoint(arcOrig, arcAngle, 1).ToPoint2d()
        End Using
    End Sub
End Module
