' Lets the user choose a start and end station on a Civil 3D alignment, by typing values or by
' picking points in the drawing, and hands them back as a LISP-style result buffer. On load it
' looks up the "cur_aln" entry in qGL_Data, resolves it to the alignment object, and limits both
' station spinners to that alignment's range rounded to two decimals. Each pick button hides the
' form, zooms to the alignment, gets a point through PickPoint and converts it to a station. The
' caller sets qGL_Data before showing the form and reads qGL_RetVal after it closes.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AECC.Interop.Land

Public Class frmOpt
    ''' <summary>
    ''' Load adds a single nil, so a cancelled dialog returns nil. OK disposes that buffer and
    ''' builds the station list in its place.
    ''' </summary>
    Public qGL_RetVal As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
    Public qGL_Data() As Autodesk.AutoCAD.DatabaseServices.TypedValue
    Public qGL_CurAln As AeccAlignment
    ''' <summary>
    ''' Smallest allowed gap between start and end. For example, start 200 and end 200.004 differ by
    ''' 0.004 and are rejected.
    ''' </summary>
    Public qGL_Precision As Double = 0.01
    ''' <summary>
    ''' After load, qGL_SS and qGL_ES hold the alignment's full range. After a successful OK, they
    ''' hold the chosen stations.
    ''' </summary>
    Public qGL_SS As Double
    Public qGL_ES As Double

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Dim vQ_SP_Station As Double = Convert.ToDouble(txtSS.Value)
        Dim vQ_EP_Station As Double = Convert.ToDouble(txtES.Value)
        ' Bounds are rounded the same way as the spinner values, so a displayed end of 1234.57
        ' still passes when the true end is 1234.567.
        Dim curAlnSS As Double = Math.Round(qGL_CurAln.StartingStation, 2)
        Dim curAlnES As Double = Math.Round(qGL_CurAln.EndingStation, 2)
        If vQ_SP_Station < curAlnSS Or vQ_SP_Station > curAlnES Then
            MsgBox("Start Point is out of profile, try again")
            Exit Sub
        End If
        If vQ_EP_Station < curAlnSS Or vQ_EP_Station > curAlnES Then
            MsgBox("Start Point is out of profile, try again")
            Exit Sub
        End If
        ' A zero-length range counts as invalid, just as a reversed one does.
        If vQ_SP_Station > vQ_EP_Station Or Math.Abs(vQ_SP_Station - vQ_EP_Station) < qGL_Precision Then
            MsgBox("Start Station can't be after End Station" + vbLf + "Please reselect End Station or Start Station")
            Exit Sub
        End If
        qGL_SS = vQ_SP_Station
        qGL_ES = vQ_EP_Station

        qGL_RetVal.Dispose()
        qGL_RetVal = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        ' The resulting shape is (("qGL_StartSt" ss) ("qGL_EndSt" es) ("txtPVS" value)): an outer
        ' list of three two-element lists.
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "qGL_StartSt"))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Double), qGL_SS))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "qGL_EndSt"))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Double), qGL_ES))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "txtPVS"))
        ' This value is parsed from the text box's Text with CDbl, while the stations come from
        ' the spinners' Value.
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Double), CDbl(txtPVS.Text)))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub frmOpt_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Nil is the default result, so closing without OK leaves nil in qGL_RetVal.
        qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Nil)))
        Dim rbArray As New ArrayList
        rbArray.Clear()
        ' The first item returned for "cur_aln" is passed as text to solleRen_GetDbObjByHex, and
        ' its AcadObject becomes the working alignment.
        rbArray = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "cur_aln")
        If rbArray.Count > 0 Then
            If Not rbArray(0) Is Nothing Then qGL_CurAln = qM_PickAndConvert.solleRen_GetDbObjByHex(rbArray(0).ToString).AcadObject
        End If
        rbArray.Clear()
        rbArray = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "ProfileOrAlignment")
        rbArray.Clear()

        ' This requires that the "cur_aln" lookup above produced an alignment.
        qGL_SS = qGL_CurAln.StartingStation
        qGL_ES = qGL_CurAln.EndingStation

        txtSS.Text = Math.Round(qGL_SS, 2).ToString
        txtES.Text = Math.Round(qGL_ES, 2).ToString

        ' Typed values are held by the spinners to the rounded alignment range.
        txtSS.Minimum = Math.Round(qGL_SS, 2)
        txtSS.Maximum = Math.Round(qGL_ES, 2)
        txtES.Minimum = Math.Round(qGL_SS, 2)
        txtES.Maximum = Math.Round(qGL_ES, 2)
    End Sub

    Private Sub gbnSSP_Click(ByVal sender As Object, _
                     ByVal e As System.EventArgs) Handles gbnSSP.Click
        ' The form is hidden so the drawing can be picked in. Both exit paths remove the highlight
        ' and show the form again.
        Me.Hide()
        qGL_CurAln.Highlight(True)
        Dim PtLeftBottom As Object = New Object()
        Dim PtRightTop As Object = New Object()
        ' GetBoundingBox fills the two Objects with coordinate arrays. Only X and Y are used, and
        ' the zoom window is placed at Z 0.
        qGL_CurAln.GetBoundingBox(PtLeftBottom, PtRightTop)
        Dim arrPtLeftBottom As Array = DirectCast(PtLeftBottom, Array)
        Dim arrPtRightTop As Array = DirectCast(PtRightTop, Array)
        qM_AutoCADcommands.solleRen_Zoom(New Autodesk.AutoCAD.Geometry.Point3d(arrPtLeftBottom(0), arrPtLeftBottom(1), 0), _
                 New Autodesk.AutoCAD.Geometry.Point3d(arrPtRightTop(0), arrPtRightTop(1), 0))
        Dim PtPickedPoint As Autodesk.AutoCAD.Geometry.Point3d
        PtPickedPoint = PickPoint(" station on highlighted Alignment: ")
        ' PickPoint returns the default Point3d (the origin) when the prompt does not end with OK,
        ' and that default is what equals Nothing here.
        If PtPickedPoint = Nothing Then
            qGL_CurAln.Highlight(False)
            Me.Show()
            Exit Sub
        End If
        Dim vStation, vOffset As Double
        ' The picked point is projected onto the alignment, and only the station is kept.
        qGL_CurAln.StationOffset(PtPickedPoint.X, PtPickedPoint.Y, vStation, vOffset)
        ' A station outside the spinner bounds is ignored, and the previous value stays.
        If vStation >= Convert.ToDouble(txtSS.Minimum) And vStation <= Convert.ToDouble(txtSS.Maximum) Then
            txtSS.Value = Math.Round(vStation, 2)
        End If
        qGL_CurAln.Highlight(False)
        Me.Show()
    End Sub

    ''' <summary>
    ''' This mirrors gbnSSP_Click but writes the picked station into txtES.
    ''' </summary>
    Private Sub gbnESP_Click(ByVal sender As Object, _
                      ByVal e As System.EventArgs) Handles gbnESP.Click
        Me.Hide()
        qGL_CurAln.Highlight(True)
        Dim PtLeftBottom As Object = New Object()
        Dim PtRightTop As Object = New Object()
        qGL_CurAln.GetBoundingBox(PtLeftBottom, PtRightTop)
        Dim arrPtLeftBottom As Array = DirectCast(PtLeftBottom, Array)
        Dim arrPtRightTop As Array = DirectCast(PtRightTop, Array)
        qM_AutoCADcommands.solleRen_Zoom(New Autodesk.AutoCAD.Geometry.Point3d(arrPtLeftBottom(0), arrPtLeftBottom(1), 0), _
                 New Autodesk.AutoCAD.Geometry.Point3d(arrPtRightTop(0), arrPtRightTop(1), 0))
        Dim PtPickedPoint As Autodesk.AutoCAD.Geometry.Point3d
        PtPickedPoint = PickPoint(" station on highlighted Alignment: ")
        If PtPickedPoint = Nothing Then
            qGL_CurAln.Highlight(False)
            Me.Show()
            Exit Sub
        End If
        Dim vStation, vOffset As Double
        qGL_CurAln.StationOffset(PtPickedPoint.X, PtPickedPoint.Y, vStation, vOffset)
        If vStation >= Convert.ToDouble(txtES.Minimum) And vStation <= Convert.ToDouble(txtES.Maximum) Then
            txtES.Value = Math.Round(vStation, 2)
        End If
        qGL_CurAln.Highlight(False)
        Me.Show()
    End Sub

    ''' <summary>
    ''' Prompts with "Pick " followed by the given text and a colon, then returns the picked point.
    ''' </summary>
    Public Function PickPoint(ByVal q_PromtString As String) As Autodesk.AutoCAD.Geometry.Point3d
        Dim PickedPoint As Autodesk.AutoCAD.Geometry.Point3d
        Dim pr As PromptPointResult
        Dim tr As Transaction = Nothing
        Try
            pr = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.GetPoint(vbCrLf & "Pick " & q_PromtString & ": ")
            ' Only an OK status stores the point. Any other status leaves PickedPoint at its
            ' default of 0,0,0.
            If pr.Status <> PromptStatus.Cancel AndAlso pr.Status = PromptStatus.OK Then
                PickedPoint = pr.Value
            End If
            If Not tr Is Nothing Then
                tr.Dispose()
            End If
        Catch ex As System.Exception
            If Not tr Is Nothing Then
                If tr.IsDisposed = False And tr <> Nothing Then
                    tr.Dispose()
                End If
            End If
        Finally
            If Not tr Is Nothing Then
                If tr.IsDisposed = False And tr <> Nothing Then
                    tr.Dispose()
                End If
            End If
        End Try
        Return PickedPoint
    End Function
End Class
