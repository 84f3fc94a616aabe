' Provides a Windows Forms editor for one Civil 3D profile: the user picks the profile in the
' drawing, and its PVIs are then shown and changed through a DataGridView. Picking fills two
' shared lists of qCL_PVIst wrappers. Each wrapper holds the live COM PVI and a Hashtable of
' per-column entries, each made of a raw value, display text and a status. The grid is drawn from
' the display text of the working list qGL_LsPVI_E. The update, add, delete, move and
' insert-by-grade handlers write to the COM profile, call its Update method, and then rebuild
' qGL_LsPVI_E and the grid from the profile, so after a change the grid is redrawn from the
' drawing. q_GridInit has to run before editing: it clears the unit suffix, picks the profile and
' finds the profile view under the pick point. Closing the form or pressing Cancel releases the
' shared state through qF_Clean_qProfileChange.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AECC.Interop.Land
Imports MapApi
Imports System.ComponentModel
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput

Public Class frmProfileEdit
    Private Const qGL_ACAD_VER As String = "AutoCAD.Application.18"
    Private Const qGL_CIVIL3D_VER As String = "AeccXUiLand.AeccApplication.6.0"
    ''' <summary>
    ''' COM objects for the Civil 3D application, its active document and that document's database.
    ''' Civil3DObtained sets all three, and q_FindAllProfiles reads the database and the document to
    ''' enumerate profiles.
    ''' </summary>
    Public g_oCivil3D As Autodesk.AECC.Interop.UiLand.AeccApplication
    Public g_oCivil3DDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument
    Public g_oCivil3DDb As Autodesk.AECC.Interop.Land.IAeccDatabase
    ''' <summary>
    ''' Snapshot list of PVI wrappers, filled only when a profile is picked; unlike qGL_LsPVI_E, it
    ''' is not rebuilt after edits. Being Shared, it is common to every instance of the form.
    ''' </summary>
    Public Shared qGL_LsPVI As New List(Of qCL_PVIst)
    ''' <summary>
    ''' Working list of PVI wrappers, one per PVI in the profile's order; element k is station
    ''' number k+1 in the grid. Every handler that changes the profile rebuilds it from
    ''' qGL_Profile.PVIs, so its indices keep matching the profile's PVI collection.
    ''' </summary>
    Public Shared qGL_LsPVI_E As New List(Of qCL_PVIst)
    ''' <summary>
    ''' Zero-based index of the last PVI, that is, the PVI count minus one. The add dialog allows
    ''' numbers up to this value plus one, and qF_MoveStations compares station numbers with this
    ''' value plus one to recognise the last station.
    ''' </summary>
    Public Shared qGL_MaxNoStaion As Integer
    ''' <summary>
    ''' When True, PVI_Station_Convert shows stations in hundreds-plus form such as 12+34.56. With
    ''' the default False, the two-decimal station text is shown unchanged.
    ''' </summary>
    Public Shared qGL_Convert As Boolean = False
    Public qGL_Profile As Autodesk.AECC.Interop.Land.AeccProfile
    Public Shared qGL_ProfileImp As Object
    ''' <summary>
    ''' Appended to station, elevation, curve length, radius and asymmetric length text while
    ''' qCL_PVIst entries are built. qF_VarInit empties it before any wrapper is made. The update
    ''' handler strips apostrophes from cell text before parsing, so a suffix in the cell does not
    ''' stop the conversion.
    ''' </summary>
    Public Shared qGL_UnitSuffix As String = "'"
    ''' <summary>
    ''' Point at which the profile was picked in qF_PickProfile; q_GridInit later uses it to find
    ''' the profile view that contains it.
    ''' </summary>
    Public Shared qGL_PickedPoint As Autodesk.AutoCAD.Geometry.Point3d
    ''' <summary>
    ''' Profile view found around the pick point. qF_MoveStations reads its elevation range to warn
    ''' when a vertical shift would leave the view.
    ''' </summary>
    Public Shared qGL_ProfileView As Autodesk.AECC.Interop.Land.AeccProfileView
    Public Shared i_liLastClickedRow As Integer
    Dim qGL_GridFlags As New List(Of String)
    ''' <summary>
    ''' Column names in grid order, which are also the Hashtable keys of qCL_PVIst. Position j names
    ''' grid column j, and the update handler looks columns up by these strings, so the grid's
    ''' column Names must equal them.
    ''' </summary>
    Dim qGL_PVIFlags As New List(Of String)
    ''' <summary>
    ''' Positions in qGL_PVIFlags of the columns the user may edit. The Load handler makes only
    ''' these columns writable, and the update handler compares only these.
    ''' </summary>
    Dim qGL_PVIFlagsToEdit As New List(Of Integer)
    ''' <summary>
    ''' Display format for each grid column index. A format starting with # also makes that column's
    ''' value type Decimal in the Load handler.
    ''' </summary>
    Dim qGL_PVIFormatCell As New List(Of String)
    ''' <summary>
    ''' Starts an editing session. qF_VarInit must come first because the wrappers built while
    ''' picking append qGL_UnitSuffix to their display text; the profile is then picked and its PVIs
    ''' loaded. The profile view lookup runs only when a profile was picked, because it reads the
    ''' profile's alignment.
    ''' </summary>
    Sub q_GridInit()
        qF_VarInit()
        qF_FullUp_qGL_LsPVI()
        If qGL_Profile Is Nothing Then
            Exit Sub
        End If
        ' Stored in the shared field for the vertical range check in qF_MoveStations. The result
        ' is Nothing when the pick point lies in none of the alignment's profile views.
        qGL_ProfileView = qF_GetProfileViewByProfileAndPoint(qGL_Profile, qGL_PickedPoint)
    End Sub

    ''' <summary>
    ''' Pushes grid edits into the drawing in two passes. The first pass copies every row's cell
    ''' text into qLocal_ValInGridLine, column by column in qGL_PVIFlags order. The second pass
    ''' compares, for each editable column, the wrapper's display text with the cell text and writes
    ''' any changed value into the matching COM PVI property. At the end the working list and the
    ''' grid are rebuilt from the profile, so the Hashtable entries written here are replaced.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btn_UptadeProfile.Click
        Dim qLocal_RowsInGrid As Integer = ProfileDataGridView.RowCount
        Dim qLocal_ValInGrid As String
        Dim qLocal_ValInGridLine As New List(Of ArrayList)
        Dim qLocal_ValInGridLineArr As New ArrayList
        For i_row = 0 To qLocal_RowsInGrid - 1
            For i_Col = 0 To qGL_PVIFlags.Count - 1
                Try
                    ' Columns are found by name, not by position. A cell whose Value is Nothing
                    ' throws on ToString and is recorded as EMPTY, the same marker the wrappers
                    ' use for values they could not read.
                    qLocal_ValInGrid = ProfileDataGridView.Item(ProfileDataGridView.Columns(qGL_PVIFlags(i_Col)).Index, i_row).Value.ToString
                    qLocal_ValInGridLineArr.Add(qLocal_ValInGrid)

                Catch ex As Exception
                    qLocal_ValInGridLineArr.Add("EMPTY")
                End Try
            Next
            ' A copy of the row buffer is stored because the buffer is cleared and reused for the
            ' next row.
            qLocal_ValInGridLine.Add(New ArrayList(qLocal_ValInGridLineArr))
            qLocal_ValInGridLineArr.Clear()
        Next
        ' Rows are matched to wrappers by index, so grid row i must still correspond to
        ' qGL_LsPVI_E(i); qF_RefillGrid inserts the rows in that order.
        For i_row = 0 To qGL_LsPVI_E.Count - 1
            For i_Col = 0 To qGL_PVIFlagsToEdit.Count - 1
                ' Index 1 of a Hashtable entry is the text shown in the grid, so an unchanged cell
                ' compares equal and is skipped. A cleared cell, read as an empty string, is
                ' skipped as well.
                Dim qLocal_StEditInit As String = qGL_LsPVI_E(i_row).HT(qGL_PVIFlags(qGL_PVIFlagsToEdit(i_Col)))(1).ToString
                Dim qLocal_StEditOut As String = qLocal_ValInGridLine(i_row).Item(qGL_PVIFlagsToEdit(i_Col)).ToString
                If qLocal_StEditInit <> qLocal_StEditOut And qLocal_StEditOut <> "" Then
                    ' Apostrophes, plus signs and percent signs are stripped so that display forms
                    ' parse as numbers. For example, station 12+34.56 becomes 1234.56 and grade
                    ' 2.000% becomes 2.000.
                    qLocal_StEditInit = qLocal_StEditInit.Replace("'", "")
                    qLocal_StEditInit = qLocal_StEditInit.Replace("+", "")
                    qLocal_StEditOut = qLocal_StEditOut.Replace("'", "")
                    qLocal_StEditOut = qLocal_StEditOut.Replace("+", "")
                    qLocal_StEditOut = qLocal_StEditOut.Replace("%", "")
                    ' A column that had no reading is taken as 0 when the user types a value into
                    ' it.
                    If qLocal_StEditInit = "EMPTY" Then
                        qLocal_StEditInit = "0"
                    End If
                    Dim qTest As String = (CType(qLocal_StEditOut, Double) - CType(qLocal_StEditInit.Replace("%", ""), Double))
                    ' Index 0 receives the raw value in profile units. Grades typed as percentages
                    ' are divided by 100 here, so 2.5 becomes 0.025, which is the form in which
                    ' the COM grade properties were read.
                    qGL_LsPVI_E(i_row).HT(qGL_PVIFlags(qGL_PVIFlagsToEdit(i_Col)))(0) =
                        qF_SetValuesGridScale1(qGL_PVIFlags(qGL_PVIFlagsToEdit(i_Col)), qLocal_StEditOut)
                    ' Index 1 is refilled through qF_SetValuesGridScale; this text lasts only
                    ' until the rebuild at the end of the handler.
                    qGL_LsPVI_E(i_row).HT(qGL_PVIFlags(qGL_PVIFlagsToEdit(i_Col)))(1) =
                        qF_SetValuesGridScale(qGL_PVIFlags(qGL_PVIFlagsToEdit(i_Col)), qLocal_ValInGridLine.Item(i_row).Item(qGL_PVIFlagsToEdit(i_Col)))
                    ' Each case assigns the raw value to the COM property and then calls Update. A
                    ' value the property rejects is reported, and the loops carry on with the next
                    ' cell.
                    Select Case qGL_PVIFlags(qGL_PVIFlagsToEdit(i_Col))
                        Case "PVI_STATION"
                            Try
                                qGL_LsPVI_E(i_row).StObj.Station = CType(qGL_LsPVI_E(i_row).HT(qGL_PVIFlags(qGL_PVIFlagsToEdit(i_Col)))(0), Double)
                            Catch ex As Exception
                                MsgBox("PVI Station Value is out of range")
                            End Try
                            ' Update runs after every attempted write, including one whose
                            ' assignment was rejected.
                            qGL_Profile.Update()
                        Case "PVI_ELEVATION"
                            Try
                                qGL_LsPVI_E(i_row).StObj.Elevation = CType(qGL_LsPVI_E(i_row).HT(qGL_PVIFlags(qGL_PVIFlagsToEdit(i_Col)))(0), Double)
                            Catch ex As Exception
                                MsgBox("PVI Elevation Value is out of range")
                            End Try
                            qGL_Profile.Update()
                        Case "GRADE_IN"
                            Try
                                qGL_LsPVI_E(i_row).StObj.GradeIn = CType(qGL_LsPVI_E(i_row).HT(qGL_PVIFlags(qGL_PVIFlagsToEdit(i_Col)))(0), Double)
                            Catch ex As Exception
                                MsgBox("Grade In Value is out of range")
                            End Try
                            qGL_Profile.Update()
                        Case "GRADE_OUT"
                            Try
                                qGL_LsPVI_E(i_row).StObj.GradeOut = CType(qGL_LsPVI_E(i_row).HT(qGL_PVIFlags(qGL_PVIFlagsToEdit(i_Col)))(0), Double)
                            Catch ex As Exception
                                MsgBox("Grade Out Value is out of range")
                            End Try
                            qGL_Profile.Update()
                        ' K is written only for parabolic curves; a K edit on any other PVI type
                        ' is not applied.
                        Case "K_VALUE"
                            If qGL_LsPVI_E(i_row).CurveType = "Parabolic" Then
                                ' This cast holds because CurveType is Parabolic only when the
                                ' constructor's TypeOf test matched the parabolic interface.
                                Dim qlocal_CurveK As Autodesk.AECC.Interop.Land.AeccProfilePVICurveParabolic = qGL_LsPVI_E(i_row).StObj
                                Try
                                    qlocal_CurveK.K = qGL_LsPVI_E(i_row).HT(qGL_PVIFlags(qGL_PVIFlagsToEdit(i_Col)))(0)
                                Catch ex As Exception
                                    MsgBox("K Value out is of range")
                                End Try
                                qGL_Profile.Update()
                            End If
                        ' Curve length is written through the interface that matches the PVI's
                        ' curve type. A Line PVI has no branch here, so a length edit on it is not
                        ' applied.
                        Case "PROFILE_CURVE_LENGTH"
                            Select Case qGL_LsPVI_E(i_row).CurveType
                                Case "Asymmetric"
                                    Dim qlocal_CurveParam As Autodesk.AECC.Interop.Land.AeccProfilePVICurveAsymmetric = qGL_LsPVI_E(i_row).StObj
                                    Try
                                        qlocal_CurveParam.CurveLength = qGL_LsPVI_E(i_row).HT(qGL_PVIFlags(qGL_PVIFlagsToEdit(i_Col)))(0)
                                    Catch ex As Exception
                                        MsgBox("Curve Length Value is out of range")
                                    End Try
                                    qGL_Profile.Update()
                                Case "Parabolic"
                                    Dim qlocal_CurveParam As Autodesk.AECC.Interop.Land.AeccProfilePVICurveParabolic = qGL_LsPVI_E(i_row).StObj
                                    Try
                                        qlocal_CurveParam.CurveLength = qGL_LsPVI_E(i_row).HT(qGL_PVIFlags(qGL_PVIFlagsToEdit(i_Col)))(0)
                                    Catch ex As Exception
                                        MsgBox("Curve Length Value is out of range")
                                    End Try
                                    qGL_Profile.Update()
                                Case "Circular"
                                    Dim qlocal_CurveParam As Autodesk.AECC.Interop.Land.AeccProfilePVICurveCircular = qGL_LsPVI_E(i_row).StObj
                                    Try
                                        qlocal_CurveParam.CurveLength = qGL_LsPVI_E(i_row).HT(qGL_PVIFlags(qGL_PVIFlagsToEdit(i_Col)))(0)
                                    Catch ex As Exception
                                        MsgBox("Curve Length Value is out of range")
                                    End Try
                                    qGL_Profile.Update()
                                Case "Curve"
                                    Dim qlocal_CurveParam As Autodesk.AECC.Interop.Land.AeccProfilePVICurve = qGL_LsPVI_E(i_row).StObj
                                    Try
                                        qlocal_CurveParam.CurveLength = qGL_LsPVI_E(i_row).HT(qGL_PVIFlags(qGL_PVIFlagsToEdit(i_Col)))(0)
                                    Catch ex As Exception
                                        MsgBox("Curve Length Value is out of range")
                                    End Try
                                    qGL_Profile.Update()
                            End Select
                    End Select
                End If
            Next
        Next
        ' After the Update calls the profile may have recomputed grades, K values and curve
        ' lengths, so the wrappers and the grid are rebuilt from the profile instead of from the
        ' edited text.
        qF_ReFullUp_qGL_LsPVI()
        qF_RefillGrid()
    End Sub

    ''' <summary>
    ''' Picks a profile and builds one wrapper per PVI in both shared lists; station numbers start
    ''' at 1 because the constructor stores LoopCounter plus 1. If the pick yields no profile, the
    ''' shared state is cleared instead. The method appends without clearing, so the lists have to
    ''' be empty beforehand; qF_Clean_qProfileChange empties them on close and cancel.
    ''' </summary>
    Sub qF_FullUp_qGL_LsPVI()
        qGL_Profile = qF_PickProfile()
        If qGL_Profile Is Nothing Then
            qF_Clean_qProfileChange()
            Exit Sub
        End If
        Dim qLocal_PVIs As AeccProfilePVIs = qGL_Profile.PVIs
        Dim qLocal_PVI As AeccProfilePVI
        qGL_MaxNoStaion = qLocal_PVIs.Count - 1
        For j = 0 To qGL_MaxNoStaion
            qLocal_PVI = qLocal_PVIs.Item(j)
            ' Two separate wrappers are built over the same COM PVI. Editing the Hashtables of one
            ' list does not touch the other list, but both wrappers refer to the same PVI object.
            qGL_LsPVI.Add(New qCL_PVIst(qLocal_PVI, j))
            qGL_LsPVI_E.Add(New qCL_PVIst(qLocal_PVI, j))
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds only the working list from the current PVI collection after the profile has
    ''' changed; qGL_LsPVI keeps its original wrappers. The old wrappers' Hashtables are cleared
    ''' first. qGL_MaxNoStaion is recomputed because adds and deletes change the PVI count.
    ''' </summary>
    Sub qF_ReFullUp_qGL_LsPVI()
        For i = 0 To qGL_LsPVI_E.Count - 1
            qGL_LsPVI_E(i).HT.Clear()
        Next
        qGL_LsPVI_E.Clear()
        Dim qLocal_PVIs As AeccProfilePVIs = qGL_Profile.PVIs
        Dim qLocal_PVI As AeccProfilePVI
        qGL_MaxNoStaion = qLocal_PVIs.Count - 1
        For j = 0 To qGL_MaxNoStaion
            qLocal_PVI = qLocal_PVIs.Item(j)
            qGL_LsPVI_E.Add(New qCL_PVIst(qLocal_PVI, j))
        Next
    End Sub
    ''' <summary>
    ''' Prompts until the user picks an entity whose DXF class is AECC_PROFILE, or ends the prompt
    ''' with Esc or a right click. The picked ObjectId is matched to a COM profile by comparing the
    ''' COM Handle string with the hexadecimal text of the database handle. If no enumerated profile
    ''' matches, Nothing is returned. The function also returns Nothing at once when the Civil 3D
    ''' COM application cannot be obtained.
    ''' </summary>
    Function qF_PickProfile() As Autodesk.AECC.Interop.Land.AeccProfile
        Dim q_Profile As Autodesk.AECC.Interop.Land.AeccProfile = Nothing
        Dim Res As PromptEntityResult
        Dim WorkLoop As Boolean = True
        If Civil3DObtained() = False Then
            Return q_Profile
        End If
        While WorkLoop
            Try
                Res = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.GetEntity(
                "" + vbCrLf + "Pick Profile or Esc or right Click to Quit")
                ' Any status other than OK, such as a cancel, ends the loop and leaves the result
                ' Nothing.
                If (Res.Status = PromptStatus.OK) Then
                    If Res.ObjectId.ObjectClass.DxfName = "AECC_PROFILE" Then
                        qGL_PickedPoint = Res.PickedPoint
                        ' The loop is ended before the lookup, so an exception raised while
                        ' matching shows its text in the Catch and still ends picking.
                        WorkLoop = False
                        Using ltr As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction
                            Dim dbo As DBObject = ltr.GetObject(Res.ObjectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                            Dim qLocal_Profile As New List(Of AeccProfile)
                            ' When the drawing has no profiles, q_FindAllProfiles returns Nothing,
                            ' so reading Count throws here and the Catch below shows the exception
                            ' text.
                            qLocal_Profile = q_FindAllProfiles()
                            If qLocal_Profile.Count > 0 Then
                                For qProf_i As Integer = 0 To qLocal_Profile.Count - 1
                                    ' Hex gives uppercase hexadecimal digits without leading
                                    ' zeros, so a match depends on the COM Handle string using the
                                    ' same form.
                                    If qLocal_Profile(qProf_i).Handle = Hex(dbo.Handle.Value) Then
                                        q_Profile = qLocal_Profile(qProf_i)
                                    End If
                                Next
                            End If
                            dbo.Dispose()
                            ltr.Dispose()
                        End Using
                    Else
                        ' A wrong entity keeps the loop running so the user can pick again.
                        MsgBox("This is not a Profile" + vbCrLf + "Please try again" + vbCrLf + "Or press right click for quit")
                    End If
                Else
                    WorkLoop = False
                End If
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
        End While

        Res = Nothing
        qF_PickProfile = q_Profile
    End Function
    ''' <summary>
    ''' Fetches the Civil 3D COM application from ceApp and caches its active document and database
    ''' in the instance fields that q_FindAllProfiles reads. Returns False after a message when the
    ''' application is Nothing.
    ''' </summary>
    Function Civil3DObtained() As Boolean
        Dim oCivil3D3DApp As AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        g_oCivil3D = ceApp.AeccCOMApp
        If g_oCivil3D Is Nothing Then
            MsgBox("Error creating AeccXUiLand.AeccApplication.6.0, exit.")
            Civil3DObtained = False
            Exit Function
        End If
        g_oCivil3DDoc = g_oCivil3D.ActiveDocument
        g_oCivil3DDb = CType(g_oCivil3D.ActiveDocument, IAcadDocument).Database
        Civil3DObtained = True
    End Function
    ''' <summary>
    ''' Collects every profile under each site's alignments first, then under the document's
    ''' siteless alignments. Returns Nothing, not an empty list, when no profiles are found or when
    ''' any COM call throws, so callers have to check for Nothing before using Count or For Each.
    ''' </summary>
    Function q_FindAllProfiles() As List(Of AeccProfile)
        Try
            Dim qLocal_AeccSites As AeccSites = g_oCivil3DDb.Sites
            Dim qLocal_AeccAlignments As AeccAlignments
            Dim qLocal_AeccProfiles As AeccProfiles
            Dim qLocaL_LsProfiles As New List(Of AeccProfile)
            Dim qLocal_AeccAlignmentSiteless As AeccAlignmentsSiteless
            If qLocal_AeccSites.Count > 0 Then
                For i = 0 To qLocal_AeccSites.Count - 1
                    qLocal_AeccAlignments = qLocal_AeccSites.Item(i).Alignments
                    If qLocal_AeccAlignments.Count > 0 Then
                        For j = 0 To qLocal_AeccAlignments.Count - 1
                            qLocal_AeccProfiles = qLocal_AeccAlignments.Item(j).Profiles
                            If qLocal_AeccProfiles.Count > 0 Then
                                For p = 0 To qLocal_AeccProfiles.Count - 1
                                    qLocaL_LsProfiles.Add(qLocal_AeccProfiles.Item(p))
                                Next
                            End If
                        Next
                    End If
                Next
            End If
            ' Siteless alignments come from the document, not from the database object used for
            ' sites.
            qLocal_AeccAlignmentSiteless = g_oCivil3DDoc.AlignmentsSiteless
            If qLocal_AeccAlignmentSiteless.Count > 0 Then
                For i = 0 To qLocal_AeccAlignmentSiteless.Count - 1
                    qLocal_AeccProfiles = qLocal_AeccAlignmentSiteless.Item(i).Profiles
                    If qLocal_AeccProfiles.Count > 0 Then
                        For p = 0 To qLocal_AeccProfiles.Count - 1
                            qLocaL_LsProfiles.Add(qLocal_AeccProfiles.Item(p))
                        Next
                    End If
                Next
            End If
            If qLocaL_LsProfiles.Count = 0 Then
                Return Nothing
            Else
                Return qLocaL_LsProfiles
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Fills the lowercase grid flag list and clears the unit suffix. It has to run before any
    ''' qCL_PVIst is built, because the setters read qGL_UnitSuffix at construction time; otherwise
    ''' the default apostrophe would be appended to stations, elevations and lengths.
    ''' </summary>
    Sub qF_VarInit()
        qGL_GridFlags.Add("no") '0
        qGL_GridFlags.Add("pvi_station") '1
        qGL_GridFlags.Add("pvi_elevation") '2
        qGL_GridFlags.Add("grade_in")
        qGL_GridFlags.Add("grade_out")
        qGL_GridFlags.Add("a_grade_change")
        qGL_GridFlags.Add("profile_curve_type")
        qGL_GridFlags.Add("profile_curve_length")
        qGL_GridFlags.Add("k_value")
        qGL_GridFlags.Add("curve_radius") '9
        qGL_GridFlags.Add("asymmetric_length_1")
        qGL_GridFlags.Add("asymmetric_length_2")
        qGL_UnitSuffix = ""
    End Sub
    ''' <summary>
    ''' Closing the form by any means releases the COM references and empties the shared lists.
    ''' </summary>
    Private Sub qProfileChange_FormClosed(
                    sender As Object, e As System.Windows.Forms.FormClosedEventArgs) _
                    Handles Me.FormClosed
        qF_Clean_qProfileChange()
    End Sub

    ''' <summary>
    ''' Redraws every grid row from the working list. For each wrapper, a string array sized to the
    ''' column count is filled at position j with the display text of flag j. The grid therefore
    ''' needs at least as many columns as qGL_PVIFlags has entries, and row i is always wrapper i.
    ''' </summary>
    Private Sub qF_RefillGrid()
        ProfileDataGridView.Rows.Clear()
        For i = 0 To qGL_LsPVI_E.Count - 1
            ' A VB array bound is the last index, so this gives one slot per column.
            Dim qLocal_StringToGrid(ProfileDataGridView.Columns.Count - 1) As String
            For j = 0 To qGL_PVIFlags.Count - 1
                ' Display text EMPTY becomes a blank cell. The update handler reads a blank cell
                ' back as an empty string or as EMPTY, and neither triggers a write when the
                ' stored text is EMPTY.
                If qGL_LsPVI_E(i).HT(qGL_PVIFlags(j))(1) <> "EMPTY" Then
                    qLocal_StringToGrid(j) = qGL_LsPVI_E(i).HT(qGL_PVIFlags(j))(1)
                Else
                    qLocal_StringToGrid(j) = ""
                End If
            Next
            ProfileDataGridView.Rows.Insert(i, qLocal_StringToGrid)
        Next
    End Sub

    ''' <summary>
    ''' Resets everything a session holds: each wrapper's Hashtable and COM reference, both lists,
    ''' the profile, the Civil 3D objects, the pick point and view, and the flag lists. qGL_PVIFlags
    ''' and qGL_PVIFlagsToEdit are refilled only by the Load handler, and qGL_GridFlags only by
    ''' qF_VarInit. A suffix of Nothing still concatenates as an empty string in VB.
    ''' </summary>
    Sub qF_Clean_qProfileChange()
        For qF_CPI_i = 0 To qGL_LsPVI.Count - 1
            qGL_LsPVI(qF_CPI_i).HT.Clear()
            qGL_LsPVI(qF_CPI_i).StObj = Nothing
        Next
        For qF_CPI_i = 0 To qGL_LsPVI_E.Count - 1
            qGL_LsPVI_E(qF_CPI_i).HT.Clear()
            qGL_LsPVI_E(qF_CPI_i).StObj = Nothing
        Next
        qGL_LsPVI.Clear()
        qGL_LsPVI_E.Clear()
        qGL_MaxNoStaion = 0
        qGL_UnitSuffix = Nothing
        qGL_Profile = Nothing
        qGL_PVIFlags.Clear()
        qGL_GridFlags.Clear()
        qGL_PVIFlagsToEdit.Clear()
        g_oCivil3D = Nothing
        g_oCivil3DDoc = Nothing
        g_oCivil3DDb = Nothing
        qGL_ProfileImp = Nothing
        qGL_PickedPoint = Nothing
        qGL_ProfileView = Nothing
    End Sub
    ''' <summary>
    ''' Wraps one PVI and its display data. HT maps each key in qGL_PVIFlags to a three-element
    ''' ArrayList: index 0 holds the raw value read from the PVI or the text EMPTY, index 1 the text
    ''' shown in the grid, and index 2 a status string supplied by the constructor. StObj is the
    ''' live COM PVI that edits are written to.
    ''' </summary>
    Class qCL_PVIst
        Public StObj As Autodesk.AECC.Interop.Land.AeccProfilePVI
        Public StNo As Integer
        Public StNoStatus As String
        Public StNoOriginal As Integer
        Public CurveType As String
        Public HT As New Hashtable
        ''' <summary>
        ''' Classifies the PVI by the first TypeOf test that matches, going from asymmetric,
        ''' parabolic, circular and general curve down to a plain PVI. It records the kind in
        ''' CurveType and fills one Hashtable entry per column. Each property read has its own Try,
        ''' so an ArgumentException from one property stores EMPTY for that column while the rest
        ''' still load. A PVI that matches none of the tests shows a message and leaves HT without
        ''' entries.
        ''' </summary>
        Sub New(ByVal CurrentCurve As Autodesk.AECC.Interop.Land.AeccProfilePVI, LoopCounter As Integer)
            ' StNo is the 1-based station number shown in the No column; LoopCounter is the
            ' zero-based PVI index.
            StNo = LoopCounter + 1
            StNoOriginal = LoopCounter + 1
            StNoStatus = "NonDel"
            StObj = CurrentCurve
            ' One scratch ArrayList is reused. Each setter copies the two items into a new list,
            ' and Clear resets the scratch list for the next column.
            Dim qLocal_arr As New ArrayList
            If TypeOf StObj Is AeccProfilePVICurveAsymmetric Then
                Dim qLocal_Curve As AeccProfilePVICurveAsymmetric = StObj
                CurveType = "Asymmetric"
                SetNo(StNo, "Enable")
                Try
                    qLocal_arr.Add(qLocal_Curve.Station)
                    qLocal_arr.Add("Enable")
                    SetPVIStation(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Disabled")
                    SetPVIStation(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
                Try
                    qLocal_arr.Add(qLocal_Curve.Elevation)
                    qLocal_arr.Add("Enable")
                    SetPVIElevation(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Disabled")
                    SetPVIElevation(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
                Try
                    qLocal_arr.Add(qLocal_Curve.GradeIn)
                    qLocal_arr.Add("Enable")
                    SetGradeIn(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Disabled")
                    SetGradeIn(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
                Try
                    qLocal_arr.Add(qLocal_Curve.GradeOut)
                    qLocal_arr.Add("Enable")
                    SetGradeOut(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Disabled")
                    SetGradeOut(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
                ' Grade change is computed from the GRADE_IN and GRADE_OUT entries already in HT,
                ' so it must follow SetGradeIn and SetGradeOut.
                SetGradeChange("Disabled")
                Try
                    qLocal_arr.Add(qLocal_Curve.VerticalCurveType)
                    qLocal_arr.Add("Disable")
                    SetProfileCurveType(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Disabled")
                    SetProfileCurveType(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
                Try
                    qLocal_arr.Add(qLocal_Curve.CurveLength)
                    qLocal_arr.Add("Disable")
                    SetProfileCurveLength(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Disabled")
                    SetProfileCurveLength(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
                ' K is not read from an asymmetric curve. The Calculate marker makes
                ' SetProfileKValue derive K from the curve length and grades already stored, which
                ' is why this call comes after SetProfileCurveLength.
                qLocal_arr.Add("Calculate")
                qLocal_arr.Add("Disable")
                SetProfileKValue(qLocal_arr)
                qLocal_arr.Clear()
                ' Radius is not read for an asymmetric curve, so its column stays blank.
                qLocal_arr.Add("EMPTY")
                qLocal_arr.Add("Enable")
                SetProfileCurveRaduis(qLocal_arr)
                qLocal_arr.Clear()
                Try
                    qLocal_arr.Add(qLocal_Curve.VerticalLength1)
                    qLocal_arr.Add("Disable")
                    SetProfileAsymmetricLength1(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Disabled")
                    SetProfileAsymmetricLength1(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
                Try
                    qLocal_arr.Add(qLocal_Curve.VerticalLength2)
                    qLocal_arr.Add("Disable")
                    SetProfileAsymmetricLength2(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Disabled")
                    SetProfileAsymmetricLength2(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
            ElseIf TypeOf StObj Is AeccProfilePVICurveParabolic Then
                ' Parabolic curves are the only kind whose K is read directly, and the only kind
                ' whose K cell the update handler writes back.
                Dim qLocal_Curve As AeccProfilePVICurveParabolic = StObj
                CurveType = "Parabolic"
                SetNo(StNo, "Enable")
                Try
                    qLocal_arr.Add(qLocal_Curve.Station)
                    qLocal_arr.Add("Enable")
                    SetPVIStation(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Disabled")
                    SetPVIStation(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
                Try
                    qLocal_arr.Add(qLocal_Curve.Elevation)
                    qLocal_arr.Add("Enable")
                    SetPVIElevation(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Disabled")
                    SetPVIElevation(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
                Try
                    qLocal_arr.Add(qLocal_Curve.GradeIn)
                    qLocal_arr.Add("Enable")
                    SetGradeIn(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Disabled")
                    SetGradeIn(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
                Try
                    qLocal_arr.Add(qLocal_Curve.GradeOut)
                    qLocal_arr.Add("Enable")
                    SetGradeOut(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Disabled")
                    SetGradeOut(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
                SetGradeChange("Disabled")
                Try
                    qLocal_arr.Add(qLocal_Curve.VerticalCurveType)
                    qLocal_arr.Add("Disable")
                    SetProfileCurveType(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Disabled")
                    SetProfileCurveType(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
                Try
                    qLocal_arr.Add(qLocal_Curve.CurveLength)
                    qLocal_arr.Add("Disable")
                    SetProfileCurveLength(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Disabled")
                    SetProfileCurveLength(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
                Try
                    qLocal_arr.Add(qLocal_Curve.K)
                    qLocal_arr.Add("Enable")
                    SetProfileKValue(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Enable")
                    SetProfileKValue(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
                Try
                    qLocal_arr.Add(qLocal_Curve.Radius)
                    qLocal_arr.Add("Enable")
                    SetProfileCurveRaduis(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Enable")
                    SetProfileCurveRaduis(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
                ' Asymmetric lengths do not apply to this kind of curve and are stored as EMPTY.
                qLocal_arr.Add("EMPTY")
                qLocal_arr.Add("Disabled")
                SetProfileAsymmetricLength1(qLocal_arr)
                qLocal_arr.Clear()
                qLocal_arr.Add("EMPTY")
                qLocal_arr.Add("Disabled")
                SetProfileAsymmetricLength2(qLocal_arr)
                qLocal_arr.Clear()
            ElseIf TypeOf StObj Is AeccProfilePVICurveCircular Then
                Dim qLocal_Curve As AeccProfilePVICurveCircular = StObj
                ' Circular curves read their radius, and K is derived through Calculate as in the
                ' asymmetric case.
                CurveType = "Circular"
                SetNo(StNo, "Enable")
                Try
                    qLocal_arr.Add(qLocal_Curve.Station)
                    qLocal_arr.Add("Enable")
                    SetPVIStation(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Disabled")
                    SetPVIStation(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
                Try
                    qLocal_arr.Add(qLocal_Curve.Elevation)
                    qLocal_arr.Add("Enable")
                    SetPVIElevation(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Disabled")
                    SetPVIElevation(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
                Try
                    qLocal_arr.Add(qLocal_Curve.GradeIn)
                    qLocal_arr.Add("Enable")
                    SetGradeIn(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Disabled")
                    SetGradeIn(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
                Try
                    qLocal_arr.Add(qLocal_Curve.GradeOut)
                    qLocal_arr.Add("Enable")
                    SetGradeOut(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Disabled")
                    SetGradeOut(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
                SetGradeChange("Disabled")
                Try
                    qLocal_arr.Add(qLocal_Curve.VerticalCurveType)
                    qLocal_arr.Add("Disable")
                    SetProfileCurveType(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Disabled")
                    SetProfileCurveType(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
                Try
                    qLocal_arr.Add(qLocal_Curve.CurveLength)
                    qLocal_arr.Add("Disable")
                    SetProfileCurveLength(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Disabled")
                    SetProfileCurveLength(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
                qLocal_arr.Add("Calculate")
                qLocal_arr.Add("Disable")
                SetProfileKValue(qLocal_arr)
                qLocal_arr.Clear()
                Try
                    qLocal_arr.Add(qLocal_Curve.Radius)
                    qLocal_arr.Add("Enable")
                    SetProfileCurveRaduis(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Enable")
                    SetProfileCurveRaduis(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
                qLocal_arr.Add("EMPTY")
                qLocal_arr.Add("Disabled")
                SetProfileAsymmetricLength1(qLocal_arr)
                qLocal_arr.Clear()
                qLocal_arr.Add("EMPTY")
                qLocal_arr.Add("Disabled")
                SetProfileAsymmetricLength2(qLocal_arr)
                qLocal_arr.Clear()
            ElseIf TypeOf StObj Is AeccProfilePVICurve Then
                Dim qLocal_Curve As AeccProfilePVICurve = StObj
                ' General curves read only station, elevation, grades, curve type and length.
                ' Radius and the asymmetric lengths stay blank, and K is derived.
                CurveType = "Curve"
                SetNo(StNo, "Enable")
                Try
                    qLocal_arr.Add(qLocal_Curve.Station)
                    qLocal_arr.Add("Enable")
                    SetPVIStation(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Disabled")
                    SetPVIStation(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
                Try
                    qLocal_arr.Add(qLocal_Curve.Elevation)
                    qLocal_arr.Add("Enable")
                    SetPVIElevation(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Disabled")
                    SetPVIElevation(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
                Try
                    qLocal_arr.Add(qLocal_Curve.GradeIn)
                    qLocal_arr.Add("Enable")
                    SetGradeIn(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Disabled")
                    SetGradeIn(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
                Try
                    qLocal_arr.Add(qLocal_Curve.GradeOut)
                    qLocal_arr.Add("Enable")
                    SetGradeOut(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Disabled")
                    SetGradeOut(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
                SetGradeChange("Disabled")
                Try
                    qLocal_arr.Add(qLocal_Curve.VerticalCurveType)
                    qLocal_arr.Add("Disable")
                    SetProfileCurveType(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Disabled")
                    SetProfileCurveType(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
                Try
                    qLocal_arr.Add(qLocal_Curve.CurveLength)
                    qLocal_arr.Add("Disable")
                    SetProfileCurveLength(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Disabled")
                    SetProfileCurveLength(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
                qLocal_arr.Add("Calculate")
                qLocal_arr.Add("Disable")
                SetProfileKValue(qLocal_arr)
                qLocal_arr.Clear()
                qLocal_arr.Add("EMPTY")
                qLocal_arr.Add("Enable")
                SetProfileCurveRaduis(qLocal_arr)
                qLocal_arr.Clear()
                qLocal_arr.Add("EMPTY")
                qLocal_arr.Add("Disabled")
                SetProfileAsymmetricLength1(qLocal_arr)
                qLocal_arr.Clear()
                qLocal_arr.Add("EMPTY")
                qLocal_arr.Add("Disabled")
                SetProfileAsymmetricLength2(qLocal_arr)
                qLocal_arr.Clear()
            ElseIf TypeOf StObj Is AeccProfilePVI Then
                Dim qLocal_Curve As AeccProfilePVI = StObj
                ' A plain PVI has no curve, so curve type and length are EMPTY. The Calculate
                ' marker then finds no Double length, and K is stored as EMPTY as well.
                CurveType = "Line"
                SetNo(StNo, "Enable")
                Try
                    qLocal_arr.Add(qLocal_Curve.Station)
                    qLocal_arr.Add("Enable")
                    SetPVIStation(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Disabled")
                    SetPVIStation(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
                Try
                    qLocal_arr.Add(qLocal_Curve.Elevation)
                    qLocal_arr.Add("Enable")
                    SetPVIElevation(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Disabled")
                    SetPVIElevation(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
                Try
                    qLocal_arr.Add(qLocal_Curve.GradeIn)
                    qLocal_arr.Add("Enable")
                    SetGradeIn(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Disabled")
                    SetGradeIn(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
                Try
                    qLocal_arr.Add(qLocal_Curve.GradeOut)
                    qLocal_arr.Add("Enable")
                    SetGradeOut(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Disabled")
                    SetGradeOut(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
                SetGradeChange("Disabled")
                qLocal_arr.Add("EMPTY")
                qLocal_arr.Add("Disable")
                SetProfileCurveType(qLocal_arr)
                qLocal_arr.Clear()
                Try
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Disable")
                    SetProfileCurveLength(qLocal_arr)
                    qLocal_arr.Clear()
                Catch ex As ArgumentException
                    qLocal_arr.Add("EMPTY")
                    qLocal_arr.Add("Disabled")
                    SetProfileCurveLength(qLocal_arr)
                    qLocal_arr.Clear()
                End Try
                qLocal_arr.Add("Calculate")
                qLocal_arr.Add("Disable")
                SetProfileKValue(qLocal_arr)
                qLocal_arr.Clear()
                qLocal_arr.Add("EMPTY")
                qLocal_arr.Add("Enable")
                SetProfileCurveRaduis(qLocal_arr)
                qLocal_arr.Clear()
                qLocal_arr.Add("EMPTY")
                qLocal_arr.Add("Disabled")
                SetProfileAsymmetricLength1(qLocal_arr)
                qLocal_arr.Clear()
                qLocal_arr.Add("EMPTY")
                qLocal_arr.Add("Disabled")
                SetProfileAsymmetricLength2(qLocal_arr)
                qLocal_arr.Clear()
            Else
                MsgBox("Unkown type of PVI station")
            End If
        End Sub
        ''' <summary>
        ''' The entry is built from StNo, both as an integer and as text, followed by the status.
        ''' </summary>
        Sub SetNo(i As Integer, status As String)
            Dim qLocal_HashElem As New ArrayList
            qLocal_HashElem.Clear()
            qLocal_HashElem.Add(StNo)
            qLocal_HashElem.Add(StNo.ToString())
            qLocal_HashElem.Add(status)
            HT.Add("No", qLocal_HashElem)
        End Sub
        ''' <summary>
        ''' When the raw value is a Double, the station is formatted with two decimals (1234.5
        ''' becomes 1234.50), passed through PVI_Station_Convert, and given the unit suffix. Any
        ''' other value, such as the marker from a failed read, stores EMPTY in both value slots.
        ''' </summary>
        Sub SetPVIStation(arr As ArrayList)
            Dim qLocal_HashElem As New ArrayList
            qLocal_HashElem.Clear()
            If TypeOf arr(0) Is Double Then
                Dim qLocal_OrigVal As String = String.Format("{0:0.00}", arr(0))
                qLocal_HashElem.Add(arr(0))
                qLocal_HashElem.Add(PVI_Station_Convert(qLocal_OrigVal, 2) + qGL_UnitSuffix)
                qLocal_HashElem.Add(arr(1))
            Else
                qLocal_HashElem.Add("EMPTY")
                qLocal_HashElem.Add("EMPTY")
                qLocal_HashElem.Add(arr(1))
            End If
            HT.Add("PVI_STATION", qLocal_HashElem)
        End Sub
        ''' <summary>
        ''' Elevation text is cut, not rounded, to three decimals by RoundPrecStrByN; for example,
        ''' 105.12789 shows as 105.127.
        ''' </summary>
        Sub SetPVIElevation(arr As ArrayList)
            Dim qLocal_HashElem As New ArrayList
            qLocal_HashElem.Clear()
            If TypeOf arr(0) Is Double Then
                qLocal_HashElem.Add(arr(0)) 'Original value For data grid
                qLocal_HashElem.Add(RoundPrecStrByN(arr(0).ToString, 3) + qGL_UnitSuffix) 'Editted value for data grid
                qLocal_HashElem.Add(arr(1))
            Else
                qLocal_HashElem.Add("EMPTY") 'Original value For data grid
                qLocal_HashElem.Add("EMPTY") 'Editted value for data grid
                qLocal_HashElem.Add(arr(1))
            End If
            HT.Add("PVI_ELEVATION", qLocal_HashElem)
        End Sub
        ''' <summary>
        ''' The grade ratio read from the PVI is multiplied by 100 for display, so 0.5 gives 50 and
        ''' shows as 50.000%. Index 0 keeps the ratio, which SetGradeChange and SetProfileKValue
        ''' use.
        ''' </summary>
        Sub SetGradeIn(arr As ArrayList)
            Dim qLocal_HashElem As New ArrayList
            qLocal_HashElem.Clear()
            If TypeOf arr(0) Is Double Then
                qLocal_HashElem.Add(arr(0)) 'Original value For data grid
                qLocal_HashElem.Add(RoundPrecStrByN(arr(0) * (100.0).ToString, 3) + "%") 'Editted value for data grid
                qLocal_HashElem.Add(arr(1))
            Else
                qLocal_HashElem.Add("EMPTY") 'Original value For data grid
                qLocal_HashElem.Add("EMPTY") 'Editted value for data grid
                qLocal_HashElem.Add(arr(1))
            End If
            HT.Add("GRADE_IN", qLocal_HashElem)
        End Sub
        ''' <summary>
        ''' Handles the outgoing grade in the same way as SetGradeIn.
        ''' </summary>
        Sub SetGradeOut(arr As ArrayList)
            Dim qLocal_HashElem As New ArrayList
            qLocal_HashElem.Clear()
            If TypeOf arr(0) Is Double Then
                qLocal_HashElem.Add(arr(0)) 'Original value For data grid
                qLocal_HashElem.Add(RoundPrecStrByN(arr(0) * (100.0).ToString, 3) + "%") 'Editted value for data grid
                qLocal_HashElem.Add(arr(1))
            Else
                qLocal_HashElem.Add("EMPTY") 'Original value For data grid
                qLocal_HashElem.Add("EMPTY") 'Editted value for data grid
                qLocal_HashElem.Add(arr(1))
            End If
            HT.Add("GRADE_OUT", qLocal_HashElem)
        End Sub
        ''' <summary>
        ''' Grade change is the absolute difference of the stored grade ratios times 100; grades of
        ''' 0.02 in and -0.01 out give 3.000%. It is EMPTY when either grade could not be read.
        ''' </summary>
        Sub SetGradeChange(str As String)
            Dim qLocal_HashElem As New ArrayList
            qLocal_HashElem.Clear()
            If TypeOf HT("GRADE_IN")(0) Is Double And TypeOf HT("GRADE_OUT")(0) Is Double Then
                Dim qLocal_GradeChange As Double = Math.Abs(HT("GRADE_OUT")(0) - HT("GRADE_IN")(0)) * (100.0)
                qLocal_HashElem.Add(qLocal_GradeChange) 'Original value For data grid
                qLocal_HashElem.Add(RoundPrecStrByN(qLocal_GradeChange.ToString, 3) + "%") 'Editted value for data grid
                qLocal_HashElem.Add(str)
            Else
                qLocal_HashElem.Add("EMPTY") 'Original value For data grid
                qLocal_HashElem.Add("EMPTY") 'Editted value for data grid
                qLocal_HashElem.Add(str)
            End If
            HT.Add("GRADE_CHANGE", qLocal_HashElem)
        End Sub
        ''' <summary>
        ''' Only enum values whose text is aeccCrest or aeccSag are shown, as Crest and Sag. Any
        ''' other enum value, or the EMPTY marker, stores EMPTY.
        ''' </summary>
        Sub SetProfileCurveType(arr As ArrayList)
            Dim qLocal_HashElem As New ArrayList
            qLocal_HashElem.Clear()
            If TypeOf arr(0) Is Autodesk.AECC.Interop.Land.AeccProfileVerticalCurveType Then
                If arr(0).ToString = "aeccCrest" Then
                    qLocal_HashElem.Add(arr(0))
                    qLocal_HashElem.Add("Crest")
                    qLocal_HashElem.Add(arr(1))
                ElseIf arr(0).ToString = "aeccSag" Then
                    qLocal_HashElem.Add(arr(0))
                    qLocal_HashElem.Add("Sag")
                    qLocal_HashElem.Add(arr(1))
                Else
                    qLocal_HashElem.Add("EMPTY")
                    qLocal_HashElem.Add("EMPTY")
                    qLocal_HashElem.Add(arr(1))
                End If
            Else
                qLocal_HashElem.Add("EMPTY")
                qLocal_HashElem.Add("EMPTY")
                qLocal_HashElem.Add(arr(1))
            End If
            HT.Add("PROFILE_CURVE_TYPE", qLocal_HashElem)
        End Sub
        ''' <summary>
        ''' Curve length text keeps four decimals, cut rather than rounded.
        ''' </summary>
        Sub SetProfileCurveLength(arr As ArrayList)
            Dim qLocal_HashElem As New ArrayList
            qLocal_HashElem.Clear()
            If TypeOf arr(0) Is Double Then
                qLocal_HashElem.Add(arr(0)) 'Original value For data grid
                qLocal_HashElem.Add(RoundPrecStrByN(arr(0).ToString, 4) + qGL_UnitSuffix) 'Editted value for data grid
                qLocal_HashElem.Add(arr(1)) 'Flag Value For data grid
            Else
                qLocal_HashElem.Add("EMPTY") 'Original value For data grid
                qLocal_HashElem.Add("EMPTY") 'Editted value for data grid
                qLocal_HashElem.Add(arr(1)) 'Flag Value For data grid
            End If
            HT.Add("PROFILE_CURVE_LENGTH", qLocal_HashElem)
        End Sub
        ''' <summary>
        ''' A Double is stored as read. The string Calculate derives K as the curve length divided
        ''' by the absolute grade difference, divided again by 100: length 100 with grades 0.02 and
        ''' -0.01 gives 100 / 0.03 / 100, about 33.3333. This needs GRADE_IN, GRADE_OUT and
        ''' PROFILE_CURVE_LENGTH already in HT, and K is EMPTY if any of them is not a Double. Equal
        ''' grades make the divisor zero, which in Double arithmetic gives an infinite value instead
        ''' of an exception.
        ''' </summary>
        Sub SetProfileKValue(arr As ArrayList)
            Dim qLocal_HashElem As New ArrayList
            qLocal_HashElem.Clear()
            If TypeOf arr(0) Is Double Then
                qLocal_HashElem.Add(arr(0)) 'Original value For data grid
                qLocal_HashElem.Add(RoundPrecStrByN(arr(0).ToString, 4)) 'Editted value for data grid
                qLocal_HashElem.Add(arr(1)) 'Flag Value For Visible fill grid
            ElseIf TypeOf (arr(0)) Is String Then
                ' Any string other than Calculate, and any value that is neither a Double nor a
                ' string, is stored as EMPTY.
                If "Calculate" = arr(0) Then
                    If TypeOf HT("GRADE_IN")(0) Is Double And TypeOf HT("GRADE_OUT")(0) Is Double And TypeOf HT("PROFILE_CURVE_LENGTH")(0) Is Double Then
                        Dim qLocal_CurveK As Double = (HT("PROFILE_CURVE_LENGTH")(0) / Math.Abs(HT("GRADE_IN")(0) - HT("GRADE_OUT")(0))) / (100.0)
                        qLocal_HashElem.Add(qLocal_CurveK) 'Original value For data grid
                        qLocal_HashElem.Add(RoundPrecStrByN(qLocal_CurveK, 4)) 'Editted value for data grid
                        qLocal_HashElem.Add(arr(1)) 'Flag Value For Visible fill grid
                    Else
                        qLocal_HashElem.Add("EMPTY") 'Original value For data grid
                        qLocal_HashElem.Add("EMPTY") 'Editted value for data grid
                        qLocal_HashElem.Add(arr(1)) 'Flag Value For Visible fill grid
                    End If
                Else
                    qLocal_HashElem.Add("EMPTY") 'Original value For data grid
                    qLocal_HashElem.Add("EMPTY") 'Editted value for data grid
                    qLocal_HashElem.Add(arr(1)) 'Flag Value For Visible fill grid
                End If
            Else
                qLocal_HashElem.Add("EMPTY") 'Original value For data grid
                qLocal_HashElem.Add("EMPTY") 'Editted value for data grid
                qLocal_HashElem.Add(arr(1)) 'Flag Value For Visible fill grid
            End If
            HT.Add("K_VALUE", qLocal_HashElem)
        End Sub
        ''' <summary>
        ''' Radius is shown with four decimals and the unit suffix, and is EMPTY when it was not
        ''' read.
        ''' </summary>
        Sub SetProfileCurveRaduis(arr As ArrayList)
            Dim qLocal_HashElem As New ArrayList
            qLocal_HashElem.Clear()
            If TypeOf arr(0) Is Double Then
                qLocal_HashElem.Add(arr(0)) 'Original value For data grid
                qLocal_HashElem.Add(RoundPrecStrByN(arr(0).ToString, 4) + qGL_UnitSuffix) 'Editted value for data grid
                qLocal_HashElem.Add(arr(1)) 'Flag Value For Visible fill grid
            Else
                qLocal_HashElem.Add("EMPTY") 'Original value For data grid
                qLocal_HashElem.Add("EMPTY") 'Editted value for data grid
                qLocal_HashElem.Add(arr(1)) 'Flag Value For Visible fill grid
            End If
            HT.Add("CURVE_RADIUS", qLocal_HashElem)
        End Sub
        ''' <summary>
        ''' The two asymmetric lengths use the keys ASYMETRIC_LENGTH_1 and ASYMETRIC_LENGTH_2,
        ''' spelled exactly as in qGL_PVIFlags so that the grid finds them.
        ''' </summary>
        Sub SetProfileAsymmetricLength1(arr As ArrayList)
            Dim qLocal_HashElem As New ArrayList
            qLocal_HashElem.Clear()
            If TypeOf arr(0) Is Double Then
                qLocal_HashElem.Add(arr(0)) 'Original value For data grid
                qLocal_HashElem.Add(RoundPrecStrByN(arr(0).ToString, 4) + qGL_UnitSuffix) 'Editted value for data grid
                qLocal_HashElem.Add(arr(1)) 'Flag Value For Visible fill grid
            Else
                qLocal_HashElem.Add("EMPTY") 'Original value For data grid
                qLocal_HashElem.Add("EMPTY") 'Editted value for data grid
                qLocal_HashElem.Add(arr(1)) 'Flag Value For Visible fill grid
            End If
            HT.Add("ASYMETRIC_LENGTH_1", qLocal_HashElem)
        End Sub
        Sub SetProfileAsymmetricLength2(arr As ArrayList)
            Dim qLocal_HashElem As New ArrayList
            qLocal_HashElem.Clear()
            If TypeOf arr(0) Is Double Then
                qLocal_HashElem.Add(arr(0)) 'Original value For data grid
                qLocal_HashElem.Add(RoundPrecStrByN(arr(0).ToString, 4) + qGL_UnitSuffix) 'Editted value for data grid
                qLocal_HashElem.Add(arr(1)) 'Flag Value For Visible fill grid
            Else
                qLocal_HashElem.Add("EMPTY") 'Original value For data grid
                qLocal_HashElem.Add("EMPTY") 'Editted value for data grid
                qLocal_HashElem.Add(arr(1)) 'Flag Value For Visible fill grid
            End If
            HT.Add("ASYMETRIC_LENGTH_2", qLocal_HashElem)
        End Sub
    End Class
    ''' <summary>
    ''' Formats station text as hundreds, a plus sign, and the last two integer digits: 1234.56 with
    ''' RoundN 2 gives 12+34.56, and 56.7 gives 0+56.70. Decimals are cut or padded with zeros to
    ''' RoundN places, and text without a period first gets .0000 appended. This happens only when
    ''' qGL_Convert is True; otherwise the input is returned unchanged.
    ''' </summary>
    Shared Function PVI_Station_Convert(q_str As String, RoundN As Integer) As String
        If qGL_Convert = True Then
            If q_str.LastIndexOf(".") < 0 Then
                q_str = q_str + ".0000"
            End If
            Dim qLocal_Hundreds, qLocal_TensOnes, qLocal_Dec As String
            Dim qLocal_StrArr As String() = q_str.Split(".")
            ' Station 1234 splits into 12 and 34. An integer part of two digits or fewer, such as
            ' 56 or 5, has no hundreds and is shown as 0+56 or 0+5.
            If qLocal_StrArr(0).Length > 2 Then
                qLocal_Hundreds = qLocal_StrArr(0).Remove(qLocal_StrArr(0).Length - 2, 2)
                qLocal_TensOnes = qLocal_StrArr(0).Remove(0, qLocal_StrArr(0).Length - 2)
            Else
                qLocal_Hundreds = "0"
                If qLocal_StrArr(0) = "" Then
                    qLocal_TensOnes = "0"
                Else
                    qLocal_TensOnes = qLocal_StrArr(0)
                End If
            End If
            If qLocal_StrArr(1).Length > RoundN Then
                ' Removing from position RoundN drops the extra digits, so 4567 with RoundN 2
                ' becomes 45; this is truncation, not rounding.
                qLocal_Dec = qLocal_StrArr(1).Remove(RoundN, qLocal_StrArr(1).Length - RoundN)
            Else
                qLocal_Dec = qLocal_StrArr(1)
                ' Short decimals are padded with zeros; 7 with RoundN 2 becomes 70.
                For i = 0 To RoundN - qLocal_StrArr(1).Length - 1
                    qLocal_Dec = qLocal_Dec + "0"
                Next
            End If
            PVI_Station_Convert = qLocal_Hundreds + "+" + qLocal_TensOnes + "." + qLocal_Dec
        Else
            PVI_Station_Convert = q_str
        End If
    End Function
    ''' <summary>
    ''' Converts numeric text to a fixed number of decimals by cutting or zero-padding the
    ''' fractional part: 12.34567 with 3 gives 12.345, 7 gives 7.000, and .5 gives 0.500. Unlike
    ''' PVI_Station_Convert, the integer part is kept whole, including any minus sign.
    ''' </summary>
    Shared Function RoundPrecStrByN(q_str As String, RoundN As Integer) As String
        If q_str.LastIndexOf(".") < 0 Then
            q_str = q_str + ".0000"
        End If
        Dim qLocal_TensOnes, qLocal_Dec As String
        Dim qLocal_StrArr As String() = q_str.Split(".")
        ' Text such as .5 has an empty integer part, which is shown as 0.
        If qLocal_StrArr(0) = "" Then
            qLocal_TensOnes = "0"
        Else
            qLocal_TensOnes = qLocal_StrArr(0)
        End If
        If qLocal_StrArr(1).Length > RoundN Then
            qLocal_Dec = qLocal_StrArr(1).Remove(RoundN, qLocal_StrArr(1).Length - RoundN)
        Else
            qLocal_Dec = qLocal_StrArr(1)
            For i = 0 To RoundN - qLocal_StrArr(1).Length - 1
                qLocal_Dec = qLocal_Dec + "0"
            Next
        End If
        RoundPrecStrByN = qLocal_TensOnes + "." + qLocal_Dec
    End Function
    ''' <summary>
    ''' Inserts a PVI between two existing ones chosen by number in a dialog, and repeats the dialog
    ''' while an add fails so the user can adjust the curve values. Number N places the new PVI
    ''' between stations N-1 and N, at their mid station, raised by a fifth of their elevation
    ''' difference: stations 100 and 200 at elevations 10 and 20 give station 150 and elevation 15 +
    ''' 2 = 17. Cancel, success, or an unexpected exception ends the loop.
    ''' </summary>
    Private Sub BTN_AddStation_Click(sender As Object, e As EventArgs) Handles BTN_AddStation.Click
        Dim CurveParamAdded As Boolean = True
        Dim qLocal_StNumberInt As Integer = 0
        While CurveParamAdded = True
            Dim qLocal_Prof As New frmProfileEditAddStation
            qLocal_Prof.btn_OK.DialogResult = System.Windows.Forms.DialogResult.OK
            qLocal_Prof.btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
            ' The highest allowed number equals the PVI count, so the last pair of stations can be
            ' chosen.
            qLocal_Prof.numB_StationNumber.Maximum = qGL_MaxNoStaion + 1
            ' The preset number is the current row index plus one, so the new PVI goes between the
            ' current row and the row above it.
            If ProfileDataGridView.CurrentCell.RowIndex >= 1 Then
                qLocal_Prof.numB_StationNumber.Value = ProfileDataGridView.CurrentCell.RowIndex + 1
            End If
            Try
                If qLocal_Prof.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    qLocal_StNumberInt = Convert.ToInt32(qLocal_Prof.numB_StationNumber.Value)
                    ' With number 1, index N-2 is -1, which throws; the outer Catch shows the
                    ' exception and stops the loop.
                    Dim qLocal_StationIP As Double = (qGL_LsPVI_E(qLocal_StNumberInt - 2).StObj.Station + qGL_LsPVI_E(qLocal_StNumberInt - 1).StObj.Station) / 2
                    Dim qLocal_ElevationIP As Double = ((qGL_LsPVI_E(qLocal_StNumberInt - 2).StObj.Elevation _
                                                        + qGL_LsPVI_E(qLocal_StNumberInt - 1).StObj.Elevation) / 2 _
                                                        + 0.2 * Math.Abs(qGL_LsPVI_E(qLocal_StNumberInt - 2).StObj.Elevation - qGL_LsPVI_E(qLocal_StNumberInt - 1).StObj.Elevation))
                    ' The checked radio button selects the curve kind passed to PVIs.Add. If none
                    ' is checked, nothing is added and CurveParamAdded stays True, so the dialog
                    ' opens again.
                    If qLocal_Prof.rbtn_Asymmetric.Checked = True Then
                        Try
                            ' Asymmetric curves take both lengths. A rejected add only reports the
                            ' problem and leaves CurveParamAdded True, so the dialog is shown
                            ' again.
                            qGL_Profile.PVIs.Add(qLocal_StationIP, qLocal_ElevationIP, AeccProfilePVICurveType.aeccAsymetric, Convert.ToDouble(qLocal_Prof.numB_Length1.Value), Convert.ToDouble(qLocal_Prof.numB_Length2.Value))
                            CurveParamAdded = False
                            Exit Try
                        Catch ex As Exception
                            MsgBox("Lengths Values are Out of Range")
                            Exit Try
                        End Try
                    ElseIf qLocal_Prof.rbtn_Circular.Checked = True Then
                        Try
                            qGL_Profile.PVIs.Add(qLocal_StationIP, qLocal_ElevationIP, AeccProfilePVICurveType.aeccCircular, Convert.ToDouble(qLocal_Prof.numB_Radius.Value))
                            CurveParamAdded = False
                            Exit Try
                        Catch ex As Exception
                            MsgBox("Radius Value is out of range")
                            Exit Try
                        End Try
                    ElseIf qLocal_Prof.rbtn_Line.Checked = True Then
                        Try
                            qGL_Profile.PVIs.Add(qLocal_StationIP, qLocal_ElevationIP, AeccProfilePVICurveType.aeccNoCurve)
                            CurveParamAdded = False
                            Exit Try
                        Catch ex As Exception
                            MsgBox("Impossible to insert this station")
                            Exit Try
                        End Try
                    ElseIf qLocal_Prof.rbtn_Parabolic.Checked = True Then
                        Try
                            ' The parabolic option passes the dialog's curve length value.
                            qGL_Profile.PVIs.Add(qLocal_StationIP, qLocal_ElevationIP, AeccProfilePVICurveType.aeccParabolic, Convert.ToDouble(qLocal_Prof.numB_CurveLength.Value))
                            CurveParamAdded = False
                        Catch ex As Exception
                            MsgBox("K Value is out of range")
                        End Try
                    End If
                Else
                    ' Exit Try still runs the Finally block, which disposes the dialog.
                    CurveParamAdded = False
                    Exit Try
                End If
                ' Both a successful add and a cancel reach this point with the flag False. On
                ' cancel, this just redraws the unchanged profile.
                If CurveParamAdded = False Then
                    qGL_Profile.Update()
                    qF_ReFullUp_qGL_LsPVI()
                    qF_RefillGrid()
                End If
            Catch ex As Exception
                MsgBox(ex.ToString)
                CurveParamAdded = False
                qLocal_StNumberInt = 0
            Finally
                ' A new dialog instance is created and disposed on every pass.
                qLocal_Prof.Dispose()
                qLocal_Prof = Nothing
            End Try
        End While
    End Sub
    ''' <summary>
    ''' Clears the session and hides the form instead of closing it, so FormClosed does not fire
    ''' here.
    ''' </summary>
    Private Sub btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click
        qF_Clean_qProfileChange()
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Deletes the PVIs of every row that has a selected cell, after a Yes/No confirmation that
    ''' lists their numbers. The numbers come as sorted 1-based values and are mapped to COM PVIs
    ''' through qGL_LsPVI_E, which is not rebuilt until after the loop. A PVI the profile refuses to
    ''' remove is reported, and the remaining ones are still removed.
    ''' </summary>
    Private Sub btn_DeleteStation_Click(sender As Object, e As EventArgs) Handles btn_DeleteStation.Click
        Dim q_SelectedRows() As Integer = qF_GetSelectedRowsIndecesUniquePlus1(ProfileDataGridView)
        Dim q_SelectedRowsStr As String
        If q_SelectedRows IsNot Nothing AndAlso q_SelectedRows.Length > 0 Then
            q_SelectedRowsStr = q_SelectedRows(0).ToString
            If q_SelectedRows.Length > 1 Then
                For qi_int As Integer = 1 To q_SelectedRows.Length - 1
                    q_SelectedRowsStr = q_SelectedRowsStr + "," + q_SelectedRows(qi_int).ToString
                Next
            End If
        End If
        ' With nothing selected, the list text is Nothing, which VB concatenates as an empty
        ' string. Answering Yes then asks the user to select a station.
        Dim qLocal_Res As DialogResult = MessageBox.Show("Do you want to delete stations No " + q_SelectedRowsStr, "Alert", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2, MessageBoxOptions.RightAlign, False)
        If (qLocal_Res = System.Windows.Forms.DialogResult.Yes) Then
            If q_SelectedRows IsNot Nothing AndAlso q_SelectedRows.Length > 0 Then
                Dim qLocal_StObj As Autodesk.AECC.Interop.Land.AeccProfilePVI
                For gD_i = q_SelectedRows.Length - 1 To 0 Step -1
                    qLocal_StObj = qGL_LsPVI_E(q_SelectedRows(gD_i) - 1).StObj
                    Try
                        ' Removal is by object, so taking out one PVI does not change which object
                        ' a later number refers to.
                        qGL_Profile.PVIs.Remove(qLocal_StObj)
                    Catch ex As Exception
                        MsgBox("Impossible to delete station No " + q_SelectedRows(gD_i).ToString)
                    End Try
                Next
                qGL_Profile.Update()
                qF_ReFullUp_qGL_LsPVI()
                qF_RefillGrid()
            Else
                MsgBox("Please select station in left column")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Moves selected PVIs by a fixed shift in one direction, optionally first copying them into a
    ''' new profile on the same alignment and moving the copy instead. After any error, control
    ''' jumps back to the NextError_withOutChanging label and the dialog is shown again, prefilled
    ''' with the last station list, direction and shift, until the move succeeds or the user
    ''' cancels. A copy that cannot be moved is deleted, and the source profile becomes current
    ''' again.
    ''' </summary>
    Private Sub btn_MoveStations_Click(sender As Object, e As EventArgs) Handles btn_MoveStations.Click
        Dim q_SelectedRows() As Integer
        Dim q_SelectedRowsStr As String
        Dim q_StationsStr As String = ""
        Dim q_Direct As String = ""
        Dim q_Shift As Double = 0
        ' Set once a copy has become qGL_Profile. It decides whether a failure rolls back by
        ' deleting qGL_Profile or by deleting the half-built copy.
        Dim q_ConductedCopy As Boolean = False
        Dim q_SourceProfile As Autodesk.AECC.Interop.Land.AeccProfile
        Dim q_CopyProfile As Autodesk.AECC.Interop.Land.AeccProfile
        q_SelectedRows = qF_GetSelectedRowsIndecesUniquePlus1(ProfileDataGridView)
        If q_SelectedRows IsNot Nothing AndAlso q_SelectedRows.Length > 0 Then
            q_SelectedRowsStr = q_SelectedRows(0).ToString
            If q_SelectedRows.Length > 1 Then
                For qi_int As Integer = 1 To q_SelectedRows.Length - 1
                    q_SelectedRowsStr = q_SelectedRowsStr + "," + q_SelectedRows(qi_int).ToString
                Next
            End If
            q_StationsStr = q_SelectedRowsStr
        End If
        Dim q_Error As String
' Each pass builds a new dialog; q_StationsStr, q_Direct and q_Shift keep the previous entries
' across passes.
NextError_withOutChanging:
        q_Error = ""
        Dim q_MoveStationForm As New frmProfileEditMoveStation
        q_MoveStationForm.btn_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        q_MoveStationForm.btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel

        ' Index 0 is the station shift and index 1 the elevation shift passed to qF_MoveStations.
        Dim q_Shift2D(1) As Double
        If q_StationsStr <> "" Then
            q_MoveStationForm.txtB_Station2Move.Text = q_StationsStr
        End If
        If q_Direct = "Left" Then
            q_MoveStationForm.rB_Left.Checked = True
        ElseIf q_Direct = "Right" Then
            q_MoveStationForm.rB_Right.Checked = True
        ElseIf q_Direct = "Up" Then
            q_MoveStationForm.rB_Up.Checked = True
        ElseIf q_Direct = "Down" Then
            q_MoveStationForm.rB_Down.Checked = True
        End If
        If q_Shift <> 0 Then
            q_MoveStationForm.nUD_ShiftValue.Value = q_Shift
        End If
        Dim q_ShiftStrArr As String()
        Dim q_ShiftIntArr As Integer()
        Try
            If q_MoveStationForm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                q_StationsStr = q_MoveStationForm.txtB_Station2Move.Text
                ' Numbers are typed as a comma list such as 3,4,7 and converted implicitly to
                ' Integer. Text that does not convert sets an error, which also blocks the copy
                ' below through the q_Error check.
                q_ShiftStrArr = q_StationsStr.Split(",")
                ReDim q_ShiftIntArr(q_ShiftStrArr.Length - 1)
                Try
                    For str_q_i As Integer = 0 To q_ShiftStrArr.Length - 1
                        q_ShiftIntArr(str_q_i) = q_ShiftStrArr(str_q_i)
                    Next
                Catch ex As Exception
                    q_Error = "Wrong Input for Stations"
                End Try
                ' The copy receives the first and last selected PVIs as plain PVIs, and the PVIs
                ' between them with the same curve kind and parameters, read from qGL_Profile.PVIs
                ' by index.
                If q_MoveStationForm.chkB_CopyProfile.Checked = True Then
                    Dim q_NewProfileName As String = q_MoveStationForm.txtBoxNameNewProfile.Text
                    If q_ShiftIntArr.Length < 2 Then
                        q_Error = "For Copy  Profile should be selected at least 2 stations "
                    ElseIf q_NewProfileName = "" Then
                        q_Error = "Please Enter Name Of Profile"
                    Else
                        Dim qLocal_ProfilesList As List(Of Autodesk.AECC.Interop.Land.AeccProfile)
                        qLocal_ProfilesList = q_FindAllProfiles()
                        For Each qProfileObj As Autodesk.AECC.Interop.Land.AeccProfile In qLocal_ProfilesList
                            ' The name check ignores case, and a match with any profile in the
                            ' drawing blocks the copy.
                            If q_NewProfileName.ToUpper = qProfileObj.Name.ToUpper Then
                                q_Error = "Name of Profile is not unique." + vbLf + "Please change it"
                            End If
                        Next
                        If q_Error = "" Then
                            Try
                                q_CopyProfile = qGL_Profile.Alignment.Profiles.Add(q_NewProfileName, qGL_Profile.Type, qGL_Profile.Style)
                                ' The ends are added as plain PVIs, so a curve at the first or
                                ' last selected station is not carried into the copy.
                                q_CopyProfile.PVIs.Add(qGL_Profile.PVIs.Item(q_ShiftIntArr(0) - 1).Station, qGL_Profile.PVIs.Item(q_ShiftIntArr(0) - 1).Elevation, AeccProfilePVICurveType.aeccNoCurve)
                                q_CopyProfile.PVIs.Add(qGL_Profile.PVIs.Item(q_ShiftIntArr(q_ShiftIntArr.Length - 1) - 1).Station, qGL_Profile.PVIs.Item(q_ShiftIntArr(q_ShiftIntArr.Length - 1) - 1).Elevation, AeccProfilePVICurveType.aeccNoCurve)
                                For q_i As Integer = 1 To q_ShiftIntArr.Length - 2
                                    Dim q_CurveParam As AeccProfilePVI = qGL_Profile.PVIs.Item(q_ShiftIntArr(q_i) - 1)
                                    Dim q_Station As Double = q_CurveParam.Station
                                    Dim q_Elev As Double = q_CurveParam.Elevation
                                    If TypeOf q_CurveParam Is AeccProfilePVICurveAsymmetric Then
                                        Dim q_CurveNew As AeccProfilePVICurveAsymmetric = q_CurveParam
                                        q_CopyProfile.PVIs.Add(q_Station, q_Elev, AeccProfilePVICurveType.aeccAsymetric, q_CurveNew.VerticalLength1, q_CurveNew.VerticalLength2)
                                    ElseIf TypeOf q_CurveParam Is AeccProfilePVICurveParabolic Then
                                        Dim q_CurveNew As AeccProfilePVICurveParabolic = q_CurveParam
                                        q_CopyProfile.PVIs.Add(q_Station, q_Elev, AeccProfilePVICurveType.aeccParabolic, q_CurveNew.CurveLength)
                                    ElseIf TypeOf q_CurveParam Is AeccProfilePVICurveCircular Then
                                        Dim q_CurveNew As AeccProfilePVICurveCircular = q_CurveParam
                                        q_CopyProfile.PVIs.Add(q_Station, q_Elev, AeccProfilePVICurveType.aeccCircular, q_CurveNew.Radius)
                                    Else
                                        q_CopyProfile.PVIs.Add(q_Station, q_Elev, AeccProfilePVICurveType.aeccNoCurve)
                                    End If
                                Next
                                q_CopyProfile.Name = q_MoveStationForm.txtBoxNameNewProfile.Text
                                q_CopyProfile.Style = qGL_Profile.Style
                                q_CopyProfile.Type = qGL_Profile.Type
                                q_CopyProfile.Update()
                                ' From here on qGL_Profile points at the copy, and the working
                                ' list is rebuilt from it; q_SourceProfile keeps the original for
                                ' the rollback below.
                                q_SourceProfile = qGL_Profile
                                qGL_Profile = Nothing
                                qGL_Profile = q_CopyProfile
                                q_ConductedCopy = True
                                qGL_Profile.Update()
                                qF_ReFullUp_qGL_LsPVI()
                                qGL_Profile.Update()
                                ' The copy holds only the selected PVIs, so the numbers to move
                                ' become 1 to n; for example, 3,4,7 becomes 1,2,3.
                                For q_i As Integer = 0 To q_ShiftIntArr.Length - 1
                                    q_ShiftIntArr(q_i) = q_i + 1
                                Next
                            Catch ex As Exception
                                ' Until the switch to the copy has happened, a failure deletes the
                                ' half-built copy here; after the switch, the rollback happens
                                ' further down.
                                If q_ConductedCopy = False Then
                                    q_CopyProfile.Delete()
                                End If
                                q_Error = "Impossible to copy profile with these settings"
                            End Try
                        End If
                    End If
                End If
                q_Shift = q_MoveStationForm.nUD_ShiftValue.Value
                ' A zero shift is an error unless a copy is requested, in which case it means
                ' copying without moving.
                If q_Shift = 0 And q_MoveStationForm.chkB_CopyProfile.Checked = False Then
                    q_Error = "Shift shouldn't be equal to 0"
                End If
                ' The shift becomes a station and elevation pair: left and down negate it, while
                ' right and up keep its sign.
                If q_MoveStationForm.rB_Left.Checked = True Then
                    q_Shift2D(0) = -1 * q_Shift
                    q_Shift2D(1) = 0
                    q_Direct = "Left"
                ElseIf q_MoveStationForm.rB_Right.Checked = True Then
                    q_Shift2D(0) = q_Shift
                    q_Shift2D(1) = 0
                    q_Direct = "Right"
                ElseIf q_MoveStationForm.rB_Up.Checked = True Then
                    q_Shift2D(0) = 0
                    q_Shift2D(1) = q_Shift
                    q_Direct = "Up"
                ElseIf q_MoveStationForm.rB_Down.Checked = True Then
                    q_Shift2D(0) = 0
                    q_Shift2D(1) = -1 * q_Shift
                    q_Direct = "Down"
                ElseIf q_ConductedCopy = True Then
                    If q_Shift = 0 Then
                        q_Shift2D(0) = 0
                        q_Shift2D(1) = 0
                    Else
                        q_Error = "Please choose direction"
                    End If
                Else
                    q_Error = "Please choose direction"
                End If
                ' qF_MoveStations shows its own message, so X only marks the failure here; it
                ' triggers the copy rollback and the repeat of the dialog.
                If q_Error = "" Then
                    If qF_MoveStations(q_ShiftIntArr, q_Shift2D, q_ConductedCopy) = False Then
                        q_Error = "X"
                    End If
                Else
                    ' Any error after a copy deletes the copy and makes the source profile current
                    ' again before the message is shown.
                    If q_ConductedCopy = True Then
                        qGL_Profile.Delete()
                        qGL_Profile = Nothing
                        qGL_Profile = q_SourceProfile
                        qGL_Profile.Update()
                        qF_ReFullUp_qGL_LsPVI()
                        MsgBox("Impossible to copy profile with these settings")
                    Else
                        MsgBox(q_Error)
                    End If
                End If
                ' A failed move of a copy also deletes the copy and returns to the source profile;
                ' the moves were aimed at the copy, so the source is unchanged.
                If q_Error = "X" And q_ConductedCopy = True Then
                    qGL_Profile.Delete()
                    qGL_Profile = Nothing
                    qGL_Profile = q_SourceProfile
                    qGL_Profile.Update()
                    qF_ReFullUp_qGL_LsPVI()
                    MsgBox("Impossible to copy profile with these settings")
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            q_MoveStationForm.Dispose()
            q_MoveStationForm = Nothing
        End Try
        ' Any error, including X, sends control back to show the dialog again. A cancel leaves
        ' q_Error empty and ends the handler.
        If q_Error <> "" Then
            GoTo NextError_withOutChanging
        End If
    End Sub
    ''' <summary>
    ''' Validates a shift for the given 1-based station numbers and applies it; returns True on
    ''' success and False after showing a message. The checks run in order: alignment limits,
    ''' overlap with neighbouring PVIs (only when not working on a copy), then the profile view's
    ''' elevation range, which the user may override. Each station and elevation is then shifted,
    ''' the profile updated, and the list and grid rebuilt. q_shift holds the station shift at index
    ''' 0 and the elevation shift at index 1.
    ''' </summary>
    Function qF_MoveStations(q_StationIntArr() As Integer, q_shift() As Double, CopyCheck As Boolean) As Boolean
        qF_MoveStations = True
        Dim q_Error As String = ""
        Dim qF_MoveStations_i As Integer
        Dim q_Direction As New Integer
        Dim qF_MoveStations_b As Integer
        ' The shifts are held as Double, so fractional values from the dialog are kept.
        Dim q_HorShift, q_VerShift As Double
        q_HorShift = q_shift(0)
        q_VerShift = q_shift(1)
        ' The direction is the sign of the station shift. It picks the neighbour to compare with
        ' and decides which end of each run of stations is tested.
        If q_HorShift > 0 Then
            q_Direction = 1
        ElseIf q_HorShift < 0 Then
            q_Direction = -1
        Else
            q_Direction = 0
        End If
        'Checking
        Try
            ' And binds tighter than Or, so the q_HorShift <> 0 test applies only to the
            ' ending-station half. The first selected number is tested against the start and the
            ' last against the end, which assumes the numbers are ascending. Any exception here
            ' stops the move with a message.
            If qGL_Profile.Alignment.StartingStation > (qGL_Profile.PVIs.Item(q_StationIntArr(0) - 1).Station + q_HorShift) _
                Or qGL_Profile.Alignment.EndingStation < (qGL_Profile.PVIs.Item(q_StationIntArr(q_StationIntArr.Length - 1) - 1).Station + q_HorShift) _
                And q_HorShift <> 0 Then
                q_Error = "Horizontal shift is out of Alignment limits." + vbLf + "Please change Shift"
            End If
        Catch ex As Exception
            q_Error = "Wrong Input for Stations"
        End Try
        Dim q_Wind As String = Nothing
        If q_Error = "" Then
            ' Overlap is not checked for a copy, because the copy holds only the selected
            ' stations.
            If CopyCheck = False Then
                If q_HorShift <> 0 Then
                    If q_Direction > 0 Then
                        q_Wind = "Right"
                    ElseIf q_Direction < 0 Then
                        q_Wind = "Left"
                    End If
                    ' qF_WindCut returns only the leading station of each run of consecutive
                    ' numbers in the shift direction. Stations inside a run move together, so they
                    ' cannot pass each other.
                    For Each q_WindSt As Object In qF_WindCut(q_StationIntArr, q_Wind)
                        qF_MoveStations_i = CType(q_WindSt, Integer)
                        qF_MoveStations_b = qF_MoveStations_i + q_Direction
                        ' The test is passed over only where no neighbour lies in the shift
                        ' direction: station 1 moving left and the last station moving right.
                        If Not (qF_MoveStations_i = 1 And q_Direction = -1) And Not (qF_MoveStations_i = (qGL_MaxNoStaion + 1) And q_Direction = 1) Then
                            ' A moving station must not pass its neighbour's current station.
                            ' Moving station 4 right by 30 from 150 when station 5 is at 170 gives
                            ' 180 > 170, which is an error.
                            If qGL_LsPVI_E(qF_MoveStations_i - 1).StObj.Station + q_HorShift > qGL_LsPVI_E(qF_MoveStations_i - 1 + q_Direction).StObj.Station And q_HorShift > 0 _
                                Or qGL_LsPVI_E(qF_MoveStations_i - 1).StObj.Station + q_HorShift < qGL_LsPVI_E(qF_MoveStations_i - 1 + q_Direction).StObj.Station And q_HorShift < 0 Then
                                q_Error = "Station " + qF_MoveStations_i.ToString + " overlap station " + (qF_MoveStations_i + q_Direction).ToString + ". Please change a shift"
                            End If
                        End If
                    Next
                End If
            End If
            ' Elevations are compared with the view's range, with the bounds counting as outside.
            ' Elevation 105 shifted up by 10 against a maximum of 112 gives 115, so that station
            ' is listed. This check needs the qGL_ProfileView found by q_GridInit.
            If q_Error = "" And q_VerShift <> 0 Then
                Dim qLocal_VertMin As Double = qGL_ProfileView.ElevationMin
                Dim qLocal_VertMax As Double = qGL_ProfileView.ElevationMax
                For qF_MoveStations_i = 0 To q_StationIntArr.Length - 1
                    If qGL_LsPVI_E(q_StationIntArr(qF_MoveStations_i) - 1).StObj.Elevation + q_VerShift >= qLocal_VertMax _
                        Or qGL_LsPVI_E(q_StationIntArr(qF_MoveStations_i) - 1).StObj.Elevation + q_VerShift <= qLocal_VertMin Then
                        ' Failing station numbers are collected into one comma-separated text so
                        ' that a single prompt covers all of them.
                        q_Error = q_Error + q_StationIntArr(qF_MoveStations_i).ToString + ", "
                    End If
                Next
                If q_Error <> "" Then
                    q_Error = "Station " + q_Error + " Out of ProfileView. " + vbLf +
                        "ProfileView will be change. " + vbLf +
                        "Do you want procced?"

                    ' Answering Yes clears the error and the shift goes ahead. Answering No
                    ' returns False with a request to change the vertical shift.
                    If MessageBox.Show(q_Error, "Alert", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2, MessageBoxOptions.RightAlign, False) = System.Windows.Forms.DialogResult.Yes Then
                        q_Error = ""
                    Else
                        q_Error = "Please change Vertical Shift"
                    End If
                End If
            End If
            If q_Error = "" Then
                ' If one assignment throws, the stations already shifted stay shifted and the
                ' message names the failing number. q_Error stays empty, so the profile is still
                ' updated and the function returns True.
                Try
                    For qF_MoveStations_i = 0 To q_StationIntArr.Length - 1
                        If q_HorShift <> 0 Then
                            qGL_LsPVI_E(q_StationIntArr(qF_MoveStations_i) - 1).StObj.Station = qGL_LsPVI_E(q_StationIntArr(qF_MoveStations_i) - 1).StObj.Station + q_HorShift
                        End If
                        If q_VerShift <> 0 Then
                            qGL_LsPVI_E(q_StationIntArr(qF_MoveStations_i) - 1).StObj.Elevation = qGL_LsPVI_E(q_StationIntArr(qF_MoveStations_i) - 1).StObj.Elevation + q_VerShift
                        End If
                    Next
                Catch ex As Exception
                    MsgBox("Impossible move station number " + q_StationIntArr(qF_MoveStations_i).ToString)
                End Try
            End If
            If q_Error = "" Then
                ' Update runs once after all the shifts; the list and grid are then rebuilt so
                ' that numbering and derived values come from the profile.
                qGL_Profile.Update()
                qF_ReFullUp_qGL_LsPVI()
                qF_RefillGrid()
            End If
        End If
        If q_Error <> "" Then
            MsgBox(q_Error)
            qF_MoveStations = False
            Exit Function
        End If
    End Function

    ''' <summary>
    ''' Finds which of the alignment's profile views contains the point, using each view's bounding
    ''' box; the test is inclusive in X and exclusive in Y. GetBoundingBox fills its two Object
    ''' arguments with the minimum and maximum corner arrays. If several views contain the point,
    ''' the last one in the collection is returned; if none does, the result is Nothing.
    ''' </summary>
    Function qF_GetProfileViewByProfileAndPoint(q_Profile As Autodesk.AECC.Interop.Land.AeccProfile, q_Point As Autodesk.AutoCAD.Geometry.Point3d) As Autodesk.AECC.Interop.Land.AeccProfileView
        Dim qLocal_profileViews As New List(Of Autodesk.AECC.Interop.Land.AeccProfileView)
        For qF_i As Integer = 0 To q_Profile.Alignment.ProfileViews.Count - 1
            qLocal_profileViews.Add(q_Profile.Alignment.ProfileViews.Item(qF_i))
        Next
        Dim qLocal_X, qLocal_Y As Double
        Dim q_parray As AeccProfileView
        qLocal_X = q_Point.X
        qLocal_Y = q_Point.Y
        For i = 0 To qLocal_profileViews.Count - 1
            Dim qLocal_P1, qLocal_P2 As Object
            qLocal_P1 = Nothing
            qLocal_P2 = Nothing
            qLocal_profileViews(i).GetBoundingBox(qLocal_P1, qLocal_P2)
            Dim flmin As Array = qLocal_P1
            Dim flmax As Array = qLocal_P2
            If flmin(0) <= qLocal_X And qLocal_X <= flmax(0) And flmin(1) < qLocal_Y And qLocal_Y < flmax(1) Then
                q_parray = qLocal_profileViews(i)
            End If
        Next
        qF_GetProfileViewByProfileAndPoint = q_parray
    End Function
    ''' <summary>
    ''' Reduces an ascending list of station numbers to the leading station of each run of
    ''' consecutive numbers for the given direction. LEFT keeps the first number of each run and
    ''' RIGHT the last, so 3,4,7 gives 3,7 for LEFT and 4,7 for RIGHT. Any other direction text
    ''' returns an empty array.
    ''' </summary>
    Shared Function qF_WindCut(IntArr() As Integer, q_WindDirection As String) As Array
        Dim Arr As New ArrayList
        If q_WindDirection.ToUpper = "LEFT" Then
            Arr.Add(IntArr(0))
            For qF_i = IntArr.Length - 1 To 1 Step -1
                If IntArr(qF_i) - IntArr(qF_i - 1) > 1 Then
                    Arr.Add(IntArr(qF_i))
                End If
            Next
        ElseIf q_WindDirection.ToUpper = "RIGHT" Then
            Arr.Add(IntArr(IntArr.Length - 1))
            For qF_i = 0 To IntArr.Length - 2
                If Math.Abs(IntArr(qF_i) - IntArr(qF_i + 1)) > 1 Then
                    Arr.Add(IntArr(qF_i))
                End If
            Next
        End If
        ' Sorting puts the RIGHT result, which starts with the last number, back into ascending
        ' order.
        Arr.Sort()
        qF_WindCut = Arr.ToArray()
    End Function
    ''' <summary>
    ''' Converts a raw value to grid scale. Grade ratios are multiplied by 100 (0.025 gives 2.5),
    ''' and other flags pass through unchanged. The result is returned as text through VB's implicit
    ''' Double-to-String conversion.
    ''' </summary>
    Public Function qF_SetValuesGridScale(q_FlagName As String, q_Value As Double) As String
        If q_FlagName = "GRADE_OUT" Or q_FlagName = "GRADE_IN" Then
            q_Value = q_Value * (100.0)
        End If
        qF_SetValuesGridScale = q_Value
    End Function
    ''' <summary>
    ''' Reverses qF_SetValuesGridScale: grade percentages are divided by 100 (2.5 gives 0.025), and
    ''' other values pass through unchanged.
    ''' </summary>
    Public Function qF_SetValuesGridScale1(q_FlagName As String, q_Value As Double) As Double
        If q_FlagName = "GRADE_OUT" Or q_FlagName = "GRADE_IN" Then
            q_Value = q_Value / (100.0)
        End If
        qF_SetValuesGridScale1 = q_Value
    End Function
    ''' <summary>
    ''' Adds a plain PVI between the selected station and the next one, at a station and elevation
    ''' taken from the IntPtOf2Stations dialog, which is given both stations' positions. Exactly one
    ''' selected station is required, and it cannot be the last one, because the next PVI is read at
    ''' index q_CurrentSt.
    ''' </summary>
    Private Sub btn_InsertByGrade_Click(sender As Object, e As EventArgs) Handles btn_InsertByGrade.Click
        Dim q_SelectedRows() As Integer = qF_GetSelectedRowsIndecesUniquePlus1(ProfileDataGridView)
        If q_SelectedRows.Length = 0 Then
            MsgBox("Please Select station")
            Exit Sub
        End If
        If q_SelectedRows.Length > 1 Then
            MsgBox("Please Select one station")
            Exit Sub
        End If
        ' PVIs.Count equals the number of the last station, because station numbers are 1-based.
        If qGL_Profile.PVIs.Count = q_SelectedRows(0) Then
            MsgBox("Last Station can't be selected for Insert by Grade")
            Exit Sub
        End If
        Dim qInputDialog As New IntPtOf2Stations
        Dim q_CurrentSt As Integer = q_SelectedRows(0)
        ' q_CurrentSt is 1-based, so index q_CurrentSt - 1 is the selected PVI and index
        ' q_CurrentSt is the next one.
        qInputDialog.qGL_StBegin = qGL_Profile.PVIs.Item(q_CurrentSt - 1).Station
        qInputDialog.qGL_ElevBegin = qGL_Profile.PVIs.Item(q_CurrentSt - 1).Elevation
        qInputDialog.qGL_StEnd = qGL_Profile.PVIs.Item(q_CurrentSt).Station
        qInputDialog.qGL_ElevEnd = qGL_Profile.PVIs.Item(q_CurrentSt).Elevation
        Dim qGL_LocalStationIP As Double? = Nothing
        Dim qGL_LocalElevationIP As Double? = Nothing
        Dim qGL_LocalSlope1 As Double? = Nothing
        Dim qGL_LocalSlope2 As Double? = Nothing
        Try
            qInputDialog.Init()
            If qInputDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                qGL_LocalStationIP = CType(qInputDialog.numCtrlStInt.Value, Double)
                qGL_LocalElevationIP = CType(qInputDialog.numCtrlElevInt.Value, Double)
                qGL_LocalSlope1 = CType(qInputDialog.numCtrSlope1.Value, Double)
                qGL_LocalSlope2 = CType(qInputDialog.numCtrSlope2.Value, Double)
                Dim qLocal_NoOfCurves As Integer = qGL_Profile.PVIs.Count
                Try
                    ' Only the station and elevation go to the profile, as a PVI without a curve.
                    qGL_Profile.PVIs.Add(qGL_LocalStationIP, qGL_LocalElevationIP, Autodesk.AECC.Interop.Land.AeccProfilePVICurveType.aeccNoCurve)
                    qGL_Profile.Update()
                    qF_ReFullUp_qGL_LsPVI()
                    qF_RefillGrid()
                    ' A PVI count equal to the count before Add means the profile did not gain a
                    ' PVI, and the user is told so.
                    If qLocal_NoOfCurves = qGL_Profile.PVIs.Count Then
                        MsgBox("Station has not been inserted." + vbCrLf + "It could be happen because slope on outside station is equal to new one.")
                    End If
                Catch ex As Exception
                    MsgBox("Impossible to Insert Station." + vbCrLf + "Please check grades for previous and next stations")
                End Try

            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            qInputDialog.Dispose()
            qInputDialog = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Sets up the map from columns to Hashtable keys, the editable columns and the per-column
    ''' formats, then draws the grid. The grid has to have exactly twelve columns: the format loop
    ''' reads one entry per column from a twelve-entry list, and qF_RefillGrid fills twelve slots
    ''' per row.
    ''' </summary>
    Private Sub frmProfileEdit_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        qGL_PVIFlags.Add("No") '0
        qGL_PVIFlags.Add("PVI_STATION") '1
        qGL_PVIFlags.Add("PVI_ELEVATION") '2
        qGL_PVIFlags.Add("GRADE_IN") '3
        qGL_PVIFlags.Add("GRADE_OUT") '4
        qGL_PVIFlags.Add("GRADE_CHANGE") '5
        qGL_PVIFlags.Add("PROFILE_CURVE_TYPE")
        qGL_PVIFlags.Add("PROFILE_CURVE_LENGTH")
        qGL_PVIFlags.Add("K_VALUE")
        qGL_PVIFlags.Add("CURVE_RADIUS")
        qGL_PVIFlags.Add("ASYMETRIC_LENGTH_1") '10
        qGL_PVIFlags.Add("ASYMETRIC_LENGTH_2")
        ' Indices 1, 2, 3, 4, 7 and 8 map to PVI_STATION, PVI_ELEVATION, GRADE_IN, GRADE_OUT,
        ' PROFILE_CURVE_LENGTH and K_VALUE, the keys handled by the update handler's Select Case.
        qGL_PVIFlagsToEdit.Add(1)
        qGL_PVIFlagsToEdit.Add(2)
        qGL_PVIFlagsToEdit.Add(3)
        qGL_PVIFlagsToEdit.Add(4)
        qGL_PVIFlagsToEdit.Add(7)
        qGL_PVIFlagsToEdit.Add(8)
        qGL_PVIFormatCell.Add("###")
        qGL_PVIFormatCell.Add("###,###,###0.000")
        qGL_PVIFormatCell.Add("###,###,###0.000")
        qGL_PVIFormatCell.Add("###,###,###0.000")
        qGL_PVIFormatCell.Add("###,###,###0.000")
        qGL_PVIFormatCell.Add("###,###,###0.000")
        qGL_PVIFormatCell.Add("")
        qGL_PVIFormatCell.Add("###,###,###0.0000")
        qGL_PVIFormatCell.Add("###,###,###0.0000")
        qGL_PVIFormatCell.Add("###,###,###0.000")
        qGL_PVIFormatCell.Add("###,###,###0.000")
        qGL_PVIFormatCell.Add("###,###,###0.000")
        For i = 0 To ProfileDataGridView.Columns.Count - 1
            With ProfileDataGridView
                .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                ' Columns with a numeric format hold Decimal values, so the format applies and
                ' non-numeric input is rejected through DataError; the curve type column, whose
                ' format is empty, keeps text.
                If qGL_PVIFormatCell(i).StartsWith("#") Then
                    .Columns(i).ValueType = GetType(Decimal)
                End If
                .Columns(i).DefaultCellStyle.Format = qGL_PVIFormatCell(i)
            End With
        Next
        ' Only the six editable columns are made writable; the other columns keep their designer
        ' setting.
        For Each qLocal_num As Integer In qGL_PVIFlagsToEdit
            ProfileDataGridView.Columns(qLocal_num).ReadOnly = False
        Next
        qF_RefillGrid()
    End Sub
    ''' <summary>
    ''' Replaces the grid's default error dialog when a typed cell value cannot be converted to the
    ''' column's Decimal type.
    ''' </summary>
    Private Sub ProfileDataGridView_DataError(
                    ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) _
                    Handles ProfileDataGridView.DataError
        MsgBox("This is not accepteable format for this. Please type a new value or press ctrl+Z to return to prevoius value")
    End Sub
    ''' <summary>
    ''' Returns the zero-based indices of rows that have at least one selected cell, without
    ''' duplicates and sorted ascending, read from ProfileDataGridView.
    ''' </summary>
    Private Function qF_GetSelectedRowsIndecesUnique(q_DataGrid As DataGridView) As Integer()
        Dim q_SelectedCells = ProfileDataGridView.SelectedCells
        Dim q_SelectedRows As New List(Of Integer)
        For q_i = 0 To q_SelectedCells.Count - 1
            If q_SelectedRows.Contains(q_SelectedCells(q_i).RowIndex) = False Then
                q_SelectedRows.Add(q_SelectedCells(q_i).RowIndex)
            End If
        Next
        q_SelectedRows.Sort()
        qF_GetSelectedRowsIndecesUnique = q_SelectedRows.ToArray
    End Function
    ''' <summary>
    ''' Works like qF_GetSelectedRowsIndecesUnique but shifts the result to 1-based station numbers;
    ''' for example, selected cells in rows 2, 0 and 2 give 1,3. Delete, move and insert-by-grade
    ''' depend on the ascending order.
    ''' </summary>
    Private Function qF_GetSelectedRowsIndecesUniquePlus1(q_DataGrid As DataGridView) As Integer()
        Dim q_SelectedCells = ProfileDataGridView.SelectedCells
        Dim q_SelectedRows As New List(Of Integer)
        For q_i = 0 To q_SelectedCells.Count - 1
            If q_SelectedRows.Contains(q_SelectedCells(q_i).RowIndex + 1) = False Then
                q_SelectedRows.Add(q_SelectedCells(q_i).RowIndex + 1)
            End If
        Next
        q_SelectedRows.Sort()
        qF_GetSelectedRowsIndecesUniquePlus1 = q_SelectedRows.ToArray
    End Function
End Class
