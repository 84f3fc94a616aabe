' Reads and changes Civil 3D pipe network structures: it dumps a structure's public properties
' into a LISP-style ResultBuffer, swaps it to the part size a parts-list lookup returns for an
' inner diameter, and walks the network up or down from it collecting pipe and end-structure ids.
' The walk is mutually recursive: GetPipeSpanWithNullStructures records each pipe flowing the
' chosen way, and ProcessNextStructure records that pipe's far structure or, at an end cap, calls
' the single-structure overload again. The buffer and pipe counter are ByRef at every level, so
' all levels append to one buffer and share one numbering. GetObject calls need an active
' transaction.
Imports Autodesk.Civil.Runtime
Imports System.Reflection
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices

Module StructureExtensions
    ''' <summary>
    ''' Returns the text "StructureProperties" followed by one list holding, for every non-indexed
    ''' public property, the property name and then its value. The four Params collections each
    ''' become a nested list of alternating display name and value, PartData becomes a nested list
    ''' of context, name and value triples, and any other property becomes one text item: its
    ''' ToString, "&lt;null&gt;", or "error".
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetProperties(ByVal oStructure As [Structure]) As ResultBuffer

        Dim rsBuffer As ResultBuffer = Nothing
        Dim i As Integer

        rsBuffer = New ResultBuffer(New TypedValue(Convert.ToInt32(Autodesk.AutoCAD.Runtime.LispDataType.Text), "StructureProperties"))
        rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin))

        Dim infoArray As System.Reflection.PropertyInfo() = oStructure.GetType().GetProperties()

        For Each info As System.Reflection.PropertyInfo In infoArray
            ' Indexed properties need arguments to read, so they are skipped entirely, name
            ' included.
            If info.GetIndexParameters.Length > 0 Then Continue For
            rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, info.Name))

            Select Case info.Name.ToLower
                Case "paramsdouble"
                    Dim d As ParamDoubleCollection = info.GetValue(oStructure, Nothing)
                    rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin))
                    For i = 0 To d.Count - 1
                        rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, d(i).DisplayName))
                        rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, d(i).Value.ToString))
                    Next i
                    rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd))

                Case "paramsbool"
                    Dim d As ParamBoolCollection = info.GetValue(oStructure, Nothing)
                    rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin))
                    For i = 0 To d.Count - 1
                        rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, d(i).DisplayName))
                        rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, d(i).Value.ToString))
                    Next i
                    rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd))

                Case "paramslong"
                    Dim d As ParamLongCollection = info.GetValue(oStructure, Nothing)
                    rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin))
                    For i = 0 To d.Count - 1
                        rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, d(i).DisplayName))
                        rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, d(i).Value.ToString))
                    Next i
                    rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd))

                Case "paramsstring"
                    Dim d As ParamStringCollection = info.GetValue(oStructure, Nothing)
                    rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin))
                    For i = 0 To d.Count - 1
                        rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, d(i).DisplayName))
                        rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, d(i).Value))
                    Next i
                    rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd))

                Case "partdata"
                    Dim partDataRec As PartDataRecord = CType(info.GetValue(oStructure, Nothing), PartDataRecord)
                    rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin))
                    ' Each field adds three items, unlike the two per entry of the Params lists,
                    ' so a reader must step by three here.
                    For Each partData As PartDataField In partDataRec.GetAllDataFields
                        rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, partData.ContextString))
                        rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, partData.Name))
                        rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, partData.Value.ToString))
                    Next
                    rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd))

                Case Else
                    ' Only this branch catches exceptions, so a failing getter here adds "error";
                    ' a failure reading a Params collection or PartData escapes to the caller.
                    Try
                        Dim val = info.GetValue(oStructure, Nothing)
                        If val Is Nothing Then
                            rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, "<null>"))
                        Else
                            rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, val.ToString))
                        End If
                    Catch ex As Exception
                        rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, "error"))
                    End Try

            End Select
        Next
        ' Closes the list opened before the loop; each nested list above is closed inside its own
        ' case.
        rsBuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd))
        Return rsBuffer
    End Function

    ''' <summary>
    ''' Swaps the structure to the size the parts list returns for the given inner diameter within
    ''' its current family, then copies that size's rules style onto the structure. The structure
    ''' must be open for write and a transaction active for GetObject. When no size is found nothing
    ''' changes and a message names the structure, the requested diameter with two decimals and its
    ''' current inner diameter or width.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub ResizeStructure(ByVal oStructure As [Structure], ByRef prtsList As PipeNetworkPartValues, ByVal diameter As Double)
        Dim aeccStructure As Autodesk.AECC.Interop.Pipe.AeccStructure
        ' The current part family is read through the COM AeccStructure and then turned back into
        ' an ObjectId for the managed lookup.
        aeccStructure = TryCast(DirectCast(oStructure, DBObject).AcadObject, Autodesk.AECC.Interop.Pipe.AeccStructure)

        Dim oldPartFamily As Object = aeccStructure.PartFamily
        Dim oldPartFamilyId As ObjectId = DBObject.FromAcadObject(oldPartFamily)

        Dim partSizeId As ObjectId = prtsList.GetStructurePartSizeIdByInnerDiameter(oldPartFamilyId, diameter, "CLOSE")

        If partSizeId <> ObjectId.Null Then
            ' The old family id is passed as the target family, so only the size changes.
            oStructure.SwapPartFamilyAndSize(oldPartFamilyId, partSizeId)
            Dim newPartSize = TryCast(partSizeId.GetObject(OpenMode.ForRead), PartSize)
            oStructure.RuleSetStyleId = newPartSize.RulesStyleId
        Else
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            ed.WriteMessage(Environment.NewLine & "Unable to swap size: " & oStructure.Name & " To: " & diameter.ToString("0.00") & " from: " & CStr(oStructure.InnerDiameterOrWidth) & Environment.NewLine)
        End If

    End Sub

    ''' <summary>
    ''' Gets the Pipes connected to a single structure and step by structure returns pipes connected to multiple pipes,. This does not modify the passed in Result Buffer, outputs a single rsBuffer 
    ''' </summary>
    ''' <param name="oStructure">structure that the pipes to be found are connected to</param>
    ''' <param name="rsBuffer">Result buffer to add to</param>
    ''' <param name="isUpStream">Structures have a direction specified by cardinality, true gets upstream pipes, false gets downstream pipes</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPipeSpanWithNullStructures(ByVal oStructure As [Structure], ByRef rsBuffer As ResultBuffer, ByRef currentPipeNum As Integer, ByVal isUpStream As Boolean) As ResultBuffer

        ' The first matching pipe is keyed "Pipe" & currentPipeNum and each later one takes the
        ' next number. With currentPipeNum 3, the first inflowing pipe is Pipe3 and the others
        ' are Pipe4, Pipe5 and so on.
        Dim one = True
        ' Upstream follows pipes flowing into this structure and downstream follows pipes flowing
        ' out; both loops are otherwise alike. Because rsBuffer and currentPipeNum are ByRef, the
        ' caller sees every appended pipe and end structure and the last number used, and the
        ' returned buffer is the same object passed in.
        If isUpStream Then
            For i As Integer = 0 To oStructure.ConnectedPipesCount - 1
                If oStructure.IsConnectedPipeFlowingIn(i) Then
                    If one Then
                        Dim oPipe As Pipe = CType(oStructure.ConnectedPipe(i).GetObject(OpenMode.ForRead), Pipe)
                        ceResultBuffer.AddObjectToResult(rsBuffer, ("Pipe" & currentPipeNum), oPipe.ObjectId)
                        ' The recursion uses the same number, so the structure at this pipe's far
                        ' end is keyed with it, as EndStructure3 after Pipe3.
                        ProcessNextStructure(oPipe, rsBuffer, currentPipeNum, isUpStream)
                        one = False
                    Else
                        If oStructure.IsConnectedPipeFlowingIn(i) Then
                            Dim oPipe As Pipe = CType(oStructure.ConnectedPipe(i).GetObject(OpenMode.ForRead), Pipe)
                            ' Because currentPipeNum is shared, numbers taken inside the first
                            ' pipe's recursion are skipped here: starting at 1, if Pipe1 ends at
                            ' an end cap whose pipes are keyed Pipe1 and Pipe2, this structure's
                            ' next pipe becomes Pipe3.
                            currentPipeNum += 1
                            ceResultBuffer.AddObjectToResult(rsBuffer, ("Pipe" & currentPipeNum), oPipe.ObjectId)
                            ProcessNextStructure(oPipe, rsBuffer, currentPipeNum, isUpStream)
                        End If
                    End If
                End If
            Next
        Else
            ' Same walk as above but toward pipes flowing out, and ProcessNextStructure then takes
            ' each pipe's low end.
            For i As Integer = 0 To oStructure.ConnectedPipesCount - 1
                If oStructure.IsConnectedPipeFlowingOut(i) Then
                    If one Then
                        Dim oPipe As Pipe = CType(oStructure.ConnectedPipe(i).GetObject(OpenMode.ForRead), Pipe)
                        ceResultBuffer.AddObjectToResult(rsBuffer, ("Pipe" & currentPipeNum), oPipe.ObjectId)
                        ProcessNextStructure(oPipe, rsBuffer, currentPipeNum, isUpStream)
                        one = False
                    Else
                        If oStructure.IsConnectedPipeFlowingOut(i) Then
                            Dim oPipe As Pipe = CType(oStructure.ConnectedPipe(i).GetObject(OpenMode.ForRead), Pipe)
                            currentPipeNum += 1
                            ceResultBuffer.AddObjectToResult(rsBuffer, ("Pipe" & currentPipeNum), oPipe.ObjectId)
                            ProcessNextStructure(oPipe, rsBuffer, currentPipeNum, isUpStream)
                        End If
                    End If
                End If
            Next
        End If

        Return rsBuffer

    End Function

    ''' <summary>
    ''' Gets the Pipes connected to a single structure and step by structure returns pipes connected to multiple pipes,. This does not modify the passed in Result Buffer, outputs a single rsBuffer. This direction method should be used if SecondStructure == Nothing 
    ''' </summary>
    ''' <param name="oStructure">structure that the pipes to be found are connected to</param>
    ''' <param name="SecondStructure">Second structure that will shortcircuit the search for pipes in the direction specified, if it is specifing a structure you want to skip, Otherwise (if you want to follow downstream until a structure onto it) it should be specified as Nothing</param>
    ''' <param name="rsBuffer">Result buffer to add to</param>
    ''' <param name="isUpStream">Structures have a direction specified by cardinality, true gets upstream pipes, false gets downstream pipes</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPipeSpanWithNullStructures(ByVal oStructure As [Structure], ByVal SecondStructure As [Structure], ByRef rsBuffer As ResultBuffer, ByRef currentPipeNum As Integer, ByVal isUpStream As Boolean) As ResultBuffer

        ' Same walk as the single-structure overload, but at this first level only pipes with
        ' SecondStructure at either end are taken. The filter does not carry further, since
        ' ProcessNextStructure continues through end caps with the single-structure overload.
        Dim one = True
        If isUpStream Then
            For i As Integer = 0 To oStructure.ConnectedPipesCount - 1
                ' Each connected pipe is opened before its direction is tested, so every pipe at
                ' the structure is read.
                Dim oPipe As Pipe = CType(oStructure.ConnectedPipe(i).GetObject(OpenMode.ForRead), Pipe)
                ' VB And evaluates both operands, so SecondStructure.ObjectId is read for every
                ' connected pipe and SecondStructure must not be Nothing whenever oStructure has
                ' any pipes.
                If oStructure.IsConnectedPipeFlowingIn(i) And (oPipe.EndStructureId = SecondStructure.ObjectId Or oPipe.StartStructureId = SecondStructure.ObjectId) Then
                    If one Then
                        ceResultBuffer.AddObjectToResult(rsBuffer, ("Pipe" & currentPipeNum), oPipe.ObjectId)
                        ProcessNextStructure(oPipe, rsBuffer, currentPipeNum, isUpStream)
                        one = False
                    Else
                        If oStructure.IsConnectedPipeFlowingIn(i) Then
                            currentPipeNum += 1
                            ceResultBuffer.AddObjectToResult(rsBuffer, ("Pipe" & currentPipeNum), oPipe.ObjectId)
                            ProcessNextStructure(oPipe, rsBuffer, currentPipeNum, isUpStream)
                        End If
                    End If
                End If
            Next
        Else
            For i As Integer = 0 To oStructure.ConnectedPipesCount - 1
                Dim oPipe As Pipe = CType(oStructure.ConnectedPipe(i).GetObject(OpenMode.ForRead), Pipe)
                ' Downstream counterpart: a pipe is taken when it flows out and touches
                ' SecondStructure at either end.
                If oStructure.IsConnectedPipeFlowingOut(i) And (oPipe.EndStructureId = SecondStructure.ObjectId Or oPipe.StartStructureId = SecondStructure.ObjectId) Then
                    If one Then
                        ceResultBuffer.AddObjectToResult(rsBuffer, ("Pipe" & currentPipeNum), oPipe.ObjectId)
                        ProcessNextStructure(oPipe, rsBuffer, currentPipeNum, isUpStream)
                        one = False
                    Else
                        If oStructure.IsConnectedPipeFlowingOut(i) Then
                            currentPipeNum += 1
                            ceResultBuffer.AddObjectToResult(rsBuffer, ("Pipe" & currentPipeNum), oPipe.ObjectId)
                            ProcessNextStructure(oPipe, rsBuffer, currentPipeNum, isUpStream)
                        End If
                    End If
                End If
            Next
        End If

        Return rsBuffer

    End Function

    ''' <summary>
    ''' Continues the walk past one pipe: upstream uses the pipe's high end and downstream its low
    ''' end. A structure that is not an end cap ends this branch and is recorded as "EndStructure"
    ''' with the pipe's number; an end cap is not recorded and the walk restarts from it with the
    ''' shared buffer and counter.
    ''' </summary>
    Private Sub ProcessNextStructure(ByRef oPipe As Pipe, ByRef rsBuffer As ResultBuffer, ByRef currentPipeNum As Integer, ByRef isUpStream As Boolean)
        'Grab next structure and call function again
        Dim oCurrentExtructureLocal As [Structure]

        If isUpStream Then
            oCurrentExtructureLocal = oPipe.GetHighEndStructure()
        Else
            oCurrentExtructureLocal = oPipe.GetLowEndStructure()
        End If

        ' When no structure comes back for that end, the branch ends with no EndStructure entry
        ' for this pipe's number.
        If oCurrentExtructureLocal <> Nothing Then
            If oCurrentExtructureLocal.PartType <> PartType.EndCap Then
                ceResultBuffer.AddObjectToResult(rsBuffer, ("EndStructure" & currentPipeNum), oCurrentExtructureLocal.ObjectId)
            Else
                Call GetPipeSpanWithNullStructures(oCurrentExtructureLocal, rsBuffer, currentPipeNum, isUpStream)
            End If
        End If
    End Sub

End Module
