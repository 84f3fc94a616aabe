' Extension methods on Civil 3D pipes that read pipe geometry and attached structures.
' GetStructurePt finds a connection point for one pipe end and flags whether the structure there
' is a null structure. Where it adjusts the endpoint, it does so inside a transaction that is
' never committed. GetProperties flattens a pipe's reflected properties and part parameters into a
' ResultBuffer through the ceResultBuffer helpers. The high-end and low-end lookups and
' GetDeltaAngle compare the Z values of the start and end points to orient the pipe. Structure
' lookups go through ObjectId.GetObject, so they need an open transaction.
Option Compare Text

Imports System.Reflection
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.Runtime
Imports Autodesk.AutoCAD.Geometry

Friend Module PipeExtensions

    ''' <summary>
    '''     Gets the StructurePt from a pipe.  It uses the pipeEnd and the locationPt enums
    '''     to work out the Pt.
    ''' </summary>
    ''' <returns>Point3d</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetStructurePt(pipe As Pipe, pipeEnd As Autodesk.Civil.DatabaseServices.ConnectorPositionType, locationPt As Autodesk.Civil.DatabaseServices.PipeEndLocation, ByRef isNullStructure As Boolean) As Point3d
        ' Only an EndOfPipe request passes 0.0001 to AdjustEndpoint as its offset; the other
        ' locations pass zero.
        Dim pipeStartEndOffset = 0.0
        If locationPt = PipeEndLocation.EndOfPipe Then pipeStartEndOffset = 0.0001

        isNullStructure = False

        ' A Z of Double.MinValue means no point was found. This is returned when locationPt is not
        ' EndOfPipe and the pipe has no start structure, nor an end structure for the end point.
        Dim structurePt As New Point3d(0, 0, Double.MinValue)

        ' The branch runs when a start structure is attached, for either end, or when an end
        ' structure is attached and a non-EndOfPipe end point is asked for.
        If pipe.StartStructureId <> ObjectId.Null OrElse (pipeEnd <> ConnectorPositionType.Start AndAlso locationPt <> PipeEndLocation.EndOfPipe AndAlso pipe.EndStructureId <> ObjectId.Null) Then
            ' The transaction is disposed without Commit, so the AdjustEndpoint change on the
            ' write-opened pipe is rolled back. The point is read while the adjustment is in
            ' effect, and the pipe is left as it was.
            Using tr As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                Dim op As Pipe = TryCast(tr.GetObject(pipe.ObjectId, OpenMode.ForWrite), Pipe)
                op.AdjustEndpoint(pipeEnd, locationPt, pipeStartEndOffset)

                If pipeEnd = ConnectorPositionType.Start Then
                    structurePt = op.StartPoint

                    ' A Start request can only reach this branch when a start structure exists,
                    ' because the second half of the condition excludes Start. No null check is
                    ' needed here.
                    Dim ts As [Structure] = TryCast(pipe.StartStructureId.GetObject(OpenMode.ForRead), [Structure])
                    isNullStructure = ts.PartType = PartType.NullStructure
                Else
                    structurePt = op.EndPoint

                    ' This branch may have been entered because of the start structure alone, so
                    ' the end structure can still be missing; isNullStructure then stays False.
                    If pipe.EndStructureId <> ObjectId.Null Then
                        Dim ts As [Structure] = TryCast(pipe.EndStructureId.GetObject(OpenMode.ForRead), [Structure])
                        isNullStructure = ts.PartType = PartType.NullStructure
                    End If
                End If

                tr.Dispose()
            End Using
        ElseIf locationPt = PipeEndLocation.EndOfPipe Then
            If pipeEnd = ConnectorPositionType.Start Then
                structurePt = pipe.StartPoint
            Else
                structurePt = pipe.EndPoint

                If pipe.EndStructureId <> ObjectId.Null Then
                    Dim ts As [Structure] = TryCast(pipe.EndStructureId.GetObject(OpenMode.ForRead), [Structure])
                    isNullStructure = ts.PartType = PartType.NullStructure
                End If
            End If
        End If

        Return structurePt
    End Function

    ''' <summary>
    '''     Gets a result buffer containing all the properties and there values
    '''     from the input Pipe.
    ''' </summary>
    ''' <param name="oPipe">
    '''     Civil 3d Pipe.
    ''' </param>
    ''' <returns>
    '''     Returns a Result, if any, containing all the properties and there values
    '''     from the input Pipe.
    ''' </returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetProperties(oPipe As Pipe) As ResultBuffer
        Dim i As Integer
        Dim pTypes As PropertyInfo()
        Dim ipT As PropertyInfo

        Dim retBuff As ResultBuffer = Nothing

        retBuff = New ResultBuffer

        ' Every public property of the runtime type is visited, and each adds zero or more
        ' name/value entries to the buffer.
        pTypes = oPipe.GetType.GetProperties()

        For Each ipT In pTypes

            Dim indexParams As Object() = ipT.GetIndexParameters()

            ' Indexed properties need arguments that GetValue is not given here, so they are
            ' skipped.
            If indexParams.Length > 0 Then Continue For

            ' these object seem to error under certain conditions so it must come first

            Select Case ipT.Name.ToLower
                ' Each parameter collection expands to one entry per item, named by DisplayName.
                ' These cases sit outside the Try, so a failure here propagates to the caller.
                Case "paramsdouble"
                    Dim ps As ParamDoubleCollection

                    ps = CType(ipT.GetValue(oPipe, Nothing), ParamDoubleCollection)

                    For i = 0 To ps.Count - 1
                        ceResultBuffer.AddDoubleToResult(retBuff, ps(i).DisplayName, ps(i).Value)
                    Next
                Case "paramsbool"
                    Dim ps As ParamBoolCollection

                    ps = CType(ipT.GetValue(oPipe, Nothing), ParamBoolCollection)

                    For i = 0 To ps.Count - 1
                        ceResultBuffer.AddBooleanToResult(retBuff, ps(i).DisplayName, ps(i).Value)
                    Next
                ' Long parameters are stored through the double helper, the same as the double
                ' collection.
                Case "paramslong"
                    Dim ps As ParamLongCollection

                    ps = CType(ipT.GetValue(oPipe, Nothing), ParamLongCollection)

                    For i = 0 To ps.Count - 1
                        ceResultBuffer.AddDoubleToResult(retBuff, ps(i).DisplayName, ps(i).Value)
                    Next
                Case "paramsstring"
                    Dim ps As ParamStringCollection

                    ps = CType(ipT.GetValue(oPipe, Nothing), ParamStringCollection)

                    For i = 0 To ps.Count - 1
                        ceResultBuffer.AddStringToResult(retBuff, ps(i).DisplayName, ps(i).Value)
                    Next
                ' Each part data field is written as a string keyed by its Description, whatever
                ' the field's value type.
                Case "partdata"
                    Dim oPDR As PartDataRecord
                    oPDR = CType(ipT.GetValue(oPipe, Nothing), PartDataRecord)

                    For Each pdf As Autodesk.Civil.DatabaseServices.PartDataField In oPDR.GetAllDataFields
                        ceResultBuffer.AddStringToResult(retBuff, pdf.Description, pdf.Value.ToString)
                    Next
                Case Else
                    ' Any failure reading or converting the value records the string ERROR under
                    ' the property name instead of stopping the loop. This includes a Nothing
                    ' value reaching ToString.
                    Try

                        Dim tmp As Object
                        tmp = ipT.GetValue(oPipe, Nothing)

                        If TypeOf tmp Is Boolean Then
                            ceResultBuffer.AddBooleanToResult(retBuff, ipT.Name, CType(tmp, Boolean))
                        ElseIf TypeOf tmp Is Long Then
                            ceResultBuffer.AddDoubleToResult(retBuff, ipT.Name, CType(tmp, Long))
                        ElseIf TypeOf tmp Is String Then
                            ceResultBuffer.AddStringToResult(retBuff, ipT.Name, CType(tmp, String))
                        ElseIf TypeOf tmp Is Double Then
                            ceResultBuffer.AddDoubleToResult(retBuff, ipT.Name, CType(tmp, Double))
                        ElseIf TypeOf tmp Is Short Then
                            ' Short is widened to Integer and shares the integer helper.
                            ceResultBuffer.AddIntegerToResult(retBuff, ipT.Name, CType(tmp, Integer))
                        ElseIf TypeOf tmp Is Integer Then
                            ceResultBuffer.AddIntegerToResult(retBuff, ipT.Name, CType(tmp, Integer))
                        ElseIf TypeOf tmp Is Point3d Then
                            ceResultBuffer.Add3dPointToResult(retBuff, ipT.Name, tmp)
                        Else
                            ' Other types are parsed from their text, so an enum or object whose
                            ' text is not numeric throws and falls to the catch.
                            ceResultBuffer.AddDoubleToResult(retBuff, ipT.Name, CDbl(tmp.ToString))
                        End If

                    Catch ex As Exception
                        ceResultBuffer.AddStringToResult(retBuff, ipT.Name, "ERROR")
                    End Try

            End Select
        Next

        Return retBuff
    End Function

    ''' <summary>
    ''' Picks the end with the greater Z, and on a tie the end structure wins. If the higher end has
    ''' no structure, Nothing is returned rather than the other end's structure. For example, start
    ''' Z 12.0 and end Z 10.5 returns the start structure.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetHighEndStructure(pipe As Pipe) As [Structure]

        If (pipe.StartPoint.Z > pipe.EndPoint.Z) Then
            If (pipe.StartStructureId <> ObjectId.Null) Then
                Return pipe.StartStructureId.GetObject(OpenMode.ForRead, False)
            Else
                Return Nothing
            End If
        ElseIf (pipe.EndStructureId <> ObjectId.Null) Then
            Return pipe.EndStructureId.GetObject(OpenMode.ForRead, False)
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Mirrors the high-end lookup with the comparison reversed. Equal Z values also resolve to the
    ''' end structure, so for a level pipe both lookups return the same structure.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetLowEndStructure(pipe As Pipe) As [Structure]

        If (pipe.StartPoint.Z < pipe.EndPoint.Z) Then

            If (pipe.StartStructureId <> ObjectId.Null) Then
                Return pipe.StartStructureId.GetObject(OpenMode.ForRead, False)
            Else
                Return Nothing
            End If

        ElseIf (pipe.EndStructureId <> ObjectId.Null) Then
            Return pipe.EndStructureId.GetObject(OpenMode.ForRead, False)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns a signed swept angle for a curved pipe, found from the plan view only.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetDeltaAngle(pipe As Pipe) As Double

        ' A radius of about zero marks a straight pipe, reported with Double.MaxValue as a
        ' sentinel rather than an angle.
        If (pipe.Radius.ApproximatelyEquals(0)) Then
            Return Double.MaxValue
        End If

        ' The 2d arc is fitted through three plan points ordered from the lower end to the higher
        ' end. The middle point is taken at half the parameter span, so the arc's direction
        ' depends on which end is lower.
        Using circArc As New CircularArc2d(If(pipe.StartPoint.Z < pipe.EndPoint.Z, pipe.StartPoint.ToPoint2d, pipe.EndPoint.ToPoint2d),
                                           pipe.GetPointAtParam((pipe.EndParam - pipe.StartParam) / 2.0).ToPoint2d,
                                           If(pipe.StartPoint.Z < pipe.EndPoint.Z, pipe.EndPoint.ToPoint2d, pipe.StartPoint.ToPoint2d))

            Using arc As New Arc(circArc.Center.ToPoint3d, pipe.Radius, circArc.StartAngle, circArc.EndAngle)
                ' The magnitude comes from the Arc's TotalAngle and the sign from the fitted arc's
                ' direction: positive when the low-to-high sweep is clockwise, negative otherwise.
                Dim sign = If(circArc.IsClockWise, 1, -1)
                Return arc.TotalAngle * sign
            End Using
        End Using

    End Function

End Module
