' Lowers manhole sumps so they sit below the pipe inverts that meet them, and works out which part
' family and size a Civil 3D pipe was built from. CheckStartSump and CheckEndSump find the invert
' at one end of a pipe, which is the centerline Z minus half the inner size. If the structure's
' sump is above that invert, they drop it to 0.15 below, by resizing the structure first and by a
' direct sump edit if the resize throws. FigureOutPipPartFamily matches the pipe's part data
' against every part list in the active document. GetPipeDescriptionToMatchPipeSize picks a size
' filter name by inner size. The methods share no state.
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.Roadway
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Module PipeFunctions

    ''' <summary>
    ''' Lowers the start structure's sump when it sits above the pipe invert at that end; pipes with
    ''' no start structure and structures of part type 101 are skipped. Example: start Z 10.00 and
    ''' inner size 0.60 give an invert of 9.70 and a target of 9.55, so a sump at 9.80 drops to 9.55
    ''' and a sump at 9.60 is left alone.
    ''' </summary>
    Public Sub CheckStartSump(CurrentPipe As AeccPipe)
        If CurrentPipe.StartStructure Is Nothing Then Exit Sub
        If CurrentPipe.StartStructure.PartType = CType(101, AeccStructurePartType) Then Exit Sub

        ' StartPoint.Z is on the pipe centerline, so taking away half the inner diameter or width
        ' gives the inside bottom at this end.
        Dim StartOfLowestPipe As Double = CurrentPipe.StartPoint.Z - CurrentPipe.InnerDiameterOrWidth / 2

        ' The target is a fixed 0.15 drawing units below the invert, whatever the current sump
        ' depth is.
        Dim SumpHeight = StartOfLowestPipe - 0.15
        If CurrentPipe.StartStructure.SumpElevation > StartOfLowestPipe Then
            Try
                ' Resizing with the structure's own family GUID and its current rim changes only
                ' the sump elevation.
                Dim PartFID As String = CurrentPipe.StartStructure.PartFamily.Guid
                CurrentPipe.StartStructure.ResizeJunctionStructureByRimAndSumpElevations(PartFID, CurrentPipe.StartStructure.RimElevation, SumpHeight)
            Catch
                ' we are not dealing with a straight structure of multiple sectors
                Dim CurrentSumpDefinition As AeccStructureControlSumpBy = CurrentPipe.StartStructure.ControlSumpBy
                ' When the resize throws, the sump is set directly while the control mode is held
                ' at value 1, and the earlier mode is put back afterward so the structure keeps
                ' its own sump control setting.
                CurrentPipe.StartStructure.ControlSumpBy = CType(1, AeccStructureControlSumpBy)
                CurrentPipe.StartStructure.SumpElevation = SumpHeight
                CurrentPipe.StartStructure.ControlSumpBy = CurrentSumpDefinition
            End Try

        End If


    End Sub

    ''' <summary>
    ''' Same as CheckStartSump but uses the pipe's end point and end structure, with the same 0.15
    ''' rule and the same fallback.
    ''' </summary>
    Public Sub CheckEndSump(CurrentPipe As AeccPipe)
        If CurrentPipe.EndStructure Is Nothing Then Exit Sub
        If CurrentPipe.EndStructure.PartType = CType(101, AeccStructurePartType) Then Exit Sub

        Dim StartOfLowestPipe As Double = CurrentPipe.EndPoint.Z - CurrentPipe.InnerDiameterOrWidth / 2

        Dim SumpHeight = StartOfLowestPipe - 0.15
        If CurrentPipe.EndStructure.SumpElevation > StartOfLowestPipe Then
            Try
                Dim PartFID As String = CurrentPipe.EndStructure.PartFamily.Guid
                CurrentPipe.EndStructure.ResizeJunctionStructureByRimAndSumpElevations(PartFID, CurrentPipe.EndStructure.RimElevation, SumpHeight)
            Catch
                ' we are not dealing with a straight structure of multiple sectors
                Dim CurrentSumpDefinition As AeccStructureControlSumpBy = CurrentPipe.EndStructure.ControlSumpBy
                CurrentPipe.EndStructure.ControlSumpBy = CType(1, AeccStructureControlSumpBy)
                CurrentPipe.EndStructure.SumpElevation = SumpHeight
                CurrentPipe.EndStructure.ControlSumpBy = CurrentSumpDefinition
            End Try

        End If


    End Sub

    ''' <summary>
    ''' Walks the family's size filters in order and returns the name of the first filter whose
    ''' context-401 value matches the pipe's inner diameter or width; returns an empty string if
    ''' nothing matches or there are no filters.
    ''' </summary>
    Public Function GetPipeDescriptionToMatchPipeSize(currentpipe As AeccPipe, PartFamily As AeccPartFamily) As String
        Dim Filters As AeccPartSizeFilters = PartFamily.SizeFilters
        For i As Integer = 0 To CInt(Filters.Count - 1)
            Dim HSDescription As String
            Dim HSdia As Double
            Dim currentFilter As AeccPartSizeFilter = Filters.Item(i)
            HSDescription = currentFilter.Name
            HSdia = CDbl(currentFilter.PartDataRecord.FindByContext(CType(401, AeccPartComponentContext)).Tag)
            Dim HSunits As String = currentFilter.PartDataRecord.FindByContext(CType(401, AeccPartComponentContext)).Units
            ' Millimetre values are divided by 1000 and inch values by 12 before the compare, so
            ' 600 mm compares as 0.6 and 24 inch compares as 2.
            If HSunits = "mm" Then HSdia = HSdia / 1000
            If HSunits = "inch" Then HSdia = HSdia / 12
            If HSdia = currentpipe.InnerDiameterOrWidth Then Return HSDescription
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Returns the part family, from any part list of the active document, whose Guid equals the
    ''' pipe's context-208 tag. No match returns Nothing. One match is returned as is. Several
    ''' matches are ranked by scoring their size filters.
    ''' </summary>
    Public Function FigureOutPipPartFamily(CurrentPipe As AeccPipe) As AeccPartFamily
        Dim CurrentDescription As String = ""
        Dim CurrentSizeType As String = ""
        Dim CurrentSubsize As String = ""
        Dim CurrentOuterDia As Double = 0
        Dim CurrentScrapInnerDia As Double = 0
        Dim CurrentScrapOuterDia As Double = 0
        Dim CurrentFID As String = ""
        ' Each field is picked by its context, so a later field with the same context overwrites
        ' an earlier one, and any value not found keeps its empty or zero default.
        For i = 0 To CurrentPipe.PartDataRecord.Count - 1
            Dim CurrentField As AeccPartDataField = CurrentPipe.PartDataRecord.Item(i)
            CurrentDescription = CurrentPipe.Description
            If CurrentField.Context = CType(205, AeccPartComponentContext) Then CurrentSizeType = CurrentField.Tag
            If CurrentField.Context = CType(208, AeccPartComponentContext) Then CurrentFID = CurrentField.Tag
            If CurrentField.Context = CType(300, AeccPartComponentContext) Then CurrentSubsize = CurrentField.Tag
            If CurrentField.Context = CType(408, AeccPartComponentContext) Then CurrentOuterDia = CurrentField.Tag
            If CurrentField.Context = CType(407, AeccPartComponentContext) Then CurrentScrapInnerDia = CurrentField.Tag
            If CurrentField.Context = CType(406, AeccPartComponentContext) Then CurrentScrapOuterDia = CurrentField.Tag
        Next

        Dim PartLists As AeccPartLists
        PartLists = ceApp.PipeCOMApp.ActiveDocument.Settings.PartLists
        Dim PartListCount As Integer = PartLists.Count
        Dim TotalNumOfPipePartFamiliesFound As Integer = 0
        Dim TotalNumOfPipePartFamiliesMatchingDescriptionFound As Integer = 0
        Dim BestScore As Integer = 0
        Dim BestPartFamily As AeccPartFamily = Nothing
        For ls As Integer = 0 To PartListCount - 1
            Dim CurrentPartList As AeccPartList = PartLists.Item(ls)
            For pf As Integer = 0 To CurrentPartList.Count - 1
                Dim CurrentPartFamily As AeccPartFamily = CurrentPartList.Item(pf)

                ' This first pass only counts GUID matches; BestPartFamily ends as the last match
                ' seen, which is the result when there is just one.
                If CurrentPartFamily.Guid = CurrentFID Then
                    TotalNumOfPipePartFamiliesFound = TotalNumOfPipePartFamiliesFound + 1
                    BestPartFamily = CurrentPartFamily
                End If

            Next
        Next

        If TotalNumOfPipePartFamiliesFound > 1 Then

            For ls As Integer = 0 To PartListCount - 1
                Dim CurrentPartList As AeccPartList = PartLists.Item(ls)
                For pf As Integer = 0 To CurrentPartList.Count - 1
                    Dim CurrentPartFamily As AeccPartFamily = CurrentPartList.Item(pf)

                    If CurrentPartFamily.Guid = CurrentFID Then

                        Dim SizeFilters As AeccPartSizeFilters = CurrentPartFamily.SizeFilters

                        For sf As Integer = 0 To CInt(SizeFilters.Count - 1)
                            Dim CurrentSizeFilter As AeccPartSizeFilter = SizeFilters.Item(sf)

                            ' Every filter starts at 1, so any filter scored beats the first
                            ' BestScore of 0. A point is added for each match: family name against
                            ' size type, filter name against pipe description, and contexts 300,
                            ' 406, 407 and 408. For example, matching the family name and the
                            ' description gives 3.
                            Dim CurScore As Integer = 1

                            If CurrentPartFamily.Name = CurrentSizeType Then CurScore = CurScore + 1
                            If CurrentSizeFilter.Name = CurrentDescription Then CurScore = CurScore + 1
                            ' If FindByContext throws ArgumentException for a context the filter
                            ' lacks, that check just adds no point.
                            Try
                                If CurrentSizeFilter.PartDataRecord.FindByContext(CType(300, AeccPartComponentContext)).Tag = CurrentSubsize Then CurScore = CurScore + 1
                            Catch ex As ArgumentException
                            End Try
                            Try
                                If CurrentSizeFilter.PartDataRecord.FindByContext(CType(406, AeccPartComponentContext)).Tag = CurrentScrapOuterDia Then CurScore = CurScore + 1
                            Catch ex As ArgumentException
                            End Try

                            Try
                                If CurrentSizeFilter.PartDataRecord.FindByContext(CType(407, AeccPartComponentContext)).Tag = CurrentScrapInnerDia Then CurScore = CurScore + 1
                            Catch ex As ArgumentException
                            End Try

                            Try
                                If CurrentSizeFilter.PartDataRecord.FindByContext(CType(408, AeccPartComponentContext)).Tag = CurrentOuterDia Then CurScore = CurScore + 1
                            Catch ex As ArgumentException
                            End Try

                            ' The test is strictly greater, so on a tie the filter scanned first
                            ' in list order keeps the win.
                            If CurScore > BestScore Then
                                BestPartFamily = CurrentPartFamily
                                BestScore = CurScore

                            End If

                        Next
                    End If

                Next
            Next
        End If

        Return BestPartFamily
    End Function

    ''' <summary>
    ''' Counts how many pipes can be read by index before Item fails; a Nothing network gives 0.
    ''' </summary>
    Public Function NetworkPipesCount(MyNetwork As AeccPipeNetwork) As Integer
        NetworkPipesCount = 0
        If MyNetwork Is Nothing Then
            NetworkPipesCount = 0
            Exit Function
        End If
        For i = 0 To CInt(MyNetwork.Pipes.Count - 1)
            Try
                Dim CurrentPipe As AeccPipe = MyNetwork.Pipes.Item(i)
                NetworkPipesCount = i + 1
            Catch ex As Exception
                ' Setting i to Count makes Next step past the upper bound and end the loop. For
                ' example, with 5 pipes where item 3 fails, the result is 3.
                i = MyNetwork.Pipes.Count
            End Try

        Next
    End Function

End Module
