' Lowers the sumps of structures at pipe ends, matches a pipe's inner size to a size filter name,
' picks the part family that best fits a pipe, and counts the pipes in a network. The sump
' routines all work the same way: the limit is the pipe end's Z minus half the inner diameter or
' width, and a sump above that limit is moved to 0.15 below it. The move first tries resizing the
' structure within its own part family, and falls back to setting the elevation directly. Option
' Compare Text makes every string comparison here case-insensitive, including units, names and
' GUIDs.
Option Compare Text
Imports Microsoft.Office.Interop   'to use Excel
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.UiPipe
Imports System.Math
Imports CivilEssentials.ceSymTbl

Module PipeFunctions

    ''' <summary>
    ''' Runs the sump check for the start structure only. Nothing is changed when there is no start
    ''' structure or when it is an outfall.
    ''' </summary>
    Public Sub CheckStartSump(ByVal CurrentPipe As AeccPipe)
        '---check start sump
        Dim DepthAllowed As Double
        If CurrentPipe.StartStructure IsNot Nothing Then
            '---check to see if it is outfall
            If CurrentPipe.StartStructure.PartType <> AeccStructurePartType.aeccPartTypeOutfall Then
                ' The limit is the start point's Z minus half the inner size. For example, Z 10.0
                ' and inner diameter 0.6 give 9.7, so a sump at 9.9 is moved to 9.55.
                DepthAllowed = CurrentPipe.StartPoint.Z - CurrentPipe.InnerDiameterOrWidth / 2
                ' Only a sump higher than the limit is moved. A sump already at or below it is
                ' left alone, so this method never raises a sump.
                If CurrentPipe.StartStructure.SumpElevation > DepthAllowed Then
                    '---the sump at this pipe end is deeper that the pipe.
                    '---set the sump to a shallower elevation
                    ' The structure is first resized within its own part family; if that throws,
                    ' the sump elevation is set directly instead.
                    Try
                        Dim PartFamilyID As String
                        ' The structure's own family GUID is passed in, so the resize stays within
                        ' the family the structure already belongs to.
                        PartFamilyID = CurrentPipe.StartStructure.PartFamily.Guid
                        CurrentPipe.StartStructure.ResizeJunctionStructureByRimAndSumpElevations(PartFamilyID, CurrentPipe.StartStructure.RimElevation, DepthAllowed - 0.15)

                    Catch
                        ' The current control mode is saved here. It is switched to elevation so
                        ' the assignment below is taken as an absolute elevation, and then the
                        ' saved mode is put back.
                        Dim ControlType As AeccStructureControlSumpBy
                        ControlType = CurrentPipe.StartStructure.ControlSumpBy
                        CurrentPipe.StartStructure.ControlSumpBy = AeccStructureControlSumpBy.aeccElevation
                        CurrentPipe.StartStructure.SumpElevation = DepthAllowed - 0.15
                        CurrentPipe.StartStructure.ControlSumpBy = ControlType

                    End Try

                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Does the same as CheckStartSump for the end structure, using the end point's Z.
    ''' </summary>
    Public Sub CheckEndSump(ByVal CurrentPipe As AeccPipe)
        '---check end sump
        Dim DepthAllowed As Double
        If CurrentPipe.EndStructure IsNot Nothing Then
            '---check to see if it is outfall
            If CurrentPipe.EndStructure.PartType <> AeccStructurePartType.aeccPartTypeOutfall Then
                ' Uses the same arithmetic as the start check. End Z 8.0 with width 0.45 gives a
                ' limit of 7.775, and a sump above that becomes 7.625.
                DepthAllowed = CurrentPipe.EndPoint.Z - CurrentPipe.InnerDiameterOrWidth / 2
                If CurrentPipe.EndStructure.SumpElevation > DepthAllowed Then
                    Try
                        Dim PartFamilyID As String
                        PartFamilyID = CurrentPipe.EndStructure.PartFamily.Guid
                        CurrentPipe.EndStructure.ResizeJunctionStructureByRimAndSumpElevations(PartFamilyID, CurrentPipe.EndStructure.RimElevation, DepthAllowed - 0.15)

                    Catch
                        Dim ControlType As AeccStructureControlSumpBy
                        ControlType = CurrentPipe.EndStructure.ControlSumpBy
                        CurrentPipe.EndStructure.ControlSumpBy = AeccStructureControlSumpBy.aeccElevation
                        CurrentPipe.EndStructure.SumpElevation = DepthAllowed - 0.15
                        CurrentPipe.EndStructure.ControlSumpBy = ControlType

                    End Try

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lowers the sumps of the structures at both ends of a pipe below the pipe's inverts (the copy in part 002).
    ''' </summary>
    Public Sub CheckSumps(ByVal CurrentPipe As AeccPipe)
        'check sumps at both ends of a profile
        '
        Dim strFamilyguid As String
        Dim pField As AeccPartDataField
        Dim dblSumpElevation As Double
        '
        'start structure
        dblSumpElevation = CurrentPipe.StartPoint.Z - CurrentPipe.InnerDiameterOrWidth / 2

        If Not CurrentPipe.StartStructure Is Nothing Then
            If CurrentPipe.StartStructure.SumpElevation > dblSumpElevation Then
                Try
                    strFamilyguid = CurrentPipe.StartStructure.PartFamily.Guid
                    CurrentPipe.StartStructure _
                        .ResizeJunctionStructureByRimAndSumpElevations(strFamilyguid, _
                                                                       CurrentPipe.StartStructure.RimElevation, _
                                                                       dblSumpElevation - 0.15)
                Catch
                    Dim ControlBy As AeccStructureControlSumpBy = CurrentPipe.StartStructure.ControlSumpBy
                    CurrentPipe.StartStructure.ControlSumpBy = AeccStructureControlSumpBy.aeccElevation
                    CurrentPipe.StartStructure.SumpElevation = dblSumpElevation - 0.15
                    CurrentPipe.StartStructure.ControlSumpBy = ControlBy
                End Try
            End If
        End If
        '
        'end structure
        dblSumpElevation = CurrentPipe.EndPoint.Z - CurrentPipe.InnerDiameterOrWidth / 2
        ' The end limit is worked out on its own from the end point's Z. Pipes that slope get
        ' different limits at each end.
        If Not CurrentPipe.EndStructure Is Nothing Then
            If CurrentPipe.EndStructure.SumpElevation > dblSumpElevation Then
                Try
                    strFamilyguid = CurrentPipe.EndStructure.PartFamily.Guid
                    CurrentPipe.EndStructure _
                        .ResizeJunctionStructureByRimAndSumpElevations(strFamilyguid, _
                                                                       CurrentPipe.EndStructure.RimElevation, _
                                                                       dblSumpElevation - 0.15)
                Catch
                    Dim ControlBy As AeccStructureControlSumpBy = CurrentPipe.EndStructure.ControlSumpBy
                    CurrentPipe.EndStructure.ControlSumpBy = AeccStructureControlSumpBy.aeccElevation
                    CurrentPipe.EndStructure.SumpElevation = dblSumpElevation - 0.15
                    CurrentPipe.EndStructure.ControlSumpBy = ControlBy
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the name of the first size filter in the family whose size, once converted, equals
    ''' the pipe's inner diameter or width. It returns an empty string when no filter matches.
    ''' </summary>
    Public Function GetPipeDescriptionToMatchPipeSize(ByVal currentpipe As AeccPipe, ByVal PartFamily As AeccPartFamily) As String
        Dim SizeFilters As AeccPartSizeFilters
        Dim SizeName As String
        Dim PartDiameter As Double
        Dim FilterUnit As String
        SizeFilters = PartFamily.SizeFilters
        For i As Integer = 0 To SizeFilters.Count - 1
            Dim SizeFilter As AeccPartSizeFilter = SizeFilters.Item(i)
            SizeName = SizeFilter.Name
            ' Reads the size from the part data field with context 401, both as the Tag value and
            ' as its Units.
            PartDiameter = (SizeFilter.PartDataRecord.FindByContext(CType(401, AeccPartDataContext)).Tag)
            FilterUnit = SizeFilter.PartDataRecord.FindByContext(CType(401, AeccPartDataContext)).Units
            ' Millimetre values are divided by 1000 and inch values by 12, so 300 mm becomes 0.3
            ' and 12 inch becomes 1.0. Any other unit is compared unconverted.
            If FilterUnit = "mm" Then
                PartDiameter = PartDiameter / 1000.0
            End If
            If FilterUnit = "inch" Then
                PartDiameter = PartDiameter / 12.0
            End If
            ' This is an exact Double comparison, so a converted size must match the pipe's stored
            ' value to the last bit.
            If PartDiameter = currentpipe.InnerDiameterOrWidth Then
                Return SizeName
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Finds the part family for a pipe. It first reads the pipe's own part data, then searches
    ''' every part list in the active document's pipe settings for families with the same GUID.
    ''' </summary>
    Public Function FigureOutPipPartFamily(ByVal CurrentPipe As AeccPipe) As AeccPartFamily
        Dim PipeDescription As String = ""
        Dim PartFamilyName As String = ""
        Dim PartFamilyDescription As String = ""
        Dim Diameter As Double = 0.0
        Dim Width As Double = 0.0
        Dim Height As Double = 0.0
        Dim PartFamilyID As String = ""

        ' Stores the Tag of each recognised context. When a context appears more than once, the
        ' last one wins.
        For i As Integer = 0 To CurrentPipe.PartDataRecord.Count - 1

            Dim PartData As AeccPartDataField = CurrentPipe.PartDataRecord.Item(i)
            PipeDescription = CurrentPipe.Description
            If PartData.Context = AeccPartDataContext.aeccMaterial Then
                PartFamilyName = PartData.Tag
            End If
            If PartData.Context = AeccPartDataContext.aeccPartFamilyId Then
                PartFamilyID = PartData.Tag
            End If
            If PartData.Context = AeccPartDataContext.aeccDescription Then
                PartFamilyDescription = PartData.Tag
            End If
            If PartData.Context = AeccPartDataContext.aeccDiameter Then
                Diameter = PartData.Tag
            End If
            If PartData.Context = AeccPartDataContext.aeccWidth Then
                Width = PartData.Tag
            End If
            If PartData.Context = AeccPartDataContext.aeccHeight Then
                Height = PartData.Tag
            End If
        Next i

        Dim MaterialCount As Integer = 0
        Dim PartFamilyCount As Integer = 0
        Dim Rank As Integer = 0
        Dim BestFamilyConext As AeccPartFamily = Nothing

        Dim PartLists As AeccPartLists

        ' The part lists come from the active document of the shared pipe COM application.
        PartLists = CType(ceApp.PipeCOMApp.ActiveDocument.Settings, AeccPipeSettingsRoot).PartLists
        Dim ListTotal As Integer = PartLists.Count
        For i = 0 To ListTotal - 1
            Dim pl As AeccPartList = PartLists.Item(i)
            For n = 0 To pl.Count - 1
                Dim PartFamily As AeccPartFamily = pl.Item(n)
                ' Counts the families whose GUID matches and keeps the last one found. With
                ' exactly one match, that family is returned. With none, Nothing is returned.
                If PartFamily.Guid = PartFamilyID Then
                    MaterialCount = MaterialCount + 1
                    BestFamilyConext = PartFamily
                End If
            Next n
        Next i

        ' With more than one match, each size filter of each matching family is scored, and the
        ' family with the highest scoring filter wins.
        If MaterialCount > 1 Then

            For i = 0 To ListTotal - 1
                Dim pl As AeccPartList = PartLists.Item(i)
                For n = 0 To pl.Count - 1
                    Dim PartFamily As AeccPartFamily = pl.Item(n)
                    If PartFamily.Guid = PartFamilyID Then
                        Dim SizeFilters As AeccPartSizeFilters
                        SizeFilters = PartFamily.SizeFilters
                        For i2 As Integer = 0 To SizeFilters.Count - 1
                            Dim SizeFilter As AeccPartSizeFilter = SizeFilters.Item(i2)
                            ' Each filter starts at 1 point. It gains a point each for a family
                            ' name equal to the material tag, a filter name equal to the pipe
                            ' description, and matching description, height, width and diameter
                            ' fields, for a maximum of 7.
                            PartFamilyCount = 1
                            If PartFamily.Name = PartFamilyName Then
                                PartFamilyCount = PartFamilyCount + 1
                            End If
                            If SizeFilter.Name = PipeDescription Then
                                PartFamilyCount = PartFamilyCount + 1
                            End If
                            ' A filter without the requested field throws ArgumentException, and
                            ' that criterion then adds nothing.
                            Try
                                If SizeFilter.PartDataRecord.FindByContext(AeccPartDataContext.aeccDescription).Tag = PartFamilyDescription Then
                                    PartFamilyCount = PartFamilyCount + 1
                                End If
                            Catch ex As ArgumentException
                            End Try
                            Try
                                If SizeFilter.PartDataRecord.FindByContext(AeccPartDataContext.aeccHeight).Tag = Height Then
                                    PartFamilyCount = PartFamilyCount + 1
                                End If
                            Catch ex As ArgumentException
                            End Try
                            Try
                                If SizeFilter.PartDataRecord.FindByContext(AeccPartDataContext.aeccWidth).Tag = Width Then
                                    PartFamilyCount = PartFamilyCount + 1
                                End If
                            Catch ex As ArgumentException
                            End Try
                            Try
                                If SizeFilter.PartDataRecord.FindByContext(AeccPartDataContext.aeccDiameter).Tag = Diameter Then
                                    PartFamilyCount = PartFamilyCount + 1
                                End If
                            Catch ex As ArgumentException
                            End Try
                            ' The comparison is strictly greater, so on a tie the first filter
                            ' reached with the top score keeps its family. Rank starts at 0, so
                            ' the first filter scored always replaces the result of the first
                            ' pass.
                            If PartFamilyCount > Rank Then
                                BestFamilyConext = PartFamily
                                Rank = PartFamilyCount
                            End If
                        Next i2
                    End If
                Next n
            Next i
        End If

        Return BestFamilyConext
    End Function

    ''' <summary>
    ''' Returns 0 for a missing network. Otherwise it returns how many pipes could be read in index
    ''' order before the first failure.
    ''' </summary>
    Public Function NetworkPipesCount(ByVal MyNetwork As AeccPipeNetwork) As Integer
        Dim i As Integer
        Dim Pipecount As Integer = 0
        If MyNetwork Is Nothing Then
            Return Pipecount
        Else
            For i = 0 To MyNetwork.Pipes.Count - 1
                Try
                    '===Pipetocheck 
                    MyNetwork.Pipes.Item(i)
                    ' The count is the index plus one, so reading items 0 to 4 successfully gives
                    ' 5.
                    Pipecount = i + 1
                Catch ex As System.Exception
                    ' Setting the index to Count makes the loop end after Next. If item 3 of 5
                    ' throws, the result stays 3.
                    i = MyNetwork.Pipes.Count
                End Try
            Next i
            Return Pipecount
        End If

    End Function
End Module
