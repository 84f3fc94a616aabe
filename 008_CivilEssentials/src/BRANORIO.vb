' Writes one fixed-column hydraulic input text file for each storm-event year checked in a dialog,
' built from a user-selected run of pipe network pipes. RunBRANORIO shows the options dialog and
' calls WriteElementFile once per checked year. WriteElementFile sorts the pipes by start
' elevation and derives stations, inverts, sizes, bend angles and lateral data for each pipe. It
' hands these to WriteElementLines, which picks card types from the pipe's position in the run and
' its junction data, and GetElementPunchCardString pads the fields into columns whose widths
' depend on WSPGW mode. Within one file, a station offset, the last diameter and a deferred WE
' card carry over from pipe to pipe, and the finished file opens in an editor whose accepted text
' overwrites it.
Imports System.IO

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports Autodesk.Civil.DatabaseServices

Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.Land


Public Class BRANORIO
    Private _activeDoc As Autodesk.AutoCAD.Interop.AcadDocument
    Private _ElementPath As String

    ''' <summary>
    ''' Shows the element dialog and, on OK, writes the files for the 10, 50 and 100 year boxes in
    ''' that order, each pass reading the same dialog state. A cancelled dialog still returns
    ''' "Success" with no file written. Any exception escaping WriteElementFile returns its message,
    ''' and the remaining years are skipped.
    ''' </summary>
    Shared Function RunBRANORIO(ByVal helpTopic As String) As String
        Try
            Using trans As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                Dim pipeSelList As New List(Of BRANORIOPipeNetwork)
                Dim frmBranorio As New frmBRANORIOElement(helpTopic)
                If Application.ShowModalDialog(frmBranorio) = Windows.Forms.DialogResult.OK Then
                    ' The year string is used verbatim in file names and title cards; for example,
                    ' "50" yields name.D50, or name_50.WSW in WSPGW mode.
                    If frmBranorio.CheckBoxUse10Year.Checked Then WriteElementFile(frmBranorio, "10")
                    If frmBranorio.CheckBoxUse50Year.Checked Then WriteElementFile(frmBranorio, "50")
                    If frmBranorio.CheckBoxUse100Year.Checked Then WriteElementFile(frmBranorio, "100")
                End If
                trans.Commit()
            End Using
        Catch Ex As System.Exception
            Return Ex.Message
        End Try
        Return "Success"
    End Function

    Public Property activeDoc() As Autodesk.AutoCAD.Interop.AcadDocument
        Get
            Return _activeDoc
        End Get
        Set(ByVal Value As Autodesk.AutoCAD.Interop.AcadDocument)
            _activeDoc = Value
        End Set
    End Property

    Public Property ElementPath() As String
        Get
            Return _ElementPath
        End Get
        Set(ByVal Value As String)
            _ElementPath = Value
        End Set
    End Property

    ''' <summary>
    ''' Shows the pipe selection dialog and returns its SelectedPipes on OK. On cancel, or on any
    ''' exception, a new empty ArrayList is returned instead.
    ''' </summary>
    Shared Function GetPipes(ByVal helpTopic As String) As ArrayList
        Try
            Using trans As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                Dim frmPipeSel As New frmPipeSelection(helpTopic)
                If Application.ShowModalDialog(frmPipeSel) = Windows.Forms.DialogResult.OK Then
                    Return frmPipeSel.SelectPipe2.SelectedPipes
                End If
                trans.Commit()
            End Using
        Catch Ex As System.Exception
        End Try
        Return New ArrayList
    End Function

    ''' <summary>
    ''' Writes one complete file for one storm year. It resolves the name and any overwrite
    ''' conflict, then writes the header cards, the element cards for each pipe, the collected CD
    ''' cards and an optional Q card. Finally it offers the text for editing.
    ''' </summary>
    Private Shared Sub WriteElementFile(ByRef frmBranorio As frmBRANORIOElement, ByVal StormEventYr As String)
        Dim strFileName As String
        ' Counts processed pipes and goes to WriteElementLines as pipeNum, where 0 selects the
        ' outlet cards. It is incremented even when a pipe fails, so it stays equal to the loop
        ' index.
        Dim palaceBuildings As Integer = 0

        Dim boolUseWSPGW As Boolean = frmBranorio.CheckBoxUseWSPGWOutput.Checked

        Dim boolIncludeWEAndWXAtStructures As Boolean = frmBranorio.CheckBoxIncludeWEAndWXAtStructures.Checked

        ' Example: a file-name box of C:\run\A1 with year 10 gives C:\run\A1.D10, or
        ' C:\run\A1_10.WSW when WSPGW output is checked.
        If boolUseWSPGW = False Then
            strFileName = frmBranorio.TextBoxFileName.Text & ".D" & StormEventYr
        Else
            strFileName = frmBranorio.TextBoxFileName.Text & "_" & StormEventYr & ".WSW"
        End If

        ' The loop ends when the user answers Yes (overwrite) or picks a name that does not exist.
        ' A newly picked name that also exists prompts again. Cancelling the file dialog leaves
        ' this year without a file, and the other years still run.
        While File.Exists(strFileName)
            Dim result As MsgBoxResult = MsgBox("File " & strFileName & " already exists!" & Environment.NewLine & "Do you want to replace it?", MsgBoxStyle.YesNo, "BRANORIO File")
            If result = MsgBoxResult.Yes Then
                Exit While
            ElseIf result = MsgBoxResult.No Then
                frmBranorio.OpenFileDialogLocation.FileName = strFileName
                If frmBranorio.OpenFileDialogLocation.ShowDialog = DialogResult.OK Then
                    strFileName = frmBranorio.OpenFileDialogLocation.FileName
                    If boolUseWSPGW = False Then
                        ' The check is case-insensitive. A picked name already ending in .d50
                        ' keeps it, while B2.txt becomes B2.txt.D50. In WSPGW mode only ".wsw" is
                        ' tested, so a picked .wsw name keeps whatever year suffix it has.
                        If Not strFileName.ToLower.EndsWith(".d" & StormEventYr) Then strFileName = strFileName & ".D" & StormEventYr
                    Else
                        If Not strFileName.ToLower.EndsWith(".wsw") Then strFileName = strFileName & "_" & StormEventYr & ".WSW"
                    End If
                Else
                    Exit Sub
                End If
            End If
        End While

        ' FileMode.Create truncates an existing file, which matches a Yes answer to the overwrite
        ' prompt.
        Using objFS As New FileStream(strFileName, FileMode.Create)
        Using objSW As New StreamWriter(objFS)
        With objSW
            ' Only the non-WSPGW format begins with a single "1" or "0" flag line; WSPGW files
            ' start directly with T1.
            If boolUseWSPGW = False Then
                If frmBranorio.CheckBoxShouldUseOne.Checked = True Then
                    .WriteLine("1")
                Else
                    .WriteLine("0")
                End If
            End If
            .WriteLine("T1  " & frmBranorio.TextBoxPipeRunName.Text)
            ' Writes Q and the year, then today's date in MM/dd/yyyy (10 characters), padded on
            ' the left to 18 columns.
            .WriteLine("T2  Q" & StormEventYr & Date.Now.ToString("MM/dd/yyyy").PadLeft(18))
            If boolUseWSPGW = False Then
                ' The base name comes from the final strFileName, so a name picked in the conflict
                ' dialog appears here. In WSPGW mode the .Q reference is dropped when the
                ' last-pipe Q card is appended to this file.
                .WriteLine("T3  " & frmBranorio.EngineerName & " " & Path.GetFileNameWithoutExtension(strFileName).PadLeft(8) & ".D" & StormEventYr & "," & Path.GetFileNameWithoutExtension(strFileName).PadLeft(4) & ".Q" & StormEventYr)
            Else
                If frmBranorio.CheckBoxAddLastPipeQ.Checked = False Then
                    .WriteLine("T3  " & frmBranorio.EngineerName & " " & Path.GetFileNameWithoutExtension(strFileName).PadLeft(8) & ".WSW," & Path.GetFileNameWithoutExtension(strFileName).PadLeft(4) & ".Q" & StormEventYr)
                Else
                    .WriteLine("T3  " & frmBranorio.EngineerName & " " & Path.GetFileNameWithoutExtension(strFileName).PadLeft(8) & ".WSW")
                End If
            End If

            ' dSOStationing is the offset passed to every station lookup, and it grows after each
            ' pipe by manHoleWidth. dDiameterChange holds the diameter of the last CD card; it
            ' starts at 0, so the first pipe adds a CD card unless its size computes to 0.
            Dim dSOStationing As Double = 0.0
            Dim dDiameterChange As Double = 0.0
            Dim manHoleWidth As Double = 0.0
            ' CD cards are buffered here and written after all element cards.
            Dim cdStructInfoList As New List(Of String)

            Dim strDeflectionAng1 As String
            Dim dPipeSizeInch As Double
            Dim strLatName1 As String
            Dim dLatPipeSize1 As Double
            Dim dLatPipeSize2 As Double
            Dim dFlowRateLat1 As Double
            Dim dFlowRateLat2 As Double
            Dim dLatInv1 As Double
            Dim dLatInv2 As Double
            Dim strDeflectionAng2 As String
            Dim strLatName2 As String
            Dim pointLowEnd, pointHighEnd As Point2d

            ' Sorting uses only StartPoint.Z, not connectivity. Index 0 gets the SO cards and the
            ' last index gets the SH cards, so the run's order follows the pipes' start
            ' elevations.
            Dim selPipeListSorted As List(Of AeccPipe) = frmBranorio.SelectPipe2.SelectedPipes.Cast(Of AeccPipe).ToList
            selPipeListSorted = selPipeListSorted.Select(Function(p) p).OrderBy(Function(p) p.StartPoint.Z).ToList

            ' The first sorted pipe that has an alignment supplies it. If none has one, AeccAlign
            ' stays Nothing and is passed as such to every station helper.
            Dim AeccAlign As AeccAlignment
            For Each alignPipe As AeccPipe In selPipeListSorted
                If alignPipe.Alignment IsNot Nothing Then
                    AeccAlign = alignPipe.Alignment
                    Exit For
                End If
            Next

            ' Both values live across pipes. WriteElementLines sets them ByRef to hold a WE card
            ' for the upstream end of a reach until the next junction is written.
            Dim boolWE As Boolean = False
            Dim tempWEString As String = ""
            For i As Integer = 0 To selPipeListSorted.Count - 1
                Dim p = selPipeListSorted(i)
                ' This .NET Pipe for the same part supplies the plan centerline endpoints and
                ' GetDeltaAngle.
                Dim NCP As Pipe = CType(p.GetNETPipe, Pipe)
                ' These three strings end up in the angle-of-curve, angle-point and no-MHs columns
                ' of the R card, in that order, despite their names. They stay empty for a
                ' straight continuation.
                Dim strDeltaAngle As String = ""
                Dim strManningsN As String = ""
                Dim strNumPipes As String = ""

                Try
                    ' For every pipe except the last, the bend is measured against two points on
                    ' the next pipe. A straight next pipe gives its low and high ends; a curved
                    ' one gives its test direction points.
                    If i < selPipeListSorted.Count - 1 Then
                        Dim pNextPipe As AeccPipe = selPipeListSorted(i + 1)
                        'here get lowendpt and highendpt of next pipe, then use it to determine if point is between
                        If pNextPipe.Radius.ApproximatelyEquals(0) Then
                            pointLowEnd = pNextPipe.GetLowEndPoint2d
                            pointHighEnd = pNextPipe.GetHighEndPoint2d
                        Else
                            pNextPipe.GetCurvePipeTestDirectionPoints(pointLowEnd, pointHighEnd)
                        End If

                        Dim dDeflectionAng = GetDeflectionAngleByPoints(p, pointLowEnd.ToPoint3d, pointHighEnd.ToPoint3d)

                        ' Angles near 0, π or 2π count as no bend and leave the angle fields
                        ' empty.
                        If Not (dDeflectionAng.ApproximatelyEquals(0) Or dDeflectionAng.ApproximatelyEquals(Math.PI) Or dDeflectionAng.ApproximatelyEquals(Math.Tau)) Then
                            ' An angle above π is taken a full turn back, so it lies between -π and π.
                            If dDeflectionAng > Math.PI Then dDeflectionAng = dDeflectionAng - Math.Tau
                            ' Example: 5.9 rad wraps to 5.9 − 6.2832 = −0.3832 rad, which is about
                            ' −21.955°, written to three places.
                            strDeltaAngle = dDeflectionAng.ToDegrees.ToStringRound(3)
                            ' ".000" fills the angle-of-curve column and "0" the no-MHs column
                            ' whenever an angle point is written.
                            strManningsN = ".000"
                            strNumPipes = "0"
                        End If

                    ElseIf i = selPipeListSorted.Count - 1 Then
                        'On last pipe
                        'Draw a line from the centerline of the last pipe
                        'Then find where it intersects the end structure

                        Dim pHighEndStruct As AeccStructure = p.GetHighEndStructure
                        ' The last pipe has no next pipe, so its bend is measured against the wall
                        ' of its high-end structure. Cylindrical structures skip this step and
                        ' leave the angle fields empty unless GetDeltaAngle fills them later.
                        If pHighEndStruct.BoundingShape <> AeccStructureBoundingShape.aeccStructureShapeCylinder Then

                            Using plyMhOutline = pHighEndStruct.GetOutlinePolyline
                                ' The centerline is flattened to Z = 0 so it meets the plan
                                ' outline. OnBothOperands counts only hits that lie within both
                                ' the line segment and the outline.
                                Using lnProjCenterLineOfPipe = New Autodesk.AutoCAD.DatabaseServices.Line(NCP.StartPoint.ToPoint2d.ToPoint3d, NCP.EndPoint.ToPoint2d.ToPoint3d)
                                    Dim intersecPtsLnPlyMhOutline As New Point3dCollection
                                    plyMhOutline.IntersectWith(lnProjCenterLineOfPipe, Intersect.OnBothOperands, intersecPtsLnPlyMhOutline, IntPtr.Zero, IntPtr.Zero)

                                    Dim ptOutlineThruCenter As Point2d
                                    Dim vecFirstDeriv As Vector3d
                                    ' With no hit, the test direction comes from the outline's
                                    ' tangent at the point nearest the pipe's high end,
                                    ' turned 90° as in the branch below.
                                    If (intersecPtsLnPlyMhOutline.Count = 0) Then
                                        'if it does not then use the pipe
                                        ptOutlineThruCenter = p.GetHighEndPoint2d
                                        Dim ptClosestToEndOfPipe = plyMhOutline.GetClosestPointTo(ptOutlineThruCenter.ToPoint3d, True)
                                        vecFirstDeriv = plyMhOutline.GetFirstDerivative(ptClosestToEndOfPipe)
                                        Dim angle As Double = vecFirstDeriv.AngleOnPlane(New Plane())
                                        pointLowEnd = ptOutlineThruCenter
                                        pointHighEnd = PolarPoint(ptOutlineThruCenter.ToPoint3d, angle + (90 * (Math.PI / 180)), 1).ToPoint2d
                                    Else

                                        ' The first hit is snapped onto the outline, and its
                                        ' tangent is turned 90° to a unit-length normal to the
                                        ' wall. That normal plays the role of the next pipe's
                                        ' direction.
                                        Dim ptIntersecOutlineThruCenter = plyMhOutline.GetClosestPointTo(intersecPtsLnPlyMhOutline(0), True)

                                        vecFirstDeriv = plyMhOutline.GetFirstDerivative(ptIntersecOutlineThruCenter)
                                        Dim angle As Double = vecFirstDeriv.AngleOnPlane(New Plane())
                                        pointLowEnd = ptIntersecOutlineThruCenter.ToPoint2d
                                        pointHighEnd = PolarPoint(ptIntersecOutlineThruCenter, angle + (90 * (Math.PI / 180)), 1).ToPoint2d
                                    End If

                                    Dim dDeflectionAng2 = GetDeflectionAngleByPoints(p, pointLowEnd.ToPoint3d, pointHighEnd.ToPoint3d)

                                    If Not (dDeflectionAng2.ApproximatelyEquals(0) Or dDeflectionAng2.ApproximatelyEquals(Math.PI) Or dDeflectionAng2.ApproximatelyEquals(Math.Tau)) Then
                                        If dDeflectionAng2 > Math.PI Then dDeflectionAng2 = dDeflectionAng2 - Math.Tau
                                        ' The wrap is the same as for mid-run pipes, but this
                                        ' angle is rounded to two places instead of three.
                                        strDeltaAngle = dDeflectionAng2.ToDegrees.ToStringRound(2)
                                        strManningsN = ".000"
                                        strNumPipes = "0"
                                    End If

                                End Using
                            End Using
                        End If
                    End If

                    Dim dStation As Double = 0.0

                    ' The lower end by Z is used only to test whether the low-end structure sits
                    ' exactly at it in plan.
                    Dim ptStart As AeccGeoEntityPosition = If(p.StartPoint.Z < p.EndPoint.Z, p.StartPoint, p.EndPoint)


                    Dim lowEndStr As AeccStructure = p.GetLowEndStructure
                    Dim dMHWidth As Double, dWR1 As Double
                    Dim boolLast As Boolean
                    If lowEndStr IsNot Nothing Then
                        ' The width is rounded to two places. It shifts the starting station back
                        ' by the structure width unless pipe stationing is chosen.
                        dMHWidth = Math.Round(lowEndStr.StructureDiameterOrWidth, 2)
                        dStation = lowEndStr.GetStation(AeccAlign, dSOStationing)
                        ' This value goes to WriteElementLines as hasJunctionAtLowEnd. It is True
                        ' for every part type other than 101, and true for type 101 only with more
                        ' than two connected pipes. For example, a type-101 structure joining two
                        ' pipes gives False, so a mid-run pipe without laterals writes only an R
                        ' card.
                        boolLast = If((Not (lowEndStr.PartType = 101) Or (lowEndStr.PartType = 101 And lowEndStr.ConnectedPipesCount > 2)), True, False)

                        'if lower end structure is outlet and is a box then
                        If (lowEndStr.Position.X.ApproximatelyEquals(ptStart.X) And lowEndStr.Position.Y.ApproximatelyEquals(ptStart.Y)) Then
                            dWR1 = dMHWidth / 2
                        End If
                    Else
                        boolLast = False
                        dMHWidth = 0.0
                        ' With no low-end structure, the running offset itself serves as the
                        ' station.
                        dStation = dSOStationing 'else just use the soStat
                    End If

                    Dim startingStation As Double
                    ' Example: a lowest pipe station of 120.00 and a low-end width of 4.00 give
                    ' 116.00 normally, or 120.00 with pipe stationing.
                    If frmBranorio.CheckBoxShouldUsePipeStationing.Checked Then
                        startingStation = p.GetLowestPipeStation(AeccAlign, dSOStationing)
                    Else
                        startingStation = p.GetLowestPipeStation(AeccAlign, dSOStationing) - dMHWidth
                    End If


                    Dim dInvertElev As Double = p.GetLowestInvertElevation

                    Dim mannings As Double = GetManningsValue(p)

                    ' dStation becomes the station of the SO, WX and JX cards. It is the
                    ' structure's own station unless pipe stationing is on or the structure lookup
                    ' returned NaN, in which case the starting station is used.
                    If frmBranorio.CheckBoxShouldUsePipeStationing.Checked Then
                        dStation = startingStation
                    Else
                        If Double.IsNaN(dStation) Then
                            dStation = startingStation
                        End If
                    End If


                    Dim dMH2MHStat As Double
                    Dim highEndStr As AeccStructure = p.GetHighEndStructure
                    Dim dWR2 As Double
                    If highEndStr IsNot Nothing Then
                        ' dMHWidth is reused for the high-end structure. For example, a highest
                        ' pipe station of 245.50 and a width of 4.00 give 249.50 as the R and WE
                        ' station.
                        dMHWidth = Math.Round(highEndStr.StructureDiameterOrWidth, 2)

                        dMH2MHStat = highEndStr.GetStation(AeccAlign, dSOStationing)

                        'if Alignment doesn't exist and not a box
                        If highEndStr.Alignment Is Nothing AndAlso highEndStr.PartType <> 101 Then
                            'if not an alignment then set this to find out if a junction should be made
                            manHoleWidth = highEndStr.StructureDiameterOrWidth
                        End If
                    Else
                        dMHWidth = 0.0
                    End If
                    Dim highPipeStation As Double
                    If frmBranorio.CheckBoxShouldUsePipeStationing.Checked Then
                        highPipeStation = p.GetHighestPipeStation(AeccAlign, dSOStationing)
                    Else
                        highPipeStation = p.GetHighestPipeStation(AeccAlign, dSOStationing) + dMHWidth
                    End If

                    Dim highPipeInv As Double = p.GetHighestInvertElevation

                    ' Multiplying by 12 gives the size in inches, for example 1.5 → 18. This value
                    ' feeds every diameter column and the CD check.
                    dPipeSizeInch = p.InnerDiameterOrWidth * 12
                    'diameter is inches

                    If dDiameterChange <> dPipeSizeInch Then
                        ' For 18 inches this writes "CD", then "18" padded to 4, then "4" padded
                        ' to 3, then 18/12 formatted and padded to 18. A run of sizes 18, 18, 24,
                        ' 18 yields three CD cards, one for each change including the return to
                        ' 18.
                        cdStructInfoList.Add("CD" & dPipeSizeInch.ToString("0").PadLeft(4) & "4".PadLeft(3) & (dPipeSizeInch / 12).ToStringTwoPlaces().PadLeft(18))
                        dDiameterChange = dPipeSizeInch
                    End If

                    ' Only the names are reset, because GetLateralInformation fills slot 1 only
                    ' while its name is empty. The other lateral values keep results from earlier
                    ' pipes, but WriteElementLines writes only the slots whose names are set.
                    strLatName1 = Nothing
                    strLatName2 = Nothing

                    ' The whole selected run is passed so that pipes belonging to it are not taken
                    ' as laterals.
                    Call GetLateralInformation(p, strLatName1, strLatName2, dLatInv1, dLatInv2, dLatPipeSize1, dLatPipeSize2, frmBranorio.SelectPipe2.SelectedPipes, dFlowRateLat1, dFlowRateLat2, strDeflectionAng1, strDeflectionAng2, frmBranorio.CheckBoxShouldUsePipeStationing.Checked)

                    Dim dDeltaAngle = NCP.GetDeltaAngle()
                    ' Double.MaxValue marks no delta angle. A curved pipe's delta, in degrees,
                    ' overwrites the angle-of-curve column, and when no bend was found the angle
                    ' point is set to ".000" with "0" pipes.
                    If dDeltaAngle <> Double.MaxValue Then
                        strManningsN = dDeltaAngle.ToDegrees.ToStringTwoPlaces()
                        If String.IsNullOrEmpty(strDeltaAngle) Then
                            strDeltaAngle = ".000"
                            strNumPipes = "0"
                        End If
                    End If

                    ' Argument mapping: strManningsN goes to angleOfCurveStr, strDeltaAngle to
                    ' anglePointStr and strNumPipes to numManholes. boolWE and tempWEString come
                    ' back updated for the next pipe.
                    Call WriteElementLines(objSW, boolUseWSPGW, palaceBuildings, frmBranorio, startingStation, dInvertElev, p.HGLDown, dStation, dPipeSizeInch, highPipeStation, highPipeInv, mannings, strManningsN, strDeltaAngle, strNumPipes, selPipeListSorted, strLatName1, strLatName2, boolLast, boolWE, boolIncludeWEAndWXAtStructures, tempWEString, dLatPipeSize1, dLatPipeSize2, dFlowRateLat1, dFlowRateLat2, dLatInv1, dLatInv2, strDeflectionAng1, strDeflectionAng2, p.HGLUp)

                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Dim dummy As String = ex.Message
                    MsgBox("Pipe " & p.Name & " was not written: " & dummy, MsgBoxStyle.Exclamation, "BRANORIO File")
                End Try


                ' These counters advance even for a skipped pipe, and the width picked up from
                ' this pipe is consumed once and cleared.
                palaceBuildings = palaceBuildings + 1
                dSOStationing = dSOStationing + manHoleWidth
                manHoleWidth = 0.0
            Next

            For Each cd As String In cdStructInfoList
                .WriteLine(cd)
            Next

            If frmBranorio.CheckBoxAddLastPipeQ.Checked Then
                ' The flow of the highest pipe in the sorted list is rounded to three places,
                ' padded to 18 columns and followed by "   .0".
                Dim PipeFlowRate As Double = selPipeListSorted.Last.GetFlowRate
                .WriteLine("Q" & PipeFlowRate.ToStringRound(3).PadLeft(18) & "   .0")
            End If
            .Close()
        End With
        objFS.Close()
        End Using
        End Using

        ' The written file is shown in a monospace font so the fixed columns line up. OK replaces
        ' the file with the edited lines, while cancelling keeps the file as written.
        Dim frmTextFileEditor As New frmTextEditor
        With frmTextFileEditor
            .RichTextBoxBRANORIO.LoadFile(strFileName, RichTextBoxStreamType.PlainText)
            .RichTextBoxBRANORIO.Font = New Font("Courier New", 10)
        End With

        If Application.ShowModalDialog(frmTextFileEditor) = Windows.Forms.DialogResult.OK Then
            Dim branorioList As List(Of String) = frmTextFileEditor.RichTextBoxBRANORIO.Lines.ToList
            IO.File.WriteAllLines(strFileName, branorioList)
        End If
    End Sub

    ''' <summary>
    ''' Fills the lateral outputs only when the low-end structure has more than two connections.
    ''' Connected pipes are scanned in index order, skipping pipes of the selected run and the
    ''' current pipe (by name). The first remaining pipe becomes lateral 1, the second becomes
    ''' lateral 2, and the scan then stops. Any other case leaves every output unchanged.
    ''' </summary>
    Private Shared Sub GetLateralInformation(ByRef currentPipe As AeccPipe, ByRef strLatName1 As String, ByRef strLatName2 As String, ByRef latInvert1 As Double, ByRef latInvert2 As Double, ByRef dLatPipeSize1 As Double, ByRef dLatPipeSize2 As Double, ByRef pipeRunList As ArrayList, ByRef flowRateLat1 As Double, ByRef flowRateLat2 As Double, ByRef deflectionAng1 As String, ByRef deflectionAng2 As String, shouldUsePipeStationing As Boolean)

        Dim lowEndStr As AeccStructure = currentPipe.GetLowEndStructure

        If lowEndStr IsNot Nothing Then
            If lowEndStr.ConnectedPipesCount > 2 Then
                For lowInt As Integer = 0 To lowEndStr.ConnectedPipesCount - 1
                    If Not pipeRunList.Contains(lowEndStr.ConnectedPipe(lowInt)) Then
                        If lowEndStr.ConnectedPipe(lowInt).Name <> currentPipe.Name Then
                            If String.IsNullOrEmpty(strLatName1) Then
                                Dim p = lowEndStr.ConnectedPipe(lowInt)
                                strLatName1 = p.Name
                                latInvert1 = p.GetLowestInvertElevation
                                ' The lateral size is converted to inches like the main pipe, and
                                ' its lowest invert and flow are taken as they are.
                                dLatPipeSize1 = p.InnerDiameterOrWidth * 12
                                flowRateLat1 = p.GetFlowRate
                                Dim latDeflectionAng = p.GetDeflectionAngleBetweenPipes(currentPipe)
                                deflectionAng1 = CorrectDeflectionAngleAndConvertToString(latDeflectionAng, 1)
                            Else
                                Dim p = lowEndStr.ConnectedPipe(lowInt)
                                strLatName2 = p.Name
                                latInvert2 = p.GetLowestInvertElevation
                                dLatPipeSize2 = p.InnerDiameterOrWidth * 12
                                flowRateLat2 = p.GetFlowRate
                                Dim latDeflectionAng = p.GetDeflectionAngleBetweenPipes(currentPipe)
                                deflectionAng2 = CorrectDeflectionAngleAndConvertToString(latDeflectionAng, 2)
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Folds an angle into −90°..90° and returns degrees as a full-precision string. Values above π
    ''' first wrap by −2π, and any value beyond ±π/2 is then reflected about ±π/2. Example: 2.5 rad
    ''' becomes π − 2.5 = 0.6416 rad, about 36.76°, and 4.0 rad wraps to −2.283 and reflects to
    ''' −0.8584 rad, about −49.18°.
    ''' </summary>
    Private Shared Function CorrectDeflectionAngleAndConvertToString(ByVal deflectionAngDbl As Double, ByVal int As Integer) As String
        deflectionAngDbl = If(deflectionAngDbl > Math.PI, deflectionAngDbl - Math.Tau, deflectionAngDbl)
        If Math.Abs(deflectionAngDbl) > (Math.PI / 2) Then
            If deflectionAngDbl > 0 Then
                deflectionAngDbl = (Math.PI / 2) - (deflectionAngDbl - (Math.PI / 2))
            Else
                deflectionAngDbl = -(Math.PI / 2) - (deflectionAngDbl + (Math.PI / 2))
            End If
        End If
        Return (deflectionAngDbl * (180 / Math.PI)).ToString
    End Function

    ''' <summary>
    ''' The parameter names carry the nominal column ranges. The element type is left-aligned, every
    ''' other field is right-aligned, and the pieces are joined. In non-WSPGW mode the widths sum to
    ''' 80 columns. PadLeft never truncates, so a value longer than its width shifts every later
    ''' column.
    ''' </summary>
    Private Shared Function GetElementPunchCardString(ByVal useWSPGW As Boolean, ByVal elemType___01to03 As String, ByVal sta1_______04to12 As String, ByVal inv1_______13to19 As String, ByVal xSecUSElev_20to22 As String, ByVal latOne_____23to25 As String, ByVal latTwo_____26to28 As String, ByVal mannings___29to32 As String, ByVal q3_________33to40 As String, ByVal q4_________41to48 As String, ByVal inv3_______49to55 As String, ByVal inv4_______56to62 As String, ByVal angOfCurve_63to68 As String, ByVal angPt______69to74 As String, ByVal noMHs______75to76 As String, ByVal empty______77to80 As String) As String
        If useWSPGW = True Then
            If elemType___01to03 <> "R" Then
                ' The WSPGW layout for non-R cards uses a 4-wide cross-section field, a 5-wide
                ' Mannings field and 9-wide invert fields, for 87 columns in total.
                Return String.Join("", {elemType___01to03.PadRight(3), sta1_______04to12.PadLeft(9), inv1_______13to19.PadLeft(7), xSecUSElev_20to22.PadLeft(4), latOne_____23to25.PadLeft(3), latTwo_____26to28.PadLeft(3), mannings___29to32.PadLeft(5), q3_________33to40.PadLeft(8), q4_________41to48.PadLeft(7), inv3_______49to55.PadLeft(9), inv4_______56to62.PadLeft(9), angOfCurve_63to68.PadLeft(6), angPt______69to74.PadLeft(8), noMHs______75to76.PadLeft(2), empty______77to80.PadLeft(4)})
            Else
                ' The WSPGW layout for R cards keeps the 4- and 5-wide fields but uses the
                ' narrower invert and angle widths, for 82 columns in total.
                Return String.Join("", {elemType___01to03.PadRight(3), sta1_______04to12.PadLeft(9), inv1_______13to19.PadLeft(7), xSecUSElev_20to22.PadLeft(4), latOne_____23to25.PadLeft(3), latTwo_____26to28.PadLeft(3), mannings___29to32.PadLeft(5), q3_________33to40.PadLeft(8), q4_________41to48.PadLeft(8), inv3_______49to55.PadLeft(7), inv4_______56to62.PadLeft(7), angOfCurve_63to68.PadLeft(6), angPt______69to74.PadLeft(6), noMHs______75to76.PadLeft(2), empty______77to80.PadLeft(4)})
            End If
        Else
            Return String.Join("", {elemType___01to03.PadRight(3), sta1_______04to12.PadLeft(9), inv1_______13to19.PadLeft(7), xSecUSElev_20to22.PadLeft(3), latOne_____23to25.PadLeft(3), latTwo_____26to28.PadLeft(3), mannings___29to32.PadLeft(4), q3_________33to40.PadLeft(8), q4_________41to48.PadLeft(8), inv3_______49to55.PadLeft(7), inv4_______56to62.PadLeft(7), angOfCurve_63to68.PadLeft(6), angPt______69to74.PadLeft(6), noMHs______75to76.PadLeft(2), empty______77to80.PadLeft(4)})
        End If
    End Function

    Private Shared Function GetCDPunchCardString(ByVal cardCode___01to03 As String, ByVal xSecIdNo___04to07 As String, ByVal chanType___08to10 As String, ByVal noPiers____11to14 As String, ByVal avgWidth___15to21 As String, ByVal heigthOrDi_22to28 As String, ByVal baseWidth__29to35 As String, ByVal zL_________36to40 As String, ByVal zR_________41to45 As String, ByVal invCross___46to50 As String, ByVal yPier5_____51to55 As String, ByVal yPier6_____56to60 As String, ByVal yPier7_____61to65 As String, ByVal yPier8_____66to70 As String, ByVal yPier9_____71to75 As String, ByVal yPier10____76to80 As String) As String
        ' The widths 3, 4, 3, 4, three of 7 and nine of 5 sum to 80 columns, with only the card
        ' code left-aligned.
        Return String.Join("", {cardCode___01to03.PadRight(3), xSecIdNo___04to07.PadLeft(4), chanType___08to10.PadLeft(3), noPiers____11to14.PadLeft(4), avgWidth___15to21.PadLeft(7), heigthOrDi_22to28.PadLeft(7), baseWidth__29to35.PadLeft(7), zL_________36to40.PadLeft(5), zR_________41to45.PadLeft(5), invCross___46to50.PadLeft(5), yPier5_____51to55.PadLeft(5), yPier6_____56to60.PadLeft(5), yPier7_____61to65.PadLeft(5), yPier8_____66to70.PadLeft(5), yPier9_____71to75.PadLeft(5), yPier10____76to80.PadLeft(5)})
    End Function

    Private Shared Function GetWEString(ByVal useWSPGW As Boolean, ByVal highPipeSta As Double, ByVal highPipeInvert As Double, ByVal pipeSizeInch As Double) As String
        ' A WE card carries the high-end station, invert and diameter in inches, with every other
        ' field blank.
        Return GetElementPunchCardString(useWSPGW, "WE", highPipeSta.ToStringTwoPlaces, highPipeInvert.ToStringTwoPlaces, pipeSizeInch.ToString("0"), "", "", "", "", "", "", "", "", "", "", "")
    End Function

    Private Shared Function GetWXString(ByVal useWSPGW As Boolean, ByVal lowMHStation As Double, ByVal lowPipeInvert As Double, ByVal pipeSizeInch As Double) As String
        ' A WX card carries the low structure station, the pipe's low invert and diameter in
        ' inches, with every other field blank.
        Return GetElementPunchCardString(useWSPGW, "WX", lowMHStation.ToStringTwoPlaces, lowPipeInvert.ToStringTwoPlaces, pipeSizeInch.ToString("0"), "", "", "", "", "", "", "", "", "", "", "")
    End Function

    ''' <summary>
    ''' Chooses cards by pipeNum. The first pipe gets SO, WX and R. A middle pipe gets JX with zero
    ''' to two laterals, surrounded by optional WE/WX cards and followed by R, or R alone when there
    ''' is no junction. The last pipe gets R, WE and SH. A single-pipe run takes the first branch
    ''' and so gets no WE or SH.
    ''' </summary>
    Private Shared Sub WriteElementLines(ByRef sw As StreamWriter, ByVal useWSPGW As Boolean, ByVal pipeNum As Integer, ByRef frmBranorio As frmBRANORIOElement, ByVal lowPipeSta As Double, ByVal lowPipeInvert As Double, ByVal hglDown As Double, ByVal lowMHStation As Double,
                                         ByVal pipeSizeInch As Double, ByVal highPipeSta As Double, ByVal highPipeInvert As Double, ByVal Mannings As Double, ByVal angleOfCurveStr As String, ByVal anglePointStr As String, ByVal numManholes As String,
                                         ByVal pipeListSorted As List(Of AeccPipe), ByVal strLatName1 As String, ByVal strLatName2 As String, ByVal hasJunctionAtLowEnd As Boolean, ByRef shouldWriteWE As Boolean, ByVal includeWEAndWXAtStructures As Boolean, ByRef tempWEString As String, ByVal dLatPipeSize1 As Double, ByVal dLatPipeSize2 As Double, ByVal flowRateLat1 As Double, ByVal flowRateLat2 As Double, ByVal latInv1 As Double, ByVal latInv2 As Double, ByVal deflectionAng1 As String, ByVal deflectionAng2 As String, ByVal hglUp As Double)


        If pipeNum = 0 Then

            Dim manHoleInvert As String
            ' The SO elevation follows the radio buttons. When none of the first three is checked,
            ' the user's text is written exactly as typed.
            If frmBranorio.RadioButtonSOInvertElev.Checked Then
                manHoleInvert = lowPipeInvert.ToStringTwoPlaces
            ElseIf frmBranorio.RadioButtonSOZero.Checked Then
                manHoleInvert = "0.00"
            ElseIf frmBranorio.RadioButtonSOHydraulicGradeLine.Checked Then
                manHoleInvert = hglDown.ToStringTwoPlaces
            Else
                manHoleInvert = frmBranorio.TextBoxSOUserElev.Text
            End If
            ' The chosen outlet elevation goes into the field named for columns 49–55, after the
            ' station, invert and diameter.
            sw.WriteLine(GetElementPunchCardString(useWSPGW, "SO", lowMHStation.ToStringTwoPlaces, lowPipeInvert.ToStringTwoPlaces, pipeSizeInch.ToString("0"), "", "", "", "", "", manHoleInvert, "", "", "", "", ""))

            sw.WriteLine(GetWXString(useWSPGW, lowMHStation, lowPipeInvert, pipeSizeInch))

            sw.WriteLine(GetElementPunchCardString(useWSPGW, "R", highPipeSta.ToStringTwoPlaces, highPipeInvert.ToStringTwoPlaces, pipeSizeInch.ToString("0"), "", "", Mannings.ToString(".000"), "", "", "", "", angleOfCurveStr, anglePointStr, numManholes, ""))
            Exit Sub


        ElseIf pipeNum < pipeListSorted.Count - 1 Then

            ' GetLateralInformation fills slot 2 only after slot 1, so this branch means two
            ' laterals. When laterals exist but hasJunctionAtLowEnd is False, nothing is written
            ' for the pipe; WriteElementFile never produces that case, because laterals need more
            ' than two connections.
            If Not String.IsNullOrEmpty(strLatName1) And Not String.IsNullOrEmpty(strLatName2) Then
                If hasJunctionAtLowEnd Then

                    ' A WE held over from the previous reach is written just before the JX. Around
                    ' a structure the order is therefore WE, JX, WX, R, and then a new WE is held
                    ' for the next junction. A held WE with no later junction is never written.
                    If includeWEAndWXAtStructures = True And shouldWriteWE = True Then
                        shouldWriteWE = False
                        sw.WriteLine(tempWEString)
                    End If

                    ' Lateral sizes go out in inches with their flows and inverts. The angle
                    ' strings from CorrectDeflectionAngleAndConvertToString are parsed back and
                    ' reformatted to one place.
                    sw.WriteLine(GetElementPunchCardString(useWSPGW, "JX", lowMHStation.ToStringTwoPlaces, lowPipeInvert.ToStringTwoPlaces, pipeSizeInch.ToString("0"), dLatPipeSize1.ToString("0"), dLatPipeSize2.ToString("0"), Mannings.ToString(".000"), flowRateLat1.ToStringOnePlace(), flowRateLat2.ToStringOnePlace(), latInv1.ToStringTwoPlaces(), latInv2.ToStringTwoPlaces(), deflectionAng1.ToDouble().ToStringOnePlace, deflectionAng2.ToDouble().ToStringOnePlace, "", ""))

                    If includeWEAndWXAtStructures = True Then
                        sw.WriteLine(GetWXString(useWSPGW, lowMHStation, lowPipeInvert, pipeSizeInch))
                    End If

                    sw.WriteLine(GetElementPunchCardString(useWSPGW, "R", highPipeSta.ToStringTwoPlaces, highPipeInvert.ToStringTwoPlaces, pipeSizeInch.ToString("0"), "", "", Mannings.ToString(".000"), "", "", "", "", angleOfCurveStr, anglePointStr, numManholes, ""))

                    If includeWEAndWXAtStructures = True Then
                        shouldWriteWE = True
                        tempWEString = GetWEString(useWSPGW, highPipeSta, highPipeInvert, pipeSizeInch)
                    End If
                End If

            ElseIf Not String.IsNullOrEmpty(strLatName1) Then
                If hasJunctionAtLowEnd Then

                    If includeWEAndWXAtStructures = True And shouldWriteWE = True Then
                        shouldWriteWE = False
                        sw.WriteLine(tempWEString)
                    End If

                    ' One lateral: only the slot-1 size, flow, invert and angle are written, and
                    ' the slot-2 columns stay blank.
                    sw.WriteLine(GetElementPunchCardString(useWSPGW, "JX", lowMHStation.ToStringTwoPlaces, lowPipeInvert.ToStringTwoPlaces, pipeSizeInch.ToString("0"), dLatPipeSize1.ToString("0"), "", Mannings.ToString(".000"), flowRateLat1.ToStringOnePlace(), "", latInv1.ToStringTwoPlaces(), "", deflectionAng1.ToDouble().ToStringOnePlace, "", "", ""))

                    If includeWEAndWXAtStructures = True Then
                        sw.WriteLine(GetWXString(useWSPGW, lowMHStation, lowPipeInvert, pipeSizeInch))
                    End If

                    sw.WriteLine(GetElementPunchCardString(useWSPGW, "R", highPipeSta.ToStringTwoPlaces, highPipeInvert.ToStringTwoPlaces, pipeSizeInch.ToString("0"), "", "", Mannings.ToString(".000"), "", "", "", "", angleOfCurveStr, anglePointStr, numManholes, ""))

                    If includeWEAndWXAtStructures = True Then
                        shouldWriteWE = True
                        tempWEString = GetWEString(useWSPGW, highPipeSta, highPipeInvert, pipeSizeInch)
                    End If
                End If
            Else
                ' With no laterals, a junction still gets a bare JX, and the WE held for the next
                ' junction is refreshed either way.
                If hasJunctionAtLowEnd Then

                    If includeWEAndWXAtStructures = True And shouldWriteWE = True Then
                        shouldWriteWE = False
                        sw.WriteLine(tempWEString)
                    End If

                    sw.WriteLine(GetElementPunchCardString(useWSPGW, "JX", lowMHStation.ToStringTwoPlaces, lowPipeInvert.ToStringTwoPlaces, pipeSizeInch.ToString("0"), "", "", Mannings.ToString(".000"), "", "", "", "", "", "", "", ""))

                    If includeWEAndWXAtStructures = True Then
                        sw.WriteLine(GetWXString(useWSPGW, lowMHStation, lowPipeInvert, pipeSizeInch))
                    End If

                    sw.WriteLine(GetElementPunchCardString(useWSPGW, "R", highPipeSta.ToStringTwoPlaces, highPipeInvert.ToStringTwoPlaces, pipeSizeInch.ToString("0"), "", "", Mannings.ToString(".000"), "", "", "", "", angleOfCurveStr, anglePointStr, numManholes, ""))

                    If includeWEAndWXAtStructures = True Then
                        shouldWriteWE = True
                        tempWEString = GetWEString(useWSPGW, highPipeSta, highPipeInvert, pipeSizeInch)
                    End If
                Else
                    sw.WriteLine(GetElementPunchCardString(useWSPGW, "R", highPipeSta.ToStringTwoPlaces, highPipeInvert.ToStringTwoPlaces, pipeSizeInch.ToString("0"), "", "", Mannings.ToString(".000"), "", "", "", "", angleOfCurveStr, anglePointStr, numManholes, ""))
                    If includeWEAndWXAtStructures = True Then
                        shouldWriteWE = True
                        tempWEString = GetWEString(useWSPGW, highPipeSta, highPipeInvert, pipeSizeInch)
                    End If
                End If
            End If

        Else
            ' The upstream end always gets R and then WE, regardless of the WE/WX option.
            sw.WriteLine(GetElementPunchCardString(useWSPGW, "R", highPipeSta.ToStringTwoPlaces, highPipeInvert.ToStringTwoPlaces, pipeSizeInch.ToString("0"), "", "", Mannings.ToString(".000"), "", "", "", "", angleOfCurveStr, anglePointStr, numManholes, ""))
            sw.WriteLine(GetWEString(useWSPGW, highPipeSta, highPipeInvert, pipeSizeInch))
            ' A nonzero hglUp goes into the field named for columns 23–25. A zero value leaves
            ' that field blank.
            If hglUp = 0 Then
                sw.WriteLine(GetElementPunchCardString(useWSPGW, "SH", highPipeSta.ToStringTwoPlaces, highPipeInvert.ToStringTwoPlaces, pipeSizeInch.ToString("0"), "", "", "", "", "", "", "", "", "", "", ""))
            Else
                sw.WriteLine(GetElementPunchCardString(useWSPGW, "SH", highPipeSta.ToStringTwoPlaces, highPipeInvert.ToStringTwoPlaces, pipeSizeInch.ToString("0"), hglUp.ToStringTwoPlaces, "", "", "", "", "", "", "", "", "", ""))
            End If
        End If
    End Sub
End Class
