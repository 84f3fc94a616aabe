''' <summary>
''' A WinForms dialog that deletes unused Civil 3D styles from the active drawing, one pass per
''' category ticked in CheckedListBox1. Each OK click first refreshes the six public COM fields
''' through Civil3DAndPipesObtained. Each pass then collects the names of the styles that drawing
''' objects still reference, copies the style collection into a List, and deletes every style whose
''' name is not in the collected set. Each deletion is logged to txtProgress, and each COMException
''' is reported in a message box without stopping the loop. The OK and Cancel buttons stay disabled
''' while a purge runs and are re-enabled in a Finally block.
''' </summary>
Public Class frmPurgeStyles


    ''' <summary>
    ''' The land application, document and database fields are reassigned by Civil3DAndPipesObtained
    ''' on every OK click. The surface, point, alignment and parcel passes read g_oCivil3DDb, so it
    ''' must be set before any of them run.
    ''' </summary>
    Public g_oCivil3D As Autodesk.AECC.Interop.UiLand.AeccApplication
    Public g_oCivil3DDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument
    Public g_oCivil3DDb As Autodesk.AECC.Interop.Land.IAeccDatabase
    ''' <summary>
    ''' The pipe application, document and database fields are filled in the same call as the land
    ''' fields. Only the pipe and structure passes read g_oPipeDb.
    ''' </summary>
    Public g_oPipe As Autodesk.AECC.Interop.UiPipe.AeccPipeApplication
    Public g_oPipeDoc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument
    Public g_oPipeDb As Autodesk.AECC.Interop.Pipe.IAeccPipeDatabase

    ''' <summary>
    ''' Mirrors the select-all box onto every entry of CheckedListBox1 by index. Unticking it clears
    ''' every entry, including ones the user ticked by hand.
    ''' </summary>
    Private Sub chkBox_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkBox_SelectAll.CheckedChanged

        Dim I As Integer


        If chkBox_SelectAll.Checked = True Then

            For I = 0 To CheckedListBox1.Items.Count - 1

                CheckedListBox1.SetItemCheckState(I, CheckState.Checked)
            Next I

        Else
            For I = 0 To CheckedListBox1.Items.Count - 1

                CheckedListBox1.SetItemCheckState(I, CheckState.Unchecked)
            Next I

        End If

    End Sub

    ''' <summary>
    ''' Runs the purge passes in a fixed order: surface, point, point label, alignment with its
    ''' label styles, parcel area label, parcel, pipe and structure. Each pass is gated by the check
    ''' state of one list entry, and the passes share the SelectedItem and ItemState variables.
    ''' </summary>
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click

        Dim ItemState As CheckState
        Dim SelectedItem As Integer

        ddebug(1, "Purge Style Started")

        ' Disabling both buttons blocks a second click while the COM deletions are still running.
        ' The outer Try/Finally turns them back on, even when an exception other than the
        ' per-style COMExceptions escapes.
        btnCancel.Enabled = False
        btnOk.Enabled = False
        Try

        txtProgress.Text = "Starting Purge"


        ' When the applications cannot be obtained, every pass is skipped, yet "Purge Finished" is
        ' still appended below.
        If Civil3DAndPipesObtained() Then


            '' Purge Civil 3D Styles

            ''
            ''
            '' PURGE SURFACE STYLES

            SelectedItem = CheckedListBox1.FindStringExact("Surface Styles", 0)
            ' Precondition: the list must contain this exact caption. FindStringExact returns -1
            ' when it is missing, and GetItemCheckState(-1) would then throw.
            ItemState = CheckedListBox1.GetItemCheckState(SelectedItem)

            If ItemState = CheckState.Checked Then

                Dim aecSurfaces As Autodesk.AECC.Interop.Land.AeccSurfaces
                aecSurfaces = g_oCivil3DDb.Surfaces

                'using civil 3d 2008 for now

                txtProgress.Text = txtProgress.Text & vbNewLine & "Surface Labels Styles are not purged in Civil 3d 2008"

                ' One slot per surface. With zero surfaces the bounds are 0 To -1, which gives an
                ' empty array, so every surface style other than STANDARD becomes a candidate for
                ' deletion.
                Dim ArraySurfaceStyle(0 To aecSurfaces.Count - 1) As String
                Dim i As Integer
                ''using civil 3d 2008 for now
                For i = 0 To ArraySurfaceStyle.Length - 1
                    ' Several surfaces may share a style, so the array can hold duplicate names;
                    ' Array.IndexOf only needs one match.
                    ArraySurfaceStyle(i) = aecSurfaces.Item(i).StyleName
                Next

                'Purge/Delete Surface Styles...
                ''Using 2008 API

                Dim aecSurfaceStyles As Autodesk.AECC.Interop.Land.AeccSurfaceStyles
                Dim aecSurfaceStylesList As List(Of Autodesk.AECC.Interop.Land.AeccSurfaceStyle)

                aecSurfaceStyles = g_oCivil3DDb.SurfaceStyles()

                aecSurfaceStylesList = New List(Of Autodesk.AECC.Interop.Land.AeccSurfaceStyle)

                ' The styles are copied into a List before any Delete call. Deleting while walking
                ' the COM collection by index could then not shift or skip the entries that are
                ' still to be visited.
                For i = 0 To aecSurfaceStyles.Count - 1
                    aecSurfaceStylesList.Add(aecSurfaceStyles.Item(i))
                Next
                For Each Style As Autodesk.AECC.Interop.Land.AeccSurfaceStyle In aecSurfaceStylesList
                    Try

                        ' A style is deleted only if no surface uses its name and its name is not
                        ' STANDARD in any letter case. VB's And evaluates both sides, so
                        ' Style.Name is read twice.
                        If (Array.IndexOf(ArraySurfaceStyle, Style.Name) = -1 And Style.Name.ToUpper <> "STANDARD") Then
                            txtProgress.Text = txtProgress.Text & vbNewLine & "Deleted Surface Style " & Style.Name
                            Style.Delete()
                        End If
                    Catch ex As System.Runtime.InteropServices.COMException
                        ' A failed Delete is reported by name, and the loop carries on with the
                        ' next style.
                        MsgBox("Can't Purge " & Style.Name)
                    End Try
                Next


            End If

            '' PURGE POINT STYLES

            SelectedItem = CheckedListBox1.FindStringExact("Point Styles", 0)
            ItemState = CheckedListBox1.GetItemCheckState(SelectedItem)

            If ItemState = CheckState.Checked Then


                Dim aecPoints As Autodesk.AECC.Interop.Land.AeccPoints
                Dim aecPointGroups As Autodesk.AECC.Interop.Land.AeccPointGroups

                Dim I As Integer
                Dim II As Integer
                Dim ArrayPointStyleCount As Integer
                Dim ArrayPointGroupPointStyleCount As Integer
                Dim ArrayPointStyles() As String

                aecPoints = g_oCivil3DDb.Points
                aecPointGroups = g_oCivil3DDb.PointGroups

                'Used for ReDim ArrayPointsStyles - Need to calculate the Array Size.
                If aecPoints.Count > 0 Then
                    ' The slot count is derived from the two collections. For example, 3 points
                    ' and 2 groups give 2 + 1 + 1 = 4 as the upper bound, which is 5 slots. Points
                    ' fill slots 0 to 2 and groups fill slots 3 to 4.
                    ArrayPointStyleCount = aecPoints.Count - 1
                Else
                    ArrayPointStyleCount = 0
                End If

                If aecPointGroups.Count > 0 Then
                    ArrayPointGroupPointStyleCount = aecPointGroups.Count - 1
                Else
                    ArrayPointGroupPointStyleCount = 0
                End If

                ' When either collection is empty, its term is 0 rather than -1, so the array has
                ' a spare slot that stays Nothing. For example, 0 points and 2 groups give an
                ' upper bound of 2: groups fill slots 0 and 1, and slot 2 remains Nothing. Nothing
                ' never equals a style name, so the spare slot protects nothing.
                ReDim ArrayPointStyles(0 To ArrayPointStyleCount + ArrayPointGroupPointStyleCount + 1)


                For I = 0 To aecPoints.Count - 1
                    ArrayPointStyles(I) = aecPoints.Item(I).StyleName
                Next

                For II = 0 To aecPointGroups.Count - 1
                    ' A group without a point style leaves its slot as Nothing.
                    If aecPointGroups.Item(II).PointStyle IsNot Nothing Then
                        ' Group entries are placed after the point entries, offset by
                        ' aecPoints.Count, so they never overwrite a point's style name.
                        ArrayPointStyles(aecPoints.Count + II) = aecPointGroups.Item(II).PointStyle.Name
                    End If

                Next

                'Purge Point Styles
                Dim aecPointStyles As Autodesk.AECC.Interop.Land.AeccPointStyles
                Dim aecPointStylesList As List(Of Autodesk.AECC.Interop.Land.AeccPointStyle)
                aecPointStyles = g_oCivil3DDb.PointStyles

                aecPointStylesList = New List(Of Autodesk.AECC.Interop.Land.AeccPointStyle)

                For I = 0 To aecPointStyles.Count - 1
                    aecPointStylesList.Add(aecPointStyles.Item(I))
                Next


                For Each Style As Autodesk.AECC.Interop.Land.AeccPointStyle In aecPointStylesList

                    Try

                        ' Same rule as for surfaces: a style is kept if any point or point group
                        ' references its name, or if it is named STANDARD.
                        If (Array.IndexOf(ArrayPointStyles, Style.Name) = -1 And Style.Name.ToUpper <> "STANDARD") Then

                            txtProgress.Text = txtProgress.Text & vbNewLine & "Deleted Point Style " & Style.Name
                            Style.Delete()

                        End If


                    Catch ex As System.Runtime.InteropServices.COMException

                        MsgBox("Can't Purge " & Style.Name)

                    End Try

                Next


            End If

            '' PURGE POINT LABEL STYLES

            SelectedItem = CheckedListBox1.FindStringExact("Point Styles", 0)
            ' This pass checks the "Point Styles" entry again, so point label styles are purged
            ' exactly when point styles are.
            ItemState = CheckedListBox1.GetItemCheckState(SelectedItem)

            If ItemState = CheckState.Checked Then


                Dim aecPoints As Autodesk.AECC.Interop.Land.AeccPoints
                Dim aecPointGroups As Autodesk.AECC.Interop.Land.AeccPointGroups

                Dim I As Integer
                Dim II As Integer
                Dim ArrayPointLabelStyleCount As Integer
                Dim ArrayPointGroupPointLabelStyleCount As Integer
                Dim ArrayPointLabelStyles() As String

                aecPoints = g_oCivil3DDb.Points
                aecPointGroups = g_oCivil3DDb.PointGroups

                'Used for ReDim ArrayPointLabelsStyles - Need to calculate the Array Size.
                If aecPoints.Count > 0 Then
                    ArrayPointLabelStyleCount = aecPoints.Count - 1
                Else
                    ArrayPointLabelStyleCount = 0
                End If

                If aecPointGroups.Count > 0 Then
                    ArrayPointGroupPointLabelStyleCount = aecPointGroups.Count - 1
                Else
                    ArrayPointGroupPointLabelStyleCount = 0
                End If

                ReDim ArrayPointLabelStyles(0 To ArrayPointLabelStyleCount + ArrayPointGroupPointLabelStyleCount + 1)


                For I = 0 To aecPoints.Count - 1
                    ' Uses the same sizing and Nothing-slot scheme as the point style array.
                    ' Points and groups without a label style leave their slots empty.
                    If aecPoints.Item(I).LabelStyle IsNot Nothing Then
                        ArrayPointLabelStyles(I) = aecPoints.Item(I).LabelStyle.Name
                    End If
                Next

                For II = 0 To aecPointGroups.Count - 1
                    If aecPointGroups.Item(II).PointLabelStyle IsNot Nothing Then
                        ArrayPointLabelStyles(aecPoints.Count + II) = aecPointGroups.Item(II).PointLabelStyle.Name
                    End If

                Next

                'Purge Point Label Styles
                Dim aecPointLabelStyles As Autodesk.AECC.Interop.Land.AeccLabelStyles
                Dim aecPointLabelStylesList As List(Of Autodesk.AECC.Interop.Land.AeccLabelStyle)

                aecPointLabelStyles = g_oCivil3DDb.PointLabelStyles

                aecPointLabelStylesList = New List(Of Autodesk.AECC.Interop.Land.AeccLabelStyle)

                For I = 0 To aecPointLabelStyles.Count - 1
                    aecPointLabelStylesList.Add(aecPointLabelStyles.Item(I))
                Next


                For Each Style As Autodesk.AECC.Interop.Land.AeccLabelStyle In aecPointLabelStylesList

                    Try

                        ' Keeps label styles that are referenced by any point or point group, plus
                        ' STANDARD.
                        If (Array.IndexOf(ArrayPointLabelStyles, Style.Name) = -1 And Style.Name.ToUpper <> "STANDARD") Then

                            txtProgress.Text = txtProgress.Text & vbNewLine & "Deleted Label Style " & Style.Name
                            Style.Delete()

                        End If


                    Catch ex As System.Runtime.InteropServices.COMException

                        MsgBox("Can't Purge " & Style.Name)

                    End Try

                Next


            End If

            '' PURGE ALIGNMENT STYLES

            SelectedItem = CheckedListBox1.FindStringExact("Alignment Styles", 0)
            ItemState = CheckedListBox1.GetItemCheckState(SelectedItem)

            If ItemState = CheckState.Checked Then

                Dim aecAlignments As List(Of Autodesk.AECC.Interop.Land.AeccAlignment)
                Dim I As Integer
                Dim ArrayAlignmentStyle() As String
                Dim aecAlignmentStyles As Autodesk.AECC.Interop.Land.AeccAlignmentStyles
                Dim aecAlignmentStylesList As List(Of Autodesk.AECC.Interop.Land.AeccAlignmentStyle)

                ' The alignments come from qM_PickAndConvert.solleRen_GetAllAlignments. The same
                ' list feeds both the style pass and the label-style pass below.
                aecAlignments = qM_PickAndConvert.solleRen_GetAllAlignments()


                ' An empty alignment list gives a zero-length array, so every alignment style
                ' except STANDARD is then eligible for deletion.
                ReDim ArrayAlignmentStyle(0 To aecAlignments.Count - 1)

                For I = 0 To aecAlignments.Count - 1
                    ArrayAlignmentStyle(I) = aecAlignments.Item(I).StyleName
                Next

                'Purge/Delete Alignment Styles...

                aecAlignmentStyles = g_oCivil3DDb.AlignmentStyles()
                aecAlignmentStylesList = New List(Of Autodesk.AECC.Interop.Land.AeccAlignmentStyle)

                For I = 0 To aecAlignmentStyles.Count - 1
                    aecAlignmentStylesList.Add(aecAlignmentStyles.Item(I))
                Next

                For Each Style As Autodesk.AECC.Interop.Land.AeccAlignmentStyle In aecAlignmentStylesList
                    Try
                        If (Array.IndexOf(ArrayAlignmentStyle, Style.Name) = -1 And Style.Name.ToUpper <> "STANDARD") Then
                            txtProgress.Text = txtProgress.Text & vbNewLine & "Deleted Alignment Style " & Style.Name
                            Style.Delete()
                        End If
                    Catch ex As System.Runtime.InteropServices.COMException

                        MsgBox("Can't Purge " & Style.Name)

                    End Try
                Next

                '' PURGE ALIGNMENT LABEL STYLES

                Dim aecLabelStyles As Autodesk.AECC.Interop.Land.AeccAlignmentLabelStyles
                ' The label-style sub-pass runs inside the "Alignment Styles" check; it has no
                ' list entry of its own.
                aecLabelStyles = g_oCivil3DDb.AlignmentLabelStyles

                ' Curve  - AeccLineCurveLabelStyles
                ' Station - AeccOrdinatesLabelStyles 
                ' Spiral - AeccSpiralLabelStyles
                ' GeomPoint - AeccPointStyles
                ' Line  - AeccLineCurveLabelStyles
                ' Tangent - AeccTangentToTangentLabelStyles
                ' PI - AeccTangentIntersectionsLabelStyles

                'delete unused labelstyles

                ' #1 create list of label styles in use
                ' first empty out the label style lists

                Dim ListOfCurveStyles As New List(Of String)
                ' There is one distinct-name list per label family. Styles are matched only within
                ' their own family, so a name used by a curve label does not protect a
                ' station-offset style of the same name.
                Dim ListOfSpiralStyles As New List(Of String)
                Dim ListOfLineStyles As New List(Of String)
                Dim ListOfStationStyles As New List(Of String)
                Dim ListOfTangentIntersectionStyles As New List(Of String)

                ' when working with Alignment Object, Grab the Labels and grab the name of the style in use.

                For Each AeccAlignmentObject As Autodesk.AECC.Interop.Land.AeccAlignment In aecAlignments
                    Dim aecLabels As Autodesk.AECC.Interop.Land.AeccAlignmentLabels

                    ' Every label on every alignment is visited, and its style name is added to
                    ' its family list only if it is not already there.
                    aecLabels = AeccAlignmentObject.Labels()

                    For I = 0 To aecLabels.Count - 1

                        ' The label's ObjectName chooses the family. AeccDbStaOffsetLabel maps to
                        ' station offset, AeccDbAlignmentCurveLabel to curve,
                        ' AeccDbAlignmentSpiralLabel to spiral, AeccDbAlignmentTangentLabel to
                        ' line, and AeccDbAlignmentPILabel to tangent intersection.
                        Select Case aecLabels.Item(I).ObjectName.ToString
                            Case "AeccDbStaOffsetLabel"
                                If ListOfStationStyles.IndexOf(aecLabels.Item(I).LabelStyle.Name) = -1 Then
                                    ListOfStationStyles.Add(aecLabels.Item(I).LabelStyle.Name)
                                End If
                            Case "AeccDbAlignmentCurveLabel"
                                If ListOfCurveStyles.IndexOf(aecLabels.Item(I).LabelStyle.Name) = -1 Then
                                    ListOfCurveStyles.Add(aecLabels.Item(I).LabelStyle.Name)
                                End If
                            Case "AeccDbAlignmentSpiralLabel"
                                If ListOfSpiralStyles.IndexOf(aecLabels.Item(I).LabelStyle.Name) = -1 Then
                                    ListOfSpiralStyles.Add(aecLabels.Item(I).LabelStyle.Name)
                                End If

                            Case "AeccDbAlignmentTangentLabel"
                                If ListOfLineStyles.IndexOf(aecLabels.Item(I).LabelStyle.Name) = -1 Then
                                    ListOfLineStyles.Add(aecLabels.Item(I).LabelStyle.Name)
                                End If
                            Case "AeccDbAlignmentPILabel"
                                If ListOfTangentIntersectionStyles.IndexOf(aecLabels.Item(I).LabelStyle.Name) = -1 Then
                                    ListOfTangentIntersectionStyles.Add(aecLabels.Item(I).LabelStyle.Name)
                                End If

                            Case Else
                                ' Any other label type is reported and then ignored, so its style
                                ' is recorded in no list.
                                MsgBox("Unkown type of Alignment Label Style Object " & aecLabels.Item(I).ObjectName.ToString)
                        End Select
                    Next
                Next

                '#2
                ' now that list of AlignmentLabelStyles have been created now iterate through the list of Alignment labelstyles - grab the OBJECTNAME of the LabelStyleCollection so I know what interface to cast to the labelstylecollection.


                For I = aecLabelStyles.StationOffsetLabelStyles.Count - 1 To 0 Step -1

                    If ListOfStationStyles.IndexOf(aecLabelStyles.StationOffsetLabelStyles.Item(I).Name) = -1 Then
                        Try
                            txtProgress.Text = txtProgress.Text & vbNewLine & "Deleted Alignment Label Style " & aecLabelStyles.StationOffsetLabelStyles.Item(I).Name
                            aecLabelStyles.StationOffsetLabelStyles.Item(I).Delete()


                        Catch ex As System.Runtime.InteropServices.COMException
                            ' The error message reads Item(I).Name again after the Delete call has
                            ' failed.
                            MsgBox("Can't Delete Alignment Label Style " & aecLabelStyles.StationOffsetLabelStyles.Item(I).Name)
                        End Try
                    End If
                Next

                ' Curve label styles are pruned with the same downward loop against
                ' ListOfCurveStyles.
                For I = aecLabelStyles.CurveLabelStyles.Count - 1 To 0 Step -1
                    If ListOfCurveStyles.IndexOf(aecLabelStyles.CurveLabelStyles.Item(I).Name) = -1 Then
                        Try
                            txtProgress.Text = txtProgress.Text & vbNewLine & "Deleted Alignment Label Style " & aecLabelStyles.CurveLabelStyles.Item(I).Name
                            aecLabelStyles.CurveLabelStyles.Item(I).Delete()
                        Catch ex As System.Runtime.InteropServices.COMException
                            MsgBox("Can't Delete Alignment Label Style " & aecLabelStyles.CurveLabelStyles.Item(I).Name)
                        End Try
                    End If
                Next

                ' Spiral label styles are pruned against ListOfSpiralStyles in the same way.
                For I = aecLabelStyles.SpiralLabelStyles.Count - 1 To 0 Step -1
                    If ListOfSpiralStyles.IndexOf(aecLabelStyles.SpiralLabelStyles.Item(I).Name) = -1 Then
                        Try
                            txtProgress.Text = txtProgress.Text & vbNewLine & "Deleted Alignment Label Style " & aecLabelStyles.SpiralLabelStyles.Item(I).Name
                            aecLabelStyles.SpiralLabelStyles.Item(I).Delete()
                        Catch ex As System.Runtime.InteropServices.COMException
                            MsgBox("Can't Delete Alignment Label Style" & aecLabelStyles.SpiralLabelStyles.Item(I).Name)
                        End Try
                    End If
                Next

                ' Line label styles are checked against the names collected from
                ' AeccDbAlignmentTangentLabel labels.
                For I = aecLabelStyles.LineLabelStyles.Count - 1 To 0 Step -1
                    If ListOfLineStyles.IndexOf(aecLabelStyles.LineLabelStyles.Item(I).Name) = -1 Then
                        Try
                            txtProgress.Text = txtProgress.Text & vbNewLine & "Deleted Alignment Label Style " & aecLabelStyles.LineLabelStyles.Item(I).Name
                            aecLabelStyles.LineLabelStyles.Item(I).Delete()
                        Catch ex As System.Runtime.InteropServices.COMException
                            MsgBox("Can't Delete Alignment Label Style " & aecLabelStyles.LineLabelStyles.Item(I).Name)
                        End Try
                    End If
                Next

                ' Tangent intersection label styles are checked against the names collected from
                ' AeccDbAlignmentPILabel labels.
                For I = aecLabelStyles.TangentIntersectionLabelStyles.Count - 1 To 0 Step -1
                    If ListOfTangentIntersectionStyles.IndexOf(aecLabelStyles.TangentIntersectionLabelStyles.Item(I).Name) = -1 Then
                        Try
                            txtProgress.Text = txtProgress.Text & vbNewLine & "Deleted Alignment Label Style " & aecLabelStyles.TangentIntersectionLabelStyles.Item(I).Name
                            aecLabelStyles.TangentIntersectionLabelStyles.Item(I).Delete()
                        Catch ex As System.Runtime.InteropServices.COMException
                            MsgBox("Can't Delete Alignment Label Style " & aecLabelStyles.TangentIntersectionLabelStyles.Item(I).Name)
                        End Try
                    End If
                Next

            End If

            ''
            ''
            '' PURGE PARCEL STYLES

            SelectedItem = CheckedListBox1.FindStringExact("Parcel Styles", 0)
            ItemState = CheckedListBox1.GetItemCheckState(SelectedItem)

            If ItemState = CheckState.Checked Then

                Dim aecParcels As List(Of Autodesk.AECC.Interop.Land.AeccParcel)
                Dim I As Integer
                Dim ArrayParcelLabelStyle() As String
                Dim aecParcelLabelStyles As Autodesk.AECC.Interop.Land.AeccParcelLabelStyles
                Dim aecParcelLabelStylesList As List(Of Autodesk.AECC.Interop.Land.AeccLabelStyle)


                ' Parcels come from qM_PickAndConvert.solleRen_GetAllParcels, and this pass reads
                ' each parcel's AreaLabelStyle.
                aecParcels = qM_PickAndConvert.solleRen_GetAllParcels()

                ReDim ArrayParcelLabelStyle(0 To aecParcels.Count - 1)

                For I = 0 To aecParcels.Count - 1
                    ' One area label style name is recorded per parcel; with no parcels the array
                    ' is empty.
                    ArrayParcelLabelStyle(I) = aecParcels.Item(I).AreaLabelStyle.Name
                Next


                'Purge/Delete Parcel Label Styles...

                aecParcelLabelStyles = g_oCivil3DDb.ParcelLabelStyles()
                aecParcelLabelStylesList = New List(Of Autodesk.AECC.Interop.Land.AeccLabelStyle)

                ' Only the AreaLabelStyles sub-collection of ParcelLabelStyles is snapshotted, so
                ' other parcel label families are never candidates for deletion.
                For I = 0 To aecParcelLabelStyles.AreaLabelStyles.Count - 1
                    aecParcelLabelStylesList.Add(aecParcelLabelStyles.AreaLabelStyles.Item(I))
                Next

                For Each Style As Autodesk.AECC.Interop.Land.AeccLabelStyle In aecParcelLabelStylesList
                    Try
                        If (Array.IndexOf(ArrayParcelLabelStyle, Style.Name) = -1 And Style.Name.ToUpper <> "STANDARD") Then
                            txtProgress.Text = txtProgress.Text & vbNewLine & "Deleted Parcel Label Style " & Style.Name
                            Style.Delete()
                        End If
                    Catch ex As System.Runtime.InteropServices.COMException

                        MsgBox("Can't Purge " & Style.Name)

                    End Try
                Next


            End If

            ' The "Parcel Styles" entry gates a second pass, so the parcel list is fetched again
            ' and the parcel styles themselves are purged after their area label styles.
            SelectedItem = CheckedListBox1.FindStringExact("Parcel Styles", 0)
            ItemState = CheckedListBox1.GetItemCheckState(SelectedItem)

            If ItemState = CheckState.Checked Then

                Dim aecParcels As List(Of Autodesk.AECC.Interop.Land.AeccParcel)
                Dim I As Integer
                Dim ArrayParcelStyle() As String
                Dim aecParcelStyles As Autodesk.AECC.Interop.Land.AeccParcelStyles
                Dim aecParcelStylesList As List(Of Autodesk.AECC.Interop.Land.AeccParcelStyle)


                aecParcels = qM_PickAndConvert.solleRen_GetAllParcels()

                ReDim ArrayParcelStyle(0 To aecParcels.Count - 1)

                For I = 0 To aecParcels.Count - 1
                    ' Each parcel contributes the style name it displays with, and any style named
                    ' there survives.
                    ArrayParcelStyle(I) = aecParcels.Item(I).StyleName
                Next

                'Purge/Delete Parcel Styles...

                aecParcelStyles = g_oCivil3DDb.ParcelStyles()
                aecParcelStylesList = New List(Of Autodesk.AECC.Interop.Land.AeccParcelStyle)

                For I = 0 To aecParcelStyles.Count - 1
                    aecParcelStylesList.Add(aecParcelStyles.Item(I))
                Next

                For Each Style As Autodesk.AECC.Interop.Land.AeccParcelStyle In aecParcelStylesList
                    Try
                        If (Array.IndexOf(ArrayParcelStyle, Style.Name) = -1 And Style.Name.ToUpper <> "STANDARD") Then
                            txtProgress.Text = txtProgress.Text & vbNewLine & "Deleted Parcel Style " & Style.Name
                            Style.Delete()
                        End If
                    Catch ex As System.Runtime.InteropServices.COMException
                        MsgBox("Can't Purge " & Style.Name)
                    End Try
                Next

            End If


            ''
            ''
            '' Purge Pipe Styles

            SelectedItem = CheckedListBox1.FindStringExact("Pipe Styles", 0)
            ItemState = CheckedListBox1.GetItemCheckState(SelectedItem)

            If ItemState = CheckState.Checked Then

                Dim aecPipeNetworks As Autodesk.AECC.Interop.Pipe.AeccPipeNetworks
                ' The pipe networks come from the pipe database, not the land database.
                aecPipeNetworks = g_oPipeDb.PipeNetworks
                Dim ds As New List(Of String)

                Dim j As Integer
                Dim k As Integer

                ' Walks every pipe of every network and records each distinct pipe style name
                ' once.
                For j = 0 To aecPipeNetworks.Count - 1
                    For k = 0 To aecPipeNetworks.Item(j).Pipes.Count - 1
                        If ds.IndexOf(aecPipeNetworks.Item(j).Pipes.Item(k).Style.Name) = -1 Then
                            ds.Add(aecPipeNetworks.Item(j).Pipes.Item(k).Style.Name)
                        End If
                    Next
                Next

                'Purge Pipe Styles
                Dim aecPipeStyles As Autodesk.AECC.Interop.Pipe.AeccPipeStyles = g_oPipeDb.PipeStyles
                Dim aecPipeStylesList As New List(Of Autodesk.AECC.Interop.Pipe.AeccPipeStyle)

                Dim i As Integer

                For i = 0 To aecPipeStyles.Count - 1
                    aecPipeStylesList.Add(aecPipeStyles.Item(i))
                Next

                For Each Style As Autodesk.AECC.Interop.Pipe.AeccPipeStyle In aecPipeStylesList
                    Try
                        ' Pipe styles that no pipe in any network uses are deleted, except
                        ' STANDARD.
                        If (ds.IndexOf(Style.Name) = -1 And Style.Name.ToUpper <> "STANDARD") Then
                            txtProgress.Text = txtProgress.Text & vbNewLine & "Deleted Pipe Style " & Style.Name
                            Style.Delete()
                        End If
                    Catch ex As System.Runtime.InteropServices.COMException
                        MsgBox("Can't Purge " & Style.Name)
                    End Try
                Next
            End If


            SelectedItem = CheckedListBox1.FindStringExact("Pipe Structure Styles", 0)
            ItemState = CheckedListBox1.GetItemCheckState(SelectedItem)

            If ItemState = CheckState.Checked Then
                Dim aecPipeNetworks As Autodesk.AECC.Interop.Pipe.AeccPipeNetworks
                aecPipeNetworks = g_oPipeDb.PipeNetworks
                Dim ds As New List(Of String)

                Dim j As Integer
                Dim k As Integer

                ' Structures are gathered the same way as pipes, but into a fresh ds list, so pipe
                ' style names play no part in this pass.
                For j = 0 To aecPipeNetworks.Count - 1
                    For k = 0 To aecPipeNetworks.Item(j).Structures.Count - 1
                        If ds.IndexOf(aecPipeNetworks.Item(j).Structures.Item(k).Style.Name) = -1 Then
                            ds.Add(aecPipeNetworks.Item(j).Structures.Item(k).Style.Name)
                        End If
                    Next
                Next


                'Purge Structure Styles

                Dim aecStructureStyles As Autodesk.AECC.Interop.Pipe.AeccStructureStyles = g_oPipeDb.StructureStyles
                Dim aecStructureStylesList As New List(Of Autodesk.AECC.Interop.Pipe.AeccStructureStyle)

                Dim i As Integer

                For i = 0 To aecStructureStyles.Count - 1
                    aecStructureStylesList.Add(aecStructureStyles.Item(i))
                Next

                For Each theStyle As Autodesk.AECC.Interop.Pipe.AeccStructureStyle In aecStructureStylesList
                    Try
                        ' A structure style is deleted only when no structure in any network uses
                        ' it and its name is not STANDARD.
                        If (ds.IndexOf(theStyle.Name) = -1 And theStyle.Name.ToUpper <> "STANDARD") Then
                            txtProgress.Text = txtProgress.Text & vbNewLine & "Deleted Structure Style " & theStyle.Name
                            theStyle.Delete()
                        End If
                    Catch ex As System.Runtime.InteropServices.COMException
                        MsgBox("Can't Purge " & theStyle.Name)
                    End Try
                Next
            End If

        End If

        ' Appended whether or not any pass ran, including when Civil3DAndPipesObtained returned
        ' False.
        txtProgress.Text = txtProgress.Text & vbNewLine & "Purge Finished "

        '  We need To move the selectionStart To the end Of the text And
        ' ScrollToCaret in order For the textbox To actually scroll To
        ' the very last line. Otherwise it just Scrolls to the last set of text added to the textbox.

        txtProgress.SelectionStart = txtProgress.TextLength
        ' The caret is moved to the end with a zero-length selection, so ScrollToCaret brings the
        ' final line into view.
        txtProgress.SelectionLength = 0


        txtProgress.ScrollToCaret()


        Finally
        ' Runs even if an uncaught exception leaves the method, so the dialog never stays locked.
        btnCancel.Enabled = True
        btnOk.Enabled = True
        End Try

        ' Logged only when the method completes normally, because the outer Try has no Catch.
        ddebug(1, "Purge Style Finished")


    End Sub

    ''' <summary>
    ''' Reads both COM application objects from ceApp, then caches the active document and its
    ''' database for the land and pipe sides. It returns True once all six fields are set.
    ''' </summary>
    Public Function Civil3DAndPipesObtained() As Boolean

        ' C3d Objects 

        g_oCivil3D = CType(ceApp.AeccCOMApp, Autodesk.AECC.Interop.UiLand.AeccApplication)
        g_oPipe = CType(ceApp.PipeCOMApp, Autodesk.AECC.Interop.UiPipe.AeccPipeApplication)

        ' Only the land application is tested for Nothing; the pipe application is used below
        ' without a check.
        If g_oCivil3D Is Nothing Then
            MsgBox("Error creating  , exit.")
            Return False
        End If

        ' The active document is read again for its Database rather than reusing g_oCivil3DDoc,
        ' and the pipe side does the same.
        g_oCivil3DDoc = CType(g_oCivil3D.ActiveDocument, Autodesk.AECC.Interop.UiLand.IAeccDocument)
        g_oCivil3DDb = CType(g_oCivil3D.ActiveDocument.Database, Autodesk.AECC.Interop.Land.IAeccDatabase)
        g_oPipeDoc = CType(g_oPipe.ActiveDocument, Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument)
        g_oPipeDb = CType(g_oPipe.ActiveDocument.Database, Autodesk.AECC.Interop.Pipe.IAeccPipeDatabase)

        Return True
    End Function
End Class
