' Lets the user pick a Civil 3D alignment on screen and then builds feature lines offset from it:
' up to four stacked rows on each side and one center row, each on its own layer and elevation.
' Init has to run first. It stores the picked alignment in qGL_Obj and fills every layer combo
' with the drawing's layers. On OK, each checked row with a nonzero offset gets a cumulative
' distance and an elevation from qF_GradeAndDeltaZ, then goes to qF_OffsetAlignment, which makes
' the feature line from a temporary offset polyline. Each created row is recorded in qGL_2XML. The
' checkbox handlers only let an outer row be checked while all inner rows on that side are checked
' with nonzero offsets.
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop.Common

Public Class FrmMultipliAlignmentOffset2FeatureLines
    ''' <summary>
    ''' COM handles filled by Civil3DObtained at the start of each OK click and set to Nothing on
    ''' FormClosed; g_oCivil3DDb supplies the sites that alignments are searched in and feature
    ''' lines are added to.
    ''' </summary>
    Public g_oCivil3D As Autodesk.AECC.Interop.UiLand.AeccApplication
    Public g_oCivil3DDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument
    Public g_oCivil3DDb As Autodesk.AECC.Interop.Land.IAeccDatabase

    ''' <summary>
    ''' Alignment picked in Init through qF_PickAlignmentScr; every row's offset is built from it,
    ''' and it is disposed when the form closes.
    ''' </summary>
    Public qGL_Obj As DBObject

    ''' <summary>
    ''' Record of the rows created by the last OK click; q_CleanUpqGL_2XML empties it right after
    ''' the form closes.
    ''' </summary>
    Public qGL_2XML As New qCl_AligmentOffset

    ''' <summary>
    ''' Hanlder holds the source alignment's handle as a hex string; each ArrState entry is a
    ''' six-item ArrayList: row tag, feature line handle, the row's own offset, layer name, grade
    ''' and delta.
    ''' </summary>
    Public Class qCl_AligmentOffset
        Public Hanlder As String
        Public ArrState As New ArrayList
        ''' <summary>
        ''' The list is copied because btnOK_Click reuses and clears one qL_Array for every row;
        ''' storing the reference itself would leave every entry pointing at the same list, holding
        ''' only the last row.
        ''' </summary>
        Public Sub AddArr(Arr As ArrayList)
            Dim arrList As New ArrayList(Arr)
            ArrState.Add(arrList)
        End Sub
    End Class

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' The COM handles must be set before any row is built, since qF_OffsetAlignment and the
        ' alignment lookup read g_oCivil3DDb and g_oCivil3DDoc.
        If Not Civil3DObtained() Then Return
        ' Hex produces the same handle string format that qF_ImpAlingment2AeccDbAlignment compares
        ' against the COM alignment handles.
        qGL_2XML.Hanlder = Hex(qGL_Obj.Handle.Value)

        Dim qL_offsetL As New List(Of AeccLandFeatureLine)
        Dim qL_Array As New ArrayList

        '---Step 1----
        If chBoxLeft1.Checked = True And OffsetLeft1.Value <> 0 Then
            ' Left offsets are passed positive and right offsets negated, so the two sides land on
            ' opposite sides of the alignment. The elevation uses only this row's own width, e.g.
            ' offset 3, grade 2, delta 0.5 gives 0.5 - 3*2/100 = 0.44.
            qL_offsetL.Add(qF_OffsetAlignment(qGL_Obj, OffsetLeft1.Value, LayerLeft1.Items(LayerLeft1.SelectedIndex),
                                              qF_GradeAndDeltaZ(OffsetLeft1.Value, GradeLeft1.Value, DeltaLeft1.Value)))
            ' A failed row stops the whole click: lines already created stay in the drawing, the
            ' form stays open and qGL_2XML keeps the rows recorded so far.
            If qL_offsetL.Item(qL_offsetL.Count - 1) Is Nothing Then MsgBox("Feature line could not be created.") : Return
            qL_Array.Clear()
            qL_Array.Add("Left1")
            qL_Array.Add(qL_offsetL.Item(qL_offsetL.Count - 1).Handle)
            ' The row's own width is stored here, not the cumulative distance used to place the
            ' line.
            qL_Array.Add(OffsetLeft1.Value)
            qL_Array.Add(LayerLeft1.Items(LayerLeft1.SelectedIndex))
            qL_Array.Add(GradeLeft1.Value)
            qL_Array.Add(DeltaLeft1.Value)
            qGL_2XML.AddArr(qL_Array)
        End If

        '--Step 2
        If chBoxLeft2.Checked = True And OffsetLeft2.Value <> 0 Then
            qL_offsetL.Add(qF_OffsetAlignment(qGL_Obj, OffsetLeft2.Value + OffsetLeft1.Value, LayerLeft2.Items(LayerLeft2.SelectedIndex),
                                              qF_GradeAndDeltaZ(OffsetLeft2.Value, GradeLeft2.Value, DeltaLeft2.Value)))
            If qL_offsetL.Item(qL_offsetL.Count - 1) Is Nothing Then MsgBox("Feature line could not be created.") : Return
            qL_Array.Clear()
            qL_Array.Add("Left2")
            qL_Array.Add(qL_offsetL.Item(qL_offsetL.Count - 1).Handle)
            qL_Array.Add(OffsetLeft2.Value)
            qL_Array.Add(LayerLeft2.Items(LayerLeft2.SelectedIndex))
            qL_Array.Add(GradeLeft2.Value)
            qL_Array.Add(DeltaLeft2.Value)
            qGL_2XML.AddArr(qL_Array)
        End If

        '----Step 3
        If chBoxLeft3.Checked = True And OffsetLeft3.Value <> 0 Then
            ' Cumulative distance of rows 1 to 3; the checkbox guards ensure the inner rows are
            ' checked with nonzero offsets.
            qL_offsetL.Add(qF_OffsetAlignment(qGL_Obj, OffsetLeft3.Value + OffsetLeft2.Value + OffsetLeft1.Value, LayerLeft3.Items(LayerLeft3.SelectedIndex),
                                              qF_GradeAndDeltaZ(OffsetLeft3.Value, GradeLeft3.Value, DeltaLeft3.Value)))
            If qL_offsetL.Item(qL_offsetL.Count - 1) Is Nothing Then MsgBox("Feature line could not be created.") : Return
            qL_Array.Clear()
            qL_Array.Add("Left3")
            qL_Array.Add(qL_offsetL.Item(qL_offsetL.Count - 1).Handle)
            qL_Array.Add(OffsetLeft3.Value)
            qL_Array.Add(LayerLeft3.Items(LayerLeft3.SelectedIndex))
            qL_Array.Add(GradeLeft3.Value)
            qL_Array.Add(DeltaLeft3.Value)
            qGL_2XML.AddArr(qL_Array)
        End If
        '--Step 4
        If chBoxLeft4.Checked = True And OffsetLeft4.Value <> 0 Then
            ' Outermost left row; placed at the sum of all four left widths.
            qL_offsetL.Add(qF_OffsetAlignment(qGL_Obj, OffsetLeft4.Value + OffsetLeft3.Value + OffsetLeft2.Value + OffsetLeft1.Value, LayerLeft4.Items(LayerLeft4.SelectedIndex),
                                              qF_GradeAndDeltaZ(OffsetLeft4.Value, GradeLeft4.Value, DeltaLeft4.Value)))
            If qL_offsetL.Item(qL_offsetL.Count - 1) Is Nothing Then MsgBox("Feature line could not be created.") : Return
            qL_Array.Clear()
            qL_Array.Add("Left4")
            qL_Array.Add(qL_offsetL.Item(qL_offsetL.Count - 1).Handle)
            qL_Array.Add(OffsetLeft4.Value)
            qL_Array.Add(LayerLeft4.Items(LayerLeft4.SelectedIndex))
            qL_Array.Add(GradeLeft4.Value)
            qL_Array.Add(DeltaLeft4.Value)
            qGL_2XML.AddArr(qL_Array)
        End If
        '----------------------------------------------------------Center----------------------------
        '--Step 
        If chBoxCenter.Checked = True And OffsetCenter.Value <> 0 Then
            ' The center offset is not added to either side and keeps its own sign, so a positive
            ' value lands on the same side as the left rows.
            qL_offsetL.Add(qF_OffsetAlignment(qGL_Obj, OffsetCenter.Value, LayerCenter.Items(LayerCenter.SelectedIndex),
                                              qF_GradeAndDeltaZ(OffsetCenter.Value, GradeCenter.Value, DeltaCenter.Value)))
            If qL_offsetL.Item(qL_offsetL.Count - 1) Is Nothing Then MsgBox("Feature line could not be created.") : Return
            qL_Array.Clear()
            qL_Array.Add("Center")
            qL_Array.Add(qL_offsetL.Item(qL_offsetL.Count - 1).Handle)
            qL_Array.Add(OffsetCenter.Value)
            qL_Array.Add(LayerCenter.Items(LayerCenter.SelectedIndex))
            qL_Array.Add(GradeCenter.Value)
            qL_Array.Add(DeltaCenter.Value)
            qGL_2XML.AddArr(qL_Array)
        End If
        '----------------------------------------------Right Side--------------------------------
        '--Step 1
        If chBoxRight1.Checked = True And OffsetRight1.Value <> 0 Then
            ' Negating the distance puts right rows on the side opposite the left ones; the grade
            ' helper gets the unsigned width and applies Math.Abs anyway.
            qL_offsetL.Add(qF_OffsetAlignment(qGL_Obj, -1 * OffsetRight1.Value, LayerRight1.Items(LayerRight1.SelectedIndex),
                                              qF_GradeAndDeltaZ(OffsetRight1.Value, GradeRight1.Value, DeltaRight1.Value)))
            If qL_offsetL.Item(qL_offsetL.Count - 1) Is Nothing Then MsgBox("Feature line could not be created.") : Return
            qL_Array.Clear()
            qL_Array.Add("Right1")
            qL_Array.Add(qL_offsetL.Item(qL_offsetL.Count - 1).Handle)
            qL_Array.Add(OffsetRight1.Value)
            qL_Array.Add(LayerRight1.Items(LayerRight1.SelectedIndex))
            qL_Array.Add(GradeRight1.Value)
            qL_Array.Add(DeltaRight1.Value)
            qGL_2XML.AddArr(qL_Array)
        End If

        '--Step 2
        If chBoxRight2.Checked = True And OffsetRight2.Value <> 0 Then
            ' Same cumulative rule as the left side, with the whole sum negated: Right1 = 3 and
            ' Right2 = 2 give -5.
            qL_offsetL.Add(qF_OffsetAlignment(qGL_Obj, -1 * (OffsetRight2.Value + OffsetRight1.Value), LayerRight2.Items(LayerRight2.SelectedIndex),
                                              qF_GradeAndDeltaZ(OffsetRight2.Value, GradeRight2.Value, DeltaRight2.Value)))
            If qL_offsetL.Item(qL_offsetL.Count - 1) Is Nothing Then MsgBox("Feature line could not be created.") : Return
            qL_Array.Clear()
            qL_Array.Add("Right2")
            qL_Array.Add(qL_offsetL.Item(qL_offsetL.Count - 1).Handle)
            qL_Array.Add(OffsetRight2.Value)
            qL_Array.Add(LayerRight2.Items(LayerRight2.SelectedIndex))
            qL_Array.Add(GradeRight2.Value)
            qL_Array.Add(DeltaRight2.Value)
            qGL_2XML.AddArr(qL_Array)
        End If

        '----Step 3
        If chBoxRight3.Checked = True And OffsetRight3.Value <> 0 Then
            qL_offsetL.Add(qF_OffsetAlignment(qGL_Obj, -1 * (OffsetRight3.Value + OffsetRight2.Value + OffsetRight1.Value), LayerRight3.Items(LayerRight3.SelectedIndex),
                                              qF_GradeAndDeltaZ(OffsetRight3.Value, GradeRight3.Value, DeltaRight3.Value)))
            If qL_offsetL.Item(qL_offsetL.Count - 1) Is Nothing Then MsgBox("Feature line could not be created.") : Return
            qL_Array.Clear()
            qL_Array.Add("Right3")
            qL_Array.Add(qL_offsetL.Item(qL_offsetL.Count - 1).Handle)
            qL_Array.Add(OffsetRight3.Value)
            qL_Array.Add(LayerRight3.Items(LayerRight3.SelectedIndex))
            qL_Array.Add(GradeRight3.Value)
            qL_Array.Add(DeltaRight3.Value)
            qGL_2XML.AddArr(qL_Array)
        End If
        '--Step 4
        If chBoxRight4.Checked = True And OffsetRight4.Value <> 0 Then
            qL_offsetL.Add(qF_OffsetAlignment(qGL_Obj, -1 * (OffsetRight4.Value + OffsetRight3.Value + OffsetRight2.Value + OffsetRight1.Value), LayerRight4.Items(LayerRight4.SelectedIndex),
                                              qF_GradeAndDeltaZ(OffsetRight4.Value, GradeRight4.Value, DeltaRight4.Value)))
            If qL_offsetL.Item(qL_offsetL.Count - 1) Is Nothing Then MsgBox("Feature line could not be created.") : Return
            qL_Array.Clear()
            qL_Array.Add("Right4")
            qL_Array.Add(qL_offsetL.Item(qL_offsetL.Count - 1).Handle)
            qL_Array.Add(OffsetRight4.Value)
            qL_Array.Add(LayerRight4.Items(LayerRight4.SelectedIndex))
            qL_Array.Add(GradeRight4.Value)
            qL_Array.Add(DeltaRight4.Value)
            qGL_2XML.AddArr(qL_Array)
        End If
        ' Closing raises FormClosed, which releases the COM handles and disposes qGL_Obj, so
        ' nothing after this line may use them.
        Me.Close()

        ' The recorded rows are emptied here, so qGL_2XML holds them only while this click runs.
        q_CleanUpqGL_2XML()

        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' Updating and regenerating the active document makes the new feature lines appear without
        ' a manual regen.
        acDoc.Editor.UpdateScreen()
        acDoc.Editor.Regen()

    End Sub

    ''' <summary>
    ''' Prompts until the user picks an entity whose DXF class is AECC_ALIGNMENT or presses Esc.
    ''' Other prompt statuses simply prompt again. The returned object was opened in a transaction
    ''' that is disposed in Finally, and the code after it reads its Handle and ObjectId.
    ''' </summary>
    Function qF_PickAlignmentScr()
        Dim q_Trans As Transaction = Nothing
        Dim q_Obj As DBObject = Nothing
        Dim qlg_flag As Boolean = True

        Try
            Do While qlg_flag
                Dim q_Prompt As PromptEntityResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.GetEntity(vbCrLf & "Pick Feature Line or Esc for exit: ")

                ' Esc leaves q_Obj as Nothing, which makes Init return False.
                If q_Prompt.Status = PromptStatus.Cancel Then
                    qlg_flag = False
                ElseIf q_Prompt.Status = PromptStatus.OK Then
                    If q_Prompt.ObjectId.ObjectClass.DxfName = "AECC_ALIGNMENT" Then
                        q_Trans = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction
                        q_Obj = q_Trans.GetObject(q_Prompt.ObjectId, OpenMode.ForRead)
                        qlg_flag = False
                    Else
                        MsgBox("Selected Entity isn't an ALIGNMENT" & vbCrLf & "Please reselect or Esc for exit")
                    End If
                End If
            Loop
        Catch ex As Exception
            ' Any exception during picking also yields Nothing.
            q_Obj = Nothing
        Finally
            If q_Trans IsNot Nothing Then
                q_Trans.Dispose()
            End If
        End Try
        Return q_Obj

    End Function
    ''' <summary>
    ''' Maps a managed alignment object to its COM AeccAlignment. It gathers alignments from every
    ''' site plus the siteless ones and matches their handle strings; if several match, the last one
    ''' wins. If nothing matches, it tries treating obj itself as a COM alignment, returning Nothing
    ''' if that cast or check fails.
    ''' </summary>
    Function qF_ImpAlingment2AeccDbAlignment(obj) As Autodesk.AECC.Interop.Land.AeccAlignment
        Dim q_Obj As Autodesk.AECC.Interop.Land.AeccAlignment = Nothing
        Try
            If obj.ObjectId.ObjectClass.DxfName = "AECC_ALIGNMENT" Then
                Dim q_Sites As Autodesk.AECC.Interop.Land.AeccSites = g_oCivil3DDb.Sites
                Dim q_Align As New List(Of Autodesk.AECC.Interop.Land.AeccAlignment)

                For Each q_Site As Autodesk.AECC.Interop.Land.AeccSite In q_Sites
                    For Each q_ALignm As Autodesk.AECC.Interop.Land.AeccAlignment In q_Site.Alignments
                        q_Align.Add(q_ALignm)
                    Next
                Next
                ' Siteless alignments live on the document, not in any site, so they have to be
                ' added separately or they could never match.
                Dim q_ALignmSitesless As Autodesk.AECC.Interop.Land.AeccAlignmentsSiteless = g_oCivil3DDoc.AlignmentsSiteless
                For Each q_Align_Nosites As Autodesk.AECC.Interop.Land.AeccAlignment In q_ALignmSitesless
                    q_Align.Add(q_Align_Nosites)
                Next

                ' Hex output must match the format of the COM Handle property for this string
                ' comparison to succeed.
                Dim q_Hand As String = Hex(obj.Handle.Value)
                For Each q_Alig In q_Align
                    If q_Alig.Handle = q_Hand Then
                        q_Obj = q_Alig
                    End If
                Next
            End If
        Catch
            q_Obj = Nothing
        End Try

        If q_Obj Is Nothing Then
            Try
                ' Fallback for callers that already pass a COM alignment: its ObjectName
                ' identifies it, and a managed object fails the cast and lands in Catch.
                If CType(obj, Autodesk.AECC.Interop.Land.AeccAlignment).ObjectName = "AeccDbAlignment" Then
                    q_Obj = CType(obj, Autodesk.AECC.Interop.Land.AeccAlignment)
                End If
            Catch
                q_Obj = Nothing
            End Try
        End If

        Return q_Obj

    End Function
    ''' <summary>
    ''' Builds one feature line at q_offsetValue from the alignment: it copies the alignment into a
    ''' temporary polyline, sets its elevation, offsets it and converts the first offset curve, all
    ''' in one transaction. Any exception is swallowed, so a Nothing result is the only failure
    ''' signal. An omitted q_DeltaZ is 0, which leaves the elevation unchanged.
    ''' </summary>
    Function qF_OffsetAlignment(obj As Object, q_offsetValue As Double, q_Layer As String, Optional q_DeltaZ As Double = Nothing) As Autodesk.AECC.Interop.Land.AeccLandFeatureLine
        Dim q_Obj As Autodesk.AECC.Interop.Land.AeccLandFeatureLine = Nothing
        Try
            If obj IsNot Nothing Then
                Dim aeccAlign As AeccAlignment = qF_ImpAlingment2AeccDbAlignment(obj)
                Dim q_DataB As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                If obj IsNot Nothing And aeccAlign IsNot Nothing Then
                    Using q_Trans As Transaction = q_DataB.TransactionManager.StartTransaction
                        Dim q_BlockT As BlockTable = q_Trans.GetObject(q_DataB.BlockTableId, OpenMode.ForRead)
                        Dim q_BlockTR As BlockTableRecord = q_Trans.GetObject(q_BlockT(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                        ' A managed Polyline is rebuilt from the COM lightweight polyline so
                        ' GetOffsetCurves can be called on it.
                        Dim q_Poly As Polyline = New Polyline
                        q_Poly.SetDatabaseDefaults()
                        Dim q_Poly_ALine As AcadLWPolyline = aeccAlign.GetLWPolyline()
                        ' Coordinates is a flat x,y array, so the vertex count is half its length:
                        ' 8 values give vertices 0 to 3. Copying each bulge keeps arcs as arcs.
                        For i As Integer = 0 To (q_Poly_ALine.Coordinates.Length / 2 - 1)
                            Dim pt As Point2d = New Point2d(q_Poly_ALine.Coordinate(i)(0), q_Poly_ALine.Coordinate(i)(1))
                            Dim bulge As Double = q_Poly_ALine.GetBulge(i)
                            q_Poly.AddVertexAt(i, pt, bulge, 0, 0)
                        Next
                        q_BlockTR.AppendEntity(q_Poly)
                        q_Trans.AddNewlyCreatedDBObject(q_Poly, True)
                        ' The elevation is set before offsetting so the offset curve, built in the
                        ' same plane, carries it into the feature line.
                        If q_DeltaZ <> 0 Then
                            q_Poly.Elevation = q_DeltaZ
                        End If
                        ' The sign of the distance chooses the side; only the first curve in the
                        ' returned collection is turned into a feature line.
                        Dim qL_Offsets As DBObjectCollection = q_Poly.GetOffsetCurves(q_offsetValue)

                        ' The offset curves must be in the database with an ObjectId, because
                        ' AddFromPolyline takes that id's OldIdPtr.
                        For Each qL_Offset2 As Entity In qL_Offsets
                            q_BlockTR.AppendEntity(qL_Offset2)
                            q_Trans.AddNewlyCreatedDBObject(qL_Offset2, True)
                        Next

                        Dim q_sites As AeccSites = g_oCivil3DDb.Sites

                        ' A site named "Site 1" is created when the drawing has none, so the first
                        ' site always exists; every feature line is added to that first site.
                        If q_sites.Count = 0 Then
                            q_sites.Add("Site 1")
                        End If

                        Dim q_sites_flines = q_sites.Item(0).FeatureLines

                        ' The "Standard" style is passed by name; the layer is set afterwards from
                        ' the row's combo.
                        q_Obj = q_sites_flines.AddFromPolyline(qL_Offsets(0).ObjectId.OldIdPtr, "Standard")
                        q_Obj.Layer = q_Layer

                        ' Deletes the temporary COM polyline, the first offset curve and the
                        ' copied polyline, leaving only the feature line from this call.
                        q_Poly_ALine.Delete()
                        qL_Offsets(0).Erase()
                        q_Poly.Erase(True)
                        q_Poly.Dispose()
                        ' Commit happens only after every step above succeeds; an exception skips
                        ' it and the Using block disposes the transaction uncommitted.
                        q_Trans.Commit()
                    End Using

                End If
            End If
        Catch ex As Exception

        End Try
        Return q_Obj
    End Function
    ''' <summary>
    ''' Gets the Civil 3D COM application from ceApp.AeccCOMApp and, when present, caches its active
    ''' document and that document's database for the other methods.
    ''' </summary>
    Function Civil3DObtained() As Boolean
        Dim g_oAcadApp As Autodesk.AutoCAD.Interop.AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        g_oCivil3D = ceApp.AeccCOMApp
        If g_oCivil3D Is Nothing Then
            MsgBox("Error creating appliaction exit.")
            Return False
        Else
            g_oCivil3DDoc = g_oCivil3D.ActiveDocument
            g_oCivil3DDb = CType(g_oCivil3D.ActiveDocument, Autodesk.AutoCAD.Interop.IAcadDocument).Database
            Return True
        End If
    End Function

    ''' <summary>
    ''' Lowers the row's delta by its width times grade percent: offset -4, grade 1.5, delta 0 gives
    ''' 0 - 4*1.5/100 = -0.06. A zero grade or zero offset returns the delta unchanged; a negative
    ''' grade raises it.
    ''' </summary>
    Function qF_GradeAndDeltaZ(ByVal q_offsetValue As Double, ByVal q_Grade As Double, ByVal q_DeltaZ As Double) As Double
        If q_Grade <> 0 And q_offsetValue <> 0 Then
            'Offset is the distance between the existing polyline and the new polyline
            q_DeltaZ = q_DeltaZ - Math.Abs(q_offsetValue) * q_Grade / 100
        End If
        Return q_DeltaZ
    End Function

    ''' <summary>
    ''' Copies each checked left row onto the matching right row; unchecked left rows and the center
    ''' row are not touched. Rows run 1 to 4 so that when a right checkbox is set, its guard handler
    ''' finds the inner right rows already checked and filled.
    ''' </summary>
    Private Sub btnMirror_Click(sender As Object, e As EventArgs) Handles btnMirror.Click
        If chBoxLeft1.Checked = True Then
            chBoxRight1.Checked = True
            OffsetRight1.Value = OffsetLeft1.Value
            GradeRight1.Value = GradeLeft1.Value
            DeltaRight1.Value = DeltaLeft1.Value
            LayerRight1.SelectedIndex = LayerLeft1.SelectedIndex

        End If
        If chBoxLeft2.Checked = True Then
            chBoxRight2.Checked = True
            OffsetRight2.Value = OffsetLeft2.Value
            GradeRight2.Value = GradeLeft2.Value
            DeltaRight2.Value = DeltaLeft2.Value
            LayerRight2.SelectedIndex = LayerLeft2.SelectedIndex

        End If
        If chBoxLeft3.Checked = True Then
            chBoxRight3.Checked = True
            OffsetRight3.Value = OffsetLeft3.Value
            GradeRight3.Value = GradeLeft3.Value
            DeltaRight3.Value = DeltaLeft3.Value
            LayerRight3.SelectedIndex = LayerLeft3.SelectedIndex

        End If
        If chBoxLeft4.Checked = True Then
            chBoxRight4.Checked = True
            OffsetRight4.Value = OffsetLeft4.Value
            GradeRight4.Value = GradeLeft4.Value
            DeltaRight4.Value = DeltaLeft4.Value
            LayerRight4.SelectedIndex = LayerLeft4.SelectedIndex

        End If
    End Sub
    ''' <summary>
    ''' Returns the name of every layer in the active drawing, in layer table order, for the layer
    ''' combos.
    ''' </summary>
    Function qF_GetAllLayers() As List(Of String)
        Dim objListLayers As New List(Of String)
        Dim q_db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using q_Trans = q_db.TransactionManager.StartTransaction
            Dim q_LayerTable As LayerTable = q_Trans.GetObject(q_db.LayerTableId, OpenMode.ForRead)
            For Each q_Obj As ObjectId In q_LayerTable
                Dim q_LayerTableR As LayerTableRecord = q_Trans.GetObject(q_Obj, OpenMode.ForRead)
                objListLayers.Add(q_LayerTableR.Name)
            Next

            q_Trans.Commit()
            q_Trans.Dispose()

        End Using
        Return objListLayers
    End Function
    ''' <summary>
    ''' Must be called before the form is shown; False means the pick was cancelled and the form
    ''' should not open. All nine combos get the same layer array and start on the current layer
    ''' from CLAYER.
    ''' </summary>
    Function Init() As Boolean
        qGL_Obj = qF_PickAlignmentScr()
        If qGL_Obj Is Nothing Then
            Return False
        End If
        Dim qL_Layers As List(Of String) = qF_GetAllLayers()
        Dim q_db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        ' CLAYER names a layer of this drawing, so IndexOf finds it in the list from
        ' qF_GetAllLayers.
        Dim qS_CLayer As String = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("CLAYER")
        Dim qO_Grid = qL_Layers.ToArray

        'Left Side
        LayerLeft1.Items.AddRange(qO_Grid)
        LayerLeft1.SelectedIndex = LayerLeft1.Items.IndexOf(qS_CLayer)

        LayerLeft2.Items.AddRange(qO_Grid)
        LayerLeft2.SelectedIndex = LayerLeft2.Items.IndexOf(qS_CLayer)

        LayerLeft3.Items.AddRange(qO_Grid)
        LayerLeft3.SelectedIndex = LayerLeft3.Items.IndexOf(qS_CLayer)

        LayerLeft4.Items.AddRange(qO_Grid)
        LayerLeft4.SelectedIndex = LayerLeft4.Items.IndexOf(qS_CLayer)

        'Center side
        LayerCenter.Items.AddRange(qO_Grid)
        LayerCenter.SelectedIndex = LayerCenter.Items.IndexOf(qS_CLayer)

        'Right side
        LayerRight1.Items.AddRange(qO_Grid)
        LayerRight1.SelectedIndex = LayerRight1.Items.IndexOf(qS_CLayer)

        LayerRight2.Items.AddRange(qO_Grid)
        LayerRight2.SelectedIndex = LayerRight2.Items.IndexOf(qS_CLayer)

        LayerRight3.Items.AddRange(qO_Grid)
        LayerRight3.SelectedIndex = LayerRight3.Items.IndexOf(qS_CLayer)

        LayerRight4.Items.AddRange(qO_Grid)
        LayerRight4.SelectedIndex = LayerRight4.Items.IndexOf(qS_CLayer)

        Return True

    End Function

    ''' <summary>
    ''' Runs for OK, Cancel and the window close box alike, releasing the COM handles, clearing the
    ''' record and disposing the picked alignment object.
    ''' </summary>
    Private Sub FrmMultipliAlignmentOffset2FeatureLines_FormClosed(sender As Object, e As FormClosedEventArgs) _
    Handles MyBase.FormClosed

        g_oCivil3D = Nothing
        g_oCivil3DDoc = Nothing
        g_oCivil3DDb = Nothing
        q_CleanUpqGL_2XML()

        qGL_Obj.Dispose()

    End Sub

    ''' <summary>
    ''' Each guard is checked only when a box becomes checked. Setting Checked back to False raises
    ''' this event again, but then the condition is false. Unchecking an inner row later is not
    ''' checked here.
    ''' </summary>
    Private Sub chBoxLeft2_CheckedChanged(sender As Object, e As EventArgs) Handles chBoxLeft2.CheckedChanged
        If chBoxLeft2.Checked = True And (chBoxLeft1.Checked = False Or (CDbl(OffsetLeft1.Value) = 0)) Then
            MsgBox("All previous stations should be checked with offset not equal 0.0")
            chBoxLeft2.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Row 3 needs rows 1 and 2 checked with nonzero offsets; a zero offset in a checked inner row
    ''' is rejected the same as an unchecked one.
    ''' </summary>
    Private Sub chBoxLeft3_CheckedChanged(sender As Object, e As EventArgs) Handles chBoxLeft3.CheckedChanged
        If chBoxLeft3.Checked = True And (chBoxLeft1.Checked = False Or (CDbl(OffsetLeft1.Value) = 0) _
                                     Or chBoxLeft2.Checked = False Or (CDbl(OffsetLeft2.Value) = 0)) Then
            MsgBox("All previous stations should be checked with offset not equal 0.0")
            chBoxLeft3.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Row 4 needs all three inner left rows checked with nonzero offsets.
    ''' </summary>
    Private Sub chBoxLeft4_CheckedChanged(sender As Object, e As EventArgs) Handles chBoxLeft4.CheckedChanged
        If chBoxLeft4.Checked = True And (chBoxLeft1.Checked = False Or (CDbl(OffsetLeft1.Value) = 0) _
                                     Or chBoxLeft2.Checked = False Or (CDbl(OffsetLeft2.Value) = 0) _
                                     Or chBoxLeft3.Checked = False Or (CDbl(OffsetLeft3.Value) = 0)) Then
            MsgBox("All previous stations should be checked with offset not equal 0.0")
            chBoxLeft4.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Right-side guards follow the same rules as the left ones, including when btnMirror_Click
    ''' checks these boxes from code.
    ''' </summary>
    Private Sub chBoxRight2_CheckedChanged(sender As Object, e As EventArgs) Handles chBoxRight2.CheckedChanged
        If chBoxRight2.Checked = True And (chBoxRight1.Checked = False Or (CDbl(OffsetRight1.Value) = 0)) Then
            MsgBox("All previous stations should be checked with offset not equal 0.0")
            chBoxRight2.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Row 3 on the right needs rows 1 and 2 checked with nonzero offsets.
    ''' </summary>
    Private Sub chBoxRight3_CheckedChanged(sender As Object, e As EventArgs) Handles chBoxRight3.CheckedChanged
        If chBoxRight3.Checked = True And (chBoxRight1.Checked = False Or (CDbl(OffsetRight1.Value) = 0) _
                                     Or chBoxRight2.Checked = False Or (CDbl(OffsetRight2.Value) = 0)) Then
            MsgBox("All previous stations should be checked with offset not equal 0.0")
            chBoxRight3.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Row 4 on the right needs all three inner right rows checked with nonzero offsets.
    ''' </summary>
    Private Sub chBoxRight4_CheckedChanged(sender As Object, e As EventArgs) Handles chBoxRight4.CheckedChanged
        If chBoxRight4.Checked = True And (chBoxRight1.Checked = False Or (CDbl(OffsetRight1.Value) = 0) _
                                     Or chBoxRight2.Checked = False Or (CDbl(OffsetRight2.Value) = 0) _
                                     Or chBoxRight3.Checked = False Or (CDbl(OffsetRight3.Value) = 0)) Then
            MsgBox("All previous stations should be checked with offset not equal 0.0")
            chBoxRight4.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Empties each stored row list, then the outer list, and drops the stored alignment handle; it
    ''' is called after OK and again from FormClosed.
    ''' </summary>
    Sub q_CleanUpqGL_2XML()
        If Not qGL_2XML Is Nothing Then
            For Each Item As ArrayList In qGL_2XML.ArrState
                Item.Clear()
            Next
            qGL_2XML.ArrState.Clear()
        End If
        qGL_2XML.Hanlder = Nothing
    End Sub

    ''' <summary>
    ''' Cancel only closes; the cleanup and disposal run in the FormClosed handler.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
