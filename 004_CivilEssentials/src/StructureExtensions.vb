' Extension methods on Civil 3D structures that dump every readable property into a LISP-style
' result buffer, swap a structure to the part size closest to a diameter, and walk the pipe
' network up or down stream. The walk pairs the public GetPipeSpanWithNullStructures overloads
' with ProcessNextStructure. Each matching pipe is added to a shared result buffer under a
' numbered key. The pipe's next structure is then either recorded as the span's end or, if it is a
' null structure, walked through by recursion. The caller's rsBuffer and currentPipeNum are passed
' by reference and carry the state through the whole walk.
Option Compare Text

Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Reflection
Imports Autodesk.Civil.Runtime

Module StructureExtensions

    ''' <summary>
    ''' The buffer holds the text "StructureProperties", then one list. For each non-indexed public
    ''' property, that list holds the property's name followed by either one text value or a nested
    ''' list of texts.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetProperties(ByVal oStructure As [Structure]) As ResultBuffer
        Dim rsBuffer As ResultBuffer = Nothing
        rsBuffer = New ResultBuffer(New TypedValue(Convert.ToInt32(Autodesk.AutoCAD.Runtime.LispDataType.Text), "StructureProperties"))
        rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin))

        For Each x As PropertyInfo In oStructure.GetType.GetProperties
            Dim p = x.GetIndexParameters
            ' Indexed properties are skipped, since GetValue with no index arguments cannot read
            ' them.
            If p.Length > 0 Then
                Continue For
            End If

            rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, x.Name))
            ' Parameter collections become nested lists of display-name and value pairs. Part data
            ' becomes triples of context string, field name and value.
            Select Case x.Name.ToLower
                Case "paramsdouble"
                    Dim DoubleParams As ParamDoubleCollection = x.GetValue(oStructure, Nothing)
                    rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin))
                    For i = 0 To DoubleParams.Count - 1
                        rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, DoubleParams(i).DisplayName))
                        rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, DoubleParams(i).Value.ToString))
                    Next
                    rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd))
                Case "paramsbool"
                    Dim BoolParams As ParamBoolCollection = x.GetValue(oStructure, Nothing)
                    rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin))
                    For i = 0 To BoolParams.Count - 1
                        rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, BoolParams(i).DisplayName))
                        rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, BoolParams(i).Value.ToString))
                    Next
                    rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd))
                Case "paramslong"
                    Dim LongParams As ParamLongCollection = x.GetValue(oStructure, Nothing)
                    rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin))
                    For i = 0 To LongParams.Count - 1
                        rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, LongParams(i).DisplayName))
                        rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, LongParams(i).Value.ToString))
                    Next
                    rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd))
                Case "paramsstring"
                    Dim StringParams As ParamStringCollection = x.GetValue(oStructure, Nothing)
                    rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin))
                    For i = 0 To StringParams.Count - 1
                        rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, StringParams(i).DisplayName))
                        rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, StringParams(i).Value))
                    Next
                    rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd))
                Case "partdata"
                    Dim partData As PartDataRecord = x.GetValue(oStructure, Nothing)
                    rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin))
                    For Each field As PartDataField In partData.GetAllDataFields
                        rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, field.ContextString))
                        rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, field.Name))
                        rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, field.Value.ToString))
                    Next
                    rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd))
                Case Else
                    Try
                        ' Any other property becomes a single text item: its ToString, "<null>"
                        ' when it is Nothing, or "error" when the getter throws. One failing
                        ' property therefore does not end the dump.
                        Dim GValue = x.GetValue(oStructure, Nothing)
                        If GValue Is Nothing Then
                            rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, "<null>"))
                        Else
                            rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, GValue.ToString))
                        End If
                    Catch ex As Exception
                        rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, "error"))
                    End Try
            End Select
        Next
        ' Closes the outer list opened right after the header text.
        rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd))
        Return rsBuffer
    End Function

    ''' <summary>
    ''' This finds the size in prtsList whose inner diameter is closest ("CLOSE") within the
    ''' structure's current family. It swaps to that size and applies the new size's rules style. If
    ''' no size is found, a message goes to the command line and the structure is left unchanged.
    ''' The structure is modified, so it must be open for write, and sizeId.GetObject needs an
    ''' active transaction.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub ResizeStructure(ByVal oStructure As [Structure], ByRef prtsList As PipeNetworkPartValues, ByVal diameter As Double)
        ' The part family is read through the COM interop object's PartFamily and converted back
        ' into an ObjectId.
        Dim structurePartFamilyId As ObjectId = DBObject.FromAcadObject(TryCast(CType(oStructure, DBObject).AcadObject, Autodesk.AECC.Interop.Pipe.AeccStructure).PartFamily)
        Dim sizeId As ObjectId = prtsList.GetStructurePartSizeIdByInnerDiameter(structurePartFamilyId, diameter, "CLOSE")
        If sizeId <> ObjectId.Null Then
            oStructure.SwapPartFamilyAndSize(structurePartFamilyId, sizeId)
            Dim newPartSize = TryCast(sizeId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Styles.PartSize)
            oStructure.RuleSetStyleId = newPartSize.RulesStyleId
        Else
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(System.Environment.NewLine & "Unable to swap size: " & oStructure.Name & " To: " & diameter.ToString("0.00") & " from: " & oStructure.InnerDiameterOrWidth & System.Environment.NewLine)
        End If
    End Sub

    'Gets the pipes with flow going up or down stream from a structure
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetPipeSpanWithNullStructures(ByVal oStructure As [Structure], ByRef rsBuffer As ResultBuffer, ByRef currentPipeNum As Integer, ByVal isUpStream As Boolean) As ResultBuffer

        ' Only the first matching pipe is keyed with currentPipeNum. Each later matching pipe takes
        ' the next number, and the caller's counter advances with it.
        Dim firstPipeFound As Boolean = True
        For i = 0 To oStructure.ConnectedPipesCount - 1

            ' isUpStream picks pipes flowing into the structure for an upstream walk, or pipes
            ' flowing out of it for a downstream walk.
            If If(isUpStream, oStructure.IsConnectedPipeFlowingIn(i), oStructure.IsConnectedPipeFlowingOut(i)) Then
                Dim pipeId As ObjectId = oStructure.ConnectedPipe(i)
                Dim oPipe = CType(pipeId.GetObject(OpenMode.ForRead), Pipe)
                If Not firstPipeFound Then currentPipeNum += 1
                firstPipeFound = False
                ' The key is written before ProcessNextStructure runs, so pipes beyond null
                ' structures and the span's end structure share this number. For example, starting
                ' at 1 with pipe A into a null structure, then pipe B into manhole M, the keys are
                ' Pipe1=A, Pipe1=B, EndStructure1=M. A second outflowing pipe C at the start then
                ' becomes Pipe2.
                Call ceResultBuffer.AddObjectToResult(rsBuffer, "Pipe" & currentPipeNum, oPipe.ObjectId)
                ProcessNextStructure(oPipe, rsBuffer, currentPipeNum, isUpStream)
            End If
        Next

        Return rsBuffer

    End Function

    'Gets the pipes with flow going up or down stream from a structure towards a second structure
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetPipeSpanWithNullStructures(ByVal oStructure As [Structure], ByVal SecondStructure As [Structure], ByRef rsBuffer As ResultBuffer, ByRef currentPipeNum As Integer, ByVal isUpStream As Boolean) As ResultBuffer

        ' This works like the overload above, but at this first structure only pipes with
        ' SecondStructure at either end count. Past that point, ProcessNextStructure calls the
        ' one-structure overload, so later null structures are walked without this filter.
        Dim firstPipeFound As Boolean = True
        For i = 0 To oStructure.ConnectedPipesCount - 1
            Dim pipeId As ObjectId = oStructure.ConnectedPipe(i)
            Dim oPipe = CType(pipeId.GetObject(OpenMode.ForRead), Pipe)

            If If(isUpStream, oStructure.IsConnectedPipeFlowingIn(i), oStructure.IsConnectedPipeFlowingOut(i)) And (oPipe.EndStructureId = SecondStructure.ObjectId Or oPipe.StartStructureId = SecondStructure.ObjectId) Then
                If Not firstPipeFound Then currentPipeNum += 1
                firstPipeFound = False
                Call ceResultBuffer.AddObjectToResult(rsBuffer, "Pipe" & currentPipeNum, oPipe.ObjectId)
                ProcessNextStructure(oPipe, rsBuffer, currentPipeNum, isUpStream)
            End If
        Next

        Return rsBuffer

    End Function
    ''' <summary>
    ''' The upstream walk follows a pipe's high end and the downstream walk follows its low end. A
    ''' real structure is recorded as the span's end and stops this branch. A null structure
    ''' continues the walk from there, using the same counter and buffer.
    ''' </summary>
    Private Sub ProcessNextStructure(ByRef oPipe As Pipe, ByRef rsBuffer As ResultBuffer, ByRef currentPipeNum As Integer, ByRef isUpStream As Boolean)
        Dim nextStructure As [Structure]
        If isUpStream Then
            nextStructure = oPipe.GetHighEndStructure
        Else
            nextStructure = oPipe.GetLowEndStructure
        End If

        ' A pipe end with no structure ends this branch without adding anything.
        If Not nextStructure = Nothing Then
            If Not nextStructure.PartType = PartType.StructNull Then
                ceResultBuffer.AddObjectToResult(rsBuffer, "EndStructure" & currentPipeNum, nextStructure.ObjectId)
            Else
                GetPipeSpanWithNullStructures(nextStructure, rsBuffer, currentPipeNum, isUpStream)
            End If
        End If
    End Sub

End Module
