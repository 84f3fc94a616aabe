' Lets the user pick one Civil 3D alignment and turn it into up to nine offset feature lines: four
' on the left, one center row and four on the right, each with its own layer, grade and delta Z.
' Init must run before the form is shown, because it prompts for the alignment and fills the layer
' lists. On OK, Civil3DObtained first sets the COM globals. Each checked row with a nonzero offset
' then goes through qF_OffsetAlignment, which copies the alignment into a temporary polyline,
' offsets it, converts the offset into a feature line and erases the temporary geometry. Option
' Compare Text makes the DXF name, object name and handle string comparisons below
' case-insensitive.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports accosmod = Autodesk.AutoCAD.Colors
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports AcadApp = Autodesk.AutoCAD.Interop.AcadApplication
Imports aecc = Autodesk.AECC.Interop.Land
Imports AeccUiLand = Autodesk.AECC.Interop.UiLand
Imports acGi = Autodesk.AutoCAD.GraphicsInterface
Imports acApp2 = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports AcMmgd = Autodesk.AutoCAD.Windows
Imports AcInterop = Autodesk.AutoCAD.Interop


Public Class FrmMultipliAlignmentOffset2FeatureLines
    ''' <summary>
    ''' The three Civil 3D COM references are set by Civil3DObtained and cleared in FormClosed, and
    ''' qF_ImpAlingment2AeccDbAlignment reads them, so they are only valid between an OK click and
    ''' closing.
    ''' </summary>
    Public g_oCivil3D As AeccUiLand.AeccApplication
    Public g_oCivil3DDoc As AeccUiLand.IAeccDocument
    Public g_oCivil3DDb As aecc.IAeccDatabase
    ''' <summary>
    ''' The alignment picked in Init by qF_PickAlignmentScr, or Nothing if the pick was cancelled;
    ''' every feature line is offset from this object.
    ''' </summary>
    Public qGL_Obj As DBObject
    ''' <summary>
    ''' Collects one record per created feature line together with the alignment handle;
    ''' q_CleanUpqGL_2XML empties it.
    ''' </summary>
    Public qGL_2XML As New qCl_AligmentOffset
#Region "handle click of the buttons"
    ''' <summary>
    ''' Rows are processed in fixed order: Left1 to Left4, Center, then Right1 to Right4. Outer rows
    ''' on each side are measured from the alignment as the running sum of the inner offsets, so the
    ''' row values act as strip widths. For example, Left1 = 3 and Left2 = 2 put the second line at
    ''' 5, and Right1 = 3 and Right2 = 2 put it at -5. Grade is applied only over the row's own
    ''' width.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' Nothing is created or recorded unless the COM application, document and database could
        ' be obtained.
        If Not Civil3DObtained() Then Return
        ' The hex form matches the string handles compared in qF_ImpAlingment2AeccDbAlignment.
        qGL_2XML.Hanlder = Hex(qGL_Obj.Handle.Value)
        Dim MyNewLine As New List(Of aecc.AeccLandFeatureLine) 'List newly created feature lines
        Dim arrLine As New ArrayList

        ' A checked row whose offset is 0 is skipped, because a zero offset would just reproduce
        ' the alignment itself.
        If chBoxLeft1.Checked And OffsetLeft1.Value <> 0 Then
            ' Left1 is the only left row whose distance is its own offset, and the left side
            ' passes positive distances to GetOffsetCurves.
            MyNewLine.Add(qF_OffsetAlignment(qGL_Obj, OffsetLeft1.Value, LayerLeft1.Items.Item(LayerLeft1.SelectedIndex), qF_GradeAndDeltaZ(OffsetLeft1.Value, GradeLeft1.Value, DeltaLeft1.Value)))
            ' When creation fails the handler stops at once. Feature lines from earlier rows stay
            ' in the drawing, their records stay in qGL_2XML and the form stays open.
            If MyNewLine.Item(MyNewLine.Count - 1) Is Nothing Then MsgBox("Feature line could not be created.") : Return
            ' arrLine is reused for every row. This is safe because AddArr stores a copy. Record
            ' layout: row tag, feature line handle, the row's own (not cumulative) offset, layer,
            ' grade, delta.
            arrLine.Clear()
            arrLine.Add("Left1")
            arrLine.Add(MyNewLine.Item(MyNewLine.Count - 1).Handle)
            arrLine.Add(OffsetLeft1.Value)
            arrLine.Add(LayerLeft1.Items.Item(LayerLeft1.SelectedIndex))
            arrLine.Add(GradeLeft1.Value)
            arrLine.Add(DeltaLeft1.Value)
            qGL_2XML.AddArr(arrLine)
        End If

        If chBoxLeft2.Checked And OffsetLeft2.Value <> 0 Then
            ' Left2's distance from the alignment adds Left1's width. The chBoxLeft2 handler
            ' requires Left1 to be checked with a nonzero offset when Left2 is ticked.
            MyNewLine.Add(qF_OffsetAlignment(qGL_Obj, OffsetLeft2.Value + OffsetLeft1.Value, LayerLeft2.Items.Item(LayerLeft2.SelectedIndex), qF_GradeAndDeltaZ(OffsetLeft2.Value, GradeLeft2.Value, DeltaLeft2.Value)))
            If MyNewLine.Item(MyNewLine.Count - 1) Is Nothing Then MsgBox("Feature line could not be created.") : Return
            arrLine.Clear()
            arrLine.Add("Left2")
            arrLine.Add(MyNewLine.Item(MyNewLine.Count - 1).Handle)
            arrLine.Add(OffsetLeft2.Value)
            arrLine.Add(LayerLeft2.Items.Item(LayerLeft2.SelectedIndex))
            arrLine.Add(GradeLeft2.Value)
            arrLine.Add(DeltaLeft2.Value)
            qGL_2XML.AddArr(arrLine)
        End If

        If chBoxLeft3.Checked And OffsetLeft3.Value <> 0 Then
            ' Left3's distance is the sum of Left1 to Left3. For example, widths of 3, 2 and 1.5
            ' put it at 6.5.
            MyNewLine.Add(qF_OffsetAlignment(qGL_Obj, OffsetLeft3.Value + OffsetLeft2.Value + OffsetLeft1.Value, LayerLeft3.Items.Item(LayerLeft3.SelectedIndex), qF_GradeAndDeltaZ(OffsetLeft3.Value, GradeLeft3.Value, DeltaLeft3.Value)))
            If MyNewLine.Item(MyNewLine.Count - 1) Is Nothing Then MsgBox("Feature line could not be created.") : Return
            arrLine.Clear()
            arrLine.Add("Left3")
            arrLine.Add(MyNewLine.Item(MyNewLine.Count - 1).Handle)
            arrLine.Add(OffsetLeft3.Value)
            arrLine.Add(LayerLeft3.Items.Item(LayerLeft3.SelectedIndex))
            arrLine.Add(GradeLeft3.Value)
            arrLine.Add(DeltaLeft3.Value)
            qGL_2XML.AddArr(arrLine)
        End If

        If chBoxLeft4.Checked And OffsetLeft4.Value <> 0 Then
            ' Left4's distance is the sum of all four left widths.
            MyNewLine.Add(qF_OffsetAlignment(qGL_Obj, OffsetLeft4.Value + OffsetLeft3.Value + OffsetLeft2.Value + OffsetLeft1.Value, LayerLeft4.Items.Item(LayerLeft4.SelectedIndex), qF_GradeAndDeltaZ(OffsetLeft4.Value, GradeLeft4.Value, DeltaLeft4.Value)))
            If MyNewLine.Item(MyNewLine.Count - 1) Is Nothing Then MsgBox("Feature line could not be created.") : Return
            arrLine.Clear()
            arrLine.Add("Left4")
            arrLine.Add(MyNewLine.Item(MyNewLine.Count - 1).Handle)
            arrLine.Add(OffsetLeft4.Value)
            arrLine.Add(LayerLeft4.Items.Item(LayerLeft4.SelectedIndex))
            arrLine.Add(GradeLeft4.Value)
            arrLine.Add(DeltaLeft4.Value)
            qGL_2XML.AddArr(arrLine)
        End If

        If chBoxCenter.Checked And OffsetCenter.Value <> 0 Then
            ' The center row is not negated and not accumulated, so a positive value falls on the
            ' same side as the left rows.
            MyNewLine.Add(qF_OffsetAlignment(qGL_Obj, OffsetCenter.Value, LayerCenter.Items.Item(LayerCenter.SelectedIndex), qF_GradeAndDeltaZ(OffsetCenter.Value, GradeCenter.Value, DeltaCenter.Value)))
            If MyNewLine.Item(MyNewLine.Count - 1) Is Nothing Then MsgBox("Feature line could not be created.") : Return
            arrLine.Clear()
            arrLine.Add("Center")
            arrLine.Add(MyNewLine.Item(MyNewLine.Count - 1).Handle)
            arrLine.Add(OffsetCenter.Value)
            arrLine.Add(LayerCenter.Items.Item(LayerCenter.SelectedIndex))
            arrLine.Add(GradeCenter.Value)
            arrLine.Add(DeltaCenter.Value)
            qGL_2XML.AddArr(arrLine)
        End If

        If chBoxRight1.Checked And OffsetRight1.Value <> 0 Then
            ' The right side uses the same widths as the left but negated, so Right1 = 3 is passed
            ' as -3 and the offset falls on the opposite side of the alignment.
            MyNewLine.Add(qF_OffsetAlignment(qGL_Obj, -1 * OffsetRight1.Value, LayerRight1.Items.Item(LayerRight1.SelectedIndex), qF_GradeAndDeltaZ(OffsetRight1.Value, GradeRight1.Value, DeltaRight1.Value)))
            If MyNewLine.Item(MyNewLine.Count - 1) Is Nothing Then MsgBox("Feature line could not be created.") : Return
            arrLine.Clear()
            arrLine.Add("Right1")
            arrLine.Add(MyNewLine.Item(MyNewLine.Count - 1).Handle)
            arrLine.Add(OffsetRight1.Value)
            arrLine.Add(LayerRight1.Items.Item(LayerRight1.SelectedIndex))
            arrLine.Add(GradeRight1.Value)
            arrLine.Add(DeltaRight1.Value)
            qGL_2XML.AddArr(arrLine)
        End If

        If chBoxRight2.Checked And OffsetRight2.Value <> 0 Then
            ' Right2's distance adds Right1's width before negating, giving -(Right1 + Right2).
            MyNewLine.Add(qF_OffsetAlignment(qGL_Obj, -1 * (OffsetRight2.Value + OffsetRight1.Value), LayerRight2.Items.Item(LayerRight2.SelectedIndex), qF_GradeAndDeltaZ(OffsetRight2.Value, GradeRight2.Value, DeltaRight2.Value)))
            If MyNewLine.Item(MyNewLine.Count - 1) Is Nothing Then MsgBox("Feature line could not be created.") : Return
            arrLine.Clear()
            arrLine.Add("Right2")
            arrLine.Add(MyNewLine.Item(MyNewLine.Count - 1).Handle)
            arrLine.Add(OffsetRight2.Value)
            arrLine.Add(LayerRight2.Items.Item(LayerRight2.SelectedIndex))
            arrLine.Add(GradeRight2.Value)
            arrLine.Add(DeltaRight2.Value)
            qGL_2XML.AddArr(arrLine)
        End If

        If chBoxRight3.Checked And OffsetRight3.Value <> 0 Then
            ' Right3's distance is -(Right1 + Right2 + Right3).
            MyNewLine.Add(qF_OffsetAlignment(qGL_Obj, -1 * (OffsetRight3.Value + OffsetRight2.Value + OffsetRight1.Value), LayerRight3.Items.Item(LayerRight3.SelectedIndex), qF_GradeAndDeltaZ(OffsetRight3.Value, GradeRight3.Value, DeltaRight3.Value)))
            If MyNewLine.Item(MyNewLine.Count - 1) Is Nothing Then MsgBox("Feature line could not be created.") : Return
            arrLine.Clear()
            arrLine.Add("Right3")
            arrLine.Add(MyNewLine.Item(MyNewLine.Count - 1).Handle)
            arrLine.Add(OffsetRight3.Value)
            arrLine.Add(LayerRight3.Items.Item(LayerRight3.SelectedIndex))
            arrLine.Add(GradeRight3.Value)
            arrLine.Add(DeltaRight3.Value)
            qGL_2XML.AddArr(arrLine)
        End If

        If chBoxRight4.Checked And OffsetRight4.Value <> 0 Then
            ' Right4's distance is the negated sum of all four right widths.
            MyNewLine.Add(qF_OffsetAlignment(qGL_Obj, -1 * (OffsetRight4.Value + OffsetRight3.Value + OffsetRight2.Value + OffsetRight1.Value), LayerRight4.Items.Item(LayerRight4.SelectedIndex), qF_GradeAndDeltaZ(OffsetRight4.Value, GradeRight4.Value, DeltaRight4.Value)))
            If MyNewLine.Item(MyNewLine.Count - 1) Is Nothing Then MsgBox("Feature line could not be created.") : Return
            arrLine.Clear()
            arrLine.Add("Right4")
            arrLine.Add(MyNewLine.Item(MyNewLine.Count - 1).Handle)
            arrLine.Add(OffsetRight4.Value)
            arrLine.Add(LayerRight4.Items.Item(LayerRight4.SelectedIndex))
            arrLine.Add(GradeRight4.Value)
            arrLine.Add(DeltaRight4.Value)
            qGL_2XML.AddArr(arrLine)
        End If

        Me.Close()
        ' Clearing the records again is harmless, because q_CleanUpqGL_2XML only empties lists and
        ' resets the handle.
        q_CleanUpqGL_2XML()

        'update the screen
        Dim doc As Document = acApp2.DocumentManager.MdiActiveDocument
        ' The feature lines were added through COM and the database, so the editor is refreshed
        ' and regenerated to show them.
        doc.Editor.UpdateScreen()
        doc.Editor.Regen()

    End Sub

    ''' <summary>
    ''' Prompts repeatedly until an entity whose DXF class is AECC_ALIGNMENT is picked or the user
    ''' presses Esc. Any other prompt status, such as an empty pick, simply asks again. The result
    ''' is Nothing on cancel or on any exception; otherwise it is the alignment opened for read.
    ''' </summary>
    Public Function qF_PickAlignmentScr()
        Dim qGL_TR As Transaction
        Dim qGL_Obj As DBObject = Nothing
        Dim qGL_Ok As Boolean = True
        Try
            While qGL_Ok
                ' The prompt text is shown as written; only alignments are accepted by the check
                ' below.
                Dim qGL_Ent As PromptEntityResult = acApp2.DocumentManager.MdiActiveDocument.Editor.GetEntity(vbCrLf + "Pick Feature Line or Esc for exit: ")
                If qGL_Ent.Status = PromptStatus.Cancel Then
                    qGL_Ok = False
                ElseIf qGL_Ent.Status = PromptStatus.OK Then
                    ' The class is checked from the ObjectId before opening, so non-alignments are
                    ' never opened.
                    If qGL_Ent.ObjectId.ObjectClass.DxfName = "AECC_ALIGNMENT" Then
                        qGL_TR = acApp2.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction
                        qGL_Obj = qGL_TR.GetObject(qGL_Ent.ObjectId, OpenMode.ForRead)
                        ' Setting the flag ends the loop after the single successful open; only
                        ' one transaction is ever started here.
                        qGL_Ok = False
                    Else
                        MsgBox(("Selected Entity isn't an ALIGNMENT" & vbCrLf) + "Please reselect or Esc for exit")
                    End If
                End If
            End While
        Catch ex As Exception
            qGL_Obj = Nothing
        Finally
            ' Disposal runs on success, cancel and error alike. When Esc is pressed before any
            ' pick, the transaction reference is still Nothing.
            If qGL_TR IsNot Nothing Then
                qGL_TR.Dispose()
            End If
        End Try
        qF_PickAlignmentScr = qGL_Obj
    End Function

    ''' <summary>
    ''' Maps a managed alignment object to the matching COM AeccAlignment. It gathers alignments
    ''' from every site plus the siteless ones and compares each COM handle string with the object's
    ''' hex handle. The last match wins because the loop does not exit early. It needs g_oCivil3DDb
    ''' and g_oCivil3DDoc set by Civil3DObtained; if they are Nothing, the exception is caught and
    ''' the fallback below runs.
    ''' </summary>
    Public Function qF_ImpAlingment2AeccDbAlignment(ByVal obj As Object) As aecc.AeccAlignment
        Dim res As aecc.AeccAlignment = Nothing
        Try
            If obj.ObjectId.ObjectClass.DxfName = "AECC_ALIGNMENT" Then
                Dim qrdrSites As aecc.AeccSites = g_oCivil3DDb.Sites
                Dim qrAePoAl As List(Of aecc.AeccAlignment) = New List(Of aecc.AeccAlignment)
                For Each qrdrAeSite As aecc.AeccSite In qrdrSites
                    For Each qrAeAl As aecc.AeccAlignment In qrdrAeSite.Alignments
                        qrAePoAl.Add(qrAeAl)
                    Next
                Next
                For Each qrAeSitelessAl As aecc.AeccAlignment In g_oCivil3DDoc.AlignmentsSiteless
                    qrAePoAl.Add(qrAeSitelessAl)
                Next
                ' Hex of the handle value, for example a handle of 675 gives "2A3". Option Compare
                ' Text lets it match regardless of letter case.
                Dim qrsAeAl_ID As String = Hex(obj.Handle.Value)
                For Each qrAeAl As aecc.AeccAlignment In qrAePoAl
                    If qrAeAl.Handle = qrsAeAl_ID Then
                        res = qrAeAl
                    End If
                Next
            End If
        Catch ex As Exception
            res = Nothing
        End Try
        ' Fallback for a caller that already passed a COM alignment. A managed DBObject fails the
        ' cast and leaves the result Nothing.
        If res Is Nothing Then
            Try
                If CType(obj, aecc.AeccAlignment).ObjectName = "AeccDbAlignment" Then
                    res = obj
                End If
            Catch ex As Exception
                res = Nothing
            End Try
        End If
        qF_ImpAlingment2AeccDbAlignment = res
    End Function
    ''' <summary>
    ''' Returns the new feature line, or Nothing if obj is Nothing, no COM alignment matches, or any
    ''' step throws. All exceptions are swallowed and the transaction is then disposed without
    ''' Commit, so its database changes are rolled back. The sign of q_offsetValue chooses the side,
    ''' and q_DeltaZ becomes the elevation of the geometry that is converted.
    ''' </summary>
    Public Function qF_OffsetAlignment(obj As Object, ByVal q_offsetValue As Double, ByVal q_Layer As String, Optional ByVal q_DeltaZ As Double = 0) As aecc.AeccLandFeatureLine
        Dim res As aecc.AeccLandFeatureLine = Nothing
        Try
            If obj Is Nothing Then
            Else
                Dim Pl As aecc.AeccAlignment = qF_ImpAlingment2AeccDbAlignment(obj)
                Dim db As Database = acApp2.DocumentManager.MdiActiveDocument.Database

                If obj IsNot Nothing And Pl IsNot Nothing Then
                    Using tr As Transaction = db.TransactionManager.StartTransaction()
                        Dim bt As BlockTable = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                        ' Model space is opened for write because the temporary polyline and the
                        ' offset curves must be appended there before they can be offset and
                        ' converted.
                        Dim btr As BlockTableRecord = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace),
                                                                         OpenMode.ForWrite), BlockTableRecord)
                        '------------ Create Polyline/ Begin
                        Dim myPolyline As New Polyline()
                        ' The copy starts from the database's default layer, color and elevation,
                        ' so only the vertices and bulges come from the alignment.
                        myPolyline.SetDatabaseDefaults()
                        Dim myPL_CO As Autodesk.AutoCAD.Interop.Common.AcadLWPolyline = Pl.GetLWPolyline
                        ' Coordinates is a flat x,y list, so for example 8 doubles give 4 vertices
                        ' and n = 3 for the inclusive loop. The length is always even, so the
                        ' division converts to Integer exactly.
                        Dim n As Integer = myPL_CO.Coordinates.Length / 2 - 1
                        Dim pt2d As Autodesk.AutoCAD.Geometry.Point2d
                        Dim qr_bulge As Double
                        For i As Integer = 0 To n
                            pt2d = New Autodesk.AutoCAD.Geometry.Point2d(myPL_CO.Item(i)(0), myPL_CO.Item(i)(1))
                            ' Copying each vertex's bulge keeps the alignment's arc segments as
                            ' arcs in the copy.
                            qr_bulge = myPL_CO.GetBulge(i)
                            myPolyline.AddVertexAt(i, pt2d, qr_bulge, 0, 0)
                        Next
                        btr.AppendEntity(myPolyline)
                        tr.AddNewlyCreatedDBObject(myPolyline, True)

                        '---- set elevation to polyline from delta z
                        If q_DeltaZ <> 0 Then
                            ' The elevation is set before offsetting so the offset curve, and the
                            ' feature line built from it, lie at the graded height; when the delta
                            ' is 0 the default elevation stays.
                            myPolyline.Elevation = q_DeltaZ
                        End If
                        '------------ Create Polyline/ End

                        '---- get offset curve
                        Dim myNewCurve As DBObjectCollection = myPolyline.GetOffsetCurves(q_offsetValue)
                        For Each ent As Entity In myNewCurve
                            ' The offset curves are made database-resident because AddFromPolyline
                            ' works from an object id in the drawing.
                            btr.AppendEntity(ent)
                            tr.AddNewlyCreatedDBObject(ent, True)
                        Next

                        '--- Feature line from polyline
                        Dim CoSites As aecc.AeccSites = g_oCivil3DDb.Sites
                        ' Feature lines always go into the first site, and one is created when the
                        ' drawing has none.
                        If CoSites.Count = 0 Then
                            CoSites.Add("Site 1")
                        End If
                        ' The COM call takes the polyline's old id pointer as a 64-bit integer and
                        ' the style name "Standard".
                        res = CoSites.Item(0).FeatureLines.AddFromPolyline(CType(myNewCurve.Item(0), Polyline).ObjectId.OldIdPtr.ToInt64(), "Standard")
                        res.Layer = q_Layer

                        '---- Clean : delete polyline and curve
                        myPL_CO.Delete()
                        myNewCurve.Item(0).Erase()
                        myPolyline.Erase()
                        myPolyline.Dispose()
                        '--- commit changes
                        tr.Commit()
                    End Using
                End If

            End If
        Catch ex As Exception
            '---- Do nothing
        End Try
        qF_OffsetAlignment = res
    End Function
    ''' <summary>
    ''' Returns False and shows a message when ceApp.AeccCOMApp gives Nothing. Otherwise it caches
    ''' the active COM document and its database for the lookup and site calls.
    ''' </summary>
    Public Function Civil3DObtained() As Boolean
        Dim oAcadApp As AcInterop.AcadApplication = acApp.AcadApplication
        g_oCivil3D = ceApp.AeccCOMApp
        Civil3DObtained = True
        If g_oCivil3D Is Nothing Then
            MsgBox("Error creating appliaction exit.")
            Civil3DObtained = False
        Else
            g_oCivil3DDoc = g_oCivil3D.ActiveDocument
            g_oCivil3DDb = g_oCivil3D.ActiveDocument.Database
        End If
    End Function

    ''' <summary>
    ''' The returned elevation is the delta minus the fall over the row's own width: delta -
    ''' |offset| × grade / 100. For example, offset 3.5, grade 2 and delta 0.1 give 0.1 - 0.07 =
    ''' 0.03, so a positive grade lowers the line. If either the grade or the offset is 0, the delta
    ''' is returned unchanged. Abs makes the negated right-side values fall the same way.
    ''' </summary>
    Public Function qF_GradeAndDeltaZ(ByVal q_offsetValue As Double, ByVal q_Grade As Double, ByVal q_DeltaZ As Double) As Double
        If q_Grade <> 0 And q_offsetValue <> 0 Then
            q_DeltaZ = q_DeltaZ - Math.Abs(q_offsetValue) * q_Grade / 100
        End If
        qF_GradeAndDeltaZ = q_DeltaZ
    End Function

    ''' <summary>
    ''' Copies only checked left rows onto the matching right rows; unchecked left rows leave their
    ''' right rows untouched.
    ''' </summary>
    Private Sub btnMirror_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMirror.Click
        'Mirror Left To Right
        If chBoxLeft1.Checked Then
            ' Order matters here: checking a right box fires its CheckedChanged rule, which needs
            ' the inner right rows to be checked with nonzero offsets. Because rows are mirrored
            ' from the inside out, the inner rows are already filled when each outer box is
            ' checked.
            chBoxRight1.Checked = True
            OffsetRight1.Value = OffsetLeft1.Value
            GradeRight1.Value = GradeLeft1.Value
            DeltaRight1.Value = DeltaLeft1.Value
            LayerRight1.SelectedIndex = LayerLeft1.SelectedIndex
        End If
        If chBoxLeft2.Checked Then
            chBoxRight2.Checked = True
            OffsetRight2.Value = OffsetLeft2.Value
            GradeRight2.Value = GradeLeft2.Value
            DeltaRight2.Value = DeltaLeft2.Value
            LayerRight2.SelectedIndex = LayerLeft2.SelectedIndex
        End If
        If chBoxLeft3.Checked Then
            chBoxRight3.Checked = True
            OffsetRight3.Value = OffsetLeft3.Value
            GradeRight3.Value = GradeLeft3.Value
            DeltaRight3.Value = DeltaLeft3.Value
            LayerRight3.SelectedIndex = LayerLeft3.SelectedIndex
        End If
        If chBoxLeft4.Checked Then
            chBoxRight4.Checked = True
            OffsetRight4.Value = OffsetLeft4.Value
            GradeRight4.Value = GradeLeft4.Value
            DeltaRight4.Value = DeltaLeft4.Value
            LayerRight4.SelectedIndex = LayerLeft4.SelectedIndex
        End If
    End Sub

    ''' <summary>
    ''' Returns every layer name in layer-table order, opened read-only in a committed transaction.
    ''' </summary>
    Public Function qF_GetAllLayers() As List(Of String)
        Dim qLAYERS As List(Of String) = New List(Of String)
        Dim qDb As Database = acApp2.DocumentManager.MdiActiveDocument.Database
        Using qTrans As Transaction = qDb.TransactionManager.StartTransaction()
            Dim qLyTbl As LayerTable = CType(qTrans.GetObject(qDb.LayerTableId, OpenMode.ForRead), LayerTable)
            For Each qLayer As ObjectId In qLyTbl
                Dim qLayerTableRecord As LayerTableRecord = CType(qTrans.GetObject(qLayer, OpenMode.ForRead), LayerTableRecord)
                qLAYERS.Add(qLayerTableRecord.Name)
            Next
            qTrans.Commit()
        End Using
        qF_GetAllLayers = qLAYERS
    End Function


#End Region


    ''' <summary>
    ''' Returns False, leaving the combos empty, when no alignment was picked, and the caller should
    ''' not show the form in that case. Otherwise all nine layer combos get the same list with the
    ''' current layer (CLAYER) preselected.
    ''' </summary>
    Public Function Init() As Boolean
        qGL_Obj = qF_PickAlignmentScr()
        If qGL_Obj Is Nothing Then
            Init = False
            Exit Function
        End If
        Dim qLayers As List(Of String) = qF_GetAllLayers()
        Dim qDb As Database = acApp2.DocumentManager.MdiActiveDocument.Database
        Dim qAcadCurrLayer As String = CStr(acApp2.GetSystemVariable("CLAYER"))

        Dim ArrL = qLayers.ToArray
        'Add layers
        LayerLeft1.Items.AddRange(ArrL)
        ' IndexOf gives -1 when the current layer is not in the list, which leaves the combo with
        ' no selection.
        LayerLeft1.SelectedIndex = LayerLeft1.Items.IndexOf(qAcadCurrLayer)

        LayerLeft2.Items.AddRange(ArrL)
        LayerLeft2.SelectedIndex = LayerLeft2.Items.IndexOf(qAcadCurrLayer)

        LayerLeft3.Items.AddRange(ArrL)
        LayerLeft3.SelectedIndex = LayerLeft3.Items.IndexOf(qAcadCurrLayer)

        LayerLeft4.Items.AddRange(ArrL)
        LayerLeft4.SelectedIndex = LayerLeft4.Items.IndexOf(qAcadCurrLayer)

        LayerCenter.Items.AddRange(ArrL)
        LayerCenter.SelectedIndex = LayerCenter.Items.IndexOf(qAcadCurrLayer)

        LayerRight1.Items.AddRange(ArrL)
        LayerRight1.SelectedIndex = LayerRight1.Items.IndexOf(qAcadCurrLayer)

        LayerRight2.Items.AddRange(ArrL)
        LayerRight2.SelectedIndex = LayerRight2.Items.IndexOf(qAcadCurrLayer)

        LayerRight3.Items.AddRange(ArrL)
        LayerRight3.SelectedIndex = LayerRight3.Items.IndexOf(qAcadCurrLayer)

        LayerRight4.Items.AddRange(ArrL)
        LayerRight4.SelectedIndex = LayerRight4.Items.IndexOf(qAcadCurrLayer)
        Init = True
    End Function

    ''' <summary>
    ''' Runs for both OK and Cancel. It drops the COM references, empties the records and disposes
    ''' the picked alignment object.
    ''' </summary>
    Private Sub FrmMultipliAlignmentOffset2FeatureLines_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        g_oCivil3D = Nothing
        g_oCivil3DDoc = Nothing
        g_oCivil3DDb = Nothing
        q_CleanUpqGL_2XML()
        qGL_Obj.Dispose()
    End Sub


    ''' <summary>
    ''' The outer rows on each side are offset from the sum of the inner widths, so a row may only
    ''' be ticked while every inner row on that side is ticked with a nonzero offset. Unticking here
    ''' fires this handler again with Checked False, which passes. The rule is checked only at the
    ''' moment a box becomes checked.
    ''' </summary>
    Private Sub chBoxLeft2_CheckedChanged(sender As Object, e As EventArgs) Handles chBoxLeft2.CheckedChanged
        If chBoxLeft2.Checked And (Not chBoxLeft1.Checked Or CDbl(OffsetLeft1.Value) = 0) Then
            MsgBox("All previous stations should be checked with offset not equal 0.0")
            chBoxLeft2.Checked = False
        End If
    End Sub
    Private Sub chBoxLeft3_CheckedChanged(sender As Object, e As EventArgs) Handles chBoxLeft3.CheckedChanged
        If chBoxLeft3.Checked And (Not chBoxLeft1.Checked Or CDbl(OffsetLeft1.Value) = 0 Or Not chBoxLeft2.Checked Or CDbl(OffsetLeft2.Value) = 0) Then
            MsgBox("All previous stations should be checked with offset not equal 0.0")
            chBoxLeft3.Checked = False
        End If
    End Sub
    Private Sub chBoxLeft4_CheckedChanged(sender As Object, e As EventArgs) Handles chBoxLeft4.CheckedChanged
        If chBoxLeft4.Checked And (Not chBoxLeft1.Checked Or CDbl(OffsetLeft1.Value) = 0 Or Not chBoxLeft2.Checked Or CDbl(OffsetLeft2.Value) = 0 Or Not chBoxLeft3.Checked Or CDbl(OffsetLeft3.Value) = 0) Then
            MsgBox("All previous stations should be checked with offset not equal 0.0")
            chBoxLeft4.Checked = False
        End If
    End Sub
    Private Sub chBoxRight2_CheckedChanged(sender As Object, e As EventArgs) Handles chBoxRight2.CheckedChanged
        If chBoxRight2.Checked And (Not chBoxRight1.Checked Or CDbl(OffsetRight1.Value) = 0) Then
            MsgBox("All previous stations should be checked with offset not equal 0.0")
            chBoxRight2.Checked = False
        End If
    End Sub
    Private Sub chBoxRight3_CheckedChanged(sender As Object, e As EventArgs) Handles chBoxRight3.CheckedChanged
        If chBoxRight3.Checked And (Not chBoxRight1.Checked Or CDbl(OffsetRight1.Value) = 0 Or Not chBoxRight2.Checked Or CDbl(OffsetRight2.Value) = 0) Then
            MsgBox("All previous stations should be checked with offset not equal 0.0")
            chBoxRight3.Checked = False
        End If
    End Sub
    Private Sub chBoxRight4_CheckedChanged(sender As Object, e As EventArgs) Handles chBoxRight4.CheckedChanged
        If chBoxRight4.Checked And (Not chBoxRight1.Checked Or CDbl(OffsetRight1.Value) = 0 Or Not chBoxRight2.Checked Or CDbl(OffsetRight2.Value) = 0 Or Not chBoxRight3.Checked Or CDbl(OffsetRight3.Value) = 0) Then
            MsgBox("All previous stations should be checked with offset not equal 0.0")
            chBoxRight4.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Each stored row list is cleared before the outer list, then the alignment handle is reset,
    ''' so the object can be refilled by another OK click.
    ''' </summary>
    Public Sub q_CleanUpqGL_2XML()
        Dim qAL_II As ArrayList
        If qGL_2XML IsNot Nothing Then
            For Each qAL_II In qGL_2XML.ArrState
                qAL_II.Clear()
            Next
            qGL_2XML.ArrState.Clear()
        End If
        qGL_2XML.Hanlder = Nothing
    End Sub
    ''' <summary>
    ''' Holds the picked alignment's hex handle and one ArrayList per created feature line, in the
    ''' row layout built in btnOK_Click.
    ''' </summary>
    Public Class qCl_AligmentOffset
        Public Hanlder As String
        Public ArrState As New ArrayList
        Public Sub AddArr(Arr As ArrayList)
            ' Stores a copy so the caller can clear and reuse its own list, as btnOK_Click does
            ' for every row.
            Me.ArrState.Add(New ArrayList(Arr))
        End Sub
    End Class
    ''' <summary>
    ''' Closes without creating anything; the cleanup in FormClosed still runs.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
