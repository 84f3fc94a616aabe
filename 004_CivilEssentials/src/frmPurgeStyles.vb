' Removes unused Civil 3D styles from the active drawing, one category for each checked item in
' CheckedListBox1. The OK handler first calls Civil3DAndPipesObtained, which loads the Civil 3D
' and pipe COM databases into the form's public fields. Then, for each checked category, it
' gathers the style names that drawing objects reference, copies the style collection, and deletes
' each style whose name is not among them, sparing a style named Standard in most passes. Each
' deletion is logged to txtProgress, and a COMException on one style shows a message box before
' the loop moves on to the next. Option Compare Text makes the = and <> string comparisons and
' Select Case matches in this file case-insensitive.
Option Compare Text
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.UiPipe
Public Class frmPurgeStyles


    ''' <summary>
    ''' Civil3DAndPipesObtained reassigns these fields on each OK click. The document and database
    ''' fields are refreshed only when the Civil 3D application object is present.
    ''' </summary>
    Public g_oCivil3D As Autodesk.AECC.Interop.UiLand.AeccApplication

    Public g_oCivil3DDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument

    Public g_oCivil3DDb As Autodesk.AECC.Interop.Land.IAeccDatabase

    Public g_oPipe As Autodesk.AECC.Interop.UiPipe.AeccPipeApplication

    Public g_oPipeDoc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument

    Public g_oPipeDb As Autodesk.AECC.Interop.Pipe.IAeccPipeDatabase

    ''' <summary>
    ''' Mirrors the select-all box onto every item, so unchecking it also clears items the user
    ''' checked one by one.
    ''' </summary>
    Private Sub chkBox_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkBox_SelectAll.CheckedChanged
        If chkBox_SelectAll.Checked = True Then
            Dim i As Integer
            For i = 0 To CheckedListBox1.Items.Count - 1
                CheckedListBox1.SetItemCheckState(i, CheckState.Checked)
            Next
        Else
            Dim i As Integer
            For i = 0 To CheckedListBox1.Items.Count - 1
                CheckedListBox1.SetItemCheckState(i, CheckState.Unchecked)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Runs the passes in a fixed order: surface styles, point styles, point label styles,
    ''' alignment styles and alignment label styles, parcel area label styles, parcel styles, pipe
    ''' styles, then structure styles. Each block repeats the same used-names, snapshot, delete
    ''' pattern, so a change to the matching rules has to be made in every block.
    ''' </summary>
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        DebugProc.ddebug(1, "Purge Style Started")
        ' Both buttons are disabled until the end of this handler.
        btnCancel.Enabled = False
        btnOk.Enabled = False
        ' The Finally re-enables both buttons even when an exception other than a per-style
        ' COMException escapes a pass. That exception still leaves the handler without writing the
        ' Purge Finished line.
        Try

        txtProgress.Text = "Starting Purge"

        ' When the databases cannot be obtained, every pass is skipped, yet the Purge Finished
        ' line below is still written.
        If Civil3DAndPipesObtained() = True Then

            Dim itemIndex As Integer

            ' FindStringExact returns -1 when no item has this exact text, and
            ' GetItemCheckState(-1) then throws. Each label looked up in this handler must
            ' therefore exist in the list.
            itemIndex = CheckedListBox1.FindStringExact("Surface Styles")

            If CheckedListBox1.GetItemCheckState(itemIndex) = CheckState.Checked Then


                Dim oSurfaceLabelStyles As AeccSurfaceLabelStyles
                oSurfaceLabelStyles = g_oCivil3DDb.SurfaceLabelStyles
                Dim oSurfaces As AeccSurfaces = g_oCivil3DDb.Surfaces
                txtProgress.Text = txtProgress.Text & vbCrLf & "Surface Labels Styles are not purged in Civil 3d 2008"

                Dim bFoundSurfaceLabelStyle As Boolean = False
                ' The upper bound is Count - 1, one slot for each surface's StyleName; for
                ' example, three surfaces give indices 0 to 2. With zero surfaces the bound is -1,
                ' which VB accepts as an empty array, so nothing counts as used and every
                ' non-Standard surface style is deleted.
                Dim arrUsedSurfaceLabelStyle(oSurfaces.Count - 1) As String
                Dim iSurfaceCounter As Integer


                Dim i As Integer
                For i = 0 To arrUsedSurfaceLabelStyle.Length - 1
                    arrUsedSurfaceLabelStyle(i) = oSurfaces.Item(i).StyleName
                Next

                Dim colSurfaceStyles As AeccSurfaceStyles
                colSurfaceStyles = g_oCivil3DDb.SurfaceStyles
                ' The styles are copied into a List so the For Each below walks a fixed snapshot.
                ' Deleting straight out of the live collection while indexing it could shift the
                ' remaining items under the loop.
                Dim colSurfaceStylistStyles As New List(Of AeccSurfaceStyle)


                For i = 0 To colSurfaceStyles.Count - 1
                    colSurfaceStylistStyles.Add(colSurfaceStyles.Item(i))
                Next

                'Check Surface Styles
                Dim oSurfaceStyle As AeccSurfaceStyle
                For Each oSurfaceStyle In colSurfaceStylistStyles
                    Try
                        ' Array.IndexOf uses ordinary equality, which Option Compare Text does not
                        ' change, so a used name must match exactly, including case. The Standard
                        ' test, by contrast, is case-insensitive: a style named standard is
                        ' spared, while one named Standard2 is not.
                        If Array.IndexOf(arrUsedSurfaceLabelStyle, oSurfaceStyle.Name) = -1 And oSurfaceStyle.Name.ToUpper <> "STANDARD" Then

                            ' The log line is written before Delete, so a style that fails to
                            ' delete still shows as deleted, followed by the message box from the
                            ' Catch.
                            txtProgress.Text = txtProgress.Text & vbCrLf & "Deleted Surface Style " & oSurfaceStyle.Name
                            oSurfaceStyle.Delete()

                        End If

                    Catch ex As System.Runtime.InteropServices.COMException
                        ' A failure is reported for this style only, and the For Each continues
                        ' with the next snapshot entry.
                        MsgBox("Can't Purge " & oSurfaceStyle.Name)
                    End Try
                Next

            End If

            itemIndex = CheckedListBox1.FindStringExact("Point Styles")

            If CheckedListBox1.GetItemCheckState(itemIndex) = CheckState.Checked Then

                Dim oPoints As AeccPoints = g_oCivil3DDb.Points
                Dim oPointGroups As AeccPointGroups = g_oCivil3DDb.PointGroups

                Dim iPointCount As Integer
                Dim iPointGroupsCount As Integer

                ' Each count becomes a last index, or 0 when the collection is empty.
                If oPoints.Count > 0 Then iPointCount = oPoints.Count - 1 Else iPointCount = 0
                If oPointGroups.Count > 0 Then iPointGroupsCount = oPointGroups.Count - 1 Else iPointGroupsCount = 0

                ' The upper bound is the two last indices plus 1. For example, 5 points and 2
                ' groups give 4 + 1 + 1 = 6, which is seven slots: points fill 0 to 4 and groups
                ' fill 5 and 6. With 0 points and 2 groups the bound is 0 + 1 + 1 = 2, giving
                ' three slots, with groups in 0 and 1 and slot 2 left Nothing.
                Dim arrUsedPointStyle(iPointCount + iPointGroupsCount + 1) As String

                Dim i As Integer

                For i = 0 To oPoints.Count - 1
                    arrUsedPointStyle(i) = oPoints.Item(i).StyleName
                Next

                For i = 0 To oPointGroups.Count - 1
                    ' A group without a point style leaves its slot Nothing. Nothing never equals
                    ' a style name, so empty slots protect no style.
                    If Not oPointGroups.Item(i).PointStyle Is Nothing Then
                        arrUsedPointStyle(oPoints.Count + i) = oPointGroups.Item(i).PointStyle.Name
                    End If
                Next

                Dim oPointStyles As AeccPointStyles
                oPointStyles = g_oCivil3DDb.PointStyles
                Dim lstPointStyles As New List(Of AeccPointStyle)


                For i = 0 To oPointStyles.Count - 1
                    lstPointStyles.Add(oPointStyles.Item(i))
                Next

                'Check Point Styles
                Dim oPointStyle As AeccPointStyle
                For Each oPointStyle In lstPointStyles
                    Try
                        If Array.IndexOf(arrUsedPointStyle, oPointStyle.Name) = -1 And oPointStyle.Name.ToUpper <> "STANDARD" Then

                            txtProgress.Text = txtProgress.Text & vbCrLf & "Deleted Point Style " & oPointStyle.Name
                            oPointStyle.Delete()

                        End If

                    Catch ex As System.Runtime.InteropServices.COMException
                        MsgBox("Can't Purge " & oPointStyle.Name)
                    End Try
                Next


            End If

            ' This lookup uses the same "Point Styles" item as the pass above, so point label
            ' styles are purged exactly when point styles are, and right after them.
            itemIndex = CheckedListBox1.FindStringExact("Point Styles")

            If CheckedListBox1.GetItemCheckState(itemIndex) = CheckState.Checked Then

                Dim oPoints As AeccPoints = g_oCivil3DDb.Points
                Dim oPointGroups As AeccPointGroups = g_oCivil3DDb.PointGroups

                Dim iPointCount As Integer
                Dim iPointGroupsCount As Integer

                If oPoints.Count > 0 Then iPointCount = oPoints.Count - 1 Else iPointCount = 0
                If oPointGroups.Count > 0 Then iPointGroupsCount = oPointGroups.Count - 1 Else iPointGroupsCount = 0

                ' Sized as in the point style pass. Points fill the first slots and point groups
                ' start at index oPoints.Count.
                Dim arrUsedPointLabelStyle(iPointCount + iPointGroupsCount + 1) As String

                Dim i As Integer

                For i = 0 To oPoints.Count - 1
                    ' A point with no label style leaves its slot Nothing, which matches no style
                    ' name.
                    If Not oPoints.Item(i).LabelStyle Is Nothing Then
                        arrUsedPointLabelStyle(i) = oPoints.Item(i).LabelStyle.Name
                    End If
                Next

                For i = 0 To oPointGroups.Count - 1
                    If Not oPointGroups.Item(i).PointLabelStyle Is Nothing Then
                        arrUsedPointLabelStyle(oPoints.Count + i) = oPointGroups.Item(i).PointLabelStyle.Name
                    End If
                Next

                Dim oPointLabelStyles As AeccLabelStyles
                oPointLabelStyles = g_oCivil3DDb.PointLabelStyles
                Dim lstPointLabelStyles As New List(Of AeccLabelStyle)


                For i = 0 To oPointLabelStyles.Count - 1
                    lstPointLabelStyles.Add(oPointLabelStyles.Item(i))
                Next

                'Check Point Label Styles
                Dim oPointLabelStyle As AeccLabelStyle
                For Each oPointLabelStyle In lstPointLabelStyles
                    Try
                        If Array.IndexOf(arrUsedPointLabelStyle, oPointLabelStyle.Name) = -1 And oPointLabelStyle.Name.ToUpper <> "STANDARD" Then

                            txtProgress.Text = txtProgress.Text & vbCrLf & "Deleted Label Style " & oPointLabelStyle.Name
                            oPointLabelStyle.Delete()

                        End If

                    Catch ex As System.Runtime.InteropServices.COMException
                        MsgBox("Can't Purge " & oPointLabelStyle.Name)
                    End Try
                Next


            End If

            'Alignment stuff

            itemIndex = CheckedListBox1.FindStringExact("Alignment Styles")

            If CheckedListBox1.GetItemCheckState(itemIndex) = CheckState.Checked Then

                Dim colAlignments As List(Of Autodesk.AECC.Interop.Land.AeccAlignment)
                colAlignments = qM_PickAndConvert.solleRen_GetAllAlignments()

                ' With no alignments this array is empty, so every alignment style other than
                ' Standard is deleted.
                Dim arrUsedAlignmentStyle(colAlignments.Count - 1) As String
                Dim i As Integer

                For i = 0 To colAlignments.Count - 1
                    arrUsedAlignmentStyle(i) = colAlignments.Item(i).StyleName
                Next

                Dim oAlignmentStyles As AeccAlignmentStyles
                oAlignmentStyles = g_oCivil3DDb.AlignmentStyles
                Dim lstAlignmentStyles As New List(Of AeccAlignmentStyle)

                For i = 0 To oAlignmentStyles.Count - 1
                    lstAlignmentStyles.Add(oAlignmentStyles.Item(i))
                Next

                'Check Alignment Styles
                Dim oAlignmentStyle As AeccAlignmentStyle
                For Each oAlignmentStyle In lstAlignmentStyles
                    Try
                        If Array.IndexOf(arrUsedAlignmentStyle, oAlignmentStyle.Name) = -1 And oAlignmentStyle.Name.ToUpper <> "STANDARD" Then

                            txtProgress.Text = txtProgress.Text & vbCrLf & "Deleted Alignment Style " & oAlignmentStyle.Name
                            oAlignmentStyle.Delete()

                        End If

                    Catch ex As System.Runtime.InteropServices.COMException
                        MsgBox("Can't Purge " & oAlignmentStyle.Name)
                    End Try
                Next


                Dim oAlignmentLabelStyles As AeccAlignmentLabelStyles
                oAlignmentLabelStyles = g_oCivil3DDb.AlignmentLabelStyles

                ' There is one list per label kind. A label style counts as used only within its
                ' own kind, so a curve label style is kept only if some curve label uses its name,
                ' whatever tangent or spiral labels use.
                Dim arrUsedCurveLabelStyle As New List(Of String)
                Dim arrUsedMajorStationLabelStyle As New List(Of String)
                Dim arrUsedMinorStationLabelStyle As New List(Of String)
                Dim arrUsedLineLabelStyle As New List(Of String)
                Dim arrUsedGeometryPointLabelStyle As New List(Of String)
                Dim arrUsedStationEquationLabelStyle As New List(Of String)
                Dim arrUsedSpiralLabelStyle As New List(Of String)
                Dim arrUsedMatchLineLabelStyle As New List(Of String)
                Dim arrUsedOffsetLabelStyle As New List(Of String)
                Dim arrUsedTangentIntersectionLabelStyle As New List(Of String)
                Dim oAlignmentLabels As AeccAlignmentLabels
                Dim oAlignment As Autodesk.AECC.Interop.Land.AeccAlignment
                ' Every label on every alignment is visited before any alignment label style is
                ' deleted, so the used lists are complete when the deletion loops start.
                For Each oAlignment In colAlignments
                    oAlignmentLabels = oAlignment.Labels
                    Dim j As Integer
                    For j = 0 To oAlignmentLabels.Count - 1

                        oAlignmentLabels.Item(j).ObjectName.ToString()

                        ' The label's ObjectName chooses which used-name list receives its style
                        ' name, and the match is case-insensitive under Option Compare Text. Each
                        ' name is added only when IndexOf finds it absent, so the lists hold no
                        ' duplicates.
                        Select Case oAlignmentLabels.Item(j).ObjectName.ToString()
                            Case "AeccDbStaOffsetLabel"
                                If arrUsedOffsetLabelStyle.IndexOf(oAlignmentLabels.Item(j).LabelStyle.Name) = -1 Then

                                    arrUsedOffsetLabelStyle.Add(oAlignmentLabels.Item(j).LabelStyle.Name)

                                End If
                            Case "AeccDbAlignmentCurveLabel"
                                If arrUsedCurveLabelStyle.IndexOf(oAlignmentLabels.Item(j).LabelStyle.Name) = -1 Then

                                    arrUsedCurveLabelStyle.Add(oAlignmentLabels.Item(j).LabelStyle.Name)

                                End If
                            Case "AeccDbAlignmentSpiralLabel"
                                If arrUsedSpiralLabelStyle.IndexOf(oAlignmentLabels.Item(j).LabelStyle.Name) = -1 Then

                                    arrUsedSpiralLabelStyle.Add(oAlignmentLabels.Item(j).LabelStyle.Name)

                                End If

                            Case "AeccDbAlignmentTangentLabel"
                                If arrUsedLineLabelStyle.IndexOf(oAlignmentLabels.Item(j).LabelStyle.Name) = -1 Then

                                    arrUsedLineLabelStyle.Add(oAlignmentLabels.Item(j).LabelStyle.Name)

                                End If

                            Case "AeccDbAlignmentPILabel"
                                If arrUsedTangentIntersectionLabelStyle.IndexOf(oAlignmentLabels.Item(j).LabelStyle.Name) = -1 Then

                                    arrUsedTangentIntersectionLabelStyle.Add(oAlignmentLabels.Item(j).LabelStyle.Name)

                                End If
                            ' Any other label kind raises a message box for that single label, and
                            ' its style is not recorded in any list.
                            Case Else
                                MsgBox("Unkown type of Alignment Label Style Object " & oAlignmentLabels.Item(j).ObjectName.ToString())
                        End Select


                    Next
                Next

                ' Each live collection is walked from its last index down to 0. If a deletion
                ' removes the item and shifts later ones down, only indices already visited move,
                ' so no unvisited style is skipped. Unlike the other passes, these loops have no
                ' Standard exemption, so an unused label style named Standard is deleted too.
                Dim iLabelStyleCounter As Integer
                For iLabelStyleCounter = oAlignmentLabelStyles.StationOffsetLabelStyles.Count - 1 To 0 Step -1
                    If arrUsedOffsetLabelStyle.IndexOf(oAlignmentLabelStyles.StationOffsetLabelStyles.Item(iLabelStyleCounter).Name) = -1 Then

                        Try
                            txtProgress.Text = txtProgress.Text & vbCrLf & "Deleted Alignment Label Style " & oAlignmentLabelStyles.StationOffsetLabelStyles.Item(iLabelStyleCounter).Name

                            oAlignmentLabelStyles.StationOffsetLabelStyles.Item(iLabelStyleCounter).Delete()

                        Catch ex As System.Runtime.InteropServices.COMException
                            ' The Catch reads the style at the same index again to name it in the
                            ' message.
                            MsgBox("Can't Delete Alignment Label Style " & oAlignmentLabelStyles.StationOffsetLabelStyles.Item(iLabelStyleCounter).Name)
                        End Try


                    End If
                Next

                ' Curve label styles are matched only against names collected from
                ' AeccDbAlignmentCurveLabel labels.
                For iLabelStyleCounter = oAlignmentLabelStyles.CurveLabelStyles.Count - 1 To 0 Step -1
                    If arrUsedCurveLabelStyle.IndexOf(oAlignmentLabelStyles.CurveLabelStyles.Item(iLabelStyleCounter).Name) = -1 Then

                        Try
                            txtProgress.Text = txtProgress.Text & vbCrLf & "Deleted Alignment Label Style " & oAlignmentLabelStyles.CurveLabelStyles.Item(iLabelStyleCounter).Name

                            oAlignmentLabelStyles.CurveLabelStyles.Item(iLabelStyleCounter).Delete()

                        Catch ex As System.Runtime.InteropServices.COMException
                            MsgBox("Can't Delete Alignment Label Style " & oAlignmentLabelStyles.CurveLabelStyles.Item(iLabelStyleCounter).Name)
                        End Try


                    End If
                Next
                ' Spiral label styles are matched only against names from
                ' AeccDbAlignmentSpiralLabel labels.
                For iLabelStyleCounter = oAlignmentLabelStyles.SpiralLabelStyles.Count - 1 To 0 Step -1
                    If arrUsedSpiralLabelStyle.IndexOf(oAlignmentLabelStyles.SpiralLabelStyles.Item(iLabelStyleCounter).Name) = -1 Then

                        Try
                            txtProgress.Text = txtProgress.Text & vbCrLf & "Deleted Alignment Label Style " & oAlignmentLabelStyles.SpiralLabelStyles.Item(iLabelStyleCounter).Name

                            oAlignmentLabelStyles.SpiralLabelStyles.Item(iLabelStyleCounter).Delete()

                        Catch ex As System.Runtime.InteropServices.COMException
                            MsgBox("Can't Delete Alignment Label Style" & oAlignmentLabelStyles.SpiralLabelStyles.Item(iLabelStyleCounter).Name)
                        End Try


                    End If
                Next
                ' Line label styles are matched against names collected from
                ' AeccDbAlignmentTangentLabel labels.
                For iLabelStyleCounter = oAlignmentLabelStyles.LineLabelStyles.Count - 1 To 0 Step -1
                    If arrUsedLineLabelStyle.IndexOf(oAlignmentLabelStyles.LineLabelStyles.Item(iLabelStyleCounter).Name) = -1 Then

                        Try
                            txtProgress.Text = txtProgress.Text & vbCrLf & "Deleted Alignment Label Style " & oAlignmentLabelStyles.LineLabelStyles.Item(iLabelStyleCounter).Name

                            oAlignmentLabelStyles.LineLabelStyles.Item(iLabelStyleCounter).Delete()

                        Catch ex As System.Runtime.InteropServices.COMException
                            MsgBox("Can't Delete Alignment Label Style " & oAlignmentLabelStyles.LineLabelStyles.Item(iLabelStyleCounter).Name)
                        End Try


                    End If
                Next
                ' Tangent intersection label styles are matched against names collected from
                ' AeccDbAlignmentPILabel labels.
                For iLabelStyleCounter = oAlignmentLabelStyles.TangentIntersectionLabelStyles.Count - 1 To 0 Step -1
                    If arrUsedTangentIntersectionLabelStyle.IndexOf(oAlignmentLabelStyles.TangentIntersectionLabelStyles.Item(iLabelStyleCounter).Name) = -1 Then

                        Try
                            txtProgress.Text = txtProgress.Text & vbCrLf & "Deleted Alignment Label Style " & oAlignmentLabelStyles.TangentIntersectionLabelStyles.Item(iLabelStyleCounter).Name

                            oAlignmentLabelStyles.TangentIntersectionLabelStyles.Item(iLabelStyleCounter).Delete()

                        Catch ex As System.Runtime.InteropServices.COMException
                            MsgBox("Can't Delete Alignment Label Style " & oAlignmentLabelStyles.TangentIntersectionLabelStyles.Item(iLabelStyleCounter).Name)
                        End Try


                    End If
                Next


            End If

            'Parcel Area Label Styles
            itemIndex = CheckedListBox1.FindStringExact("Parcel Styles")


            ' This pass is gated by the "Parcel Styles" item, like the parcel style pass below.
            ' The two passes fetch the parcel list separately.
            If CheckedListBox1.GetItemCheckState(itemIndex) = CheckState.Checked Then

                Dim oParcels As List(Of AeccParcel) = qM_PickAndConvert.solleRen_GetAllParcels()

                Dim oParcel As AeccParcel
                Dim arrUsedParcelAreaLabelStyle(oParcels.Count - 1) As String
                Dim i As Integer
                For i = 0 To oParcels.Count - 1
                    ' Each parcel contributes its area label style name, so the array has one slot
                    ' per parcel, possibly with repeated names. Repeats do not affect the IndexOf
                    ' test.
                    arrUsedParcelAreaLabelStyle(i) = oParcels.Item(i).AreaLabelStyle.Name
                Next


                Dim oParcelLabelStyles As AeccParcelLabelStyles
                oParcelLabelStyles = g_oCivil3DDb.ParcelLabelStyles
                Dim lstParcelAreaLabelStyles As New List(Of AeccLabelStyle)


                For i = 0 To oParcelLabelStyles.AreaLabelStyles.Count - 1
                    lstParcelAreaLabelStyles.Add(oParcelLabelStyles.AreaLabelStyles.Item(i))
                Next

                'Check Parcel Area Label Styles
                Dim oParcelAreaLabelStyle As AeccLabelStyle
                For Each oParcelAreaLabelStyle In lstParcelAreaLabelStyles
                    Try
                        ' As in the other passes, matching is exact-case while the Standard check
                        ' ignores case.
                        If Array.IndexOf(arrUsedParcelAreaLabelStyle, oParcelAreaLabelStyle.Name) = -1 And oParcelAreaLabelStyle.Name.ToUpper <> "STANDARD" Then

                            txtProgress.Text = txtProgress.Text & vbCrLf & "Deleted Parcel Label Style " & oParcelAreaLabelStyle.Name
                            oParcelAreaLabelStyle.Delete()

                        End If

                    Catch ex As System.Runtime.InteropServices.COMException
                        MsgBox("Can't Purge " & oParcelAreaLabelStyle.Name)
                    End Try
                Next
            End If

            'Parcel Styles
            itemIndex = CheckedListBox1.FindStringExact("Parcel Styles")


            ' Runs under the same check as the area label pass and after it, with a freshly
            ' fetched parcel list.
            If CheckedListBox1.GetItemCheckState(itemIndex) = CheckState.Checked Then

                Dim oParcels As List(Of AeccParcel) = qM_PickAndConvert.solleRen_GetAllParcels()

                Dim oParcel As AeccParcel
                Dim arrUsedParcelStyle(oParcels.Count - 1) As String
                Dim i As Integer
                For i = 0 To oParcels.Count - 1
                    arrUsedParcelStyle(i) = oParcels.Item(i).StyleName
                Next


                Dim oParcelStyles As AeccParcelStyles
                oParcelStyles = g_oCivil3DDb.ParcelStyles
                Dim lstParcelStyles As New List(Of AeccParcelStyle)


                For i = 0 To oParcelStyles.Count - 1
                    lstParcelStyles.Add(oParcelStyles.Item(i))
                Next

                'Check Parcel Styles
                Dim oParcelStyle As AeccParcelStyle
                For Each oParcelStyle In lstParcelStyles
                    Try
                        If Array.IndexOf(arrUsedParcelStyle, oParcelStyle.Name) = -1 And oParcelStyle.Name.ToUpper <> "STANDARD" Then

                            txtProgress.Text = txtProgress.Text & vbCrLf & "Deleted Parcel Style " & oParcelStyle.Name
                            oParcelStyle.Delete()

                        End If

                    Catch ex As System.Runtime.InteropServices.COMException
                        MsgBox("Can't Purge " & oParcelStyle.Name)
                    End Try
                Next

            End If

            'Pipes


            itemIndex = CheckedListBox1.FindStringExact("Pipe Styles")

            If CheckedListBox1.GetItemCheckState(itemIndex) = CheckState.Checked Then

                ' Pipe style names are gathered across every network into a List that skips names
                ' already present. Its length is therefore the number of distinct styles in use;
                ' for example, ten pipes sharing two styles give two entries.
                Dim oPipeNetworks As AeccPipeNetworks = g_oPipeDb.PipeNetworks
                Dim arrUsedPipeStyles As New List(Of String)

                Dim i As Integer, j As Integer
                For i = 0 To oPipeNetworks.Count - 1

                    For j = 0 To oPipeNetworks.Item(i).Pipes.Count - 1
                        If arrUsedPipeStyles.IndexOf(oPipeNetworks.Item(i).Pipes.Item(j).Style.Name) = -1 Then

                            arrUsedPipeStyles.Add(oPipeNetworks.Item(i).Pipes.Item(j).Style.Name)

                        End If
                    Next
                Next

                ' Pipe styles come from the pipe database rather than the Civil 3D one and are
                ' copied into a snapshot, as in the surface pass.
                Dim oPipeStyles As AeccPipeStyles = g_oPipeDb.PipeStyles
                Dim lstPipeStyles As New List(Of AeccPipeStyle)


                For i = 0 To oPipeStyles.Count - 1
                    lstPipeStyles.Add(oPipeStyles.Item(i))
                Next


                For Each oPipeStyle As AeccPipeStyle In lstPipeStyles
                    Try
                        ' List.IndexOf also compares exactly, so a pipe whose style name differs
                        ' only in case does not keep that style.
                        If arrUsedPipeStyles.IndexOf(oPipeStyle.Name) = -1 And oPipeStyle.Name.ToUpper <> "STANDARD" Then

                            txtProgress.Text = txtProgress.Text & vbCrLf & "Deleted Pipe Style " & oPipeStyle.Name
                            oPipeStyle.Delete()

                        End If

                    Catch ex As System.Runtime.InteropServices.COMException
                        MsgBox("Can't Purge " & oPipeStyle.Name)
                    End Try
                Next


            End If


            itemIndex = CheckedListBox1.FindStringExact("Pipe Structure Styles")

            If CheckedListBox1.GetItemCheckState(itemIndex) = CheckState.Checked Then

                ' Same pattern as the pipe pass, with used names taken from each network's
                ' Structures.
                Dim oPipeNetworks As AeccPipeNetworks = g_oPipeDb.PipeNetworks
                Dim arrUsedStructureStyles As New List(Of String)

                Dim i As Integer, j As Integer
                For i = 0 To oPipeNetworks.Count - 1

                    For j = 0 To oPipeNetworks.Item(i).Structures.Count - 1
                        If arrUsedStructureStyles.IndexOf(oPipeNetworks.Item(i).Structures.Item(j).Style.Name) = -1 Then

                            arrUsedStructureStyles.Add(oPipeNetworks.Item(i).Structures.Item(j).Style.Name)

                        End If
                    Next
                Next

                ' Structure styles are read from the pipe database and copied before any deletion,
                ' as in the other passes.
                Dim oStructureStyles As AeccStructureStyles = g_oPipeDb.StructureStyles
                Dim lstStructureStyles As New List(Of AeccStructureStyle)

                For i = 0 To oStructureStyles.Count - 1
                    lstStructureStyles.Add(oStructureStyles.Item(i))
                Next


                For Each oStructureStyle As AeccStructureStyle In lstStructureStyles
                    Try
                        If arrUsedStructureStyles.IndexOf(oStructureStyle.Name) = -1 And oStructureStyle.Name.ToUpper <> "STANDARD" Then

                            txtProgress.Text = txtProgress.Text & vbCrLf & "Deleted Structure Style " & oStructureStyle.Name
                            oStructureStyle.Delete()

                        End If

                    Catch ex As System.Runtime.InteropServices.COMException
                        MsgBox("Can't Purge " & oStructureStyle.Name)
                    End Try
                Next


            End If

        End If

        ' This line is written outside the If, so it appears even when the databases could not be
        ' obtained.
        txtProgress.Text = txtProgress.Text &
                vbCrLf & "Purge Finished "

        ' This next command causes the textbox to scroll down to the most recent entry
        txtProgress.SelectionStart = txtProgress.TextLength
        txtProgress.SelectionLength = 0
        txtProgress.ScrollToCaret()
        Finally
        btnCancel.Enabled = True
        btnOk.Enabled = True
        End Try
        ' Reached only when the Try completes without an escaping exception.
        DebugProc.ddebug(1, "Purge Style Finished")
    End Sub
    ''' <summary>
    ''' Loads the Civil 3D and pipe application objects from ceApp. When the Civil 3D object is
    ''' present, it stores the active document and database for both and returns True; otherwise it
    ''' shows a message box and returns False. btnOk_Click reads g_oCivil3DDb and g_oPipeDb only
    ''' after a True result.
    ''' </summary>
    Public Function Civil3DAndPipesObtained() As Boolean
        Dim acadApp As Autodesk.AutoCAD.Interop.AcadApplication
        acadApp = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        g_oCivil3D = ceApp.AeccCOMApp
        g_oPipe = ceApp.PipeCOMApp

        If g_oCivil3D Is Nothing Then
            MsgBox("Error creating  , exit.")
            Return False
        Else

            ' ActiveDocument is read at call time, so the fields follow whichever drawing is
            ' active when OK is clicked.
            g_oCivil3DDoc = g_oCivil3D.ActiveDocument
            g_oCivil3DDb = g_oCivil3D.ActiveDocument.Database
            g_oPipeDoc = g_oPipe.ActiveDocument
            g_oPipeDb = g_oPipe.ActiveDocument.Database

            Return True
        End If

    End Function

End Class
