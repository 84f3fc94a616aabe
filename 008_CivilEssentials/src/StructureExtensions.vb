' Collects information about Civil 3D structures for a LISP-style ResultBuffer: it dumps a
' structure's properties, swaps a structure to a part size matched by inner diameter, and walks
' pipe runs from a structure. The span walkers and ProcessNextStructure call each other
' recursively. Each pipe flowing in the chosen direction gets a "Pipe" label, and its far
' structure is then found. Null structures are walked through until a real structure ends the
' span, which is labelled "EndStructure" with the same number. The buffer and the pipe counter are
' passed by reference, so every level of that recursion appends to one buffer and advances one
' number.
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports LispDataType = Autodesk.AutoCAD.Runtime.LispDataType

Module StructureExtensions
    ''' <summary>
    ''' Reflects over the public properties of the structure's runtime type and writes a flat
    ''' buffer: the header text, then ListBegin, then each property's name followed by one text
    ''' value or a nested sub-list, then ListEnd. Every value goes out as text, so a LISP reader
    ''' gets numbers and booleans as strings.
    ''' </summary>
    Public Function GetProperties(oStructure As [Structure]) As ResultBuffer
        Dim rsBuffer As ResultBuffer = Nothing

        ' The header text is added before the ListBegin, so it sits outside the list as a separate
        ' top-level item.
        rsBuffer = New ResultBuffer(New TypedValue(CInt(LispDataType.Text), "StructureProperties"))
        rsBuffer.Add(New TypedValue(CInt(LispDataType.ListBegin)))
        For Each oPropertyInfo In oStructure.GetType.GetProperties()
            ' Indexed properties would need index arguments for GetValue, so they are skipped
            ' before their name is written, which keeps every name paired with a value.
            If oPropertyInfo.GetIndexParameters.Length > 0 Then Continue For

            rsBuffer.Add(New TypedValue(CInt(LispDataType.Text), oPropertyInfo.Name))
            ' Matching is on the lower-cased name, so these five properties are expanded whatever
            ' their casing; these branches have no Try, so an exception while reading them
            ' propagates instead of becoming "error".
            Select Case oPropertyInfo.Name.ToLower
                Case "paramsdouble"
                    ' Each parameter becomes a display-name/value pair inside its own sub-list,
                    ' e.g. two doubles give ListBegin, name1, value1, name2, value2, ListEnd; an
                    ' empty collection still gives an empty ListBegin/ListEnd pair.
                    Dim oParamDoubles = CType(oPropertyInfo.GetValue(oStructure, Nothing), Autodesk.Civil.Runtime.ParamDoubleCollection)
                    rsBuffer.Add(New TypedValue(CInt(LispDataType.ListBegin)))
                    For i As Integer = 0 To oParamDoubles.Count - 1
                        rsBuffer.Add(New TypedValue(CInt(LispDataType.Text), oParamDoubles(i).DisplayName))
                        rsBuffer.Add(New TypedValue(CInt(LispDataType.Text), oParamDoubles(i).Value.ToString))
                    Next
                    rsBuffer.Add(New TypedValue(CInt(LispDataType.ListEnd)))
                Case "paramsbool"
                    Dim oParamBools = CType(oPropertyInfo.GetValue(oStructure, Nothing), Autodesk.Civil.Runtime.ParamBoolCollection)
                    rsBuffer.Add(New TypedValue(CInt(LispDataType.ListBegin)))
                    For i As Integer = 0 To oParamBools.Count - 1
                        rsBuffer.Add(New TypedValue(CInt(LispDataType.Text), oParamBools(i).DisplayName))
                        rsBuffer.Add(New TypedValue(CInt(LispDataType.Text), oParamBools(i).Value.ToString))
                    Next
                    rsBuffer.Add(New TypedValue(CInt(LispDataType.ListEnd)))
                Case "paramslong"
                    Dim oParamLongs = CType(oPropertyInfo.GetValue(oStructure, Nothing), Autodesk.Civil.Runtime.ParamLongCollection)
                    rsBuffer.Add(New TypedValue(CInt(LispDataType.ListBegin)))
                    For i As Integer = 0 To oParamLongs.Count - 1
                        rsBuffer.Add(New TypedValue(CInt(LispDataType.Text), oParamLongs(i).DisplayName))
                        rsBuffer.Add(New TypedValue(CInt(LispDataType.Text), oParamLongs(i).Value.ToString))
                    Next
                    rsBuffer.Add(New TypedValue(CInt(LispDataType.ListEnd)))
                Case "paramsstring"
                    Dim oParamStrings = CType(oPropertyInfo.GetValue(oStructure, Nothing), Autodesk.Civil.Runtime.ParamStringCollection)
                    rsBuffer.Add(New TypedValue(CInt(LispDataType.ListBegin)))
                    For i As Integer = 0 To oParamStrings.Count - 1
                        rsBuffer.Add(New TypedValue(CInt(LispDataType.Text), oParamStrings(i).DisplayName))
                        ' String parameter values are added directly, without ToString.
                        rsBuffer.Add(New TypedValue(CInt(LispDataType.Text), oParamStrings(i).Value))
                    Next
                    rsBuffer.Add(New TypedValue(CInt(LispDataType.ListEnd)))
                Case "partdata"
                    Dim oPartData As PartDataRecord = CType(oPropertyInfo.GetValue(oStructure, Nothing), PartDataRecord)
                    rsBuffer.Add(New TypedValue(CInt(LispDataType.ListBegin)))
                    ' Part data fields are written as triples (context string, name, value), so a
                    ' reader must step through this sub-list in threes, unlike the pairs of the
                    ' parameter collections.
                    For Each oDataField As PartDataField In oPartData.GetAllDataFields()
                        rsBuffer.Add(New TypedValue(CInt(LispDataType.Text), oDataField.ContextString))
                        rsBuffer.Add(New TypedValue(CInt(LispDataType.Text), oDataField.Name))
                        rsBuffer.Add(New TypedValue(CInt(LispDataType.Text), oDataField.Value.ToString))
                    Next
                    rsBuffer.Add(New TypedValue(CInt(LispDataType.ListEnd)))
                Case Else
                    ' A null value becomes "<null>" and a getter that throws becomes "error", so
                    ' in this branch each name is followed by exactly one text item.
                    Try
                        Dim oPropertyValue = oPropertyInfo.GetValue(oStructure, Nothing)
                        If oPropertyValue Is Nothing Then
                            rsBuffer.Add(New TypedValue(CInt(LispDataType.Text), "<null>"))
                        Else
                            rsBuffer.Add(New TypedValue(CInt(LispDataType.Text), oPropertyValue.ToString))
                        End If
                    Catch ex As Exception
                        rsBuffer.Add(New TypedValue(CInt(LispDataType.Text), "error"))
                    End Try
            End Select
        Next
        ' Closes the list opened before the loop; each nested sub-list is closed inside its own
        ' branch, so begins and ends stay balanced.
        rsBuffer.Add(New TypedValue(CInt(LispDataType.ListEnd)))

        Return rsBuffer
    End Function
    ''' <summary>
    ''' Looks up a size in the structure's current part family whose inner diameter matches the
    ''' requested value under the "CLOSE" rule, and swaps to it only when one is found.
    ''' </summary>
    Public Sub ResizeStructure(ByVal oStructure As Autodesk.Civil.DatabaseServices.Structure, ByRef prtsList As PipeNetworkPartValues, ByVal diameter As Double)
        ' The family id comes through the COM interop object: AcadObject is cast to the interop
        ' structure interface, and its PartFamily is turned back into an ObjectId with
        ' DBObject.FromAcadObject.
        Dim iPartFamilyId As ObjectId = DBObject.FromAcadObject(CType(TryCast(oStructure.AcadObject, Autodesk.AECC.Interop.Pipe.AeccStructure), Autodesk.AECC.Interop.Pipe.IAeccStructure).PartFamily)
        Dim iPartSize As ObjectId = prtsList.GetStructurePartSizeIdByInnerDiameter(iPartFamilyId, diameter, "CLOSE")

        ' Comparing an ObjectId with Nothing tests it against its default value, ObjectId.Null.
        If iPartSize <> Nothing Then
            ' Family and size are swapped together, and then the structure's rule set style is
            ' replaced by the one stored on the new PartSize.
            oStructure.SwapPartFamilyAndSize(iPartFamilyId, iPartSize)
            ' ObjectId.GetObject opens through the database's top transaction, so this method must
            ' be called while one is active.
            Dim oPartSize As PartSize = TryCast(iPartSize.GetObject(OpenMode.ForRead), PartSize)
            oStructure.RuleSetStyleId = oPartSize.RulesStyleId
        Else
            ' yes, code "CLOSE" can not find any size for the structure,
            ' so just print a message and do not swap structure size
            ' and keep old structure diameter
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(Environment.NewLine & "Unable to swap size: " & oStructure.Name & " To: " & diameter.ToString("0.00") & " from: " & oStructure.InnerDiameterOrWidth & Environment.NewLine)

        End If
    End Sub

#Region "Result Buffers for pipe networks"
    ''' <summary>
    ''' Follows each pipe at oStructure that flows in (upstream) or out (downstream), labels it
    ''' "Pipe" plus the current number, and lets ProcessNextStructure handle its far end. The same
    ''' buffer that was passed in is returned.
    ''' </summary>
    Public Function GetPipeSpanWithNullStructures(ByVal oStructure As [Structure], ByRef rsBuffer As ResultBuffer, ByRef currentPipeNum As Integer, ByVal isUpStream As Boolean) As ResultBuffer
        ' The first matching pipe takes currentPipeNum unchanged; only later matches at this
        ' structure advance it.
        Dim IsFirstPipe As Boolean = True
        If isUpStream Then
            For i As Integer = 0 To oStructure.ConnectedPipesCount - 1
                If oStructure.IsConnectedPipeFlowingIn(i) Then
                    If IsFirstPipe Then
                        Dim oPipeId As ObjectId = oStructure.ConnectedPipe(i)
                        Dim oPipe As Pipe
                        oPipe = CType(oPipeId.GetObject(OpenMode.ForRead), Pipe)
                        ' With currentPipeNum 1 and two inflowing pipes whose upper ends are real
                        ' structures, the buffer gets Pipe1, EndStructure1, Pipe2, EndStructure2,
                        ' and the caller's counter ends at 2.
                        ceResultBuffer.AddObjectToResult(rsBuffer, "Pipe" & currentPipeNum, oPipe.ObjectId)

                        ' The far end is processed before the loop moves on, so each branch is
                        ' followed to its end depth-first and any numbers it uses are taken before
                        ' the next pipe here is numbered.
                        ProcessNextStructure(oPipe, rsBuffer, currentPipeNum, isUpStream)
                        IsFirstPipe = False
                    Else
                        If oStructure.IsConnectedPipeFlowingIn(i) Then
                            Dim oPipeId As ObjectId = oStructure.ConnectedPipe(i)
                            Dim oPipe As Pipe
                            oPipe = CType(oPipeId.GetObject(OpenMode.ForRead), Pipe)

                            ' Each later matching pipe takes the next number, and the caller's
                            ' counter advances with it.
                            currentPipeNum += 1
                            ceResultBuffer.AddObjectToResult(rsBuffer, "Pipe" & currentPipeNum, oPipe.ObjectId)
                            ProcessNextStructure(oPipe, rsBuffer, currentPipeNum, isUpStream)
                        End If
                    End If
                End If
            Next
        Else
            ' Mirror of the upstream walk for outflowing pipes, whose far end is looked up as the
            ' low end.
            For i As Integer = 0 To oStructure.ConnectedPipesCount - 1
                If oStructure.IsConnectedPipeFlowingOut(i) Then
                    If IsFirstPipe Then
                        Dim oPipeId As ObjectId = oStructure.ConnectedPipe(i)
                        Dim oPipe As Pipe
                        oPipe = CType(oPipeId.GetObject(OpenMode.ForRead), Pipe)

                        ceResultBuffer.AddObjectToResult(rsBuffer, "Pipe" & currentPipeNum, oPipe.ObjectId)
                        ProcessNextStructure(oPipe, rsBuffer, currentPipeNum, isUpStream)
                        IsFirstPipe = False
                    Else
                        If oStructure.IsConnectedPipeFlowingOut(i) Then
                            Dim oPipeId As ObjectId = oStructure.ConnectedPipe(i)
                            Dim oPipe As Pipe
                            oPipe = CType(oPipeId.GetObject(OpenMode.ForRead), Pipe)

                            currentPipeNum += 1
                            ceResultBuffer.AddObjectToResult(rsBuffer, "Pipe" & currentPipeNum, oPipe.ObjectId)
                            ProcessNextStructure(oPipe, rsBuffer, currentPipeNum, isUpStream)
                        End If
                    End If
                End If
            Next
        End If

        Return rsBuffer
    End Function

    ''' <summary>
    ''' Same walk, but only pipes whose start or end structure is SecondStructure are followed,
    ''' which selects the pipes joining the two given structures. The filter holds at this first
    ''' structure only: past a null structure, ProcessNextStructure continues with the
    ''' single-structure overload, which follows every pipe in the direction.
    ''' </summary>
    Public Function GetPipeSpanWithNullStructures(ByVal oStructure As [Structure], ByVal SecondStructure As [Structure], ByRef rsBuffer As ResultBuffer, ByRef currentPipeNum As Integer, ByVal isUpStream As Boolean) As ResultBuffer
        Dim IsFirstPipe As Boolean = True
        If isUpStream Then
            For i As Integer = 0 To oStructure.ConnectedPipesCount - 1
                ' Each connected pipe is opened before the test because the filter needs its end
                ' ids; And and Or evaluate both sides, so those ids are read even when the flow
                ' test fails.
                Dim oPipeId As ObjectId = oStructure.ConnectedPipe(i)
                Dim oPipe As Pipe
                oPipe = CType(oPipeId.GetObject(OpenMode.ForRead), Pipe)
                ' Two parallel pipes between the same two structures both pass, and they are
                ' numbered n and n+1.
                If oStructure.IsConnectedPipeFlowingIn(i) And (oPipe.EndStructureId = SecondStructure.ObjectId Or oPipe.StartStructureId = SecondStructure.ObjectId) Then
                    If IsFirstPipe Then
                        ceResultBuffer.AddObjectToResult(rsBuffer, "Pipe" & currentPipeNum, oPipe.ObjectId)
                        ProcessNextStructure(oPipe, rsBuffer, currentPipeNum, isUpStream)
                        IsFirstPipe = False
                    Else
                        If oStructure.IsConnectedPipeFlowingIn(i) Then
                            currentPipeNum += 1
                            ceResultBuffer.AddObjectToResult(rsBuffer, "Pipe" & currentPipeNum, oPipe.ObjectId)
                            ProcessNextStructure(oPipe, rsBuffer, currentPipeNum, isUpStream)
                        End If
                    End If
                End If
            Next
        Else
            ' Downstream mirror, restricted to outflowing pipes that reach SecondStructure.
            For i As Integer = 0 To oStructure.ConnectedPipesCount - 1
                Dim oPipeId As ObjectId = oStructure.ConnectedPipe(i)
                Dim oPipe As Pipe
                oPipe = CType(oPipeId.GetObject(OpenMode.ForRead), Pipe)
                If oStructure.IsConnectedPipeFlowingOut(i) And (oPipe.EndStructureId = SecondStructure.ObjectId Or oPipe.StartStructureId = SecondStructure.ObjectId) Then
                    If IsFirstPipe Then
                        ceResultBuffer.AddObjectToResult(rsBuffer, "Pipe" & currentPipeNum, oPipe.ObjectId)
                        ProcessNextStructure(oPipe, rsBuffer, currentPipeNum, isUpStream)
                        IsFirstPipe = False
                    Else
                        If oStructure.IsConnectedPipeFlowingOut(i) Then
                            currentPipeNum += 1
                            ceResultBuffer.AddObjectToResult(rsBuffer, "Pipe" & currentPipeNum, oPipe.ObjectId)
                            ProcessNextStructure(oPipe, rsBuffer, currentPipeNum, isUpStream)
                        End If
                    End If
                End If
            Next
        End If

        Return rsBuffer
    End Function
#End Region

    ''' <summary>
    ''' Finds the structure at a pipe's far end in the walk direction and either closes the span
    ''' there or continues through it; if the lookup returns Nothing, nothing is added and that
    ''' branch simply ends.
    ''' </summary>
    Private Sub ProcessNextStructure(ByRef oPipe As Pipe, ByRef rsBuffer As ResultBuffer, ByRef currentPipeNum As Integer, ByRef isUpStream As Boolean)
        Dim oNextStructure As [Structure]
        If isUpStream Then
            oNextStructure = PipeExtensions.GetHighEndStructure(oPipe)
        Else
            oNextStructure = PipeExtensions.GetLowEndStructure(oPipe)
        End If

        If oNextStructure IsNot Nothing Then
            ' A real structure is labelled "EndStructure" with the current number, pairing it with
            ' the pipe just labelled. A StructNull structure restarts the walk from itself, and
            ' its first matching pipe reuses the same number. For example, Pipe1 into a null
            ' structure with one further pipe gives a second Pipe1 and then EndStructure1, so the
            ' pipes of one span share a number.
            If oNextStructure.PartType <> PartType.StructNull Then
                ceResultBuffer.AddObjectToResult(rsBuffer, "EndStructure" & currentPipeNum, oNextStructure.ObjectId)
            Else
                GetPipeSpanWithNullStructures(oNextStructure, rsBuffer, currentPipeNum, isUpStream)
            End If

        End If
    End Sub

End Module
