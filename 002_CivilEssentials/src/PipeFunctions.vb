' Adjusts and looks up pipe network parts through the Civil 3D pipe COM interop. Structures at the
' two ends of a pipe are lowered so their sump lies below the pipe. A pipe's size and part data
' fields are matched against the size filters of part families to recover a description or a
' family. The family lookup reads the part lists of ceApp's active pipe document, so a pipe
' document must be active. Each routine takes the pipe, family or network it works on as an
' argument, and the module keeps no state between calls.
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AECC.Interop.Roadway
Imports Autodesk.AECC.Interop.UiRoadway
Imports Autodesk.Aecc.Interop.DM
Imports Autodesk.AECC.Interop.UiDm
Imports Autodesk.AECC.Interop.UiSurveyHydraulics
Imports Autodesk.AECC.Interop.Surveyhydraulic
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.UiPipe
Imports Autodesk.AECC.Interop.GeomPoint
Imports Autodesk.AECC.Interop.Framework

Imports System.Windows.Forms

Module PipeFunctions
#Region "Pipe Functions"
    '
    Public Sub CheckSumps(ByVal CurrentPipe As AeccPipe)
        'check sumps at both ends of a profile
        '
        Dim strFamilyguid As String
        Dim pField As AeccPartDataField
        Dim dblSumpElevation As Double
        '
        'start structure
        dblSumpElevation = CurrentPipe.StartPoint.Z - CurrentPipe.InnerDiameterOrWidth / 2

        ' The limit is half the inner diameter below the start point's Z. With Z 10.0 and diameter
        ' 0.6 the limit is 9.7, so a sump above 9.7 is moved to 9.55, which is 0.15 lower.
        If Not CurrentPipe.StartStructure Is Nothing Then
            If CurrentPipe.StartStructure.SumpElevation > dblSumpElevation Then
                ' The structure is first resized within its own part family, keeping its current
                ' rim and using the new sump. If that call throws, the catch sets the sump
                ' elevation directly instead.
                Try
                    strFamilyguid = CurrentPipe.StartStructure.PartFamily.Guid
                    CurrentPipe.StartStructure _
                        .ResizeJunctionStructureByRimAndSumpElevations(strFamilyguid, _
                                                                       CurrentPipe.StartStructure.RimElevation, _
                                                                       dblSumpElevation - 0.15)
                Catch
                    ' Sump control is switched to elevation only for the assignment and then put
                    ' back, so the structure keeps the control mode it had before.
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
        ' This repeats the test for the end structure, with the limit taken from the end point's
        ' Z. A pipe without a structure at an end skips that end.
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
    '
    Public Function GetPipeDescriptionToMatchPipeSize(ByVal currentpipe As AeccPipe, _
                    ByVal PartFamily As AeccPartFamily) As String
        Dim SizeFilters As AeccPartSizeFilters
        Dim SizeFilter As AeccPartSizeFilter
        Dim SizeFilterSize As Double
        Dim SizeFilterUnit As String
        Dim SizeFilterDescription As String
        '
        Dim SizeFilterCount As Integer
        Dim SizeFilterloop As Integer
        '
        SizeFilters = PartFamily.SizeFilters
        SizeFilterCount = SizeFilters.Count
        '
        For SizeFilterloop = 0 To SizeFilterCount - 1
            SizeFilter = SizeFilters.Item(SizeFilterloop)
            SizeFilterDescription = SizeFilter.Name
            ' The size is the tag found by context 401, converted with CDbl. Its Units string
            ' decides the scaling below.
            SizeFilterSize = CDbl(SizeFilter.PartDataRecord.FindByContext(401).Tag)
            SizeFilterUnit = SizeFilter.PartDataRecord.FindByContext(401).Units
            ' A size in mm is divided by 1000 and one in inch by 12, so a 600 mm filter compares
            ' as 0.6 and a 24 inch filter as 2.0. Sizes in any other unit are compared unchanged.
            If SizeFilterUnit = "mm" Then SizeFilterSize /= 1000 'convert mm to meters
            If SizeFilterUnit = "inch" Then SizeFilterSize /= 12 'convert inch to foot
            If SizeFilterSize = currentpipe.InnerDiameterOrWidth Then Return SizeFilterDescription
        Next SizeFilterloop
        '
        'if nothing is found here the default return type is returned
        Return ""
        '
    End Function
    '
    Public Function FigureOutPipPartFamily(ByVal CurrentPipe As AeccPipe) As AeccPartFamily
        'loop through pipe and match elements
        Dim PartDataRecord As AeccPartDataField
        Dim PartDataRecordloop As Integer
        '
        Dim Description As String = ""
        Dim PartListName As String = ""
        Dim strPartSubType As String = ""
        '
        Dim Height As Double = 0
        Dim Width As Double = 0
        Dim Diameter As Double = 0
        Dim strMaterial As String = ""
        '
        Dim PartFamily As AeccPartFamily
        '
        Dim PartFamilyCount As Integer
        Dim PartFamilyLoop As Integer
        '
        Dim SizeFilters As AeccPartSizeFilters
        Dim SizeFilter As AeccPartSizeFilter
        Dim SizeFilterCount As Integer
        Dim SizeFilterloop As Integer
        '
        Dim matchcount As Integer
        Dim parttypecount As Integer
        Dim bestmatch As Integer
        Dim BestMatchPartFamily As AeccPartFamily
        '
        For PartDataRecordloop = 0 To CurrentPipe.PartDataRecord.Count - 1
            PartDataRecord = CurrentPipe.PartDataRecord.Item(PartDataRecordloop)
            Description = CurrentPipe.Description
            If PartDataRecord.Context = 205 Then _
                        PartListName = CStr(PartDataRecord.Tag)
            If PartDataRecord.Context = 208 Then _
                strPartSubType = CStr(PartDataRecord.Tag)
            If PartDataRecord.Context = 300 Then _
                strMaterial = CStr(PartDataRecord.Tag)
            If PartDataRecord.Context = 408 Then _
                Diameter = CDbl(PartDataRecord.Tag)
            If PartDataRecord.Context = 407 Then _
                Width = CDbl(PartDataRecord.Tag)
            If PartDataRecord.Context = 406 Then _
                Height = CDbl(PartDataRecord.Tag)
        Next PartDataRecordloop
        '
        parttypecount = 0
        matchcount = 0
        bestmatch = 0
        BestMatchPartFamily = Nothing
        'looop through the part database
        Dim thedoc As IAeccPipeDocument = ceApp.PipeCOMApp.ActiveDocument
        Dim theSettingsRoot As Autodesk.AECC.Interop.Pipe.AeccPipeSettingsRoot = thedoc.Settings
        Dim theAeccPartLists As Autodesk.AECC.Interop.Pipe.AeccPartLists = theSettingsRoot.PartLists
        Dim PartListCount As Integer = theAeccPartLists.Count

        ' The first pass counts, over every part list, the families whose Guid equals
        ' strPartSubType and keeps the last one found. With no hit the function returns Nothing;
        ' with exactly one, that family is returned without any scoring.
        For i1 As Integer = 0 To PartListCount - 1

            Dim currPartList As Autodesk.AECC.Interop.Pipe.AeccPartList = theAeccPartLists.Item(i1)

            Dim currPartList_fams_Count As Integer = currPartList.Count

            For i3 As Integer = 0 To currPartList_fams_Count - 1

                Dim currPartFamily As Autodesk.AECC.Interop.Pipe.AeccPartFamily
                currPartFamily = currPartList.Item(i3)

                If currPartFamily.Guid = strPartSubType Then

                    parttypecount += 1
                    BestMatchPartFamily = currPartFamily

                End If

            Next

        Next

        'if parttype count is > 1 we need to look for more matches
        If parttypecount > 1 Then

            ' With several candidates, each size filter of each candidate family is scored. The
            ' score starts at 1 and gains 1 each when the family name equals PartListName, when
            ' the filter name equals the pipe description, and when the filter's 300, 406, 407 and
            ' 408 tags equal the pipe's values.
            For i1 As Integer = 0 To PartListCount - 1

                Dim currPartList As Autodesk.AECC.Interop.Pipe.AeccPartList = theAeccPartLists.Item(i1)

                Dim currPartList_fams_Count As Integer = currPartList.Count

                For i3 As Integer = 0 To currPartList_fams_Count - 1

                    Dim currPartFamily As Autodesk.AECC.Interop.Pipe.AeccPartFamily
                    currPartFamily = currPartList.Item(i3)
                    If currPartFamily.Guid = strPartSubType Then

                        SizeFilters = currPartFamily.SizeFilters
                        SizeFilterCount = SizeFilters.Count
                        For SizeFilterloop = 0 To SizeFilterCount - 1
                            SizeFilter = SizeFilters.Item(SizeFilterloop)
                            matchcount = 1
                            If currPartFamily.Name = PartListName Then matchcount += 1
                            If SizeFilter.Name = Description Then matchcount += 1

                            ' A filter lacking a context raises ArgumentException. The exception
                            ' is swallowed, so that criterion simply adds nothing to the score.
                            Try
                                If SizeFilter.PartDataRecord.FindByContext(300).Tag = strMaterial Then _
                                    matchcount += 1
                            Catch ex As System.ArgumentException

                            End Try

                            Try
                                If SizeFilter.PartDataRecord.FindByContext(406).Tag = Height Then _
                                    matchcount += 1
                            Catch ex As System.ArgumentException

                            End Try

                            Try
                                If SizeFilter.PartDataRecord.FindByContext(407).Tag = Width Then _
                                    matchcount += 1
                            Catch ex As System.ArgumentException

                            End Try

                            Try
                                If SizeFilter.PartDataRecord.FindByContext(408).Tag = Diameter Then _
                                    matchcount += 1
                            Catch ex As System.ArgumentException

                            End Try

                            ' Only a strictly higher score replaces the best, so ties keep the
                            ' family scanned first. For example, scores of 3, 5 and 5 keep the
                            ' family of the second filter.
                            If matchcount > bestmatch Then
                                BestMatchPartFamily = currPartFamily
                                bestmatch = matchcount
                            End If

                        Next SizeFilterloop

                    End If
                Next

            Next

        End If
        'once here I have the best match
        Return BestMatchPartFamily
        '
    End Function
    '
    Public Function NetworkPipesCount(ByVal MyNetwork As AeccPipeNetwork) As Integer
        'counts the pipes as returned by the index
        Dim Pipeloop As Integer
        Dim Pipe As Object
        Dim ReturnValue As Integer = 0
        '
        If MyNetwork Is Nothing Then Return 0
        ' The loop records index plus 1 for each item fetched. When a fetch throws, the loop
        ' variable is set to Count so the loop ends there. With 10 pipes and item 4 failing, the
        ' result is 4.
        For Pipeloop = 0 To MyNetwork.Pipes.Count - 1
            Try
                Pipe = MyNetwork.Pipes.Item(Pipeloop)
                ReturnValue = Pipeloop + 1
            Catch ex As Exception
                Pipeloop = MyNetwork.Pipes.Count
            End Try
        Next
        Return ReturnValue
        '
    End Function
    '
#End Region
    '
End Module
