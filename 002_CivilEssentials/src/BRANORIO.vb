' Turns a run of pipes picked in the drawing into fixed-column text files, one for each return
' period checked in the dialog (10, 50 or 100), in either the .D layout or the WSPGW layout.
' RunBRANORIO shows the settings dialog and calls WriteElementFile once for each checked period.
' WriteElementFile sorts the selected pipes by start elevation and works out stations, inverts,
' bend strings and laterals for each pipe. It hands these to WriteElementLines, which picks the
' records to write and formats them through GetElementPunchCardString. Between pipes, a flag and a
' held WE record from one pipe's high end travel by reference, so the WE is written just ahead of
' the next junction. Size changes are gathered as CD lines and written after all element records,
' followed by an optional Q line; the finished file then opens in a text editor dialog and is
' saved back on OK, while GetPipes only shows the pipe selection dialog and hands back its
' selection.
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.Land

''' <summary>
''' Every member that does work is Shared and takes its inputs from the dialog forms, so no instance
''' of the class is needed to produce a file.
''' </summary>
Public Class BRANORIO


#Region "Properties"
#Region "Application properties"
    Public Property activeDoc As AcadDocument
    Public Property ElementPath As String

#End Region
#End Region

    ''' <summary>
    ''' Shows the element dialog and, only when it closes with OK, writes one file for each checked
    ''' return period, in the order 10, 50, 100. It returns "Success" also when the dialog is
    ''' cancelled. Any exception that escapes the file writing is caught, and its message is
    ''' returned in place of "Success". The transaction is committed after the files are written; if
    ''' an exception leaves the Using block before Commit, disposing the transaction rolls it back.
    ''' </summary>
    Public Shared Function RunBRANORIO(helpTopic As String) As String
        Try
            Dim db As Database =
                Application.DocumentManager.MdiActiveDocument.Database

            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim pipeNetworkList As New List(Of BRANORIOPipeNetwork)
                ' The dialog is built with the help topic, and it also holds every setting and the
                ' selected pipes that WriteElementFile reads later.
                Dim frmBranorio As New frmBRANORIOElement(helpTopic)
                ' load stormwater systems in the drawing
                'Only write files if the dialog is exited with an OK
                If Application.ShowModalDialog(frmBranorio) = System.Windows.Forms.DialogResult.OK Then
                    'Creates an element file for each return period
                    If frmBranorio.CheckBoxUse10Year.Checked = True Then
                        ' Each call works on its own file. Cancelling the file picker inside one
                        ' call skips only that period, and the checks that follow still run.
                        WriteElementFile(frmBranorio, "10")
                    End If
                    If frmBranorio.CheckBoxUse50Year.Checked = True Then
                        WriteElementFile(frmBranorio, "50")
                    End If
                    If frmBranorio.CheckBoxUse100Year.Checked = True Then
                        WriteElementFile(frmBranorio, "100")
                    End If
                End If
                tr.Commit()
            End Using
        Catch ex As System.Exception
            Return ex.Message
        End Try
        Return "Success"
    End Function
    ''' <summary>
    ''' Shows the pipe selection dialog and returns its SelectedPipes list on OK. On cancel, or when
    ''' any exception is thrown, it returns a new empty ArrayList, so callers see the same result in
    ''' both cases. On the OK path, the Return inside the Using leaves before Commit, so the
    ''' transaction is disposed uncommitted.
    ''' </summary>
    Public Shared Function GetPipes(helpTopic As String) As ArrayList
        Try
            Dim db As Database =
      Application.DocumentManager.MdiActiveDocument.Database

            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim frmSelectPipes As New frmPipeSelection(helpTopic)
                If Application.ShowModalDialog(frmSelectPipes) = System.Windows.Forms.DialogResult.OK Then
                    Return frmSelectPipes.SelectPipe2.SelectedPipes
                End If
                tr.Commit()
            End Using
        Catch ex As System.Exception
        End Try
        Return New ArrayList
    End Function

    ''' <summary>
    ''' Writes one file for the given return period. It resolves the path, asking before it
    ''' overwrites, and writes the title lines. It then walks the pipes in elevation order, working
    ''' out for each pipe the bend strings, structure-adjusted stations, inverts, Manning value and
    ''' laterals before calling WriteElementLines. The running station offset and the WE hand-off
    ''' state are locals, so each period's file starts from zero. After the CD and optional Q lines,
    ''' the file is shown in an editor and rewritten from it on OK.
    ''' </summary>
    Private Shared Sub WriteElementFile(ByRef frmBranorio As frmBRANORIOElement, StormEventYr As String)
        ''Figure out whether to write a dependent microstation file or a independent wsw file, MicroStation vs. WSPGW
        ''Check for existing files with warning and ability to rewrite the file.

        Dim directionStartPt As Point2d
        ' These are the direction points that a deflection is measured against. Each branch below
        ' assigns them before it uses them, so values left from an earlier pipe are not read.
        Dim directionEndPt As Point2d
        ' Counts loop passes, including pipes that failed, so it always equals the loop index;
        ' WriteElementLines uses it to tell the first pipe (0) and the last (Count - 1) from the
        ' middle ones.
        Dim intNumLines As Integer = 0
        ' Chooses the file naming (.D<yr> or _<yr>.WSW) and the column layout used by
        ' GetElementPunchCardString; it also drops the leading 0/1 line.
        Dim boolWSPGW As Boolean = frmBranorio.CheckBoxUseWSPGWOutput.Checked
        ' Holds the "include WE and WX at structures" choice. It is passed to WriteElementLines as
        ' includeWEAndWXAtStructures, while that method's ByRef shouldWriteWE parameter is fed by
        ' checkWSPGelementOutput.
        Dim shouldWriteWE As Boolean = frmBranorio.CheckBoxIncludeWEAndWXAtStructures.Checked

        Dim ElementFilePath As String
        ' Example: a file name of RUN1 for period 50 gives RUN1.D50, or RUN1_50.WSW with WSPGW
        ' output. A name without a folder is resolved against the process's current directory,
        ' both by File.Exists and by the FileStream below.
        If Not boolWSPGW Then ElementFilePath = frmBranorio.TextBoxFileName.Text & ".D" & StormEventYr Else ElementFilePath = frmBranorio.TextBoxFileName.Text & "_" & StormEventYr & ".WSW"

        ' Repeats until the path does not exist or the user agrees to replace it. A picked name
        ' gets its suffix as needed and is checked again, so picking another existing file brings
        ' up the question again.
        While File.Exists(ElementFilePath)
            Select Case MsgBox("File " & ElementFilePath & " already exists!" & Environment.NewLine & "Do you want to replace it?",
                MsgBoxStyle.YesNo,
                "BRANORIO File")
                Case MsgBoxResult.Yes
                    Exit While
                Case MsgBoxResult.No
                    ' The picker opens on the clashing name.
                    frmBranorio.OpenFileDialogLocation.FileName = ElementFilePath
                    If frmBranorio.OpenFileDialogLocation.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                        ElementFilePath = frmBranorio.OpenFileDialogLocation.FileName
                        If Not boolWSPGW Then
                            ' The check ignores case because the path is lowered and the suffix
                            ' digits have no case. For example, RUN.d10 is kept, while RUN.txt
                            ' becomes RUN.txt.D10.
                            If Not ElementFilePath.ToLower.EndsWith(".d" & StormEventYr) Then
                                ElementFilePath = ElementFilePath & ".D" & StormEventYr
                            End If
                        Else
                            ' For WSPGW, the suffix is appended unless the picked name already ends
                            ' in .wsw (any case).
                            If Not ElementFilePath.ToLower.EndsWith(".wsw") Then
                                ' Example: RUN.dat picked for period 100 becomes RUN.dat_100.WSW.
                                ElementFilePath = ElementFilePath & "_" & StormEventYr & ".WSW"
                            End If
                        End If

                    Else
                        ' Cancelling the picker abandons this period without writing anything, and
                        ' RunBRANORIO goes on to the next checked period.
                        Exit Sub
                    End If
            End Select
        End While

        ' FileMode.Create truncates an existing file, which is how a Yes reply replaces it.
        Using fileStream As New System.IO.FileStream(ElementFilePath, System.IO.FileMode.Create)
        Using sw As New System.IO.StreamWriter(fileStream)


        With sw
            If Not boolWSPGW Then
                If frmBranorio.CheckBoxShouldUseOne.Checked = True Then
                    ' Only the .D layout starts with this single 0 or 1 flag line, taken from the
                    ' ShouldUseOne check box.
                    .WriteLine("1")
                Else : .WriteLine("0")
                End If
            End If

            ' T1 carries the run name from the dialog exactly as typed.
            .WriteLine("T1  " & frmBranorio.TextBoxPipeRunName.Text)
            ' The date uses the MM/dd/yyyy custom format, in which '/' becomes the current
            ' culture's date separator. Its 10 characters are padded on the left to 18, so 8
            ' spaces sit between Q<yr> and the date.
            .WriteLine("T2  " & "Q" & StormEventYr & DateTime.Now.ToString("MM/dd/yyyy").PadLeft(18))
            If Not boolWSPGW Then
                ' Both names come from the final path without its extension; they are padded but
                ' never cut. For RUN1.D10 this writes "    RUN1.D10,RUN1.Q10" after the engineer
                ' name.
                .WriteLine("T3  " & frmBranorio.EngineerName & " " & Path.GetFileNameWithoutExtension(ElementFilePath).PadLeft(8) & ".D" & StormEventYr & "," & Path.GetFileNameWithoutExtension(ElementFilePath).PadLeft(4) & ".Q" & StormEventYr)
            Else
                ' For RUN1_10.WSW the base name is RUN1_10, which is 7 characters, so one space
                ' goes in front of it: " RUN1_10.WSW,RUN1_10.Q10".
                .WriteLine("T3  " & frmBranorio.EngineerName & " " & Path.GetFileNameWithoutExtension(ElementFilePath).PadLeft(8) & ".WSW" & "," & Path.GetFileNameWithoutExtension(ElementFilePath).PadLeft(4) & ".Q" & StormEventYr)
            End If

            'Initialize variables needed in each loop
            Dim structAdditionalStation As Double = 0
            'Differential station index for inclusive start of line data points
            Dim pipeAdditionsStation As Double = 0
            ' Starts at 0, so the first pipe adds a CD line unless its size is zero; after that it
            ' holds the last size written.
            Dim last_pipe_dia As Double = 0
            ' CD lines are collected here and written only after every element record.
            Dim CDList As New List(Of String)

            ' Set to the first pipe, in sorted order, that has an alignment; every station query
            ' in the loop is measured against it. It stays Nothing when no selected pipe has one.
            Dim refAlignment As Autodesk.AECC.Interop.Land.AeccAlignment
            ' Pipes are ordered by the Z of their start point, lowest first; the Select is an
            ' identity step. OrderBy is stable, so pipes with equal start Z keep their selection
            ' order. The last pipe in this list is the one that gets the final R, WE and SH
            ' records and supplies the Q flow.
            Dim selectedPipesSorted As List(Of AeccPipe) = frmBranorio.SelectPipe2.SelectedPipes.Cast(Of AeccPipe).Select(Function(p) p).OrderBy(Function(p) p.StartPoint.Z).ToList()
            'Get the reference alignment
            For Each pipe In selectedPipesSorted
                If pipe.Alignment IsNot Nothing Then
                    refAlignment = pipe.Alignment
                    Exit For
                End If
            Next
            ' True while a WE record from an earlier pipe's high end is held in strTempWEString,
            ' waiting to be written before the next junction. WriteElementLines sets and clears it
            ' through ByRef.
            Dim checkWSPGelementOutput As Boolean = False
            ' Holds the WE record itself. It is replaced each time a middle pipe is written while
            ' WE and WX at structures is checked.
            Dim strTempWEString As String = ""

            For pipeCounter As Integer = 0 To selectedPipesSorted.Count - 1

                Dim currentPipe As AeccPipe
                currentPipe = selectedPipesSorted(pipeCounter)
                ' The .NET pipe object supplies the start and end points for the last-pipe outline
                ' test and the delta angle read near the end of each pass.
                Dim currentNETPipe As Autodesk.Civil.DatabaseServices.Pipe = currentPipe.GetNETPipe
                ' These three strings fill the angle-of-curve, angle-point and manholes fields of
                ' the pipe's R record: deflectionPointOneStr goes to the curve field,
                ' deflectionAngStr to the angle point and deflectionPointTwoStr to the manholes
                ' field. An empty string leaves its field blank.
                Dim deflectionAngStr As String = ""
                Dim deflectionPointOneStr As String = ""
                Dim deflectionPointTwoStr As String = ""
                Try
                    ' Every pipe but the last measures its bend against the direction of the next
                    ' pipe in the sorted list.
                    If pipeCounter < selectedPipesSorted.Count - 1 Then
                        'Get the direction points of the next pipe
                        Dim nextCivPipe = selectedPipesSorted(pipeCounter + 1)

                        ' A radius near zero marks a straight pipe, whose direction runs from its
                        ' low end to its high end in plan. A curved pipe gets its direction points
                        ' from GetCurvePipeTestDirectionPoints.
                        If (nextCivPipe.Radius.ApproximatelyEquals(0)) Then
                            'Not a curve
                            directionStartPt = nextCivPipe.GetLowEndPoint2d()
                            directionEndPt = nextCivPipe.GetHighEndPoint2d()
                        Else
                            nextCivPipe.GetCurvePipeTestDirectionPoints(directionStartPt, directionEndPt)
                        End If

                        ' This angle, from the current pipe to the next pipe's direction, feeds
                        ' the angle-point field; the tolerance cases are handled just below.
                        Dim deflectionAngGJA As Double = currentPipe.GetDeflectionAngleByPoints(directionStartPt.ToPoint3d, directionEndPt.ToPoint3d)
                        'Work-around for deflection angles that are very nearly zero, PI or 2*PI
                        If deflectionAngGJA.ApproximatelyEquals(0) Or deflectionAngGJA.ApproximatelyEquals(Math.PI) Or deflectionAngGJA.ApproximatelyEquals(2 * Math.PI) Then
                            'Deflection Angle is near zero, PI or 2*PI then
                        Else
                            ' Non-trivial deflections above PI are shifted down by 2*PI, so the
                            ' written angle lies between -PI and PI. For example, 0.5 rad stays
                            ' 0.5 rad, or 28.648 deg. Angles within tolerance of 0, PI or 2*PI leave all
                            ' three strings empty, so no bend is written.
                            If deflectionAngGJA > Math.PI Then
                                deflectionAngGJA = deflectionAngGJA - Math.PI * 2
                            End If
                            ' Degrees are rounded to three places here but to two places in the
                            ' last-pipe branch below.
                            deflectionAngStr = deflectionAngGJA.ToDegrees.ToStringRound(3)
                            ' ".000" fills the angle-of-curve field and "0" the manholes field.
                            ' The curve field may still be replaced by the pipe's delta angle
                            ' before the record is written.
                            deflectionPointOneStr = ".000"
                            deflectionPointTwoStr = "0"
                        End If
                    ElseIf pipeCounter = selectedPipesSorted.Count - 1 Then
                        ' The top pipe has no next pipe, so its bend is taken against its high-end
                        ' structure. A cylindrical structure gives no bend, and the three strings
                        ' stay empty. Any other shape is tested through its outline polyline.
                        Dim highStructure = currentPipe.GetHighEndStructure()
                        If highStructure.BoundingShape = AeccStructureBoundingShape.aeccStructureBoundingShapeCylinder Then


                        Else
                            ' Both the outline polyline and the check line are disposed at the end
                            ' of their Using blocks.
                            Using structPoly As Polyline = highStructure.GetOutlinePolyline
                                ' The check line runs between the pipe's start and end points,
                                ' each taken through a 2D point first.
                                Using structCheckLine As New Line(Point3dExtensions.ToPoint2d(currentNETPipe.StartPoint).ToPoint3d, Point3dExtensions.ToPoint2d(currentNETPipe.EndPoint).ToPoint3d)
                                    Dim intersectPointsColl As New Point3dCollection
                                    ' Intersect.OnBothOperands keeps only points that lie on both
                                    ' the outline and the check segment, not on their extensions.
                                    structPoly.IntersectWith(structCheckLine, Intersect.OnBothOperands, intersectPointsColl, Nothing, Nothing)
                                    ' When the pipe never crosses the outline, direction is taken
                                    ' from the high end across the outline, its tangent at the
                                    ' nearest point turned a quarter turn as below.
                                    If intersectPointsColl.Count = 0 Then
                                        Dim highPt As Point2d = currentPipe.GetHighEndPoint2d
                                        Dim closestPt = structPoly.GetClosestPointTo(highPt.ToPoint3d, True)
                                        Dim slope = (structPoly.GetFirstDerivative(closestPt)).AngleOnPlane(New Plane())
                                        directionStartPt = highPt
                                        directionEndPt = PolarPoint(highPt.ToPoint3d, slope + Math.PI / 2, 1).ToPoint2d
                                    Else
                                        ' The first crossing is snapped onto the outline, and the
                                        ' outline's tangent angle there, measured in the XY plane
                                        ' of a default Plane, is turned a quarter turn. A point
                                        ' one unit along that heading gives the direction. For
                                        ' example, an outline edge running along +X (angle 0)
                                        ' gives a direction along +Y from the crossing.
                                        Dim closestPt = structPoly.GetClosestPointTo(intersectPointsColl(0), True)
                                        Dim slope = (structPoly.GetFirstDerivative(closestPt)).AngleOnPlane(New Plane())
                                        directionStartPt = closestPt.ToPoint2d
                                        directionEndPt = PolarPoint(closestPt, slope + Math.PI / 2, 1).ToPoint2d
                                    End If

                                    ' The same tolerance and shift rules as for middle pipes apply
                                    ' here, but the angle is rounded to two places.
                                    Dim deflectionAngGJA As Double = currentPipe.GetDeflectionAngleByPoints(directionStartPt.ToPoint3d, directionEndPt.ToPoint3d)
                                    'Work-around for deflection angles that are very nearly zero, PI or 2*PI
                                    If deflectionAngGJA.ApproximatelyEquals(0) Or deflectionAngGJA.ApproximatelyEquals(Math.PI) Or deflectionAngGJA.ApproximatelyEquals(2 * Math.PI) Then
                                        'Deflection Angle is near zero, PI or 2*PI then
                                    Else
                                        If deflectionAngGJA > Math.PI Then
                                            deflectionAngGJA = deflectionAngGJA - Math.PI * 2
                                        End If
                                        deflectionAngStr = deflectionAngGJA.ToDegrees.ToStringRound(2)
                                        deflectionPointOneStr = ".000"
                                        deflectionPointTwoStr = "0"

                                    End If
                                End Using
                            End Using
                        End If
                    End If

                    Dim structLowest As AeccStructure

                    Dim lowest_pipe_inv As Double
                    Dim currentPipe_lowest_manhole_t As Double = 0.0
                    Dim ptA As AeccGeoEntityPosition
                    If currentPipe.StartPoint.Z < currentPipe.EndPoint.Z Then
                        ptA = currentPipe.StartPoint
                    Else
                        ptA = currentPipe.EndPoint
                    End If

                    '--------------Low end structure
                    structLowest = currentPipe.GetLowEndStructure
                    Dim highest_pipe_inv As Double
                    Dim structLowestDiameter As Double
                    Dim structLowestRadius As Double
                    Dim structHighest As AeccStructure
                    Dim sw_TWStructure As Boolean
                    ' When a low-end structure exists, its rounded width, its station on the
                    ' reference alignment (shifted by the running offset) and the junction flag
                    ' are all taken from it.
                    If Not structLowest Is Nothing Then
                        ' Rounded to two places; it is subtracted from the low pipe station below
                        ' when pipe stationing is off.
                        structLowestDiameter = Math.Round(structLowest.StructureDiameterOrWidth, 2)
                        currentPipe_lowest_manhole_t = structLowest.GetStation(refAlignment, structAdditionalStation)

                        ' The junction flag is true for any part type other than 101, and for part
                        ' type 101 only when more than two pipes connect to it. It decides whether
                        ' a middle pipe gets a JX record.
                        sw_TWStructure = (Not structLowest.PartType = 101) Or (structLowest.PartType = 101 And structLowest.ConnectedPipesCount > 2)
                        structLowestRadius = If(structLowest.Position.X.ApproximatelyEquals(ptA.X) And structLowest.Position.Y.ApproximatelyEquals(ptA.Y), structLowestDiameter / 2, 0)
                    Else
                        ' Without a low structure, nothing shifts the station, there is no
                        ' junction, and the structure station falls back to the running offset
                        ' alone.
                        sw_TWStructure = False
                        structLowestDiameter = 0
                        currentPipe_lowest_manhole_t = structAdditionalStation
                        structLowestRadius = 0
                    End If
                    Dim lowest_pipe_sta As Double
                    ' With pipe stationing, the pipe's own low station is used. Otherwise the full
                    ' rounded structure width is subtracted, not half of it; for example, a low
                    ' pipe station of 100.00 and a 4.00 structure give 96.00.
                    If frmBranorio.CheckBoxShouldUsePipeStationing.Checked Then
                        lowest_pipe_sta = currentPipe.GetLowestPipeStation(refAlignment, structAdditionalStation)
                    Else
                        lowest_pipe_sta = currentPipe.GetLowestPipeStation(refAlignment, structAdditionalStation) - structLowestDiameter
                    End If

                    ' The lowest invert feeds the SO, WX and JX records. For the first pipe it
                    ' also becomes the SO elevation when the invert option is chosen.
                    lowest_pipe_inv = currentPipe.GetLowestInvertElevation

                    'Update the current Manning's value
                    Dim m As Double = currentPipe.GetManningsValue

                    'Check for nonexistent pipe structures at edges
                    If frmBranorio.CheckBoxShouldUsePipeStationing.Checked Then
                        currentPipe_lowest_manhole_t = lowest_pipe_sta
                    ElseIf Double.IsNaN(currentPipe_lowest_manhole_t) Then
                        currentPipe_lowest_manhole_t = lowest_pipe_sta
                    End If

                    '--------------------------------------------------HIGH
                    Dim structHighestDiameter As Double
                    Dim currentPipeHighestManholeT As Double = 0
                    Dim highest_pipe_sta As Double
                    structHighest = currentPipe.GetHighEndStructure
                    ' The high end mirrors the low end: it takes the rounded width and the station
                    ' against the reference alignment, and falls back to the running offset when
                    ' there is no structure.
                    If Not structHighest Is Nothing Then
                        structHighestDiameter = Math.Round(structHighest.StructureDiameterOrWidth, 2)
                        currentPipeHighestManholeT = structHighest.GetStation(refAlignment, structAdditionalStation)

                        ' A high structure that has no alignment of its own and a part type other
                        ' than 101 adds its full, unrounded width to the offset used by every
                        ' later pipe. For example, a 5.00 wide structure here makes the next
                        ' pipe's station queries use an offset 5.00 larger.
                        If structHighest.Alignment Is Nothing Then
                            If Not structHighest.PartType = 101 Then
                                pipeAdditionsStation = structHighest.StructureDiameterOrWidth
                            End If
                        End If
                    Else
                        structHighestDiameter = 0
                        currentPipeHighestManholeT = structAdditionalStation
                    End If

                    ' This mirrors the low end: without pipe stationing, the rounded high
                    ' structure width is added. For example, pipe stations 100.00 to 150.00
                    ' between 4.00 and 5.00 structures give 96.00 and 155.00.
                    If frmBranorio.CheckBoxShouldUsePipeStationing.Checked Then
                        highest_pipe_sta = currentPipe.GetHighestPipeStation(refAlignment, structAdditionalStation)
                    Else
                        highest_pipe_sta = currentPipe.GetHighestPipeStation(refAlignment, structAdditionalStation) + structHighestDiameter
                    End If

                    ' The high invert goes into this pipe's R record and, if one is held, its WE
                    ' record.
                    highest_pipe_inv = currentPipe.GetHighestInvertElevation
                    '====================PIPE SIZE CHANGE
                    Dim thisPipeSize = currentPipe.InnerDiameterOrWidth * 12


                    ' Size is the inner diameter or width times 12, so 1.5 becomes 18. Each change
                    ' from the previous pipe's size adds a CD line, so a run of 18, 24, 18 gives
                    ' three CD lines, the first and third alike. The line is "CD", the size padded
                    ' to 4, "4" padded to 3, then the two-place form of size / 12 padded to 18.
                    If last_pipe_dia <> thisPipeSize Then
                        CDList.Add("CD" & thisPipeSize.ToString("0").PadLeft(4) & "4".PadLeft(3) & (thisPipeSize / 12).ToStringTwoPlaces.PadLeft(18))
                        last_pipe_dia = thisPipeSize

                    End If

                    'Get the lateral information
                    Dim strLatName1 As String = Nothing
                    ' The lateral outputs start as Nothing or 0, and GetLateralInformation fills
                    ' them only for laterals it finds. With none found, the names stay empty and
                    ' WriteElementLines writes no lateral fields.
                    Dim strLatName2 As String = Nothing
                    Dim strLLatInv1 As Double
                    Dim strLLatInv2 As Double
                    Dim dLatPipeSize1 As Double
                    Dim dLatPipeSize2 As Double
                    Dim Flow1 As Double
                    Dim Flow2 As Double
                    Dim angleDeflectionOne As String
                    Dim angleDeflectionTwo As String
                    ' The unsorted selection is passed so that no pipe in the run is counted as a
                    ' lateral.
                    Dim selectedPipesList As ArrayList = frmBranorio.SelectPipe2.SelectedPipes
                    GetLateralInformation(currentPipe, strLatName1, strLatName2, strLLatInv1, strLLatInv2, dLatPipeSize1, dLatPipeSize2, selectedPipesList, Flow1, Flow2, angleDeflectionOne, angleDeflectionTwo, frmBranorio.CheckBoxShouldUsePipeStationing.Checked)
                    ' Double.MaxValue is taken to mean there is no delta angle. Otherwise the
                    ' delta angle, in degrees through ToStringTwoPlaces, replaces the curve field.
                    ' If no bend was found, the angle-point field gets ".000" and the manholes
                    ' field "0" as well.
                    Dim deltaAngle As Double = currentNETPipe.GetDeltaAngle
                    If deltaAngle <> Double.MaxValue Then
                        deflectionPointOneStr = deltaAngle.ToDegrees.ToStringTwoPlaces
                        If String.IsNullOrEmpty(deflectionAngStr) Then
                            deflectionAngStr = ".000"
                            deflectionPointTwoStr = "0"
                        End If
                    End If
                    ' Argument order matters here: the three angle strings map to the curve,
                    ' angle-point and manholes fields. checkWSPGelementOutput and strTempWEString
                    ' come back updated and carry a held WE record into the next pass.
                    WriteElementLines(sw, boolWSPGW, intNumLines, frmBranorio, lowest_pipe_sta, lowest_pipe_inv, currentPipe.HGLDown, currentPipe_lowest_manhole_t, thisPipeSize, highest_pipe_sta, highest_pipe_inv, m, deflectionPointOneStr, deflectionAngStr, deflectionPointTwoStr, selectedPipesSorted, strLatName1, strLatName2, sw_TWStructure, checkWSPGelementOutput, shouldWriteWE,
                               strTempWEString, dLatPipeSize1, dLatPipeSize2, Flow1, Flow2, strLLatInv1, strLLatInv2, angleDeflectionOne, angleDeflectionTwo, currentPipe.HGLUp)

                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' Only AutoCAD runtime errors are caught here; that pipe writes no lines, the user
                    ' is told and the run continues. Any other exception ends the file and reaches the
                    ' message returned by RunBRANORIO.
                    Dim errPrompt = ex.Message
                    MsgBox("Pipe " & currentPipe.Name & " was not written: " & errPrompt, MsgBoxStyle.Exclamation, "BRANORIO File")
                End Try
                ' Counting after the Try keeps the counter in step with pipeCounter even when a
                ' pipe failed.
                intNumLines += 1
                'Reset the station offsets
                structAdditionalStation += pipeAdditionsStation
                ' The width found for this pipe has just been added to the running offset;
                ' clearing it makes it count only once.
                pipeAdditionsStation = 0

            Next
            'Writing the CD elements
            For Each cdLine In CDList
                ' CD lines follow all element records, in the order the size changes were met
                ' along the run.
                sw.WriteLine(cdLine)
            Next

            'This is so that the return periods are consistant with the hgl.
            If frmBranorio.CheckBoxAddLastPipeQ.Checked Then
                ' The Q line uses the flow of the last pipe in sorted order, rounded to three
                ' places and padded to 18, followed by "   .0". With an empty selection, Last
                ' throws, and the exception message is what RunBRANORIO returns.
                Dim lastFlowRate As Double = selectedPipesSorted.Last.GetFlowRate
                .WriteLine("Q" & lastFlowRate.ToStringRound(3).PadLeft(18) & "   .0")
            End If
            ' Closing the writer also flushes and closes the file stream, which has to happen
            ' before the editor loads the file; the later Close and disposals then have nothing
            ' left to do.
            .Close()

        End With
        fileStream.Close()
        End Using
        End Using
        ' The file is loaded as plain text in a fixed-width font, so the padded columns line up
        ' for hand editing.
        Dim frmTE As New frmTextEditor()
        frmTE.RichTextBoxBRANORIO.LoadFile(ElementFilePath, System.Windows.Forms.RichTextBoxStreamType.PlainText)
        frmTE.RichTextBoxBRANORIO.Font = New System.Drawing.Font("Courier New", 10)
        ' On Cancel the file stays as written. WriteAllLines ends every line with a line break,
        ' the last one included.
        If Application.ShowModalDialog(frmTE) = System.Windows.Forms.DialogResult.OK Then
            ' On OK, the editor text replaces the file, one entry per editor line.
            Dim lines As List(Of String) = frmTE.RichTextBoxBRANORIO.Lines.ToList
            System.IO.File.WriteAllLines(ElementFilePath, lines)
        End If
    End Sub

    ''' <summary>
    ''' Looks at the structure at the current pipe's low end and, only when more than two pipes
    ''' connect to it, picks up to two laterals. A lateral is a connected pipe that is outside the
    ''' selected run and named differently from the current pipe. The first one found fills the ...1
    ''' outputs and the second fills the ...2 outputs, then the scan stops, so any further connected
    ''' pipes are ignored. An output slot with no lateral keeps whatever value the caller passed in.
    ''' </summary>
    Private Shared Sub GetLateralInformation(ByRef currentPipe As AeccPipe,
                                             ByRef strLatName1 As String,
                                             ByRef strLatName2 As String,
                                             ByRef latInvert1 As Double,
                                             ByRef latInvert2 As Double,
                                             ByRef dLatPipeSize1 As Double,
                                             ByRef dLatPipeSize2 As Double,
                                             ByRef pipeRunList As ArrayList,
                                             ByRef flowRateLat1 As Double,
                                             ByRef flowRateLat2 As Double,
                                             ByRef deflectionAng1 As String,
                                             ByRef deflectionAng2 As String,
                                             ByVal shouldUsePipeStationing As Boolean)
        ' No low structure, or two or fewer connected pipes, leaves every output unchanged.
        Dim lowStructure As AeccStructure = currentPipe.GetLowEndStructure
        If Not lowStructure Is Nothing Then
            If lowStructure.ConnectedPipesCount > 2 Then

                ' This is the highest index, because the loop bound is inclusive; connected pipes
                ' are read by Short index.
                Dim NumOfConnectedPipes = lowStructure.ConnectedPipesCount - 1
                For k As Integer = 0 To NumOfConnectedPipes
                    If Not pipeRunList.Contains(lowStructure.Item(CShort(k))) Then
                        If Not lowStructure.Item(CShort(k)).Name = currentPipe.Name Then
                            ' is this the first lateral?
                            If String.IsNullOrEmpty(strLatName1) Then
                                With lowStructure.Item(CShort(k))
                                    strLatName1 = .Name
                                    ' Each lateral records its lowest invert, its size times 12
                                    ' and its flow. Its deflection from the current pipe is folded
                                    ' by CorrectDeflectionAngleAndConvertToString.
                                    latInvert1 = .GetLowestInvertElevation
                                    'Cardcode dia(3.5.1)
                                    dLatPipeSize1 = .InnerDiameterOrWidth * 12
                                    flowRateLat1 = .GetFlowRate
                                    Dim deflectionAng1Dbl As Double = .GetDeflectionAngleBetweenPipes(currentPipe)
                                    deflectionAng1 = CorrectDeflectionAngleAndConvertToString(deflectionAng1Dbl, 1)
                                End With

                            ElseIf String.IsNullOrEmpty(strLatName2) Then

                                'First Lateral exists
                                With lowStructure.Item(CShort(k))
                                    strLatName2 = .Name
                                    latInvert2 = .GetLowestInvertElevation
                                    'Cardcode dia(3.5.1)
                                    dLatPipeSize2 =
                                        .InnerDiameterOrWidth * 12
                                    flowRateLat2 = .GetFlowRate
                                    Dim deflectionAng2Dbl As Double =
                                        .GetDeflectionAngleBetweenPipes(currentPipe)
                                    ' The second lateral takes the same values as the first, into
                                    ' the ...2 outputs.
                                    deflectionAng2 = CorrectDeflectionAngleAndConvertToString(deflectionAng2Dbl, 2)
                                End With
                                ' Two laterals fill every lateral slot the JX record has, so the
                                ' scan ends here.
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If
        End If


    End Sub

    ''' <summary>
    ''' Turns a deflection in radians into a degree string. A value above PI first loses 2*PI. Then
    ''' any value whose size exceeds PI/2 is mirrored about 90 degrees with its sign kept: PI - a
    ''' when positive, -PI - a when negative. For example, 2.5 rad (143.24 degrees) becomes 0.6416
    ''' rad, or 36.76 degrees. Likewise, 4.0 rad becomes -2.2832, then -0.8584 rad, or -49.18
    ''' degrees. The int argument only labels the Debug output.
    ''' </summary>
    Private Shared Function CorrectDeflectionAngleAndConvertToString(deflectionAngDbl As Double, int As Integer) As String
        Debug.Write("Deflection " & int & ": " & deflectionAngDbl.ToString)

        deflectionAngDbl = If(deflectionAngDbl > Math.PI, deflectionAngDbl - (2 * Math.PI), deflectionAngDbl)

        Debug.WriteLine("Deflection " & int & " Adjusted: " & deflectionAngDbl.ToString)

        If Math.Abs(deflectionAngDbl) > Math.PI / 2 Then
            If deflectionAngDbl > 0 Then
                'if the sign of the angle is positive, an angle greater than 90 degrees must be reduced by 180 degrees, and the sign made negative
                deflectionAngDbl = (Math.PI / 2) - (deflectionAngDbl - (Math.PI / 2))
            Else 'sign of angle is negative
                'if the sign of the angle is negative, an angle greater than 90 degrees must be increased by 180 degrees, and the sign made negative
                deflectionAngDbl = -(Math.PI / 2) - ((deflectionAngDbl + (Math.PI / 2)))
            End If
        End If

        Dim deflectionAngStr As String = (deflectionAngDbl * (180 / Math.PI)).ToString
        Debug.WriteLine("Deflection " & int & " Degrees: " & deflectionAngStr)

        Return deflectionAngStr
    End Function

    ''' <summary>
    ''' Builds one fixed-width element record. The type is left-aligned in 3 characters, and every
    ''' other field is right-aligned to its width. The parameter names give the .D layout's columns;
    ''' the WSPGW layouts use other widths. PadLeft never truncates, so a value longer than its
    ''' width pushes all later fields to the right.
    ''' </summary>
    Private Shared Function GetElementPunchCardString(useWSPGW As Boolean, elemType___01to03 As String, sta1_______04to12 As String,
                                            inv1_______13to19 As String, xSecUSElev_20to22 As String, latOne_____23to25 As String,
                                            latTwo_____26to28 As String, mannings___29to32 As String, q3_________33to40 As String,
                                            q4_________41to48 As String, inv3_______49to55 As String, inv4_______56to62 As String,
                                            angOfCurve_63to68 As String, angPt______69to74 As String, noMHs______75to76 As String,
                                           empty______77to80 As String) As String

        ' The element type is written the same way in all three layouts; in WSPGW mode, only the R
        ' type switches to the second set of widths.
        Dim wspgw_type As String = elemType___01to03
        If useWSPGW Then 'WSPGW
            'R          STATION        END ELEV  X-SECT    # JCT   # JCT  MANNING    Q(3)      Q(4)   INV3    INV4   BND ANG  ANG PT   2DMH
            If Not wspgw_type = "R" Then
                ' WSPGW widths for types other than R: X-section 4, Manning 5, Q(4) 7, both extra
                ' inverts 9 and angle point 8. That gives a full width of 87 characters when every
                ' value fits.
                Return wspgw_type.PadRight(3) &
                   sta1_______04to12.PadLeft(9) &
                   inv1_______13to19.PadLeft(7) &
                   xSecUSElev_20to22.PadLeft(4) &
                   latOne_____23to25.PadLeft(3) &
                   latTwo_____26to28.PadLeft(3) &
                   mannings___29to32.PadLeft(5) &
                   q3_________33to40.PadLeft(8) &
                   q4_________41to48.PadLeft(7) &
                   inv3_______49to55.PadLeft(9) &
                   inv4_______56to62.PadLeft(9) &
                   angOfCurve_63to68.PadLeft(6) &
                   angPt______69to74.PadLeft(8) &
                   noMHs______75to76.PadLeft(2) &
                   empty______77to80.PadLeft(4)
            Else
                ' WSPGW widths for R: Q(4) 8, both extra inverts 7 and angle point 6. That gives a
                ' full width of 82 characters.
                Return wspgw_type.PadRight(3) &
                   sta1_______04to12.PadLeft(9) &
                   inv1_______13to19.PadLeft(7) &
                   xSecUSElev_20to22.PadLeft(4) &
                   latOne_____23to25.PadLeft(3) &
                   latTwo_____26to28.PadLeft(3) &
                   mannings___29to32.PadLeft(5) &
                   q3_________33to40.PadLeft(8) &
                   q4_________41to48.PadLeft(8) &
                   inv3_______49to55.PadLeft(7) &
                   inv4_______56to62.PadLeft(7) &
                   angOfCurve_63to68.PadLeft(6) &
                   angPt______69to74.PadLeft(6) &
                   noMHs______75to76.PadLeft(2) &
                   empty______77to80.PadLeft(4)
            End If
        Else
            ' .D layout widths: 3, 9, 7, 3, 3, 3, 4, 8, 8, 7, 7, 6, 6, 2 and 4. These fill columns
            ' 1 to 80 exactly when every value fits.
            Return wspgw_type.PadRight(3) &
                   sta1_______04to12.PadLeft(9) &
                   inv1_______13to19.PadLeft(7) &
                   xSecUSElev_20to22.PadLeft(3) &
                   latOne_____23to25.PadLeft(3) &
                   latTwo_____26to28.PadLeft(3) &
                   mannings___29to32.PadLeft(4) &
                   q3_________33to40.PadLeft(8) &
                   q4_________41to48.PadLeft(8) &
                   inv3_______49to55.PadLeft(7) &
                   inv4_______56to62.PadLeft(7) &
                   angOfCurve_63to68.PadLeft(6) &
                   angPt______69to74.PadLeft(6) &
                   noMHs______75to76.PadLeft(2) &
                   empty______77to80.PadLeft(4)
        End If

    End Function

    ''' <summary>
    ''' Builds a fixed-width 80-character card. The card code is left-aligned in 3, followed by
    ''' fields of 4, 3 and 4, three of 7 and nine of 5, all right-aligned and never cut.
    ''' </summary>
    Private Shared Function GetCDPunchCardString(cardCode___01to03 As String, xSecIdNo___04to07 As String, chanType___08to10 As String,
                                                 noPiers____11to14 As String, avgWidth___15to21 As String, heigthOrDi_22to28 As String,
                                                 baseWidth__29to35 As String, zL_________36to40 As String, zR_________41to45 As String,
                                                 invCross___46to50 As String, yPier5_____51to55 As String, yPier6_____56to60 As String,
                                                 yPier7_____61to65 As String, yPier8_____66to70 As String, yPier9_____71to75 As String,
                                                  yPier10____76to80 As String) As String

        'XSec ID Number: CD - Culvert Code, U - Pipe Code
        Return cardCode___01to03.PadRight(3) &
                       xSecIdNo___04to07.PadLeft(4) &
                       chanType___08to10.PadLeft(3) &
                       noPiers____11to14.PadLeft(4) &
                       avgWidth___15to21.PadLeft(7) &
                       heigthOrDi_22to28.PadLeft(7) &
                       baseWidth__29to35.PadLeft(7) &
                       zL_________36to40.PadLeft(5) &
                       zR_________41to45.PadLeft(5) &
                       invCross___46to50.PadLeft(5) &
                       yPier5_____51to55.PadLeft(5) &
                       yPier6_____56to60.PadLeft(5) &
                       yPier7_____61to65.PadLeft(5) &
                       yPier8_____66to70.PadLeft(5) &
                       yPier9_____71to75.PadLeft(5) &
                       yPier10____76to80.PadLeft(5)

    End Function

    ''' <summary>
    ''' A WE record carries the high end's station, invert and whole-number size; every other field
    ''' is blank.
    ''' </summary>
    Private Shared Function GetWEString(useWSPGW As Boolean,
                                        highPipeSta As Double,
                                        highPipeInvert As Double,
                                        pipeSizeInch As Double) As String
        Return GetElementPunchCardString(useWSPGW,
                                         "WE",
                                         sta1_______04to12:=highPipeSta.ToStringTwoPlaces,
                                         inv1_______13to19:=highPipeInvert.ToStringTwoPlaces,
                                         xSecUSElev_20to22:=pipeSizeInch.ToString("0"),
                                         latOne_____23to25:="",
                                         latTwo_____26to28:="",
                                         mannings___29to32:="",
                                         q3_________33to40:="",
                                         q4_________41to48:="",
                                         inv3_______49to55:="",
                                         inv4_______56to62:="",
                                         angOfCurve_63to68:="",
                                         angPt______69to74:="",
                                         noMHs______75to76:="",
                                         empty______77to80:="")
    End Function

    ''' <summary>
    ''' A WX record carries the low structure station, the low invert and the whole-number size;
    ''' every other field is blank.
    ''' </summary>
    Private Shared Function GetWXString(useWSPGW As Boolean,
                                        lowMHStation As Double,
                                        lowPipeInvert As Double,
                                        pipeSizeInch As Double) As String
        Return GetElementPunchCardString(useWSPGW,
                                         "WX",
                                         sta1_______04to12:=lowMHStation.ToStringTwoPlaces,
                                         inv1_______13to19:=lowPipeInvert.ToStringTwoPlaces,
                                         xSecUSElev_20to22:=pipeSizeInch.ToString("0"),
                                         latOne_____23to25:="",
                                         latTwo_____26to28:="",
                                         mannings___29to32:="",
                                         q3_________33to40:="",
                                         q4_________41to48:="",
                                         inv3_______49to55:="",
                                         inv4_______56to62:="",
                                         angOfCurve_63to68:="",
                                         angPt______69to74:="",
                                         noMHs______75to76:="",
                                         empty______77to80:="")
    End Function



    ''' <summary>
    ''' Writes the records for one pipe, chosen by its position in the sorted run. The first pipe
    ''' writes SO, WX and R. A middle pipe writes R, preceded by a JX block when its low end is a
    ''' junction. The last pipe writes R, WE and SH. With a single pipe only the first case runs, so
    ''' no WE or SH is written. When WE and WX at structures is checked, each middle pipe leaves its
    ''' high-end WE in tempWEString with shouldWriteWE set, and the next junction writes that WE
    ''' just ahead of its JX.
    ''' </summary>
    Private Shared Sub WriteElementLines(ByRef sw As StreamWriter,
                                         useWSPGW As Boolean,
                                         pipeNum As Integer,
                                         ByRef frmBranorio As frmBRANORIOElement,
                                         lowPipeSta As Double,
                                         lowPipeInvert As Double,
                                         hglDown As Double,
                                         lowMHStation As Double,
                                         pipeSizeInch As Double,
                                         highPipeSta As Double,
                                         highPipeInvert As Double,
                                         Mannings As Double,
                                         angleOfCurveStr As String,
                                         anglePointStr As String,
                                         numManholes As String,
                                         pipeListSorted As List(Of AeccPipe),
                                         strLatName1 As String,
                                         strLatName2 As String,
                                         hasJunctionAtLowEnd As Boolean,
                                         ByRef shouldWriteWE As Boolean,
                                         includeWEAndWXAtStructures As Boolean,
                                         ByRef tempWEString As String,
                                         dLatPipeSize1 As Double,
                                         dLatPipeSize2 As Double,
                                         flowRateLat1 As Double,
                                         flowRateLat2 As Double,
                                         latInv1 As Double,
                                         latInv2 As Double,
                                         deflectionAng1 As String,
                                         deflectionAng2 As String,
                                         hglUp As Double)

        ' For the first pipe, the SO record's starting elevation comes from the chosen radio
        ' button. When none of the three is checked, the user's text is used exactly as typed.
        If pipeNum = 0 Then
            Dim ElevSoStr As String
            If frmBranorio.RadioButtonSOInvertElev.Checked = True Then
                ElevSoStr = lowPipeInvert.ToStringTwoPlaces
            ElseIf frmBranorio.RadioButtonSOZero.Checked = True Then
                ElevSoStr = "0.00"
            ElseIf frmBranorio.RadioButtonSOHydraulicGradeLine.Checked = True Then
                ElevSoStr = hglDown.ToStringTwoPlaces
            Else : ElevSoStr = frmBranorio.TextBoxSOUserElev.Text
            End If

            ' In the SO record, the start elevation sits in the inv3 field (the eleventh
            ' argument). The station is the low structure station, and the invert is the low pipe
            ' invert.
            sw.WriteLine(GetElementPunchCardString(useWSPGW,
                                                   "SO",
                                                   lowMHStation.ToStringTwoPlaces,
                                                   lowPipeInvert.ToStringTwoPlaces,
                                                  pipeSizeInch.ToString("0"),
                    "", "", "", "", "",
                    ElevSoStr,
                        "", "", "", "", ""))

            ' The first pipe always gets a WX, whether or not WE and WX at structures is checked,
            ' and it leaves no WE held for the next pipe.
            sw.WriteLine(GetWXString(useWSPGW, lowMHStation, lowPipeInvert, pipeSizeInch))

            ' write R element for first pipe
            sw.WriteLine(GetElementPunchCardString(useWSPGW,
                                                   "R",
                                                   highPipeSta.ToStringTwoPlaces,
                                                   highPipeInvert.ToStringTwoPlaces,
                                                   xSecUSElev_20to22:=pipeSizeInch.ToString("0"), latOne_____23to25:="", latTwo_____26to28:="", mannings___29to32:=Mannings.ToString(".000"), q3_________33to40:="", q4_________41to48:="", inv3_______49to55:="", inv4_______56to62:="", angOfCurve_63to68:=angleOfCurveStr, angPt______69to74:=anglePointStr, noMHs______75to76:=numManholes, empty______77to80:=""))


        ElseIf pipeNum < pipeListSorted.Count - 1 Then
            ' With two laterals, the JX record carries both lateral sizes, flows, inverts and
            ' angles.
            If Not String.IsNullOrEmpty(strLatName1) And Not String.IsNullOrEmpty(strLatName2) Then
                If hasJunctionAtLowEnd Then
                    ' A WE held from an earlier pipe is written once, ahead of this junction, and
                    ' the flag is cleared.
                    If includeWEAndWXAtStructures And shouldWriteWE = True Then
                        shouldWriteWE = False
                        sw.WriteLine(tempWEString)
                    End If
                    ' JX uses the low structure station and the low invert. Lateral sizes are
                    ' written as whole numbers, flows and angles go through ToStringOnePlace, and
                    ' lateral inverts go through ToStringTwoPlaces.
                    sw.WriteLine(GetElementPunchCardString(useWSPGW,
                                                   "JX",
                                                   sta1_______04to12:=lowMHStation.ToStringTwoPlaces,
                                                   inv1_______13to19:=lowPipeInvert.ToStringTwoPlaces,
                                                   xSecUSElev_20to22:=pipeSizeInch.ToString("0"),
                                                   latOne_____23to25:=dLatPipeSize1.ToString("0"),
                                                   latTwo_____26to28:=dLatPipeSize2.ToString("0"),
                                                   mannings___29to32:=Mannings.ToString(".000"),
                                                   q3_________33to40:=flowRateLat1.ToStringOnePlace,
                                                   q4_________41to48:=flowRateLat2.ToStringOnePlace,
                                                   inv3_______49to55:=latInv1.ToStringTwoPlaces,
                                                   inv4_______56to62:=latInv2.ToStringTwoPlaces,
                                                   angOfCurve_63to68:=deflectionAng1.ToDouble.ToStringOnePlace,
                                                   angPt______69to74:=deflectionAng2.ToDouble.ToStringOnePlace,
                                                   noMHs______75to76:="",
                                                   empty______77to80:=""))

                    ' When WE and WX at structures is checked, a WX follows the JX at the same
                    ' station and invert.
                    If includeWEAndWXAtStructures Then
                        sw.WriteLine(GetWXString(useWSPGW, lowMHStation, lowPipeInvert, pipeSizeInch))
                    End If

                    ' R closes the pipe at its high end. It carries the Manning value in .000
                    ' form, so 0.013 becomes .013, along with the three bend strings.
                    sw.WriteLine(GetElementPunchCardString(useWSPGW,
                                                          "R",
                                                          highPipeSta.ToStringTwoPlaces,
                                                          highPipeInvert.ToStringTwoPlaces,
                                                          pipeSizeInch.ToString("0"),
                                                          "",
                                                          "",
                                                          Mannings.ToString(".000"),
                                                          "",
                                                          "",
                                                          "",
                                                          "",
                                                          angleOfCurveStr,
                                                          anglePointStr,
                                                          numManholes,
                                                          ""))
                    ' The high end's WE is held rather than written, so that it goes out before
                    ' the next junction's JX.
                    If includeWEAndWXAtStructures Then
                        shouldWriteWE = True
                        tempWEString = GetWEString(useWSPGW, highPipeSta, highPipeInvert, pipeSizeInch)
                    End If
                End If
            ElseIf Not String.IsNullOrEmpty(strLatName1) Then
                ' With one lateral, only the first lateral's size, flow and invert fields are
                ' filled; the held-WE release and the WX follow the same rules as in the
                ' two-lateral case.
                If hasJunctionAtLowEnd Then
                    If includeWEAndWXAtStructures And shouldWriteWE = True Then
                        shouldWriteWE = False
                        sw.WriteLine(tempWEString)
                    End If

                    ' With one lateral, its angle goes in the first lateral's angle column.
                    sw.WriteLine(GetElementPunchCardString(useWSPGW,
                                                           "JX",
                                                           sta1_______04to12:=lowMHStation.ToStringTwoPlaces,
                                                           inv1_______13to19:=lowPipeInvert.ToStringTwoPlaces,
                                                           xSecUSElev_20to22:=pipeSizeInch.ToString("0"),
                                                           latOne_____23to25:=dLatPipeSize1.ToString("0"),
                                                           latTwo_____26to28:="",
                                                           mannings___29to32:=Mannings.ToString(".000"),
                                                           q3_________33to40:=flowRateLat1.ToStringOnePlace,
                                                           q4_________41to48:="",
                                                           inv3_______49to55:=latInv1.ToStringTwoPlaces,
                                                           inv4_______56to62:="",
                                                           angOfCurve_63to68:=deflectionAng1.ToDouble.ToStringOnePlace,
                                                           angPt______69to74:="",
                                                           noMHs______75to76:="",
                                                           empty______77to80:=""))

                    If includeWEAndWXAtStructures Then
                        sw.WriteLine(GetWXString(useWSPGW, lowMHStation, lowPipeInvert, pipeSizeInch))
                    End If

                    sw.WriteLine(GetElementPunchCardString(useWSPGW,
                                                          "R",
                                                          highPipeSta.ToStringTwoPlaces,
                                                          highPipeInvert.ToStringTwoPlaces,
                                                          pipeSizeInch.ToString("0"),
                                                          "",
                                                          "",
                                                          Mannings.ToString(".000"),
                                                          "",
                                                          "",
                                                          "",
                                                          "",
                                                          angleOfCurveStr,
                                                          anglePointStr,
                                                          numManholes,
                                                          ""))
                    If includeWEAndWXAtStructures Then
                        shouldWriteWE = True
                        tempWEString = GetWEString(useWSPGW, highPipeSta, highPipeInvert, pipeSizeInch)
                    End If
                End If
            Else
                ' With no laterals but a junction, a JX holding only station, invert, size and
                ' Manning is still written, framed by the held WE and a new WX as above.
                If hasJunctionAtLowEnd Then
                    If includeWEAndWXAtStructures And shouldWriteWE = True Then
                        shouldWriteWE = False
                        sw.WriteLine(tempWEString)
                    End If

                    sw.WriteLine(GetElementPunchCardString(useWSPGW,
                                                           "JX",
                                                           sta1_______04to12:=lowMHStation.ToStringTwoPlaces,
                                                           inv1_______13to19:=lowPipeInvert.ToStringTwoPlaces,
                                                           xSecUSElev_20to22:=pipeSizeInch.ToString("0"),
                                                           latOne_____23to25:="",
                                                           latTwo_____26to28:="",
                                                           mannings___29to32:=Mannings.ToString(".000"),
                                                           q3_________33to40:="",
                                                           q4_________41to48:="",
                                                           inv3_______49to55:="",
                                                           inv4_______56to62:="",
                                                           angOfCurve_63to68:="",
                                                           angPt______69to74:="",
                                                           noMHs______75to76:="",
                                                           empty______77to80:=""))
                    If includeWEAndWXAtStructures Then
                        sw.WriteLine(GetWXString(useWSPGW, lowMHStation, lowPipeInvert, pipeSizeInch))
                    End If

                    sw.WriteLine(GetElementPunchCardString(useWSPGW,
                                                          "R",
                                                          highPipeSta.ToStringTwoPlaces,
                                                          highPipeInvert.ToStringTwoPlaces,
                                                          pipeSizeInch.ToString("0"),
                                                          "",
                                                          "",
                                                          Mannings.ToString(".000"),
                                                          "",
                                                          "",
                                                          "",
                                                          "",
                                                          angleOfCurveStr,
                                                          anglePointStr,
                                                          numManholes,
                                                          ""))

                    If includeWEAndWXAtStructures Then
                        shouldWriteWE = True
                        tempWEString = GetWEString(useWSPGW, highPipeSta, highPipeInvert, pipeSizeInch)
                    End If
                Else
                    ' With no junction at the low end, only the R record is written.
                    sw.WriteLine(GetElementPunchCardString(useWSPGW,
                                                          "R",
                                                          highPipeSta.ToStringTwoPlaces,
                                                          highPipeInvert.ToStringTwoPlaces,
                                                          pipeSizeInch.ToString("0"),
                                                          "",
                                                          "",
                                                          Mannings.ToString(".000"),
                                                          "",
                                                          "",
                                                          "",
                                                          "",
                                                          angleOfCurveStr,
                                                          anglePointStr,
                                                          numManholes,
                                                          ""))
                    ' This replaces any WE still held without writing it, so only the most recent
                    ' high end reaches the next junction.
                    If includeWEAndWXAtStructures Then
                        shouldWriteWE = True
                        tempWEString = GetWEString(useWSPGW, highPipeSta, highPipeInvert, pipeSizeInch)
                    End If
                End If
            End If

        Else ' this is the last pipe
            ' For the last pipe, its R is followed by a WE at the high end whatever the check box
            ' says, and then the SH record. A WE still held from the previous pipe is not written.
            sw.WriteLine(GetElementPunchCardString(useWSPGW,
                                                   "R",
                                                   highPipeSta.ToStringTwoPlaces,
                                                   highPipeInvert.ToStringTwoPlaces,
                                                   pipeSizeInch.ToString("0"),
                                                   "",
                                                   "",
                                                   Mannings.ToString(".000"),
                                                   "",
                                                   "",
                                                   "",
                                                   "",
                                                   angleOfCurveStr,
                                                   anglePointStr,
                                                   numManholes,
                                                   ""))
            sw.WriteLine(GetWEString(useWSPGW, highPipeSta, highPipeInvert, pipeSizeInch))

            ' An upstream HGL of exactly 0 leaves the field blank. Any other value is written
            ' through ToStringTwoPlaces into the field named latOne (the sixth argument), which is
            ' 3 characters wide, so a longer value lengthens the record.
            If hglUp = 0 Then
                sw.WriteLine(GetElementPunchCardString(useWSPGW,
                                                       "SH",
                                                       highPipeSta.ToStringTwoPlaces,
                                                       highPipeInvert.ToStringTwoPlaces,
                                                       pipeSizeInch.ToString("0"),
                                                       "",
                                                       "",
                                                       "",
                                                       "",
                                                       "",
                                                       "",
                                                       "",
                                                       "",
                                                       "",
                                                       "",
                                                       ""))

            Else
                sw.WriteLine(GetElementPunchCardString(useWSPGW,
                    "SH",
                    highPipeSta.ToStringTwoPlaces,
                    highPipeInvert.ToStringTwoPlaces,
                    pipeSizeInch.ToString("0"),
                    hglUp.ToStringTwoPlaces,
                    "",
                    "",
                    "",
                    "",
                    "",
                    "",
                    "",
                    "",
                    "",
                    ""))
            End If
        End If
    End Sub
End Class
