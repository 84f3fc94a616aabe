Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Module PipeExtensions

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetStructurePt(pipe As Pipe, pipeEnd As Autodesk.Civil.DatabaseServices.ConnectorPositionType,
                                   locationPt As PipeEndLocation, ByRef isNullStructure As Boolean) As Point3d
        'Extension: Returns the start or end point of the pipe. The point location can be either the center of the upper-most opening or the points where all opening centers intersect.
        'pipe: The extened pipe
        'pipeEnd: Flag whether to obtain the start or end point, based on the type ENUM
        'locationPt: Flag whether to return the center of upper-most opening or the intersection of all openings, based on the type ENUM
        'isNullStructure: Boolean that flags whether the connecting part is a null structure. True means the connecting part is a null structure.

        Dim subtractPoint As Double = 0
        ' OuterCrown passes an offset of 0.0001 on to AdjustEndpoint; every other location passes
        ' zero.
        If locationPt = PipeEndLocation.OuterCrown Then subtractPoint = 0.0001

        ' Reset first so the caller sees False whenever no structure gets inspected.
        isNullStructure = False
        ' A Z of Double.MinValue marks that no point was found. It is returned when the location
        ' is not OuterCrown and there is no start structure, nor an end structure for the end point.
        Dim newPt As Point3d = New Point3d(0, 0, Double.MinValue)
        ' This branch runs whenever a start structure is attached, for either requested end, or
        ' when an end structure is attached and a non-OuterCrown end point is requested.
        If pipe.StartStructureId <> ObjectId.Null OrElse (pipeEnd <> ConnectorPositionType.Start AndAlso locationPt <> PipeEndLocation.OuterCrown AndAlso pipe.EndStructureId <> ObjectId.Null) Then
            'Get line segment  Pipe connected to a structure
            Dim localDb As Database = AcApp.DocumentManager.MdiActiveDocument.Database
            Using acTrans = localDb.TransactionManager.StartTransaction
                ' Opened for write so AdjustEndpoint can change the pipe inside this transaction.
                Dim acPipe As Pipe = TryCast(acTrans.GetObject(pipe.ObjectId, OpenMode.ForWrite), Pipe)
                acPipe.AdjustEndpoint(pipeEnd, locationPt, subtractPoint)
                If pipeEnd = ConnectorPositionType.Start Then
                    ' The point is read from the adjusted copy, not from the pipe argument.
                    newPt = acPipe.StartPoint
                    'Start Structure
                    Dim s As [Structure] = TryCast(pipe.StartStructureId.GetObject(OpenMode.ForRead), [Structure])
                    isNullStructure = s.PartType = PartType.NullStructure
                Else
                    newPt = acPipe.EndPoint
                    ' The end structure may be absent; isNullStructure then stays False.
                    If pipe.EndStructureId <> ObjectId.Null Then
                        'End Structure
                        Dim s As [Structure] = TryCast(pipe.EndStructureId.GetObject(OpenMode.ForRead), [Structure])
                        isNullStructure = s.PartType = PartType.NullStructure
                    End If
                End If
            End Using
        ElseIf locationPt = PipeEndLocation.OuterCrown Then
            If pipeEnd = ConnectorPositionType.Start Then
                ' With no start structure, OuterCrown returns the endpoints of the pipe unchanged.
                newPt = pipe.StartPoint
            Else
                newPt = pipe.EndPoint
                If pipe.EndStructureId <> ObjectId.Null Then
                    'End Structure
                    Dim s As [Structure] = TryCast(pipe.EndStructureId.GetObject(OpenMode.ForRead), [Structure])
                    isNullStructure = s.PartType = PartType.NullStructure
                End If
            End If
        End If

        Return newPt
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetProperties(oPipe As Pipe) As ResultBuffer 'Converted to CE Function 20200622
        Dim rb As ResultBuffer = Nothing 'Initiate what will become our Result Buffer
        rb = New ResultBuffer

        ' Every public property of the runtime pipe type becomes a name/value pair, in reflection
        ' order.
        For Each prop As System.Reflection.PropertyInfo In oPipe.GetType.GetProperties
            ' Indexed properties cannot be read with GetValue(obj, Nothing), so they are skipped.
            If prop.GetIndexParameters().Length > 0 Then
                Continue For
            End If
            ' Matched in lower case, so the case labels below must stay lower case.
            Dim propName As String = prop.Name.ToLower
            Dim osBool As Autodesk.Civil.Runtime.ParamBoolCollection
            Dim osLong As Autodesk.Civil.Runtime.ParamLongCollection
            Dim osDouble As Autodesk.Civil.Runtime.ParamDoubleCollection
            Dim osString As Autodesk.Civil.Runtime.ParamStringCollection
            Dim osPartData As PartDataRecord
            Select Case propName
                Case "paramsdouble"
                    osDouble = prop.GetValue(oPipe, Nothing)
                    Dim j As Integer
                    For j = 0 To osDouble.Count - 1
                        ceResultBuffer.AddDoubleToResult(rb, osDouble(j).DisplayName, osDouble(j).Value)
                    Next
                Case "paramsbool"
                    osBool = prop.GetValue(oPipe, Nothing)
                    Dim j As Integer
                    For j = 0 To osBool.Count - 1
                        ceResultBuffer.AddBooleanToResult(rb, osBool(j).DisplayName, osBool(j).Value)
                    Next
                Case "paramslong"
                    osLong = prop.GetValue(oPipe, Nothing)
                    Dim j As Integer
                    For j = 0 To osLong.Count - 1
                        ' Long parameters are stored as doubles, the same as the double
                        ' parameters.
                        ceResultBuffer.AddDoubleToResult(rb, osLong(j).DisplayName, osLong(j).Value)
                    Next
                Case "paramsstring"
                    osString = prop.GetValue(oPipe, Nothing)
                    Dim j As Integer
                    For j = 0 To osString.Count - 1
                        ceResultBuffer.AddStringToResult(rb, osString(j).DisplayName, osString(j).Value)
                    Next
                Case "partdata"
                    osPartData = prop.GetValue(oPipe, Nothing)
                    ' Part data fields are keyed by their description and always stored as text.
                    For Each fld In osPartData.GetAllDataFields
                        ceResultBuffer.AddStringToResult(rb, fld.Description, fld.Value.ToString)
                    Next
                Case Else
                    ' A getter that throws, or a value whose text is not numeric, is stored as
                    ' "ERROR" so one bad property does not stop the list.
                    Try
                        Dim val = prop.GetValue(oPipe, Nothing)
                        If TypeOf (val) Is Boolean Then
                            ceResultBuffer.AddBooleanToResult(rb, prop.Name, CBool(val))
                        ElseIf TypeOf (val) Is Long Then 'integer in Lisp
                            ceResultBuffer.AddDoubleToResult(rb, prop.Name, CDbl(val))
                        ElseIf TypeOf (val) Is String Then
                            ceResultBuffer.AddStringToResult(rb, prop.Name, CStr(val))
                        ElseIf TypeOf (val) Is Double Then 'Single in Lisp
                            ceResultBuffer.AddDoubleToResult(rb, prop.Name, CDbl(val))
                        ElseIf TypeOf (val) Is Short Then 'only seen "0" as 16-bit signed binary integer
                            ceResultBuffer.AddIntegerToResult(rb, prop.Name, CInt(val))
                        ElseIf TypeOf (val) Is Integer Then 'Only seen "0" as long integer
                            ceResultBuffer.AddIntegerToResult(rb, prop.Name, CInt(val))
                        ElseIf TypeOf (val) Is Point3d Then
                            ceResultBuffer.Add3dPointToResult(rb, prop.Name, val)
                        Else
                            ' Other types go through their text. For example, "1.5" becomes 1.5,
                            ' while an enum name fails CDbl and ends in the Catch.
                            ceResultBuffer.AddDoubleToResult(rb, prop.Name, CDbl(val.ToString))
                        End If

                    Catch ex As Exception
                        ceResultBuffer.AddStringToResult(rb, prop.Name, "ERROR")
                    End Try
            End Select
        Next

        GetProperties = rb
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetHighEndStructure(pipe As Pipe) As [Structure]
        'Extension: Returns the highest structure for a pipe
        'pipe: The extended pipe

        If pipe.StartPoint.Z > pipe.EndPoint.Z Then

            If pipe.StartStructureId <> ObjectId.Null Then
                Return pipe.StartStructureId.GetObject(OpenMode.ForRead, False)
            Else
                Return Nothing 'mostly curb returns
            End If
        Else
            ' The start must be strictly higher; on equal Z this branch returns the end structure.
            If pipe.EndStructureId <> ObjectId.Null Then
                Return pipe.EndStructureId.GetObject(OpenMode.ForRead, False)
            Else
                Return Nothing 'mostly curb returns
            End If
        End If
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetLowEndStructure(pipe As Pipe) As [Structure]
        'Extension: Returns the lowest structure for a pipe
        'pipe: The extended pipe

        If pipe.StartPoint.Z < pipe.EndPoint.Z Then

            If pipe.StartStructureId <> ObjectId.Null Then
                Return pipe.StartStructureId.GetObject(OpenMode.ForRead, False)
            Else
                Return Nothing 'mostly curb returns
            End If
        Else
            ' On equal Z this also returns the end structure, so a flat pipe reports the same
            ' structure as high and low.
            If pipe.EndStructureId <> ObjectId.Null Then
                Return pipe.EndStructureId.GetObject(OpenMode.ForRead, False)
            Else
                Return Nothing 'mostly curb returns
            End If
        End If
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetDeltaAngle(pipe As Pipe) As Double
        'Extension: Returns the change angle of a pipe arc
        'pipe: The extended pipe

        If pipe.Radius.ApproximatelyEquals(0) Then Return Double.MaxValue
        ' Points are ordered from low to high Z so the arc runs from the lower end; only X and Y
        ' are kept.
        Dim lowPoint As Point2d 'Set the lowpoint
        Dim highPoint As Point2d 'Set the highpoint
        Dim currPoint As Point2d 'Set the midpoint
        If pipe.StartPoint.Z < pipe.EndPoint.Z Then
            lowPoint = pipe.StartPoint.ToPoint2d
            ' A third point on the curve lets CircularArc2d fit the arc through three points.
            currPoint = pipe.GetPointAtParam((pipe.EndParam - pipe.StartParam) / 2).ToPoint2d
            highPoint = pipe.EndPoint.ToPoint2d
        Else
            lowPoint = pipe.EndPoint.ToPoint2d
            currPoint = pipe.GetPointAtParam((pipe.EndParam - pipe.StartParam) / 2).ToPoint2d
            highPoint = pipe.StartPoint.ToPoint2d
        End If

        Using arc2d As New CircularArc2d(lowPoint, currPoint, highPoint)
            ' The Arc takes the center and angles from the fitted arc but its radius from
            ' pipe.Radius. It is disposed and never added to a database.
            Using acArc As Autodesk.AutoCAD.DatabaseServices.Arc = New Autodesk.AutoCAD.DatabaseServices.Arc(arc2d.Center.ToPoint3d, pipe.Radius, arc2d.StartAngle, arc2d.EndAngle)
                ' Clockwise gives a positive result and counterclockwise a negative one. A 30°
                ' clockwise bend returns +0.5236 radians.
                Dim dirFactor As Integer = If(arc2d.IsClockWise, 1, -1)
                Return acArc.TotalAngle * dirFactor
            End Using
        End Using
    End Function

End Module
