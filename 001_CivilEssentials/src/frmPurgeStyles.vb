' Removes unused styles from the active Civil 3D drawing, one category at a time, for the
' categories ticked in a checked list on a Windows form. Clicking OK first binds the form's public
' COM fields to the active land and pipe documents. Then, for each ticked category, it collects
' the style names that drawing objects use and deletes every style in that category whose name is
' not among them; most categories also keep any style named Standard. Each deletion is logged to
' the progress text box. A COM failure on one style shows a message box and the loop goes on to
' the next style. The OK and Cancel buttons stay disabled during the run and are re-enabled in a
' Finally block.
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AECC.Interop.UiPipe
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Runtime

Imports Microsoft.Office.Interop

Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application

Public Class frmPurgeStyles

    ''' <summary>
    ''' Civil3DAndPipesObtained fills these on every OK click, so they always point at the drawing
    ''' that was active at that moment. Of the six fields, the purge blocks read only the two
    ''' database fields.
    ''' </summary>
    Public g_oCivil3D As AeccApplication
    Public g_oCivil3DDoc As IAeccDocument
    Public g_oCivil3DDb As IAeccDatabase

    ''' <summary>
    ''' Pipe-network counterparts of the land fields, taken from ceApp.PipeCOMApp; the pipe and
    ''' structure style purges read only g_oPipeDb.
    ''' </summary>
    Public g_oPipe As AeccPipeApplication
    Public g_oPipeDoc As IAeccPipeDocument
    Public g_oPipeDb As IAeccPipeDatabase
    ''' <summary>
    ''' Applies the select-all box's state to every item. Unchecking it therefore also clears items
    ''' the user had ticked one by one, and checking it ticks every item, including ones added later
    ''' to the list.
    ''' </summary>
    Private Sub chkBox_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkBox_SelectAll.CheckedChanged

        If chkBox_SelectAll.Checked = True Then
            For i = 0 To CheckedListBox1.Items.Count - 1
                CheckedListBox1.SetItemCheckState(i, CheckState.Checked)
            Next
        Else
            For i = 0 To CheckedListBox1.Items.Count - 1
                CheckedListBox1.SetItemCheckState(i, CheckState.Unchecked)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Runs every ticked purge category in a fixed order: surfaces, points, point labels,
    ''' alignments and their labels, parcel area labels, parcels, pipes, structures. Each block
    ''' works out which styles are in use from scratch, so a block sees the styles removed by the
    ''' blocks before it.
    ''' </summary>
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click

        ddebug(1, "Purge Style Started")

        ' Both buttons stay off while the purge runs, so the form can't be closed or the purge
        ' restarted midway. The Finally block turns them back on, even when an exception leaves
        ' the handler.
        btnCancel.Enabled = False
        btnOk.Enabled = False
        ' This Try has no Catch. Only the COMException raised per style is handled, inside each
        ' loop. Any other exception passes out after Finally re-enables the buttons, and the
        ' closing ddebug call is then skipped.
        Try

        txtProgress.Text = "Starting Purge"

        ' When this returns False, none of the categories run; the progress box gets only the
        ' final "Purge Finished" line.
        If Civil3DAndPipesObtained() Then

            Dim PurgeSurfacyStyleON As Integer
            ' FindStringExact returns the index of the list item whose text matches this literal.
            ' Each purge block therefore depends on the list containing an item with exactly this
            ' text.
            PurgeSurfacyStyleON = CheckedListBox1.FindStringExact("Surface Styles")
            If (CheckedListBox1.GetItemCheckState(PurgeSurfacyStyleON) = CheckState.Checked) Then

                Dim oSurfLabelStyles As Autodesk.AECC.Interop.Land.AeccSurfaceLabelStyles = g_oCivil3DDb.SurfaceLabelStyles

                ' The array gets upper bound Count - 1. With zero surfaces that bound is -1, which
                ' gives an empty array, so every surface style other than Standard counts as
                ' unused.
                Dim oSurfaces As Autodesk.AECC.Interop.Land.AeccSurfaces = g_oCivil3DDb.Surfaces
                ' Only this notice is written; the surface label style collection fetched above is
                ' not walked or purged.
                txtProgress.Text = txtProgress.Text & vbCrLf & "Surface Labels Styles are not purged in Civil 3d 2008"
                'Declare Array of Surfaces Used
                Dim SurfStyleUsed(oSurfaces.Count - 1) As String
                'Get Array of All Used Styles

                For i = 0 To SurfStyleUsed.Length - 1
                    SurfStyleUsed(i) = oSurfaces.Item(i).StyleName
                Next

                Dim oSurfaceStyles As Autodesk.AECC.Interop.Land.AeccSurfaceStyles = g_oCivil3DDb.SurfaceStyles

                'Declare a List of Surface Style
                Dim l_surfaceStyle As New List(Of Autodesk.AECC.Interop.Land.AeccSurfaceStyle)
                ' The styles are copied into a plain List first, so the For Each below walks a
                ' fixed snapshot rather than the live COM collection that each Delete changes.
                For i = 0 To oSurfaceStyles.Count - 1
                    l_surfaceStyle.Add(oSurfaceStyles.Item(i))

                Next

                For Each oSurfaceStyle As Autodesk.AECC.Interop.Land.AeccSurfaceStyle In l_surfaceStyle
                    Try
                        ' The ToUpper comparison keeps Standard whatever its case. Because And
                        ' does not short-circuit, both tests run for every style.
                        If Array.IndexOf(SurfStyleUsed, oSurfaceStyle.Name) = -1 And (oSurfaceStyle.Name.ToUpper <> "STANDARD") Then
                            txtProgress.Text = txtProgress.Text & vbCrLf & "Deleted Surface Style " & oSurfaceStyle.Name
                            ' The "Deleted" line is appended before Delete runs, so a style that
                            ' fails to delete shows both that line and the message box below.
                            oSurfaceStyle.Delete()
                        End If

                    Catch ex As System.Runtime.InteropServices.COMException
                        ' A COMException on one style only shows this message; the loop carries on
                        ' with the remaining styles.
                        MsgBox("Can't Purge " & oSurfaceStyle.Name)
                    End Try

                Next

            End If

            Dim PurgePointStyleON As Integer
            PurgePointStyleON = CheckedListBox1.FindStringExact("Point Styles")
            If (CheckedListBox1.GetItemCheckState(PurgePointStyleON) = CheckState.Checked) Then

                'Get Array of used Points Styles
                Dim oPoints As Autodesk.AECC.Interop.Land.AeccPoints = g_oCivil3DDb.Points
                Dim oPointGroups As Autodesk.AECC.Interop.Land.AeccPointGroups = g_oCivil3DDb.PointGroups

                'Declare Array of Point Used
                Dim nPoint As Integer
                ' The array's upper bound is nPoint + nPointGroup + 1. For example, 3 points and 2
                ' groups give 2 + 1 + 1 = 4, that is 5 slots, one per point and group. With 0
                ' points and 2 groups the bound is 0 + 1 + 1 = 2, so there are 3 slots and one
                ' stays Nothing.
                If oPoints.Count > 0 Then
                    nPoint = oPoints.Count - 1

                Else
                    nPoint = 0
                End If
                Dim nPointGroup As Integer
                If oPointGroups.Count > 0 Then
                    nPointGroup = oPointGroups.Count - 1
                Else
                    nPointGroup = 0
                End If
                ' Slots that are never filled stay Nothing. Array.IndexOf never matches Nothing
                ' against a real style name, so empty slots protect no style.
                Dim PointStyleUsed(nPoint + nPointGroup + 1) As String

                'Get Array of All Used Styles
                For i = 0 To oPoints.Count - 1
                    PointStyleUsed(i) = oPoints.Item(i).StyleName
                Next

                For i = 0 To oPointGroups.Count - 1
                    ' A point group with no point style leaves its slot at Nothing.
                    If Not (oPointGroups.Item(i).PointStyle Is Nothing) Then

                        ' Group entries start at index oPoints.Count, right after the point
                        ' entries, so the two sources never overwrite each other.
                        PointStyleUsed(oPoints.Count + i) = oPointGroups.Item(i).PointStyle.Name
                    End If

                Next

                Dim oPointStyles As Autodesk.AECC.Interop.Land.AeccPointStyles = g_oCivil3DDb.PointStyles

                'Declare a List of Point Style
                Dim l_PointStyle As New List(Of Autodesk.AECC.Interop.Land.AeccPointStyle)
                For i = 0 To oPointStyles.Count - 1
                    l_PointStyle.Add(oPointStyles.Item(i))

                Next


                For Each oPointStyle As Autodesk.AECC.Interop.Land.AeccPointStyle In l_PointStyle
                    Try


                        If Array.IndexOf(PointStyleUsed, oPointStyle.Name) = -1 And (oPointStyle.Name.ToUpper <> "STANDARD") Then
                            txtProgress.Text = txtProgress.Text & vbCrLf & "Deleted Point Style " & oPointStyle.Name
                            oPointStyle.Delete()
                        End If
                    Catch ex As System.Runtime.InteropServices.COMException
                        MsgBox("Can't Purge " & oPointStyle.Name)
                    End Try

                Next

            End If


            ' Purge Point Label Style

            Dim PurgePointLabelStyleON As Integer
            ' This block is gated by the same "Point Styles" list item as the point style purge
            ' above, so the two always run together.
            PurgePointLabelStyleON = CheckedListBox1.FindStringExact("Point Styles")
            If (CheckedListBox1.GetItemCheckState(PurgePointLabelStyleON) = CheckState.Checked) Then

                'Get Array of used Point Label Styles
                Dim oPoints As Autodesk.AECC.Interop.Land.AeccPoints = g_oCivil3DDb.Points
                Dim oPointGroups As Autodesk.AECC.Interop.Land.AeccPointGroups = g_oCivil3DDb.PointGroups

                'Declare Array of Point Used
                Dim nPoint As Integer
                If oPoints.Count > 0 Then
                    nPoint = oPoints.Count - 1

                Else
                    nPoint = 0
                End If
                Dim nPointGroup As Integer
                If oPointGroups.Count > 0 Then
                    nPointGroup = oPointGroups.Count - 1
                Else
                    nPointGroup = 0
                End If
                ' Sized with the same formula as the point style array; here the slots hold point
                ' label style names.
                Dim PointStyleUsed(nPoint + nPointGroup + 1) As String

                'Get Array of All Used Styles
                For i = 0 To oPoints.Count - 1
                    ' Points with no label style leave their slot empty, so only labels actually
                    ' assigned to a point count as used.
                    If Not (oPoints.Item(i).LabelStyle Is Nothing) Then
                        PointStyleUsed(i) = oPoints.Item(i).LabelStyle.Name
                    End If

                Next

                For i = 0 To oPointGroups.Count - 1
                    If Not (oPointGroups.Item(i).PointLabelStyle Is Nothing) Then

                        ' Group label style names go after the point entries, at oPoints.Count +
                        ' i, as in the point style block.
                        PointStyleUsed(oPoints.Count + i) = oPointGroups.Item(i).PointLabelStyle.Name
                    End If

                Next

                ' All point label styles are gathered from PointLabelStyles and then compared by
                ' name against the used list.
                Dim oPointStyles As Autodesk.AECC.Interop.Land.AeccLabelStyles = g_oCivil3DDb.PointLabelStyles

                'Declare a List of Point Label Style
                Dim l_PointStyle As New List(Of Autodesk.AECC.Interop.Land.AeccLabelStyle)
                For i = 0 To oPointStyles.Count - 1
                    l_PointStyle.Add(oPointStyles.Item(i))

                Next

                For Each oPointStyle As Autodesk.AECC.Interop.Land.AeccLabelStyle In l_PointStyle
                    Try


                        If Array.IndexOf(PointStyleUsed, oPointStyle.Name) = -1 And (oPointStyle.Name.ToUpper <> "STANDARD") Then
                            txtProgress.Text = txtProgress.Text & vbCrLf & "Deleted Label Style " & oPointStyle.Name
                            oPointStyle.Delete()
                        End If
                    Catch ex As System.Runtime.InteropServices.COMException
                        MsgBox("Can't Purge " & oPointStyle.Name)
                    End Try

                Next

            End If

            ' End Purge Point Label Style

            Dim PurgeAlignmentStyleON As Integer
            PurgeAlignmentStyleON = CheckedListBox1.FindStringExact("Alignment Styles")
            If (CheckedListBox1.GetItemCheckState(PurgeAlignmentStyleON) = CheckState.Checked) Then

                ' This alignment list is also reused below to scan each alignment's labels for the
                ' label style purge.
                Dim oAlignments As List(Of AeccAlignment) = solleRen_GetAllAlignments()

                'Declare Array of alignments Used
                Dim AlignmentStyleUsed(oAlignments.Count - 1) As String
                'Get Array of All Used Styles
                For i = 0 To oAlignments.Count - 1
                    AlignmentStyleUsed(i) = oAlignments.Item(i).StyleName
                Next


                Dim oAlignmentStyles As Autodesk.AECC.Interop.Land.AeccAlignmentStyles = g_oCivil3DDb.AlignmentStyles

                'Declare a List of Alignment Style
                Dim lAlignmentStyles As New List(Of Autodesk.AECC.Interop.Land.AeccAlignmentStyle)
                For i = 0 To oAlignmentStyles.Count - 1
                    lAlignmentStyles.Add(oAlignmentStyles.Item(i))

                Next


                ' The alignment style purge runs before the alignment label style collection
                ' below; the two are independent of each other.
                For Each oAlignmentStyle As Autodesk.AECC.Interop.Land.AeccAlignmentStyle In lAlignmentStyles
                    Try


                        If Array.IndexOf(AlignmentStyleUsed, oAlignmentStyle.Name) = -1 And (oAlignmentStyle.Name.ToUpper <> "STANDARD") Then
                            txtProgress.Text = txtProgress.Text & vbCrLf & "Deleted Alignment Style " & oAlignmentStyle.Name
                            oAlignmentStyle.Delete()
                        End If
                    Catch ex As System.Runtime.InteropServices.COMException
                        MsgBox("Can't Purge " & oAlignmentStyle.Name)
                    End Try

                Next

                'pURGE AlignmentLabelStyle
                'Get Array of alignments Used Styles

                Dim oAlignmentLabelStyles As Autodesk.AECC.Interop.Land.AeccAlignmentLabelStyles = g_oCivil3DDb.AlignmentLabelStyles
                ' One de-duplicated name list per label kind. The Select Case fills the station,
                ' curve, spiral, line and PI lists, and the five label style collections are
                ' checked against those lists.
                Dim lAlignmentCurveInfoType As New List(Of String)
                Dim lAlignmentCurveType As New List(Of String)
                Dim lAlignmentTangentIntersectionType As New List(Of String)
                Dim lAlignmentLineInfoType As New List(Of String)
                Dim lAlignmentLineType As New List(Of String)
                Dim lAlignmentDesignSpeedType As New List(Of String)
                Dim lAlignmentSpiralInfoType As New List(Of String)
                Dim lAlignmentSpiralType As New List(Of String)
                Dim lAlignmentStationType As New List(Of String)
                Dim lAlignmentPIType As New List(Of String)


                Dim AlignmentLabelStyleUsed As String
                For Each oAlignment In oAlignments
                    Dim oAlignmentLabels As Autodesk.AECC.Interop.Land.AeccAlignmentLabels = oAlignment.Labels
                    For i = 0 To oAlignmentLabels.Count - 1
                        ' ObjectName identifies the kind of label and so picks which list gets the
                        ' label's style name.
                        Dim ObjectName As String = oAlignmentLabels.Item(i).ObjectName.ToString

                        AlignmentLabelStyleUsed = oAlignmentLabels.Item(i).ObjectName.ToString

                        ' Each case adds the label's style name to its kind's list only if the
                        ' name is not there yet, so every list holds each name once.
                        Select Case AlignmentLabelStyleUsed
                            Case ("AeccDbStaOffsetLabel")
                                If lAlignmentStationType.IndexOf(oAlignmentLabels.Item(i).LabelStyle.Name) = -1 Then
                                    lAlignmentStationType.Add(oAlignmentLabels.Item(i).LabelStyle.Name)
                                End If

                            Case ("AeccDbAlignmentCurveLabel")
                                If lAlignmentCurveInfoType.IndexOf(oAlignmentLabels.Item(i).LabelStyle.Name) = -1 Then
                                    lAlignmentCurveInfoType.Add(oAlignmentLabels.Item(i).LabelStyle.Name)
                                End If

                            Case ("AeccDbAlignmentSpiralLabel")
                                If lAlignmentSpiralInfoType.IndexOf(oAlignmentLabels.Item(i).LabelStyle.Name) = -1 Then
                                    lAlignmentSpiralInfoType.Add(oAlignmentLabels.Item(i).LabelStyle.Name)
                                End If

                            Case ("AeccDbAlignmentTangentLabel")
                                If lAlignmentLineInfoType.IndexOf(oAlignmentLabels.Item(i).LabelStyle.Name) = -1 Then
                                    lAlignmentLineInfoType.Add(oAlignmentLabels.Item(i).LabelStyle.Name)
                                End If


                            ' PI labels are recorded here and checked later against
                            ' TangentIntersectionLabelStyles.
                            Case ("AeccDbAlignmentPILabel")
                                If lAlignmentPIType.IndexOf(oAlignmentLabels.Item(i).LabelStyle.Name) = -1 Then
                                    lAlignmentPIType.Add(oAlignmentLabels.Item(i).LabelStyle.Name)
                                End If

                            ' For a label of any other kind, the user gets a message and its style
                            ' name is not recorded in any list.
                            Case Else
                                MsgBox("Unkown type of Alignment Label Style Object " & oAlignmentLabels.Item(i).ObjectName.ToString)
                        End Select

                    Next

                Next


                ' The loop walks from the last index down to 0, so when removing an item shifts
                ' later ones, the indices still to be visited stay valid.
                For i = oAlignmentLabelStyles.StationOffsetLabelStyles.Count - 1 To 0 Step -1

                    ' Here the only test is whether the name is missing from the station list;
                    ' this loop and the four after it have no Standard exception.
                    If lAlignmentStationType.IndexOf(oAlignmentLabelStyles.StationOffsetLabelStyles.Item(i).Name) = -1 Then
                        Try
                            txtProgress.Text = txtProgress.Text & vbCrLf & "Deleted Alignment Label Style " & oAlignmentLabelStyles.StationOffsetLabelStyles.Item(i).Name
                            oAlignmentLabelStyles.StationOffsetLabelStyles.Item(i).Delete()


                        Catch ex As System.Runtime.InteropServices.COMException
                            ' The failure message reads the item's name again at index i; the
                            ' style is still at that index because its Delete failed.
                            MsgBox("Can't Delete Alignment Label Style " & oAlignmentLabelStyles.StationOffsetLabelStyles.Item(i).Name)
                        End Try
                    End If
                Next

                For i = oAlignmentLabelStyles.CurveLabelStyles.Count - 1 To 0 Step -1

                    If lAlignmentCurveInfoType.IndexOf(oAlignmentLabelStyles.CurveLabelStyles.Item(i).Name) = -1 Then
                        Try
                            txtProgress.Text = txtProgress.Text & vbCrLf & "Deleted Alignment Label Style " & oAlignmentLabelStyles.CurveLabelStyles.Item(i).Name
                            oAlignmentLabelStyles.CurveLabelStyles.Item(i).Delete()


                        Catch ex As System.Runtime.InteropServices.COMException
                            MsgBox("Can't Delete Alignment Label Style " & oAlignmentLabelStyles.CurveLabelStyles.Item(i).Name)
                        End Try
                    End If
                Next

                For i = oAlignmentLabelStyles.SpiralLabelStyles.Count - 1 To 0 Step -1

                    If lAlignmentSpiralInfoType.IndexOf(oAlignmentLabelStyles.SpiralLabelStyles.Item(i).Name) = -1 Then
                        Try
                            txtProgress.Text = txtProgress.Text & vbCrLf & "Deleted Alignment Label Style " & oAlignmentLabelStyles.SpiralLabelStyles.Item(i).Name
                            oAlignmentLabelStyles.SpiralLabelStyles.Item(i).Delete()


                        Catch ex As System.Runtime.InteropServices.COMException
                            MsgBox("Can't Delete Alignment Label Style" & oAlignmentLabelStyles.SpiralLabelStyles.Item(i).Name)
                        End Try
                    End If
                Next

                For i = oAlignmentLabelStyles.LineLabelStyles.Count - 1 To 0 Step -1

                    If lAlignmentLineInfoType.IndexOf(oAlignmentLabelStyles.LineLabelStyles.Item(i).Name) = -1 Then
                        Try
                            txtProgress.Text = txtProgress.Text & vbCrLf & "Deleted Alignment Label Style " & oAlignmentLabelStyles.LineLabelStyles.Item(i).Name
                            oAlignmentLabelStyles.LineLabelStyles.Item(i).Delete()


                        Catch ex As System.Runtime.InteropServices.COMException
                            MsgBox("Can't Delete Alignment Label Style " & oAlignmentLabelStyles.LineLabelStyles.Item(i).Name)
                        End Try
                    End If
                Next

                For i = oAlignmentLabelStyles.TangentIntersectionLabelStyles.Count - 1 To 0 Step -1

                    If lAlignmentPIType.IndexOf(oAlignmentLabelStyles.TangentIntersectionLabelStyles.Item(i).Name) = -1 Then
                        Try
                            txtProgress.Text = txtProgress.Text & vbCrLf & "Deleted Alignment Label Style " & oAlignmentLabelStyles.TangentIntersectionLabelStyles.Item(i).Name
                            oAlignmentLabelStyles.TangentIntersectionLabelStyles.Item(i).Delete()


                        Catch ex As System.Runtime.InteropServices.COMException
                            MsgBox("Can't Delete Alignment Label Style " & oAlignmentLabelStyles.TangentIntersectionLabelStyles.Item(i).Name)
                        End Try
                    End If
                Next



            End If

            ' The parcel area label style purge is gated by the "Parcel Styles" item, the same
            ' item that gates the parcel style purge below.
            Dim PurgeParcelConstraintStyleON As Integer
            PurgeParcelConstraintStyleON = CheckedListBox1.FindStringExact("Parcel Styles")
            If (CheckedListBox1.GetItemCheckState(PurgeParcelConstraintStyleON) = CheckState.Checked) Then


                Dim oParcels As List(Of AeccParcel) = solleRen_GetAllParcels()

                'Declare Array of Parcel Used
                Dim ParcelLabelStyleUsed(oParcels.Count - 1) As String
                'Get Array of All Used Styles
                For i = 0 To oParcels.Count - 1
                    ' Only each parcel's area label style is recorded, so an area label style
                    ' counts as used only when a parcel references it directly.
                    ParcelLabelStyleUsed(i) = oParcels.Item(i).AreaLabelStyle.Name
                Next

                Dim oParcelLabelStyles As Autodesk.AECC.Interop.Land.AeccParcelLabelStyles = g_oCivil3DDb.ParcelLabelStyles

                'Declare a List of Parcel Label Style
                Dim lParcelLabelStyles As New List(Of Autodesk.AECC.Interop.Land.AeccLabelStyle)
                ' Only AreaLabelStyles is walked; the other label style groups under
                ' ParcelLabelStyles are left alone.
                For i = 0 To oParcelLabelStyles.AreaLabelStyles.Count - 1
                    lParcelLabelStyles.Add(oParcelLabelStyles.AreaLabelStyles.Item(i))

                Next


                For Each oParcelLabelStyle As Autodesk.AECC.Interop.Land.AeccLabelStyle In lParcelLabelStyles
                    Try


                        If Array.IndexOf(ParcelLabelStyleUsed, oParcelLabelStyle.Name) = -1 And (oParcelLabelStyle.Name.ToUpper <> "STANDARD") Then
                            txtProgress.Text = txtProgress.Text & vbCrLf & "Deleted Parcel Label Style " & oParcelLabelStyle.Name
                            oParcelLabelStyle.Delete()
                        End If
                    Catch ex As System.Runtime.InteropServices.COMException
                        MsgBox("Can't Purge " & oParcelLabelStyle.Name)
                    End Try

                Next

            End If

            ''Purge ParcelStyle
            Dim PurgeParcelStyleON As Integer
            ' Same list item as the area label purge above, so this block always runs right after
            ' it and fetches the parcel list a second time.
            PurgeParcelStyleON = CheckedListBox1.FindStringExact("Parcel Styles")
            If (CheckedListBox1.GetItemCheckState(PurgeParcelStyleON) = CheckState.Checked) Then


                Dim oParcels As List(Of AeccParcel) = solleRen_GetAllParcels()

                'Declare Array of Parcel Used
                Dim ParcelStyleUsed(oParcels.Count - 1) As String
                'Get Array of All Used Styles
                For i = 0 To oParcels.Count - 1
                    ' A parcel's StyleName decides whether a parcel style is kept.
                    ParcelStyleUsed(i) = oParcels.Item(i).StyleName
                Next

                Dim oParcelStyles As Autodesk.AECC.Interop.Land.AeccParcelStyles = g_oCivil3DDb.ParcelStyles

                'Declare a List of Parcel Style
                Dim lParcelStyles As New List(Of Autodesk.AECC.Interop.Land.AeccParcelStyle)
                For i = 0 To oParcelStyles.Count - 1
                    lParcelStyles.Add(oParcelStyles.Item(i))

                Next


                For Each oParcelStyle As Autodesk.AECC.Interop.Land.AeccParcelStyle In lParcelStyles
                    Try


                        If Array.IndexOf(ParcelStyleUsed, oParcelStyle.Name) = -1 And (oParcelStyle.Name.ToUpper <> "STANDARD") Then
                            txtProgress.Text = txtProgress.Text & vbCrLf & "Deleted Parcel Style " & oParcelStyle.Name
                            oParcelStyle.Delete()
                        End If
                    Catch ex As System.Runtime.InteropServices.COMException
                        MsgBox("Can't Purge " & oParcelStyle.Name)
                    End Try

                Next

            End If

            'Purge Pipe Style
            Dim PurgePipeStyleON As Integer
            PurgePipeStyleON = CheckedListBox1.FindStringExact("Pipe Styles")
            If (CheckedListBox1.GetItemCheckState(PurgePipeStyleON) = CheckState.Checked) Then

                Dim oPipeNetworks As Autodesk.AECC.Interop.Pipe.AeccPipeNetworks = g_oPipeDb.PipeNetworks

                ' Pipe style names from every network go into one de-duplicated List, so a style
                ' used in any network is kept.
                Dim PipeStyleUsed As New List(Of String)
                For i = 0 To oPipeNetworks.Count - 1
                    For j = 0 To oPipeNetworks.Item(i).Pipes.Count - 1
                        If PipeStyleUsed.IndexOf(oPipeNetworks.Item(i).Pipes.Item(j).Style.Name) = -1 Then
                            PipeStyleUsed.Add(oPipeNetworks.Item(i).Pipes.Item(j).Style.Name)
                        End If
                    Next

                Next

                Dim oPipeOriginalStyles As Autodesk.AECC.Interop.Pipe.AeccPipeStyles = g_oPipeDb.PipeStyles

                'Declare a List of Pipe Style
                Dim lPipeStyles As New List(Of Autodesk.AECC.Interop.Pipe.AeccPipeStyle)
                For i = 0 To oPipeOriginalStyles.Count - 1
                    lPipeStyles.Add(oPipeOriginalStyles.Item(i))

                Next

                For Each oPipeStyle As Autodesk.AECC.Interop.Pipe.AeccPipeStyle In lPipeStyles
                    Try


                        ' A style is deleted only when no pipe in any network uses it and its name
                        ' is not Standard in any letter case.
                        If PipeStyleUsed.IndexOf(oPipeStyle.Name) = -1 And (oPipeStyle.Name.ToUpper <> "STANDARD") Then
                            txtProgress.Text = txtProgress.Text & vbCrLf & "Deleted Pipe Style " & oPipeStyle.Name
                            oPipeStyle.Delete()
                        End If
                    Catch ex As System.Runtime.InteropServices.COMException
                        MsgBox("Can't Purge " & oPipeStyle.Name)
                    End Try

                Next

            End If

            'Purge Structure Style
            Dim PurgeStructureStyleON As Integer

            ' Structure styles have their own list item, "Pipe Structure Styles", separate from
            ' "Pipe Styles".
            PurgeStructureStyleON = CheckedListBox1.FindStringExact("Pipe Structure Styles")
            If (CheckedListBox1.GetItemCheckState(PurgeStructureStyleON) = CheckState.Checked) Then

                Dim oPipeNetworks As Autodesk.AECC.Interop.Pipe.AeccPipeNetworks = g_oPipeDb.PipeNetworks

                ' The list reuses the pipe block's name but holds the structure style names
                ' collected across all networks.
                Dim PipeStyleUsed As New List(Of String)
                For i = 0 To oPipeNetworks.Count - 1
                    For j = 0 To oPipeNetworks.Item(i).Structures.Count - 1
                        If PipeStyleUsed.IndexOf(oPipeNetworks.Item(i).Structures.Item(j).Style.Name) = -1 Then
                            PipeStyleUsed.Add(oPipeNetworks.Item(i).Structures.Item(j).Style.Name)
                        End If
                    Next

                Next

                Dim oPipeOriginalStyles As Autodesk.AECC.Interop.Pipe.AeccStructureStyles = g_oPipeDb.StructureStyles

                'Declare a List of Structure Style
                Dim lStructureStyles As New List(Of Autodesk.AECC.Interop.Pipe.AeccStructureStyle)
                For i = 0 To oPipeOriginalStyles.Count - 1
                    lStructureStyles.Add(oPipeOriginalStyles.Item(i))

                Next

                For Each oPipeStyle As Autodesk.AECC.Interop.Pipe.AeccStructureStyle In lStructureStyles
                    Try


                        If PipeStyleUsed.IndexOf(oPipeStyle.Name) = -1 And (oPipeStyle.Name.ToUpper <> "STANDARD") Then
                            txtProgress.Text = txtProgress.Text & vbCrLf & "Deleted Structure Style " & oPipeStyle.Name
                            oPipeStyle.Delete()
                        End If
                    Catch ex As System.Runtime.InteropServices.COMException
                        MsgBox("Can't Purge " & oPipeStyle.Name)
                    End Try

                Next

            End If

        End If

        ' The closing line is appended whether or not the Civil 3D objects were obtained.
        txtProgress.Text = txtProgress.Text & vbCrLf & "Purge Finished "
        ' The caret goes to the end of the text with no selection, so ScrollToCaret brings the
        ' latest log lines into view.
        txtProgress.SelectionStart = txtProgress.TextLength ' Move cursor to the end of text
        txtProgress.SelectionLength = 0 ' Ensure no text is selected
        txtProgress.ScrollToCaret() ' Scroll to show the end of the text

        Finally
        ' Runs on normal completion and on any exception, so the form never stays locked.
        btnCancel.Enabled = True
        btnOk.Enabled = True
        End Try

        ddebug(1, "Purge Style Finished")
    End Sub

    ''' <summary>
    ''' Returns False only when no Civil 3D COM application comes back from ceApp. Otherwise it sets
    ''' the document and database fields for both the land and pipe applications from their active
    ''' documents and returns True.
    ''' </summary>
    Function Civil3DAndPipesObtained() As Boolean

        Dim g_oAcadApp As Autodesk.AutoCAD.Interop.AcadApplication

        g_oAcadApp = acApp.AcadApplication

        g_oCivil3D = ceApp.AeccCOMApp
        g_oPipe = ceApp.PipeCOMApp

        ' Only the Civil 3D application object is checked for Nothing before the active documents
        ' are read.
        If g_oCivil3D Is Nothing Then
            MsgBox("Error creating  , exit.")
            Return False
        End If

        'get active oDocument, oDatabase

        g_oCivil3DDoc = g_oCivil3D.ActiveDocument
        ' The database is read through ActiveDocument, so the purge works on whichever drawing is
        ' active when OK is clicked.
        g_oCivil3DDb = g_oCivil3D.ActiveDocument.Database

        g_oPipeDoc = g_oPipe.ActiveDocument
        ' The pipe database comes from the pipe application's own active document; the pipe and
        ' structure purges read only this field.
        g_oPipeDb = g_oPipe.ActiveDocument.Database
        Return True
    End Function

End Class
