''' <summary>
''' Lets the user pick a Civil 3D alignment and builds up to nine feature lines parallel to it, one
''' per checked row with a nonzero offset: four left, one center and four right. Init must run
''' first, because it stores the picked object in qGL_Obj and fills every layer box. The OK handler
''' connects to the Civil 3D COM objects, then for each row calls qF_OffsetAlignment with a
''' cumulative offset, the row's layer and an elevation from qF_GradeAndDeltaZ. Each created line's
''' handle and settings are recorded in qGL_2XML, which q_CleanUpqGL_2XML empties when OK finishes
''' or the form closes.
''' </summary>
Public Class FrmMultipliAlignmentOffset2FeatureLines
    Public g_oCivil3D As Autodesk.AECC.Interop.UiLand.AeccApplication  'g_oCivil3D variable represents the AeccApplication object
    Public g_oCivil3DDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument  'g_oCivil3DDoc variable represents the IAeccDocument object
    Public g_oCivil3DDb As Autodesk.AECC.Interop.Land.IAeccDatabase 'g_oCivil3DDb variable represents IAeccDatabase interface which represents database
    ''' <summary>
    ''' The alignment picked in Init through qF_PickAlignmentScr. It is Nothing when the user
    ''' pressed Esc, and Init then returns False.
    ''' </summary>
    Public qGL_Obj As Autodesk.AutoCAD.DatabaseServices.DBObject
    ''' <summary>
    ''' Collects one record per created feature line plus the alignment handle. It is created with
    ''' the form, so its ArrState list exists before OK is pressed.
    ''' </summary>
    Public qGL_2XML As New qCl_AligmentOffset
    ''' <summary>
    ''' Rows are processed in a fixed order: Left1 to Left4, Center, then Right1 to Right4. Each row
    ''' is skipped unless it is checked and its offset is nonzero. Left and center offsets are
    ''' passed positive and right offsets negative, so the sign picks the side of the alignment.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Refreshes the COM application, document and database each time OK is pressed. If the COM
        ' application is unavailable, nothing is created.
        If Not Civil3DObtained() Then Return
        ' Stores the alignment handle as an uppercase hex string, the same form
        ' qF_ImpAlingment2AeccDbAlignment uses to match COM alignments.
        qGL_2XML.Hanlder = Hex(Me.qGL_Obj.Handle.Value)
        Dim q_Fg As New List(Of Autodesk.AECC.Interop.Land.AeccLandFeatureLine)
        ' One reusable buffer for the current row's record. It is cleared before each row, which
        ' is safe because AddArr stores a copy.
        Dim qGL_Arr As New ArrayList
        If Me.chBoxLeft1.Checked And Me.OffsetLeft1.Value <> 0 Then
            ' Left1 is offset by its own value only. The elevation comes from this row's offset,
            ' grade and delta alone.
            q_Fg.Add(qF_OffsetAlignment(qGL_Obj, Convert.ToDouble(Me.OffsetLeft1.Value), CStr(Me.LayerLeft1.Items(Me.LayerLeft1.SelectedIndex)), qF_GradeAndDeltaZ(Convert.ToDouble(Me.OffsetLeft1.Value), Convert.ToDouble(Me.GradeLeft1.Value), Convert.ToDouble(Me.DeltaLeft1.Value))))
            ' If qF_OffsetAlignment returns Nothing, the handler stops and the form stays open.
            ' Feature lines and records made for earlier rows in this click remain.
            If q_Fg.Item(q_Fg.Count - 1) Is Nothing Then MsgBox("Feature line could not be created.") : Return
            qGL_Arr.Clear()
            qGL_Arr.Add("Left1")
            ' Record layout, in order: row name, feature line COM handle, row offset (not the
            ' cumulative one), layer name, grade, delta.
            qGL_Arr.Add(q_Fg.Item(q_Fg.Count - 1).Handle)
            qGL_Arr.Add(Me.OffsetLeft1.Value)
            qGL_Arr.Add(Me.LayerLeft1.Items(Me.LayerLeft1.SelectedIndex))
            qGL_Arr.Add(Me.GradeLeft1.Value)
            qGL_Arr.Add(Me.DeltaLeft1.Value)
            qGL_2XML.AddArr(qGL_Arr)
        End If

        If Me.chBoxLeft2.Checked And Me.OffsetLeft2.Value <> 0 Then
            ' Left2 sits at the sum of its own offset and Left1's, for example 3.5 + 2.0 = 5.5.
            ' Its elevation still uses only Left2's 2.0 offset, grade and delta. The sum reads
            ' Left1's value as it stands when OK is pressed.
            q_Fg.Add(qF_OffsetAlignment(qGL_Obj, Convert.ToDouble(Me.OffsetLeft2.Value + Me.OffsetLeft1.Value), CStr(Me.LayerLeft2.Items(Me.LayerLeft2.SelectedIndex)), qF_GradeAndDeltaZ(Convert.ToDouble(Me.OffsetLeft2.Value), Convert.ToDouble(Me.GradeLeft2.Value), Convert.ToDouble(Me.DeltaLeft2.Value))))
            If q_Fg.Item(q_Fg.Count - 1) Is Nothing Then MsgBox("Feature line could not be created.") : Return
            qGL_Arr.Clear()
            qGL_Arr.Add("Left2")
            qGL_Arr.Add(q_Fg.Item(q_Fg.Count - 1).Handle)
            qGL_Arr.Add(Me.OffsetLeft2.Value)
            qGL_Arr.Add(Me.LayerLeft2.Items(Me.LayerLeft2.SelectedIndex))
            qGL_Arr.Add(Me.GradeLeft2.Value)
            qGL_Arr.Add(Me.DeltaLeft2.Value)
            qGL_2XML.AddArr(qGL_Arr)
        End If

        If Me.chBoxLeft3.Checked And Me.OffsetLeft3.Value <> 0 Then
            ' Cumulative offset over rows 1 to 3 of the left side. Only row 3's own values feed
            ' the elevation.
            q_Fg.Add(qF_OffsetAlignment(qGL_Obj, Convert.ToDouble(Me.OffsetLeft3.Value + Me.OffsetLeft2.Value + Me.OffsetLeft1.Value), CStr(Me.LayerLeft3.Items(Me.LayerLeft3.SelectedIndex)), qF_GradeAndDeltaZ(Convert.ToDouble(Me.OffsetLeft3.Value), Convert.ToDouble(Me.GradeLeft3.Value), Convert.ToDouble(Me.DeltaLeft3.Value))))
            If q_Fg.Item(q_Fg.Count - 1) Is Nothing Then MsgBox("Feature line could not be created.") : Return
            qGL_Arr.Clear()
            qGL_Arr.Add("Left3")
            qGL_Arr.Add(q_Fg.Item(q_Fg.Count - 1).Handle)
            qGL_Arr.Add(Me.OffsetLeft3.Value)
            qGL_Arr.Add(Me.LayerLeft3.Items(Me.LayerLeft3.SelectedIndex))
            qGL_Arr.Add(Me.GradeLeft3.Value)
            qGL_Arr.Add(Me.DeltaLeft3.Value)
            qGL_2XML.AddArr(qGL_Arr)
        End If

        If Me.chBoxLeft4.Checked And Me.OffsetLeft4.Value <> 0 Then
            ' Cumulative offset over all four left rows.
            q_Fg.Add(qF_OffsetAlignment(qGL_Obj, Convert.ToDouble(Me.OffsetLeft4.Value + Me.OffsetLeft3.Value + Me.OffsetLeft2.Value + Me.OffsetLeft1.Value), CStr(Me.LayerLeft4.Items(Me.LayerLeft4.SelectedIndex)), qF_GradeAndDeltaZ(Convert.ToDouble(Me.OffsetLeft4.Value), Convert.ToDouble(Me.GradeLeft4.Value), Convert.ToDouble(Me.DeltaLeft4.Value))))
            If q_Fg.Item(q_Fg.Count - 1) Is Nothing Then MsgBox("Feature line could not be created.") : Return
            qGL_Arr.Clear()
            qGL_Arr.Add("Left4")
            qGL_Arr.Add(q_Fg.Item(q_Fg.Count - 1).Handle)
            qGL_Arr.Add(Me.OffsetLeft4.Value)
            qGL_Arr.Add(Me.LayerLeft4.Items(Me.LayerLeft4.SelectedIndex))
            qGL_Arr.Add(Me.GradeLeft4.Value)
            qGL_Arr.Add(Me.DeltaLeft4.Value)
            qGL_2XML.AddArr(qGL_Arr)
        End If

        If Me.chBoxCenter.Checked And Me.OffsetCenter.Value <> 0 Then
            ' Center uses only its own offset, with a positive sign like the left rows, and does
            ' not add to any other row.
            q_Fg.Add(qF_OffsetAlignment(qGL_Obj, Convert.ToDouble(Me.OffsetCenter.Value), CStr(Me.LayerCenter.Items(Me.LayerCenter.SelectedIndex)), qF_GradeAndDeltaZ(Convert.ToDouble(Me.OffsetCenter.Value), Convert.ToDouble(Me.GradeCenter.Value), Convert.ToDouble(Me.DeltaCenter.Value))))
            If q_Fg.Item(q_Fg.Count - 1) Is Nothing Then MsgBox("Feature line could not be created.") : Return
            qGL_Arr.Clear()
            qGL_Arr.Add("Center")
            qGL_Arr.Add(q_Fg.Item(q_Fg.Count - 1).Handle)
            qGL_Arr.Add(Me.OffsetCenter.Value)
            qGL_Arr.Add(Me.LayerCenter.Items(Me.LayerCenter.SelectedIndex))
            qGL_Arr.Add(Me.GradeCenter.Value)
            qGL_Arr.Add(Me.DeltaCenter.Value)
            qGL_2XML.AddArr(qGL_Arr)
        End If
        'now Right
        If Me.chBoxRight1.Checked And Me.OffsetRight1.Value <> 0 Then
            ' Right rows negate the offset so the curve goes to the other side. qF_GradeAndDeltaZ
            ' takes the absolute offset, so the grade acts the same on both sides.
            q_Fg.Add(qF_OffsetAlignment(qGL_Obj, -1 * Convert.ToDouble(Me.OffsetRight1.Value), CStr(Me.LayerRight1.Items(Me.LayerRight1.SelectedIndex)), qF_GradeAndDeltaZ(Convert.ToDouble(Me.OffsetRight1.Value), Convert.ToDouble(Me.GradeRight1.Value), Convert.ToDouble(Me.DeltaRight1.Value))))
            If q_Fg.Item(q_Fg.Count - 1) Is Nothing Then MsgBox("Feature line could not be created.") : Return
            qGL_Arr.Clear()
            qGL_Arr.Add("Right1")
            qGL_Arr.Add(q_Fg.Item(q_Fg.Count - 1).Handle)
            qGL_Arr.Add(Me.OffsetRight1.Value)
            qGL_Arr.Add(Me.LayerRight1.Items(Me.LayerRight1.SelectedIndex))
            qGL_Arr.Add(Me.GradeRight1.Value)
            qGL_Arr.Add(Me.DeltaRight1.Value)
            qGL_2XML.AddArr(qGL_Arr)
        End If

        If Me.chBoxRight2.Checked And Me.OffsetRight2.Value <> 0 Then
            ' Right2 sits at -(Right2 + Right1). For example, offsets of 3.5 and 2.0 give -5.5.
            q_Fg.Add(qF_OffsetAlignment(qGL_Obj, -1 * Convert.ToDouble(Me.OffsetRight2.Value + Me.OffsetRight1.Value), CStr(Me.LayerRight2.Items(Me.LayerRight2.SelectedIndex)), qF_GradeAndDeltaZ(Convert.ToDouble(Me.OffsetRight2.Value), Convert.ToDouble(Me.GradeRight2.Value), Convert.ToDouble(Me.DeltaRight2.Value))))
            If q_Fg.Item(q_Fg.Count - 1) Is Nothing Then MsgBox("Feature line could not be created.") : Return
            qGL_Arr.Clear()
            qGL_Arr.Add("Right2")
            qGL_Arr.Add(q_Fg.Item(q_Fg.Count - 1).Handle)
            qGL_Arr.Add(Me.OffsetRight2.Value)
            qGL_Arr.Add(Me.LayerRight2.Items(Me.LayerRight2.SelectedIndex))
            qGL_Arr.Add(Me.GradeRight2.Value)
            qGL_Arr.Add(Me.DeltaRight2.Value)
            qGL_2XML.AddArr(qGL_Arr)
        End If

        If Me.chBoxRight3.Checked And Me.OffsetRight3.Value <> 0 Then
            q_Fg.Add(qF_OffsetAlignment(qGL_Obj, -1 * Convert.ToDouble(Me.OffsetRight3.Value + Me.OffsetRight2.Value + Me.OffsetRight1.Value), CStr(Me.LayerRight3.Items(Me.LayerRight3.SelectedIndex)), qF_GradeAndDeltaZ(Convert.ToDouble(Me.OffsetRight3.Value), Convert.ToDouble(Me.GradeRight3.Value), Convert.ToDouble(Me.DeltaRight3.Value))))
            If q_Fg.Item(q_Fg.Count - 1) Is Nothing Then MsgBox("Feature line could not be created.") : Return
            qGL_Arr.Clear()
            qGL_Arr.Add("Right3")
            qGL_Arr.Add(q_Fg.Item(q_Fg.Count - 1).Handle)
            qGL_Arr.Add(Me.OffsetRight3.Value)
            qGL_Arr.Add(Me.LayerRight3.Items(Me.LayerRight3.SelectedIndex))
            qGL_Arr.Add(Me.GradeRight3.Value)
            qGL_Arr.Add(Me.DeltaRight3.Value)
            qGL_2XML.AddArr(qGL_Arr)
        End If

        If Me.chBoxRight4.Checked And Me.OffsetRight4.Value <> 0 Then
            q_Fg.Add(qF_OffsetAlignment(qGL_Obj, -1 * Convert.ToDouble(Me.OffsetRight4.Value + Me.OffsetRight3.Value + Me.OffsetRight2.Value + Me.OffsetRight1.Value), CStr(Me.LayerRight4.Items(Me.LayerRight4.SelectedIndex)), qF_GradeAndDeltaZ(Convert.ToDouble(Me.OffsetRight4.Value), Convert.ToDouble(Me.GradeRight4.Value), Convert.ToDouble(Me.DeltaRight4.Value))))
            If q_Fg.Item(q_Fg.Count - 1) Is Nothing Then MsgBox("Feature line could not be created.") : Return
            qGL_Arr.Clear()
            qGL_Arr.Add("Right4")
            qGL_Arr.Add(q_Fg.Item(q_Fg.Count - 1).Handle)
            qGL_Arr.Add(Me.OffsetRight4.Value)
            qGL_Arr.Add(Me.LayerRight4.Items(Me.LayerRight4.SelectedIndex))
            qGL_Arr.Add(Me.GradeRight4.Value)
            qGL_Arr.Add(Me.DeltaRight4.Value)
            qGL_2XML.AddArr(qGL_Arr)
        End If

        ' Closing first and then clearing means the recorded rows are dropped once all lines are
        ' built. q_CleanUpqGL_2XML tolerates being run again from FormClosed on an already empty
        ' list.
        Me.Close()
        Me.q_CleanUpqGL_2XML()
        ''regen
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document
        ' UpdateScreen and Regen on the active document make the new feature lines show without a
        ' manual regen.
        doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        doc.Editor.UpdateScreen()
        doc.Editor.Regen()
    End Sub
    ''' <summary>
    ''' Loops on the entity prompt until the user presses Esc or picks an entity whose DXF class is
    ''' AECC_ALIGNMENT. Any other pick shows a message and prompts again. It returns the opened
    ''' object, or Nothing on Esc or on any exception.
    ''' </summary>
    Public Function qF_PickAlignmentScr()
        Dim qF_EntObj As Autodesk.AutoCAD.DatabaseServices.DBObject = Nothing
        Dim q1 As Boolean = True
        Dim qF_trans As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing
        Try
            Do While q1
                Dim qF_Ent As Autodesk.AutoCAD.EditorInput.PromptEntityResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.GetEntity(vbCrLf & "Pick Feature Line or Esc for exit: ")
                ' Esc ends the loop with qF_EntObj still Nothing, which Init treats as no
                ' selection. Other statuses, such as a pick on empty space, just prompt again.
                If qF_Ent.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.Cancel Then
                    q1 = False
                ElseIf qF_Ent.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                    'Name of Alignment
                    If qF_Ent.ObjectId.ObjectClass.DxfName = "AECC_ALIGNMENT" Then
                        Dim qF_Document As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                        ' The transaction is started only for a matching pick, and the loop ends
                        ' right after. At most one transaction exists for the Finally block to
                        ' dispose.
                        qF_trans = qF_Document.TransactionManager.StartTransaction
                        qF_EntObj = qF_trans.GetObject(qF_Ent.ObjectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                        q1 = False
                    Else
                        MsgBox("Selected Entity isn't an ALIGNMENT" & vbCrLf & "Please reselect or Esc for exit")
                    End If
                End If
            Loop
        Catch ex As Exception
            qF_EntObj = Nothing
        Finally
            ' Disposes the transaction on every path, including Esc, where it was never started.
            If qF_trans IsNot Nothing Then qF_trans.Dispose()
        End Try
        Return qF_EntObj
    End Function
    ''' <summary>
    ''' Maps the picked object to its COM alignment. It gathers the alignments of every site plus
    ''' the siteless ones and compares COM handles with the hex form of the object's handle. If that
    ''' finds nothing or throws, it tries a direct cast to the COM alignment type. It returns
    ''' Nothing when both fail.
    ''' </summary>
    Public Function qF_ImpAlingment2AeccDbAlignment(obj As Object) As Autodesk.AECC.Interop.Land.AeccAlignment
        Dim qF_ReturnAlignment As Autodesk.AECC.Interop.Land.AeccAlignment = Nothing
        Try
            ' obj is typed Object, so ObjectId and Handle are resolved late-bound at run time. A
            ' failure there is caught below and leads to the cast fallback.
            If obj.ObjectId.ObjectClass.DxfName = "AECC_ALIGNMENT" Then
                Dim q1 As Autodesk.AECC.Interop.Land.AeccSites = Me.g_oCivil3DDb.Sites
                Dim q_Algs As New List(Of Autodesk.AECC.Interop.Land.AeccAlignment)
                For Each oSite As Autodesk.AECC.Interop.Land.AeccSite In q1
                    For Each oSiteAlign As Autodesk.AECC.Interop.Land.AeccAlignment In oSite.Alignments
                        q_Algs.Add(oSiteAlign)

                    Next
                Next
                ' Siteless alignments belong to the COM document, not to a site, so they are
                ' gathered separately.
                Dim oAeccAlignments As Autodesk.AECC.Interop.Land.AeccAlignmentsSiteless = Me.g_oCivil3DDoc.AlignmentsSiteless
                For Each oAlign As Autodesk.AECC.Interop.Land.AeccAlignment In oAeccAlignments
                    q_Algs.Add(oAlign)
                Next
                ' Hex of the handle value, for example a handle value of 0x2A3 gives "2A3", which
                ' is compared as a string with each COM alignment's Handle.
                Dim q_Algs_Hanlder As String = Hex(obj.Handle.Value)
                For Each oAlign As Autodesk.AECC.Interop.Land.AeccAlignment In q_Algs
                    ' There is no early exit: if several alignments matched, the last one in the
                    ' list would be returned.
                    If oAlign.Handle = q_Algs_Hanlder Then
                        qF_ReturnAlignment = oAlign
                    End If
                Next
            End If
        Catch ex As Exception
            qF_ReturnAlignment = Nothing
        End Try
        ' The fallback only succeeds when obj is already a COM alignment whose ObjectName is
        ' AeccDbAlignment. For a managed DBObject the cast throws, and the result stays Nothing.
        If qF_ReturnAlignment Is Nothing Then
            Try
                If CType(obj, Autodesk.AECC.Interop.Land.AeccAlignment).ObjectName = "AeccDbAlignment" Then qF_ReturnAlignment = CType(obj, Autodesk.AECC.Interop.Land.AeccAlignment)
            Catch ex As Exception
                qF_ReturnAlignment = Nothing
            End Try
        End If
        Return qF_ReturnAlignment
    End Function
    ''' <summary>
    ''' Builds one feature line at q_offsetValue from the alignment, with elevation q_DeltaZ and on
    ''' layer q_Layer. It works inside a single AutoCAD transaction. Any exception is swallowed and
    ''' the function returns Nothing, which btnOK reports as a failed row.
    ''' </summary>
    Public Function qF_OffsetAlignment(obj As Object, q_offsetValue As Double, q_Layer As String, Optional q_DeltaZ As Double = 0.0R) As Autodesk.AECC.Interop.Land.AeccLandFeatureLine
        Dim qF_ReturnAlignment As Autodesk.AECC.Interop.Land.AeccLandFeatureLine = Nothing
        Try
            If Not obj Is Nothing Then
                ' Called before the transaction starts, because the lookup goes through the COM
                ' sites and siteless alignments rather than the transaction.
                Dim oAeccAlignment As Autodesk.AECC.Interop.Land.AeccAlignment = qF_ImpAlingment2AeccDbAlignment(obj)
                'Start Acad Transaction
                Dim doc As Autodesk.AutoCAD.ApplicationServices.Document
                doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                Dim qF_db As Autodesk.AutoCAD.DatabaseServices.Database = doc.Database
                ' An unmatched alignment skips all drawing work, so the function returns Nothing.
                If Not obj Is Nothing And Not oAeccAlignment Is Nothing Then
                    Using AcadTr1 As Autodesk.AutoCAD.DatabaseServices.Transaction = qF_db.TransactionManager.StartTransaction
                        Dim bt As Autodesk.AutoCAD.DatabaseServices.BlockTable = DirectCast(AcadTr1.GetObject(qF_db.BlockTableId, _
                              Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)
                        Dim btr As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = DirectCast(AcadTr1.GetObject(bt(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), _
                               Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
                        ' A temporary managed polyline that receives the COM polyline's vertices,
                        ' so that the managed GetOffsetCurves can be used on it.
                        Dim acadOrigAlign As New Autodesk.AutoCAD.DatabaseServices.Polyline
                        acadOrigAlign.SetDatabaseDefaults()
                        Dim acadOrigAlignAlCom As Autodesk.AutoCAD.Interop.Common.AcadLWPolyline
                        ' GetLWPolyline yields a COM lightweight polyline that follows the
                        ' alignment. It is deleted near the end once its geometry has been copied.
                        acadOrigAlignAlCom = oAeccAlignment.GetLWPolyline()
                        Dim q_GetLWPolyline() As Double
                        q_GetLWPolyline = acadOrigAlignAlCom.Coordinates
                        ' Coordinates holds flat x,y pairs, so the last vertex index is half the
                        ' length minus one. For example, 8 doubles give 4 vertices, indexed 0 to
                        ' 3.
                        Dim noVerticesOrigAlign As Integer = (q_GetLWPolyline.Length / 2) - 1
                        Dim q As Integer

                        For q = 0 To noVerticesOrigAlign Step 1
                            ' Each vertex keeps its bulge, so arc segments of the alignment stay
                            ' arcs in the copy and in the offset.
                            Dim vertice2dOrigAlign As Autodesk.AutoCAD.Geometry.Point2d = New Autodesk.AutoCAD.Geometry.Point2d(acadOrigAlignAlCom(q)(0), acadOrigAlignAlCom(q)(1))
                            Dim q1 As Double = acadOrigAlignAlCom.GetBulge(q)
                            acadOrigAlign.AddVertexAt(q, vertice2dOrigAlign, q1, 0.0, 0.0)
                        Next
                        ' The temporary polyline is added to model space within this transaction
                        ' and erased before the commit.
                        btr.AppendEntity(acadOrigAlign)
                        AcadTr1.AddNewlyCreatedDBObject(acadOrigAlign, True)
                        ''need adjuste elevation
                        If q_DeltaZ <> 0.0R Then
                            acadOrigAlign.Elevation = q_DeltaZ
                        End If
                        ' GetOffsetCurves returns new entities that are not yet in the database.
                        ' Each one is appended and registered with the transaction so that the
                        ' first curve has an ObjectId for AddFromPolyline.
                        Dim col As Autodesk.AutoCAD.DatabaseServices.DBObjectCollection = acadOrigAlign.GetOffsetCurves(q_offsetValue)
                        For Each ent As Autodesk.AutoCAD.DatabaseServices.Entity In col
                            btr.AppendEntity(ent)
                            AcadTr1.AddNewlyCreatedDBObject(ent, True)
                        Next

                        ' AddFromPolyline below always uses the first site, so a site named Site 1
                        ' is created when the drawing has none.
                        Dim oSites As Autodesk.AECC.Interop.Land.AeccSites = Me.g_oCivil3DDb.Sites
                        If (0 = oSites.Count) Then
                            oSites.Add("Site 1")
                        End If

                        ' The COM call takes the old-style object id (OldIdPtr) of the first
                        ' offset curve and the style name Standard. The result is the returned
                        ' feature line.
                        qF_ReturnAlignment = oSites.Item(0).FeatureLines.AddFromPolyline(DirectCast(col(0), Autodesk.AutoCAD.DatabaseServices.Polyline).ObjectId.OldIdPtr, "Standard")
                        qF_ReturnAlignment.Layer = q_Layer
                        ' With the feature line built, the COM helper polyline, the offset curve
                        ' and the temporary copy are removed. Only the feature line remains after
                        ' the commit.
                        acadOrigAlignAlCom.Delete()

                        col(0).Erase()
                        acadOrigAlign.Erase(True)
                        acadOrigAlign.Dispose()
                        AcadTr1.Commit()
                    End Using
                End If
            End If
        Catch ex As Exception
        End Try
        Return qF_ReturnAlignment
    End Function
    ''' <summary>
    ''' Sets the three COM references used by the other methods. It returns False after a message
    ''' when ceApp.AeccCOMApp gives Nothing.
    ''' </summary>
    Public Function Civil3DObtained() As Boolean
        Dim acadApp As Autodesk.AutoCAD.Interop.AcadApplication
        acadApp = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        g_oCivil3D = ceApp.AeccCOMApp
        If g_oCivil3D Is Nothing Then
            MsgBox("Error creating appliaction exit.")
            Return False
        End If

        '============================================================================
        'Initialize the IAeccDocument object and access Database object and AeccSites
        '============================================================================

        g_oCivil3DDoc = g_oCivil3D.ActiveDocument
        ' Database is read through the active document, so the sites and feature lines are created
        ' in the drawing currently active in Civil 3D.
        g_oCivil3DDb = g_oCivil3D.ActiveDocument.Database
        Return True
    End Function
    ''' <summary>
    ''' Elevation for a row: delta minus absolute offset times grade percent. For example, offset
    ''' 3.5, grade 2 and delta 0.1 give 0.1 - 3.5*0.02 = 0.03. A zero grade or a zero offset returns
    ''' the delta unchanged.
    ''' </summary>
    Public Function qF_GradeAndDeltaZ(q_offsetValue As Double, q_Grade As Double, q_DeltaZ As Double) As Double
        If Not q_Grade = 0.0R And Not q_offsetValue = 0.0R Then

            ' Math.Abs makes a right-side (negative) offset drop by the same amount as a left one.
            ' A positive grade lowers the line.
            q_DeltaZ = q_DeltaZ - Math.Abs(q_offsetValue) * q_Grade / 100
        End If
        Return q_DeltaZ
    End Function
    ''' <summary>
    ''' Copies each checked left row to the matching right row and checks it. Row 1 is copied before
    ''' row 2, and so on, so when setting a right box raises its CheckedChanged handler, the earlier
    ''' right rows it tests are already filled.
    ''' </summary>
    Private Sub btnMirror_Click(sender As Object, e As EventArgs) Handles btnMirror.Click
        ' Unchecked left rows leave their right rows as they are. Checking an already checked box
        ' raises no CheckedChanged.
        If Me.chBoxLeft1.Checked Then
            Me.chBoxRight1.Checked = True
            Me.OffsetRight1.Value = Me.OffsetLeft1.Value
            Me.GradeRight1.Value = Me.GradeLeft1.Value
            Me.DeltaRight1.Value = Me.DeltaLeft1.Value
            Me.LayerRight1.SelectedIndex = Me.LayerLeft1.SelectedIndex
        End If

        If Me.chBoxLeft2.Checked Then
            Me.chBoxRight2.Checked = True
            Me.OffsetRight2.Value = Me.OffsetLeft2.Value
            Me.GradeRight2.Value = Me.GradeLeft2.Value
            Me.DeltaRight2.Value = Me.DeltaLeft2.Value
            Me.LayerRight2.SelectedIndex = Me.LayerLeft2.SelectedIndex
        End If

        If Me.chBoxLeft3.Checked Then
            Me.chBoxRight3.Checked = True
            Me.OffsetRight3.Value = Me.OffsetLeft3.Value
            Me.GradeRight3.Value = Me.GradeLeft3.Value
            Me.DeltaRight3.Value = Me.DeltaLeft3.Value
            Me.LayerRight3.SelectedIndex = Me.LayerLeft3.SelectedIndex
        End If

        If Me.chBoxLeft4.Checked Then
            Me.chBoxRight4.Checked = True
            Me.OffsetRight4.Value = Me.OffsetLeft4.Value
            Me.GradeRight4.Value = Me.GradeLeft4.Value
            Me.DeltaRight4.Value = Me.DeltaLeft4.Value
            Me.LayerRight4.SelectedIndex = Me.LayerLeft4.SelectedIndex
        End If
    End Sub
    ''' <summary>
    ''' Names of every layer in the active drawing, in layer table order, read in a read-only
    ''' transaction.
    ''' </summary>
    Public Function qF_GetAllLayers() As List(Of String)
        Dim lstLayers As New List(Of String)
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document
        doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = doc.Database

        Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
            Dim lt As Autodesk.AutoCAD.DatabaseServices.LayerTable = DirectCast(tr.GetObject(db.LayerTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), _
                Autodesk.AutoCAD.DatabaseServices.LayerTable)

            For Each oid As Autodesk.AutoCAD.DatabaseServices.ObjectId In lt
                Dim ltr As Autodesk.AutoCAD.DatabaseServices.LayerTableRecord = DirectCast(tr.GetObject(oid, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), _
                    Autodesk.AutoCAD.DatabaseServices.LayerTableRecord)
                lstLayers.Add(ltr.Name)
            Next
            tr.Commit()
        End Using
        Return lstLayers
    End Function
    ''' <summary>
    ''' Prompts for the alignment, then loads the same layer list into all nine layer boxes, each
    ''' preselected on the current layer. It returns False when no alignment was picked, so the
    ''' caller can skip showing the form.
    ''' </summary>
    Public Function Init() As Boolean
        'PickAlignment
        qGL_Obj = qF_PickAlignmentScr()
        If qGL_Obj Is Nothing Then
            Return False
        End If

        ' The layer names are read once and shared by all nine boxes through a single array.
        Dim qAllLayers As List(Of String) = qF_GetAllLayers()
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document
        doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = doc.Database
        ' CLAYER names the current layer. IndexOf returns -1 if that name is not among the items,
        ' which leaves a box with no selection.
        Dim qCurrentLayerName As String = CStr(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("CLAYER"))
        Dim qCurrentLayerIndex As Integer = 1
        Dim qStr As String() = qAllLayers.ToArray()
        LayerLeft1.Items.AddRange(qStr)
        LayerLeft1.SelectedIndex = LayerLeft1.Items.IndexOf(qCurrentLayerName)
        LayerLeft2.Items.AddRange(qStr)
        LayerLeft2.SelectedIndex = LayerLeft2.Items.IndexOf(qCurrentLayerName)
        LayerLeft3.Items.AddRange(qStr)
        LayerLeft3.SelectedIndex = LayerLeft3.Items.IndexOf(qCurrentLayerName)
        LayerLeft4.Items.AddRange(qStr)
        LayerLeft4.SelectedIndex = LayerLeft4.Items.IndexOf(qCurrentLayerName)
        LayerCenter.Items.AddRange(qStr)
        LayerCenter.SelectedIndex = LayerCenter.Items.IndexOf(qCurrentLayerName)
        LayerRight1.Items.AddRange(qStr)
        LayerRight1.SelectedIndex = LayerRight1.Items.IndexOf(qCurrentLayerName)
        LayerRight2.Items.AddRange(qStr)
        LayerRight2.SelectedIndex = LayerRight2.Items.IndexOf(qCurrentLayerName)
        LayerRight3.Items.AddRange(qStr)
        LayerRight3.SelectedIndex = LayerRight3.Items.IndexOf(qCurrentLayerName)
        LayerRight4.Items.AddRange(qStr)
        LayerRight4.SelectedIndex = LayerRight4.Items.IndexOf(qCurrentLayerName)

        Return True
    End Function
    ''' <summary>
    ''' Drops the COM references and empties qGL_2XML on every close, whether the form was closed by
    ''' OK, Cancel or the window itself.
    ''' </summary>
    Private Sub FrmMultipliAlignmentOffset2FeatureLines_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        g_oCivil3D = Nothing  'g_oCivil3D variable represents the AeccApplication object
        g_oCivil3DDoc = Nothing  'g_oCivil3DDoc variable represents the IAeccDocument object
        g_oCivil3DDb = Nothing  'g_oCivil3DDb variable represents IAeccDatabase interface which represents database
        Me.q_CleanUpqGL_2XML()
        Me.qGL_Obj.Dispose()
    End Sub

    Private Sub chBoxLeft2_CheckedChanged(sender As Object, e As EventArgs) Handles chBoxLeft2.CheckedChanged
        ' A left row may only be checked when every earlier left row is checked and has a nonzero
        ' offset, because its cumulative offset adds theirs. Otherwise the box is unchecked again.
        If Me.chBoxLeft2.Checked And (Not Me.chBoxLeft1.Checked Or Convert.ToDouble(Me.OffsetLeft1.Value) = 0) Then
            MsgBox("All previous stations should be checked with offset not equal 0.0")
            ' Unchecking raises this handler again, but the condition is then false, so there is
            ' no loop.
            Me.chBoxLeft2.Checked = False
        End If
    End Sub

    Private Sub chBoxLeft3_CheckedChanged(sender As Object, e As EventArgs) Handles chBoxLeft3.CheckedChanged
        ' Same rule as Left2, extended to rows 1 and 2.
        If Me.chBoxLeft3.Checked And (Not Me.chBoxLeft1.Checked Or Convert.ToDouble(Me.OffsetLeft1.Value) = 0 Or Not Me.chBoxLeft2.Checked Or Convert.ToDouble(Me.OffsetLeft2.Value) = 0) Then
            MsgBox("All previous stations should be checked with offset not equal 0.0")
            Me.chBoxLeft3.Checked = False
        End If
    End Sub

    Private Sub chBoxLeft4_CheckedChanged(sender As Object, e As EventArgs) Handles chBoxLeft4.CheckedChanged
        ' Same rule, extended to rows 1 to 3.
        If Me.chBoxLeft4.Checked And (Not Me.chBoxLeft1.Checked Or Convert.ToDouble(Me.OffsetLeft1.Value) = 0 Or Not Me.chBoxLeft2.Checked Or Convert.ToDouble(Me.OffsetLeft2.Value) = 0 Or Not Me.chBoxLeft3.Checked Or Convert.ToDouble(Me.OffsetLeft3.Value) = 0) Then
            MsgBox("All previous stations should be checked with offset not equal 0.0")
            Me.chBoxLeft4.Checked = False
        End If
    End Sub

    Private Sub chBoxRight2_CheckedChanged(sender As Object, e As EventArgs) Handles chBoxRight2.CheckedChanged
        ' Mirror of the Left2 rule for the right side.
        If Me.chBoxRight2.Checked And (Not Me.chBoxRight1.Checked Or Convert.ToDouble(Me.OffsetRight1.Value) = 0) Then
            MsgBox("All previous stations should be checked with offset not equal 0.0")
            Me.chBoxRight2.Checked = False
        End If
    End Sub

    Private Sub chBoxRight3_CheckedChanged(sender As Object, e As EventArgs) Handles chBoxRight3.CheckedChanged
        ' Right3 needs Right1 and Right2 checked with nonzero offsets.
        If Me.chBoxRight3.Checked And (Not Me.chBoxRight1.Checked Or Convert.ToDouble(Me.OffsetRight1.Value) = 0 Or Not Me.chBoxRight2.Checked Or Convert.ToDouble(Me.OffsetRight2.Value) = 0) Then
            MsgBox("All previous stations should be checked with offset not equal 0.0")
            Me.chBoxRight3.Checked = False
        End If
    End Sub

    Private Sub chBoxRight4_CheckedChanged(sender As Object, e As EventArgs) Handles chBoxRight4.CheckedChanged
        ' Right4 needs Right1 to Right3 checked with nonzero offsets.
        If Me.chBoxRight4.Checked And (Not Me.chBoxRight1.Checked Or Convert.ToDouble(Me.OffsetRight1.Value) = 0 Or Not Me.chBoxRight2.Checked Or Convert.ToDouble(Me.OffsetRight2.Value) = 0 Or Not Me.chBoxRight3.Checked Or Convert.ToDouble(Me.OffsetRight3.Value) = 0) Then
            MsgBox("All previous stations should be checked with offset not equal 0.0")
            Me.chBoxRight4.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Empties every stored record, then the list itself, and resets the handle. A second call
    ''' finds an empty list and only resets the handle again.
    ''' </summary>
    Public Sub q_CleanUpqGL_2XML()
        Dim qGL_Arr As ArrayList
        If Not Me.qGL_2XML Is Nothing Then
            For Each qGL_Arr In Me.qGL_2XML.ArrState
                qGL_Arr.Clear()
                qGL_Arr = Nothing
            Next
            Me.qGL_2XML.ArrState.Clear()
        End If
        Me.qGL_2XML.Hanlder = Nothing
    End Sub

    ''' <summary>
    ''' Only closes; the FormClosed handler does the cleanup.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Holder for the alignment handle and the row records collected by btnOK.
    ''' </summary>
    Public Class qCl_AligmentOffset
        ''' <summary>
        ''' Hex handle of the picked alignment, set at the start of btnOK and reset to Nothing by
        ''' q_CleanUpqGL_2XML.
        ''' </summary>
        Public Hanlder As String
        ''' <summary>
        ''' List of ArrayList records, one per created feature line, in the order btnOK processed
        ''' the rows.
        ''' </summary>
        Public ArrState As ArrayList
        Public Sub AddArr(Arr As ArrayList)
            ' Stores a new ArrayList built from Arr. btnOK can then clear and refill its buffer
            ' without changing records already stored.
            Me.ArrState.Add(New ArrayList(Arr))
        End Sub
        ''' <summary>
        ''' Creates ArrState up front so AddArr and the cleanup loop never meet Nothing.
        ''' </summary>
        Public Sub New()
            ArrState = New ArrayList
        End Sub
    End Class
End Class
