' Writes one hydraulic input text file per checked storm year from pipes chosen in a dialog, in
' either a ".D" layout or a ".WSW" layout. RunBRANORIO shows the dialog and calls WriteElementFile
' once per year. WriteElementFile sorts the selected pipes by start elevation, works out each
' pipe's stations, inverts, deflection angles and laterals, and passes them to WriteElementLines,
' which emits fixed-width cards through GetElementPunchCardString. A WE card built for one pipe is
' carried to the next call in tempWEString and shouldWriteWE. Option Compare Text makes every =
' and <> string comparison here case-insensitive.
Option Compare Text

Imports System.IO
Imports CivilEssentials.AeccPipeExtensions
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.Land

''' <summary>
''' Holds only shared methods plus two instance properties; the shared methods keep all of their
''' state in locals and ByRef arguments, so calls for different storm years share nothing.
''' </summary>
Public Class BRANORIO

        ''' <summary>
        ''' Backing field for activeDoc; none of the shared methods below read it.
        ''' </summary>
        Private _activeDoc As Autodesk.AutoCAD.Interop.AcadDocument
        Private _ElementPath As String

        ''' <summary>
        ''' Returns "Success" when the dialog is cancelled or every checked year is handled, and
        ''' returns the exception text otherwise. helpTopic is passed straight to the dialog.
        ''' </summary>
        Public Shared Function RunBRANORIO(ByVal helpTopic As String) As String

            Try

                'Start transaction
                Using tr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                    Dim pipeNtwkList As New List(Of BRANORIOPipeNetwork)

                    'Show the dialog box
                    Dim frmBranorio As New frmBRANORIOElement(helpTopic)
                    Dim response As System.Windows.Forms.DialogResult
                    ' AutoCAD's ShowModalDialog blocks until the form closes, so the checkbox and
                    ' textbox values read below are final.
                    response = Application.ShowModalDialog(frmBranorio)

                    'Process results
                    If response = Windows.Forms.DialogResult.OK Then

                        'Print D10 File
                        If frmBranorio.CheckBoxUse10Year.Checked Then
                            ' The year string becomes part of the file name, so "10" yields a name
                            ' ending in ".D10" or "_10.WSW". Years are written in the order 10,
                            ' 50, 100, and each one is independent of the others.
                            WriteElementFile(frmBranorio, "10")
                        End If

                        'Print D50 File
                        If frmBranorio.CheckBoxUse50Year.Checked Then
                            WriteElementFile(frmBranorio, "50")
                        End If

                        'Print D100 File
                        If frmBranorio.CheckBoxUse100Year.Checked Then
                            WriteElementFile(frmBranorio, "100")
                        End If
                    End If
                    ' Reached whether or not the user pressed OK; the transaction only brackets
                    ' the database reads made while writing.
                    tr.Commit()
                End Using

            Catch ex As System.Exception
                ' Any exception other than an AutoCAD runtime exception raised for a single pipe
                ' ends up here and stops any storm years that are still unwritten.
                Return ex.Message
            End Try

            Return "Success"

        End Function

        ''' <summary>
        ''' Plain get/set wrapper over _activeDoc with no side effects.
        ''' </summary>
        Public Property activeDoc As Autodesk.AutoCAD.Interop.AcadDocument
            Get
                Return _activeDoc
            End Get
            Set(value As Autodesk.AutoCAD.Interop.AcadDocument)
                _activeDoc = value
            End Set
        End Property

        Public Property ElementPath As String
            Get
                Return _ElementPath
            End Get
            Set(value As String)
                _ElementPath = value
            End Set
        End Property

        ''' <summary>
        ''' Shows the pipe selection form and returns its SelectedPipes on OK. Cancel or any
        ''' exception returns a new empty ArrayList, so callers never receive Nothing.
        ''' </summary>
        Public Shared Function GetPipes(ByVal helpTopic As String) As ArrayList

            Try
                'Start transaction
                Using tr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()

                    'Show the dialog box
                    Dim frmSelectPipe2 As New frmPipeSelection(helpTopic)
                    Dim response As System.Windows.Forms.DialogResult
                    response = Application.ShowModalDialog(frmSelectPipe2)

                    'Process results
                    If response = Windows.Forms.DialogResult.OK Then

                        ' Returning here leaves the Using block, so the transaction is disposed
                        ' without reaching the Commit below.
                        Return frmSelectPipe2.SelectPipe2.SelectedPipes

                    End If

                    tr.Commit()
                End Using

            Catch ex As System.Exception

            End Try

            Return New ArrayList

        End Function

        ''' <summary>
        ''' Builds and writes one file for one storm year. It picks the file name, resolves name
        ''' clashes with the user, writes the header lines, then emits element cards per pipe, CD
        ''' size cards, and an optional Q card. Last, it opens the result in a text editor dialog.
        ''' frmBranorio must still hold the values the user confirmed, because every option is read
        ''' from its controls.
        ''' </summary>
        Private Shared Sub WriteElementFile(ByRef frmBranorio As frmBRANORIOElement, ByVal StormEventYr As String)

            'Variable declarations
            Const EMPTY_STR = ""
            ' ReSharper disable once RedundantAssignment
            Dim runOffChange As Double
            ' Running offset added to each station lookup; it grows by runOffChange after each
            ' pipe, so one pipe's high structure can shift the stations of every later pipe.
            Dim totalRunOff As Double
            ' Last CD size written, in inches. Starting at 0 makes the first pipe add a CD line
            ' whenever its size is not zero.
            Dim pipeNum As Double
            ' Zero-based position in the sorted list. WriteElementLines uses it to choose the
            ' first, middle or last pipe layout.
            Dim pNumber As Integer = 0
            Dim useWSPGW As Boolean = frmBranorio.CheckBoxUseWSPGWOutput.Checked

            'Loop through pipes and add elements
            Dim fileName As String

            Dim includeWEAndWXAtStructures As Boolean = frmBranorio.CheckBoxIncludeWEAndWXAtStructures.Checked
            Dim tempWEString As String = EMPTY_STR

            ' For example, the name "RUN1" with year "50" gives "RUN1.D50", or "RUN1_50.WSW" when
            ' the other layout is checked. A relative name resolves against the process's current
            ' directory.
            If Not useWSPGW Then
                fileName = frmBranorio.TextBoxFileName.Text & ".D" & StormEventYr
            Else
                fileName = frmBranorio.TextBoxFileName.Text & "_" & StormEventYr & ".WSW"
            End If

            ' While the chosen name exists, the user is asked again. Yes overwrites the file, and
            ' No opens the file picker. Cancelling the picker abandons only this storm year, and
            ' RunBRANORIO still writes the other checked years.
            Do While File.Exists(fileName)

                Dim outCome As MsgBoxResult = MsgBox("File " & fileName & " already exists!" & Environment.NewLine & "Do you want to replace it?", MsgBoxStyle.YesNo, "BRANORIO File")

                If outCome = MsgBoxResult.Yes Then

                    Exit Do

                ElseIf outCome = MsgBoxResult.No Then

                    frmBranorio.OpenFileDialogLocation.FileName = fileName
                    Dim result As System.Windows.Forms.DialogResult

                    result = frmBranorio.OpenFileDialogLocation.ShowDialog()

                    If Not result = System.Windows.Forms.DialogResult.OK Then
                        ' Leaves before any file is opened, so nothing is written for this year.
                        Exit Sub
                    Else

                        fileName = frmBranorio.OpenFileDialogLocation.FileName

                        If Not useWSPGW Then
                            ' Adds the suffix only when the picked name lacks it. "run" becomes
                            ' "run.D50", while "run.wsw" is kept as is; "run" in the other layout
                            ' becomes "run_50.WSW". The new name is checked again by the loop.
                            If Not fileName.ToLower.EndsWith(".d" & StormEventYr) Then
                                fileName &= ".D" & StormEventYr
                            End If
                        Else
                            If Not fileName.ToLower.EndsWith(".wsw") Then
                                fileName &= "_" & StormEventYr & ".WSW"
                            End If
                        End If

                    End If

                End If

            Loop


            ' FileMode.Create truncates an existing file, which is what answering Yes above relies
            ' on.
            Using fs As New FileStream(fileName, FileMode.Create)
            Using sw As New StreamWriter(fs)

            With sw

                'Write the first line
                If Not useWSPGW Then

                    ' Only the ".D" layout starts with this single 1 or 0 flag line.
                    If frmBranorio.CheckBoxShouldUseOne.Checked Then
                        .WriteLine("1")
                    Else
                        .WriteLine("0")
                    End If
                End If

                .WriteLine("T1  " & frmBranorio.TextBoxPipeRunName.Text)
                ' The date is formatted as MM/dd/yyyy (10 characters) and padded to 18, so 8
                ' spaces follow "Q" and the year.
                .WriteLine("T2  " & "Q" & StormEventYr & Date.Now.ToString("MM/dd/yyyy").PadLeft(18))

                If Not useWSPGW Then
                    ' The base file name is padded to 8 before ".D" and the year, and padded to 4
                    ' before ".Q" and the year. PadLeft never truncates, so longer names widen the
                    ' line.
                    .WriteLine("T3  " & frmBranorio.EngineerName & " " & Path.GetFileNameWithoutExtension(fileName).PadLeft(8) & ".D" & StormEventYr & "," & Path.GetFileNameWithoutExtension(fileName).PadLeft(4) & ".Q" & StormEventYr)
                Else
                    ' When the last pipe's Q is written as a Q card at the end, the ".Q" reference
                    ' is left off the T3 line.
                    If Not frmBranorio.CheckBoxAddLastPipeQ.Checked Then
                        .WriteLine("T3  " & frmBranorio.EngineerName & " " & Path.GetFileNameWithoutExtension(fileName).PadLeft(8) & ".WSW" & "," & Path.GetFileNameWithoutExtension(fileName).PadLeft(4) & ".Q" & StormEventYr)
                    Else
                        .WriteLine("T3  " & frmBranorio.EngineerName & " " & Path.GetFileNameWithoutExtension(fileName).PadLeft(8) & ".WSW")
                    End If
                End If

                totalRunOff = 0
                runOffChange = 0
                pipeNum = 0
                Dim strAddY As List(Of String) = New List(Of String)
                ' Every selected item must be an AeccPipe or Cast throws. Sorting by start Z puts
                ' the lowest pipe first, where it gets the SO card, and the highest last, where it
                ' gets the WE and SH cards.
                Dim aeccPipeList As List(Of AeccPipe) = frmBranorio.SelectPipe2.SelectedPipes.Cast(Of AeccPipe)().ToList()
                aeccPipeList = (From p As AeccPipe In aeccPipeList Select p Order By p.StartPoint.Z).ToList()

                ' Uses the first pipe that has an alignment, or Nothing if none do. Every station
                ' lookup below uses this same alignment.
                Dim alignment As AeccAlignment = Nothing
                For Each p As AeccPipe In aeccPipeList
                    If p.Alignment IsNot Nothing Then
                        alignment = p.Alignment
                        Exit For
                    End If
                Next

                ' Passed ByRef to WriteElementLines together with tempWEString, so a WE card
                ' queued for one pipe can be written before the next pipe's JX card.
                Dim shouldWriteWE As Boolean = False
                tempWEString = EMPTY_STR

                For iCount As Integer = 0 To aeccPipeList.Count - 1

                    Dim p As AeccPipe = aeccPipeList(iCount)
                    ' The .NET Pipe supplies the plan start and end points and GetDeltaAngle,
                    ' which are used alongside the interop object.
                    Dim currentPipe As Pipe = p.GetNETPipe

                    Dim strDeltaAng As String = EMPTY_STR, strDeltaAngDeci As String = EMPTY_STR
                    Dim strDeltaAngError As String = EMPTY_STR

                    Try

                        'Calculate Deflection Angle
                        If iCount < aeccPipeList.Count - 1 Then

                            Dim pipeB As AeccPipe = aeccPipeList(iCount + 1)
                            Dim ptATmp As Autodesk.AutoCAD.Geometry.Point2d
                            Dim ptBTmp As Autodesk.AutoCAD.Geometry.Point2d

                            If pipeB.Radius.ApproximatelyEquals(0) Then
                                ptATmp = pipeB.GetLowEndPoint2d()
                                ptBTmp = pipeB.GetHighEndPoint2d()
                            Else
                                pipeB.GetCurvePipeTestDirectionPoints(ptATmp, ptBTmp)
                            End If

                            'This uses an angle to a pipe
                            Dim deltaAngle As Double = p.GetDeflectionAngleByPoints(ptATmp.ToPoint3d(), ptBTmp.ToPoint3d())

                            ' Angles near 0, π or 2π leave the strings empty, so no angle point is
                            ' written. Larger angles fold into the range −π to π; for example, 5.5
                            ' rad becomes 5.5 − 6.283 = −0.783 rad, about −44.87 degrees.
                            If Not (deltaAngle.ApproximatelyEquals(0) Or deltaAngle.ApproximatelyEquals(Math.PI) Or deltaAngle.ApproximatelyEquals(2 * Math.PI)) Then

                                If deltaAngle > Math.PI Then deltaAngle -= 2 * Math.PI

                                strDeltaAng = deltaAngle.ToDegrees().ToStringRound(3)
                                strDeltaAngDeci = ".000"
                                strDeltaAngError = "0"

                            End If

                        ElseIf iCount = aeccPipeList.Count - 1 Then

                            ' The last pipe has no next pipe, so its angle is measured against the
                            ' outline of its high-end structure. Cylinder structures skip this and
                            ' leave the angle empty.
                            Dim highStructure As AeccStructure = p.GetHighEndStructure()

                            If Not highStructure.BoundingShape = AeccStructureBoundingShape.aeccStructureBoundingShapeCylinder Then

                                Using poly As Polyline = highStructure.GetOutlinePolyline()
                                    Using line As New Line(currentPipe.StartPoint.ToPoint2d().ToPoint3d(), currentPipe.EndPoint.ToPoint2d().ToPoint3d())

                                        Dim point3dLst As New Point3dCollection()
                                        Dim pt1 As Point2d
                                        Dim pt2 As Point2d

                                        ' The pipe's 2D line is intersected with the structure
                                        ' outline. Point3dLst stays empty when the two do not
                                        ' cross.
                                        Call poly.IntersectWith(line, Intersect.OnBothOperands, point3dLst, IntPtr.Zero, IntPtr.Zero)

                                        ' When the pipe line does not cross the outline, the
                                        ' direction starts at the pipe's high end. Otherwise it
                                        ' starts at the first crossing. Either way it is the
                                        ' outline tangent turned a quarter turn.
                                        If point3dLst.Count = 0 Then
                                            pt1 = p.GetHighEndPoint2d()
                                            Dim highEndPtPlineGetClosesPt As Point3d = poly.GetClosestPointTo(pt1.ToPoint3d(), True)
                                            Dim derivAtPt As Vector3d = poly.GetFirstDerivative(highEndPtPlineGetClosesPt)
                                            ' A default Plane is the XY plane, so this is the
                                            ' tangent's angle from the X axis. PolarPoint then
                                            ' steps one unit off at 90 degrees to that angle.
                                            Dim deltaAngle As Double = derivAtPt.AngleOnPlane(New Plane)
                                            pt2 = PolarPoint(pt1.ToPoint3d(), deltaAngle + Math.PI / 2, 1).ToPoint2d()
                                        Else
                                            Dim highEndPtPlineGetClosesPt As Point3d = poly.GetClosestPointTo(point3dLst.Item(0), True)
                                            Dim derivAtPt As Vector3d = poly.GetFirstDerivative(highEndPtPlineGetClosesPt)
                                            Dim deltaAngle As Double = derivAtPt.AngleOnPlane(New Plane)
                                            pt1 = highEndPtPlineGetClosesPt.ToPoint2d()
                                            pt2 = PolarPoint(highEndPtPlineGetClosesPt, deltaAngle + Math.PI / 2, 1).ToPoint2d()
                                        End If

                                        'This uses an angle to a pipe
                                        Dim deltaAngle2 As Double = p.GetDeflectionAngleByPoints(pt1.ToPoint3d(), pt2.ToPoint3d())

                                        If Not (deltaAngle2.ApproximatelyEquals(0) Or deltaAngle2.ApproximatelyEquals(Math.PI) Or deltaAngle2.ApproximatelyEquals(2 * Math.PI)) Then

                                            If deltaAngle2 > Math.PI Then deltaAngle2 -= 2 * Math.PI

                                            ' Rounded to 2 places here, where interior pipes use
                                            ' 3.
                                            strDeltaAng = deltaAngle2.ToDegrees().ToStringRound(2)
                                            strDeltaAngDeci = ".000"
                                            strDeltaAngError = "0"

                                        End If

                                    End Using
                                End Using

                            End If

                        End If

                        ' Station of the low-end structure. It becomes the SO, WX and JX station
                        ' passed to WriteElementLines.
                        Dim currentRunOff As Double = 0
                        ' Whichever end of the pipe is lower in Z.
                        Dim pt As AeccGeoEntityPosition = If(p.StartPoint.Z < p.EndPoint.Z, p.StartPoint, p.EndPoint)
                        Dim s As AeccStructure = p.GetLowEndStructure()
                        Dim structWidth2 As Double
                        Dim hasJunctionAtLowEnd As Boolean

                        If Not s Is Nothing Then

                            structWidth2 = Math.Round(s.StructureDiameterOrWidth, 2)
                            ' May come back NaN, which is replaced by the pipe's own low station
                            ' further down.
                            currentRunOff = s.GetStation(alignment, totalRunOff)

                            'Test for a situation that can't be handled
                            hasJunctionAtLowEnd = s.PartType <> 101 Or (s.PartType = 101 And s.ConnectedPipesCount > 2)

                            Dim hypoDistance As Double
                            If DoubleExtensions.ApproximatelyEquals(s.Position.X, pt.X) And DoubleExtensions.ApproximatelyEquals(s.Position.Y, pt.Y) Then

                                hypoDistance = structWidth2 / 2

                            Else : hypoDistance = 0

                            End If

                        Else

                            hasJunctionAtLowEnd = False
                            structWidth2 = 0
                            currentRunOff = totalRunOff

                        End If

                        Dim deltaRunOff As Double

                        ' With structure stationing, the low structure's rounded width is
                        ' subtracted. For example, a lowest station of 105.00 and a width of 4.00
                        ' give 101.00.
                        If frmBranorio.CheckBoxShouldUsePipeStationing.Checked Then

                            'This is the default station column

                            deltaRunOff = p.GetLowestPipeStation(alignment, totalRunOff)

                        Else

                            deltaRunOff = p.GetLowestPipeStation(alignment, totalRunOff) - structWidth2

                        End If

                        Dim elev3 As Double = p.GetLowestInvertElevation()

                        Dim pipeManningsValue As Double = p.GetManningsValue()

                        ' With pipe stationing, the structure station is replaced, so every card
                        ' uses the pipe's own low station.
                        If frmBranorio.CheckBoxShouldUsePipeStationing.Checked Then

                            currentRunOff = deltaRunOff

                        ElseIf Double.IsNaN(currentRunOff) Then

                            currentRunOff = deltaRunOff

                        End If

                        Dim highStructure2 As AeccStructure = p.GetHighEndStructure()
                        Dim hiWidth As Double

                        If highStructure2 IsNot Nothing Then

                            hiWidth = Math.Round(highStructure2.StructureDiameterOrWidth, 2)
                            highStructure2.GetStation(alignment, totalRunOff)

                            ' A high structure that has no alignment and is not part type 101 adds
                            ' its full width to totalRunOff after this pipe, so every later pipe's
                            ' station shifts by that width.
                            If highStructure2.Alignment Is Nothing AndAlso Not highStructure2.PartType = 101 Then

                                runOffChange = highStructure2.StructureDiameterOrWidth

                            End If

                        Else

                            hiWidth = 0

                        End If

                        Dim highStationAndInvertDeltaStation As Double

                        If frmBranorio.CheckBoxShouldUsePipeStationing.Checked Then

                            highStationAndInvertDeltaStation = p.GetHighestPipeStation(alignment, totalRunOff)

                        Else

                            ' With structure stationing, the high structure's rounded width is
                            ' added. For example, 250.00 plus 4.00 gives 254.00.
                            highStationAndInvertDeltaStation = p.GetHighestPipeStation(alignment, totalRunOff) + hiWidth

                        End If

                        Dim lpinv2 As Double = p.GetHighestInvertElevation()

                        ' Multiplies by 12. A width of 1.5 gives 18, the unit the lateral
                        ' parameters below call inches.
                        Dim cWidth As Double = p.InnerDiameterOrWidth * 12

                        ' A CD line is queued only when the size differs from the previous pipe.
                        ' Sizes 18, 18, 24, 18 queue three lines, and 18 appears twice.
                        If pipeNum <> cWidth Then

                            strAddY.Add("CD" & cWidth.ToString("0").PadLeft(4) & "4".PadLeft(3) & (cWidth / 12).ToStringTwoPlaces().PadLeft(18))
                            pipeNum = cWidth

                        End If

                        Dim strLatName1 As String = Nothing
                        Dim strLatName2 As String = Nothing
                        ' These have no initializer, so in a VB loop they keep the previous pipe's
                        ' values. They are read only when the matching lateral name, which is
                        ' reset to Nothing each pass, is set again for this pipe.
                        Dim dLatInvert1, pLatInvert2, dLatPipeSize1, dLatPipeSize2, dFlowRateLat1, dFlowRateLat2 As Double
                        Dim dLatAngle1, dLatAngle2 As String

                        ' Fills lateral slot 1 and then slot 2 from pipes at this pipe's low-end
                        ' structure that are not in the selected run.
                        GetLateralInformation(p, strLatName1, strLatName2, dLatInvert1, pLatInvert2, dLatPipeSize1, dLatPipeSize2, frmBranorio.SelectPipe2.SelectedPipes, dFlowRateLat1, dFlowRateLat2, dLatAngle1, dLatAngle2, frmBranorio.CheckBoxShouldUsePipeStationing.Checked)

                        ' Double.MaxValue marks a pipe with no curve angle. Otherwise the curve
                        ' angle in degrees goes into the curve field, and an empty angle point
                        ' becomes ".000" with "0" in the field after it.
                        Dim elemDeltaAng As Double = currentPipe.GetDeltaAngle()

                        If Not Double.Equals(elemDeltaAng, Double.MaxValue) Then

                            strDeltaAngDeci = elemDeltaAng.ToDegrees().ToStringTwoPlaces()

                            If String.IsNullOrEmpty(strDeltaAng) Then

                                strDeltaAng = ".000"
                                strDeltaAngError = "0"

                            End If

                        End If

                        ' strDeltaAngDeci fills the curve-angle field, strDeltaAng the angle-point
                        ' field, and strDeltaAngError the last numbered field. lowPipeSta receives
                        ' deltaRunOff, and lowMHStation receives currentRunOff.
                        WriteElementLines(sw, useWSPGW, pNumber, frmBranorio, deltaRunOff, elev3, p.HGLDown(), currentRunOff, cWidth, highStationAndInvertDeltaStation, lpinv2, pipeManningsValue, strDeltaAngDeci, strDeltaAng, strDeltaAngError, aeccPipeList, strLatName1, strLatName2, hasJunctionAtLowEnd, shouldWriteWE, includeWEAndWXAtStructures, tempWEString, dLatPipeSize1, dLatPipeSize2, dFlowRateLat1, dFlowRateLat2, dLatInvert1, pLatInvert2, dLatAngle1, dLatAngle2, p.HGLUp)

                    Catch ex As Autodesk.AutoCAD.Runtime.Exception

                        ' Only AutoCAD runtime errors are caught per pipe. That pipe's cards are
                        ' skipped and the loop goes on with the next pipe.
                        Dim failStr As String = ex.Message
                        MsgBox("Pipe " & p.Name & " was not written: " & failStr, MsgBoxStyle.Exclamation, "BRANORIO File")

                    End Try

                    ' Advances even after a caught failure, so pNumber stays equal to the list
                    ' index that WriteElementLines compares with Count - 1.
                    pNumber += 1
                    totalRunOff += runOffChange
                    runOffChange = 0

                Next

                'Write the additional
                For Each strY As String In strAddY
                    ' CD lines go after all element cards, in the order the size changes were met.
                    .WriteLine(strY)
                Next

                'Print the last pipes Q on the Q card
                If frmBranorio.CheckBoxAddLastPipeQ.Checked Then

                    ' Uses the highest pipe, the last one in the sorted list. Last throws on an
                    ' empty list, and the exception reaches RunBRANORIO's catch.
                    Dim lastPipeQ As Double = (From p As AeccPipe In aeccPipeList Select p).Last.GetFlowRate()
                    .WriteLine("Q" & lastPipeQ.ToStringRound(3).PadLeft(18) & "   .0")

                End If

                .Close()

            End With

            fs.Close()
            End Using
            End Using

            'Launch file in Text Editor
            Dim frmEditBRANORIO As New frmTextEditor
            ' The file is read back from disk and shown in a monospace font so the fixed-width
            ' columns line up.
            frmEditBRANORIO.RichTextBoxBRANORIO.LoadFile(fileName, RichTextBoxStreamType.PlainText)
            frmEditBRANORIO.RichTextBoxBRANORIO.Font = New System.Drawing.Font("Courier New", 10)

            Dim response As System.Windows.Forms.DialogResult = Application.ShowModalDialog(frmEditBRANORIO)

            'Process Results
            If response = Windows.Forms.DialogResult.OK Then
                Dim warnLines As List(Of String) = frmEditBRANORIO.RichTextBoxBRANORIO.Lines.ToList()
                ' OK rewrites the file with the edited lines; any other result keeps the file as
                ' it was generated.
                IO.File.WriteAllLines(fileName, warnLines)
            End If

        End Sub

    ''' <summary>
    ''' Populates the lateral deflection angle and name and associated variables based on user selection.
    ''' </summary>
    ''' <param name="currentPipe">The current pipe.</param>
    ''' <param name="strLatName1">String that will hold the first lateral name.</param>
    ''' <param name="strLatName2">String that will hold the second lateral name.</param>
    ''' <param name="latInvert1">Double that will hold the first lateral invert.</param>
    ''' <param name="latInvert2">Double that will hold the second lateral invert.</param>
    ''' <param name="dLatPipeSize1">Double that will hold the inner diameter or width of the first pipe in inches.</param>
    ''' <param name="dLatPipeSize2">Double that will hold the inner diameter or width of the second pipe in inches.</param>
    ''' <param name="pipeRunList">Arraylist of the pipes in a selected pipe run.</param>
    ''' <param name="flowRateLat1">Double that will hold the flow rate for the first lateral.</param>
    ''' <param name="flowRateLat2">Double that will hold the flow rate for the second lateral.</param>
    ''' <param name="deflectionAng1">String that will hold the first lateral deflection angle.</param>
    ''' <param name="deflectionAng2">String that will hold the second lateral deflection angle.</param>
    ''' <param name="shouldUsePipeStationing">If true the user wants to use pipe stationing. If false, they wish to use Civil3D structure stationing. </param>
    Private Shared Sub GetLateralInformation(ByRef currentPipe As AeccPipe, ByRef strLatName1 As String, ByRef strLatName2 As String, ByRef latInvert1 As Double, ByRef latInvert2 As Double, ByRef dLatPipeSize1 As Double, ByRef dLatPipeSize2 As Double, ByRef pipeRunList As ArrayList, ByRef flowRateLat1 As Double, ByRef flowRateLat2 As Double, ByRef deflectionAng1 As String, ByRef deflectionAng2 As String, ByVal shouldUsePipeStationing As Boolean)
        ' Laterals are looked for only when the low-end structure joins more than two pipes.
        ' Otherwise every output is left as passed in.
        Dim latStructure As AeccStructure = currentPipe.GetLowEndStructure

            If Not latStructure Is Nothing Then

                If latStructure.ConnectedPipesCount > 2 Then

                    Dim tempPipe As AeccPipe
                    Dim deltaAngle As Double

                    For iCount As Integer = 0 To latStructure.ConnectedPipesCount - 1

                        ' Pipes in the selected run, and any pipe whose name matches the current
                        ' pipe's ignoring case, are not laterals.
                        If Not pipeRunList.Contains(latStructure(iCount)) Then
                            If Not String.Compare(latStructure(iCount).Name, currentPipe.Name, True) = 0 Then

                            'This is a lateral that is not part of the selected pipe run

                            If String.IsNullOrEmpty(strLatName1) Then

                                tempPipe = latStructure(iCount)
                                strLatName1 = tempPipe.Name
                                latInvert1 = tempPipe.GetLowestInvertElevation()
                                dLatPipeSize1 = CType(tempPipe.InnerDiameterOrWidth * 12, Double)
                                flowRateLat1 = tempPipe.GetFlowRate()

                                ' The raw angle between the lateral and the current pipe is folded
                                ' into −90 to 90 degrees before it is stored.
                                deltaAngle = tempPipe.GetDeflectionAngleBetweenPipes(currentPipe)

                                deflectionAng1 = CorrectDeflectionAngleAndConvertToString(deltaAngle, 1)

                            Else

                                tempPipe = latStructure(iCount)
                                strLatName2 = tempPipe.Name
                                latInvert2 = tempPipe.GetLowestInvertElevation()
                                dLatPipeSize2 = CType(tempPipe.InnerDiameterOrWidth * 12, Double)
                                flowRateLat2 = tempPipe.GetFlowRate()

                                deltaAngle = tempPipe.GetDeflectionAngleBetweenPipes(currentPipe)

                                deflectionAng2 = CorrectDeflectionAngleAndConvertToString(deltaAngle, 2)

                                ' Stops after the second lateral, so any further pipes at the
                                ' structure are ignored.
                                Exit For
                            End If

                        End If

                    End If

                Next iCount

            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns degrees as the full ToString of a Double with no rounding. WriteElementLines parses
    ''' it and rounds it to one place.
    ''' </summary>
    Private Shared Function CorrectDeflectionAngleAndConvertToString(ByVal deflectionAngDbl As Double, ByVal int As Integer) As String

            'Now this if statement tests if the deflection could be better represented as a negative
            'angle, therefore less than a quarter circle. For example, a deflection angle of -5 could
            'also be represented as positive
            '355 degrees, which is definitely greater than 90 degrees. The first line checks if the
            'deflection angle is greater than half a circle, then converts it, if so, to an equivalent
            'angle that is less than half a circle. 355 degrees would become -5 degrees by this first
            'line. Then the if statement checks if the converted angle(or unchanged angle) is greater
            'than a quarter circle. This is because the equivalent angles from wspgw can not be greater
            'than a quarter circle. In this situation, the original angle, the angle here in this script
            'greater than a quarter circle, is the angle is recalculated to be less than normal, by the 
            'length of the difference between the original angle and a quarter circle, and the measure is
            'then switched to be anticlockwise instead of clockwise if the original angle is greater 
            'than a quarter circle, or clockwise if anticlockwise. The if more complicated but flows nicely
            'if one draws it.
            deflectionAngDbl = If(deflectionAngDbl > Math.PI, deflectionAngDbl - 2 * Math.PI, deflectionAngDbl)
            ' For example, 2.0 rad is more than a quarter turn and positive, so it becomes π/2 −
            ' (2.0 − π/2) = π − 2.0 ≈ 1.142 rad, about 65.4 degrees. For −2.0 rad the result is
            ' about −65.4 degrees.
            If Math.Abs(deflectionAngDbl) > Math.PI / 2 Then

                If deflectionAngDbl > 0 Then

                    deflectionAngDbl = Math.PI / 2 - (deflectionAngDbl - Math.PI / 2)
                Else

                    deflectionAngDbl = -Math.PI / 2 - (deflectionAngDbl + Math.PI / 2)
                End If
            End If

            Return (deflectionAngDbl * (180 / Math.PI)).ToString

    End Function

    ''' <summary>
    ''' Builds one element card by padding each field to a fixed width. In the ".D" layout the
    ''' widths add up to 80, matching the column ranges in the parameter names. PadLeft and PadRight
    ''' never truncate, so a value wider than its field pushes every later field to the right.
    ''' </summary>
    Private Shared Function GetElementPunchCardString(ByVal useWSPGW As Boolean, ByVal elemType___01to03 As String, ByVal sta1_______04to12 As String, ByVal inv1_______13to19 As String, ByVal xSecUSElev_20to22 As String, ByVal latOne_____23to25 As String, ByVal latTwo_____26to28 As String, ByVal mannings___29to32 As String, ByVal q3_________33to40 As String, ByVal q4_________41to48 As String, ByVal inv3_______49to55 As String, ByVal inv4_______56to62 As String, ByVal angOfCurve_63to68 As String, ByVal angPt______69to74 As String, ByVal noMHs______75to76 As String, ByVal empty______77to80 As String) As String

        If Not useWSPGW Then
            Return String.Join("", elemType___01to03.PadRight(3), sta1_______04to12.PadLeft(9), inv1_______13to19.PadLeft(7), xSecUSElev_20to22.PadLeft(3), latOne_____23to25.PadLeft(3), latTwo_____26to28.PadLeft(3), mannings___29to32.PadLeft(4), q3_________33to40.PadLeft(8), q4_________41to48.PadLeft(8), inv3_______49to55.PadLeft(7), inv4_______56to62.PadLeft(7), angOfCurve_63to68.PadLeft(6), angPt______69to74.PadLeft(6), noMHs______75to76.PadLeft(2), empty______77to80.PadLeft(4))
        Else
            If Not elemType___01to03 = "R" Then
                ' In the ".WSW" layout, non-R cards use widths that add up to 87, so the column
                ' ranges in the parameter names no longer hold.
                Return String.Join("", elemType___01to03.PadRight(3), sta1_______04to12.PadLeft(9), inv1_______13to19.PadLeft(7), xSecUSElev_20to22.PadLeft(4), latOne_____23to25.PadLeft(3), latTwo_____26to28.PadLeft(3), mannings___29to32.PadLeft(5), q3_________33to40.PadLeft(8), q4_________41to48.PadLeft(7), inv3_______49to55.PadLeft(9), inv4_______56to62.PadLeft(9), angOfCurve_63to68.PadLeft(6), angPt______69to74.PadLeft(8), noMHs______75to76.PadLeft(2), empty______77to80.PadLeft(4))
            Else
                'Since the R out inverts are a tad different, this tweaks them accordingly.
                Return String.Join("", elemType___01to03.PadRight(3), sta1_______04to12.PadLeft(9), inv1_______13to19.PadLeft(7), xSecUSElev_20to22.PadLeft(4), latOne_____23to25.PadLeft(3), latTwo_____26to28.PadLeft(3), mannings___29to32.PadLeft(5), q3_________33to40.PadLeft(8), q4_________41to48.PadLeft(8), inv3_______49to55.PadLeft(7), inv4_______56to62.PadLeft(7), angOfCurve_63to68.PadLeft(6), angPt______69to74.PadLeft(6), noMHs______75to76.PadLeft(2), empty______77to80.PadLeft(4))
            End If
        End If
    End Function

    Private Shared Function GetCDPunchCardString(ByVal cardCode___01to03 As String, ByVal xSecIdNo___04to07 As String, ByVal chanType___08to10 As String, ByVal noPiers____11to14 As String, ByVal avgWidth___15to21 As String, ByVal heigthOrDi_22to28 As String, ByVal baseWidth__29to35 As String, ByVal zL_________36to40 As String, ByVal zR_________41to45 As String, ByVal invCross___46to50 As String, ByVal yPier5_____51to55 As String, ByVal yPier6_____56to60 As String, ByVal yPier7_____61to65 As String, ByVal yPier8_____66to70 As String, ByVal yPier9_____71to75 As String, ByVal yPier10____76to80 As String) As String

        ' Sixteen fields with widths that add up to 80: the card code is padded on the right, and
        ' every other field is padded on the left.
        Return String.Join("", cardCode___01to03.PadRight(3), xSecIdNo___04to07.PadLeft(4), chanType___08to10.PadLeft(3), noPiers____11to14.PadLeft(4), avgWidth___15to21.PadLeft(7), heigthOrDi_22to28.PadLeft(7), baseWidth__29to35.PadLeft(7), zL_________36to40.PadLeft(5), zR_________41to45.PadLeft(5), invCross___46to50.PadLeft(5), yPier5_____51to55.PadLeft(5), yPier6_____56to60.PadLeft(5), yPier7_____61to65.PadLeft(5), yPier8_____66to70.PadLeft(5), yPier9_____71to75.PadLeft(5), yPier10____76to80.PadLeft(5))

    End Function

    Private Shared Function GetWEString(ByVal useWSPGW As Boolean, ByVal highPipeSta As Double, ByVal highPipeInvert As Double, ByVal pipeSizeInch As Double) As String
        ' WE card: the pipe's high station, its high invert and its size in whole inches, with
        ' every other field blank.
        Return GetElementPunchCardString(useWSPGW, "WE", highPipeSta.ToStringTwoPlaces(), highPipeInvert.ToStringTwoPlaces(), pipeSizeInch.ToString("0"), "", "", "", "", "", "", "", "", "", "", "")
    End Function

    Private Shared Function GetWXString(ByVal useWSPGW As Boolean, ByVal lowMHStation As Double, ByVal lowPipeInvert As Double, ByVal pipeSizeInch As Double) As String
        ' WX card: the low structure's station, the pipe's low invert and its size, with every
        ' other field blank.
        Return GetElementPunchCardString(useWSPGW, "WX", lowMHStation.ToStringTwoPlaces(), lowPipeInvert.ToStringTwoPlaces(), pipeSizeInch.ToString("0"), "", "", "", "", "", "", "", "", "", "", "")
    End Function


    ''' <summary>
    ''' Writes one pipe's cards, chosen by its position. The first pipe gets SO, WX and R. A middle
    ''' pipe with a low-end junction gets a pending WE, JX, optional WX and R, then queues its own
    ''' WE. The last pipe gets R, WE and SH. A single-pipe list takes only the first-pipe branch.
    ''' </summary>
    Private Shared Sub WriteElementLines(ByRef sw As StreamWriter, ByVal useWSPGW As Boolean, ByVal pipeNum As Integer, ByRef frmBranorio As frmBRANORIOElement, ByVal lowPipeSta As Double, ByVal lowPipeInvert As Double, ByVal hglDown As Double, ByVal lowMHStation As Double, ByVal pipeSizeInch As Double, ByVal highPipeSta As Double, ByVal highPipeInvert As Double, ByVal Mannings As Double, ByVal angleOfCurveStr As String, ByVal anglePointStr As String, ByVal numManholes As String, ByVal pipeListSorted As List(Of AeccPipe), ByVal strLatName1 As String, ByVal strLatName2 As String, ByVal hasJunctionAtLowEnd As Boolean, ByRef shouldWriteWE As Boolean, ByVal includeWEAndWXAtStructures As Boolean, ByRef tempWEString As String, ByVal dLatPipeSize1 As Double, ByVal dLatPipeSize2 As Double, ByVal flowRateLat1 As Double, ByVal flowRateLat2 As Double, ByVal latInv1 As Double, ByVal latInv2 As Double, ByVal deflectionAng1 As String, ByVal deflectionAng2 As String, ByVal hglUp As Double)

        Const EMPTY_STR = ""


        ' Only the first pipe writes the SO card. The elevation chosen by the radio buttons goes
        ' into the inv3 field, and the user's text is written as typed.
        If pipeNum = 0 Then

            Dim elev1_______13to19 As String

            'Set the elevation 
            If frmBranorio.RadioButtonSOInvertElev.Checked Then
                elev1_______13to19 = lowPipeInvert.ToStringTwoPlaces()
            ElseIf frmBranorio.RadioButtonSOZero.Checked Then
                elev1_______13to19 = "0.00"
            ElseIf frmBranorio.RadioButtonSOHydraulicGradeLine.Checked Then
                elev1_______13to19 = hglDown.ToStringTwoPlaces()
            Else
                elev1_______13to19 = frmBranorio.TextBoxSOUserElev.Text
            End If

            sw.WriteLine(GetElementPunchCardString(useWSPGW, "SO", lowMHStation.ToStringTwoPlaces(), lowPipeInvert.ToStringTwoPlaces(), pipeSizeInch.ToString("0"), "", "", "", "", "", elev1_______13to19, "", "", "", "", ""))

            'Write the WX element
            sw.WriteLine(GetWXString(useWSPGW, lowMHStation, lowPipeInvert, pipeSizeInch))

            'Write the R element
            sw.WriteLine(GetElementPunchCardString(useWSPGW, "R", highPipeSta.ToStringTwoPlaces(), highPipeInvert.ToStringTwoPlaces(), pipeSizeInch.ToString("0"), "", "", Mannings.ToString(".000"), "", "", "", "", angleOfCurveStr, anglePointStr, numManholes, ""))

        ElseIf pipeNum < pipeListSorted.Count - 1 Then
            'Full pipe

            If Not String.IsNullOrEmpty(strLatName1) And Not String.IsNullOrEmpty(strLatName2) Then 'Two laterals

                If hasJunctionAtLowEnd Then 'No JX at a connection to strMH

                    ' The WE queued by an earlier pipe is written once, just before this JX, and
                    ' the flag is cleared. A queued WE that is never flushed is replaced when a
                    ' later pipe queues its own.
                    If includeWEAndWXAtStructures And shouldWriteWE = True Then

                        'Write the WE element
                        shouldWriteWE = False
                        sw.WriteLine(tempWEString)

                    End If

                    'Write your cards
                    sw.WriteLine(GetElementPunchCardString(useWSPGW, "JX", lowMHStation.ToStringTwoPlaces(), lowPipeInvert.ToStringTwoPlaces(), pipeSizeInch.ToString("0"), dLatPipeSize1.ToString("0"), dLatPipeSize2.ToString("0"), Mannings.ToString(".000"), flowRateLat1.ToStringOnePlace(), flowRateLat2.ToStringOnePlace(), latInv1.ToStringTwoPlaces(), latInv2.ToStringTwoPlaces(), deflectionAng1.ToDouble.ToStringOnePlace(), deflectionAng2.ToDouble.ToStringOnePlace(), EMPTY_STR, EMPTY_STR))

                    If includeWEAndWXAtStructures Then

                        sw.WriteLine(GetWXString(useWSPGW, lowMHStation, lowPipeInvert, pipeSizeInch))

                    End If

                    sw.WriteLine(GetElementPunchCardString(useWSPGW, "R", highPipeSta.ToStringTwoPlaces(), highPipeInvert.ToStringTwoPlaces(), pipeSizeInch.ToString("0"), "", "", Mannings.ToString(".000"), "", "", "", "", angleOfCurveStr, anglePointStr, numManholes, EMPTY_STR))

                    ' The WE for this pipe's high end is held back until a later middle pipe with
                    ' a junction writes it.
                    If includeWEAndWXAtStructures Then
                        shouldWriteWE = True
                        tempWEString = GetWEString(useWSPGW, highPipeSta, highPipeInvert, pipeSizeInch)
                    End If

                End If

            ElseIf Not String.IsNullOrEmpty(strLatName1) Then

                'One lateral
                If hasJunctionAtLowEnd Then 'No JX at a connection to strMH

                    If includeWEAndWXAtStructures And shouldWriteWE = True Then

                        'Write the WE element
                        shouldWriteWE = False
                        sw.WriteLine(tempWEString)

                    End If

                    'Write your cards
                    sw.WriteLine(GetElementPunchCardString(useWSPGW, "JX", lowMHStation.ToStringTwoPlaces(), lowPipeInvert.ToStringTwoPlaces(), pipeSizeInch.ToString("0"), dLatPipeSize1.ToString("0"), EMPTY_STR, Mannings.ToString(".000"), flowRateLat1.ToStringOnePlace(), EMPTY_STR, latInv1.ToStringTwoPlaces(), EMPTY_STR, deflectionAng1.ToDouble.ToStringOnePlace(), EMPTY_STR, EMPTY_STR, EMPTY_STR))

                    If includeWEAndWXAtStructures Then

                        sw.WriteLine(GetWXString(useWSPGW, lowMHStation, lowPipeInvert, pipeSizeInch))

                    End If

                    'Write the R element
                    sw.WriteLine(GetElementPunchCardString(useWSPGW, "R", highPipeSta.ToStringTwoPlaces(), highPipeInvert.ToStringTwoPlaces(), pipeSizeInch.ToString("0"), "", "", Mannings.ToString(".000"), "", "", "", "", angleOfCurveStr, anglePointStr, numManholes, EMPTY_STR))

                    If includeWEAndWXAtStructures Then
                        shouldWriteWE = True
                        tempWEString = GetWEString(useWSPGW, highPipeSta, highPipeInvert, pipeSizeInch)
                    End If

                End If

            Else

                'No laterals
                If hasJunctionAtLowEnd Then 'No JX at a connection to strMH

                    If includeWEAndWXAtStructures And shouldWriteWE = True Then

                        'Write the WE element
                        shouldWriteWE = False
                        sw.WriteLine(tempWEString)

                    End If

                    'Write your cards
                    sw.WriteLine(GetElementPunchCardString(useWSPGW, "JX", lowMHStation.ToStringTwoPlaces(), lowPipeInvert.ToStringTwoPlaces(), pipeSizeInch.ToString("0"), "", "", Mannings.ToString(".000"), "", "", "", "", "", "", EMPTY_STR, EMPTY_STR))

                    If includeWEAndWXAtStructures Then

                        sw.WriteLine(GetWXString(useWSPGW, lowMHStation, lowPipeInvert, pipeSizeInch))

                    End If

                    sw.WriteLine(GetElementPunchCardString(useWSPGW, "R", highPipeSta.ToStringTwoPlaces(), highPipeInvert.ToStringTwoPlaces(), pipeSizeInch.ToString("0"), "", "", Mannings.ToString(".000"), "", "", "", "", angleOfCurveStr, anglePointStr, numManholes, EMPTY_STR))

                    If includeWEAndWXAtStructures Then
                        shouldWriteWE = True
                        tempWEString = GetWEString(useWSPGW, highPipeSta, highPipeInvert, pipeSizeInch)
                    End If

                Else

                    'Write the R element
                    sw.WriteLine(GetElementPunchCardString(useWSPGW, "R", highPipeSta.ToStringTwoPlaces(), highPipeInvert.ToStringTwoPlaces(), pipeSizeInch.ToString("0"), "", "", Mannings.ToString(".000"), "", "", "", "", angleOfCurveStr, anglePointStr, numManholes, EMPTY_STR))

                    If includeWEAndWXAtStructures Then
                        shouldWriteWE = True
                        tempWEString = GetWEString(useWSPGW, highPipeSta, highPipeInvert, pipeSizeInch)
                    End If
                End If
            End If

        Else
            'Last pipe

            'Write the R element
            sw.WriteLine(GetElementPunchCardString(useWSPGW, "R", highPipeSta.ToStringTwoPlaces(), highPipeInvert.ToStringTwoPlaces(), pipeSizeInch.ToString("0"), "", "", Mannings.ToString(".000"), "", "", "", "", angleOfCurveStr, anglePointStr, numManholes, EMPTY_STR))

            'Write the WE element
            sw.WriteLine(GetWEString(useWSPGW, highPipeSta, highPipeInvert, pipeSizeInch))


            ' A zero upstream HGL leaves the first lateral field blank. Otherwise the HGL is
            ' written there, and in the ".D" layout a value longer than 3 characters widens the
            ' line.
            If hglUp = 0 Then

                'Write the SH element
                sw.WriteLine(GetElementPunchCardString(useWSPGW, "SH", highPipeSta.ToStringTwoPlaces(), highPipeInvert.ToStringTwoPlaces(), pipeSizeInch.ToString("0"), "", "", "", "", "", "", "", "", "", "", ""))

            Else

                'Write the SH element
                sw.WriteLine(GetElementPunchCardString(useWSPGW, "SH", highPipeSta.ToStringTwoPlaces(), highPipeInvert.ToStringTwoPlaces(), pipeSizeInch.ToString("0"), hglUp.ToStringTwoPlaces(), "", "", "", "", "", "", "", "", "", ""))

            End If

        End If
    End Sub

End Class
