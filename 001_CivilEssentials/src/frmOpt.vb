' Lets the user choose a start and an end station on a Civil 3D alignment, either by typing into
' two numeric boxes or by picking points in the drawing, and hands the result back as a Lisp list.
' Load finds the alignment from the association data in qGL_Data, so the caller must set qGL_Data
' before the form loads. Load also limits both boxes to the alignment's station range. The pick
' buttons hide the form while the drawing takes input, and OK checks the range again before
' building qGL_RetVal, which the caller reads after the form closes.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AECC.Interop.Land
Public Class frmOpt
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub


    ''' <summary>
    ''' Load puts a single Nil here, and only an OK that passes every check replaces it with the
    ''' station list, so a caller reading it after Cancel or the close box gets nil.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer
    Public qGL_Data() As TypedValue
    Public qGL_CurAln As AeccAlignment
    ''' <summary>
    ''' Tolerance used by OK: a start and end closer than this count as the same station and are
    ''' refused.
    ''' </summary>
    Public qGL_Precision As Double = 0.01
    ''' <summary>
    ''' After Load these two hold the alignment's full-precision start and end stations; after a
    ''' valid OK they hold the chosen ones.
    ''' </summary>
    Public qGL_SS As Double
    Public qGL_ES As Double

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim q_SS As Double = Convert.ToDouble(txtSS.Value)
        Dim q_ES As Double = Convert.ToDouble(txtES.Value)
        ' Rounded to 2 decimals like the box limits set in Load, so a value sitting exactly at a
        ' limit passes. Example: an alignment running from 0 to 250.004 gives bounds 0 to 250.00.
        Dim q_AlnSS As Double = Math.Round(qGL_CurAln.StartingStation, 2)
        Dim q_AlnES As Double = Math.Round(qGL_CurAln.EndingStation, 2)
        'if starting point is out of alignment range
        If q_SS < q_AlnSS Or q_SS > q_AlnES Then
            MsgBox("Start Point is out of profile, try again")
            GoTo EndSub
        End If
        If q_ES < q_AlnSS Or q_ES > q_AlnES Then
            MsgBox("End Point is out of profile, try again")
            GoTo EndSub
        End If
        ' Example: start 10 and end 10.005 differ by 0.005, which is below 0.01, so the pair is
        ' rejected even though start is not after end.
        If q_SS > q_ES Or Math.Abs(q_SS - q_ES) < qGL_Precision Then
            MsgBox("Start Station can't be after End Station" & vbLf & "Please reselect End Station or Start Station")
            GoTo EndSub
        End If
        qGL_SS = q_SS
        qGL_ES = q_ES

        ' Rebuilt as nested plain lists, for example (("qGL_StartSt" 10.0) ("qGL_EndSt" 200.0)
        ' ("txtPVS" 5.0)), one two-item list per value inside one outer list.
        qGL_RetVal.Dispose()
        qGL_RetVal = New ResultBuffer
        qGL_RetVal.Add(New TypedValue(CShort(LispDataType.ListBegin), -1))
        qGL_RetVal.Add(New TypedValue(CShort(LispDataType.ListBegin), -1))
        qGL_RetVal.Add(New TypedValue(CShort(LispDataType.Text), "qGL_StartSt"))
        qGL_RetVal.Add(New TypedValue(CShort(LispDataType.Double), qGL_SS))
        qGL_RetVal.Add(New TypedValue(CShort(LispDataType.ListEnd), -1))
        qGL_RetVal.Add(New TypedValue(CShort(LispDataType.ListBegin), -1))
        qGL_RetVal.Add(New TypedValue(CShort(LispDataType.Text), "qGL_EndSt"))
        qGL_RetVal.Add(New TypedValue(CShort(LispDataType.Double), qGL_ES))
        qGL_RetVal.Add(New TypedValue(CShort(LispDataType.ListEnd), -1))
        qGL_RetVal.Add(New TypedValue(CShort(LispDataType.ListBegin), -1))
        qGL_RetVal.Add(New TypedValue(CShort(LispDataType.Text), "txtPVS"))
        qGL_RetVal.Add(New TypedValue(CShort(LispDataType.Double), CDbl(txtPVS.Text)))
        qGL_RetVal.Add(New TypedValue(CShort(LispDataType.ListEnd), -1))
        qGL_RetVal.Add(New TypedValue(CShort(LispDataType.ListEnd), -1))
        ' Reached only when all checks pass; a failed check jumps to EndSub and leaves the form
        ' open for another try.
        Me.Close()
EndSub:
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub frmOpt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        qGL_RetVal.Add(New TypedValue(CShort(LispDataType.Nil)))
        Dim q_Array As New ArrayList
        q_Array.Clear()

        'take the name of chosen Alignment
        q_Array = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "cur_aln")
        If q_Array.Count > 0 AndAlso q_Array.Item(0) IsNot Nothing Then
            ' The first value found under "cur_aln" goes to solleRen_GetDbObjByHex as a string,
            ' and its AcadObject becomes the alignment that every other handler works on.
            qGL_CurAln = qM_PickAndConvert.solleRen_GetDbObjByHex(q_Array.Item(0).ToString).AcadObject
        End If
        q_Array.Clear()

        q_Array = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "ProfileOrAlignment")
        q_Array.Clear()
        qGL_SS = qGL_CurAln.StartingStation
        qGL_ES = qGL_CurAln.EndingStation

        txtSS.Text = (Math.Round(qGL_SS, 2)).ToString
        txtES.Text = (Math.Round(qGL_ES, 2)).ToString
        ' Both boxes get the same rounded range, so typed values cannot leave the alignment.
        txtSS.Minimum = Math.Round(qGL_SS, 2)
        txtSS.Maximum = Math.Round(qGL_ES, 2)
        txtES.Minimum = Math.Round(qGL_SS, 2)
        txtES.Maximum = Math.Round(qGL_ES, 2)
    End Sub

    Private Sub gbnSSP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gbnSSP.Click

        ' The form is hidden so the drawing can take the pick. The alignment is highlighted, and
        ' the view is zoomed to its bounding box using only x and y, with z flattened to 0.
        Me.Hide()
        qGL_CurAln.Highlight(True)
        Dim q_minPoint As New Object
        Dim q_maxPoint As New Object
        qGL_CurAln.GetBoundingBox(q_minPoint, q_maxPoint)
        Dim q_curMinPoint As Array = DirectCast(q_minPoint, Array)
        Dim q_curMaxPoint As Array = DirectCast(q_maxPoint, Array)
        qM_AutoCADcommands.solleRen_Zoom(New Autodesk.AutoCAD.Geometry.Point3d(q_curMinPoint(0), q_curMinPoint(1), 0), _
                                     New Autodesk.AutoCAD.Geometry.Point3d(q_curMaxPoint(0), q_curMaxPoint(1), 0))

        Dim q_PickPoint As Point3d = PickPoint(" station on highlighted Alignment: ")
        ' PickPoint returns the default point, the origin, when no point is taken, so this test
        ' skips both a cancel and a real pick exactly at the origin.
        If q_PickPoint = Nothing Then GoTo EndSub

        Dim q_Station As Double
        Dim q_Offset As Double
        qGL_CurAln.StationOffset(q_PickPoint.X, q_PickPoint.Y, q_Station, q_Offset)
        ' A station outside the box's range is dropped without a message, and the box keeps its
        ' old value.
        If q_Station >= Convert.ToDouble(txtSS.Minimum) And q_Station <= Convert.ToDouble(txtSS.Maximum) Then
            txtSS.Value = Math.Round(q_Station, 2)
        End If
EndSub:
        ' Every path reaches here, so the highlight is always cleared and the form shown again.
        qGL_CurAln.Highlight(False)
        Me.Show()
    End Sub

    ''' <summary>
    ''' Same steps as the start-station pick, but the result is checked against and written to the
    ''' end-station box.
    ''' </summary>
    Private Sub gbnESP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gbnESP.Click

        Me.Hide()
        qGL_CurAln.Highlight(True)

        Dim q_minPoint As New Object
        Dim q_maxPoint As New Object
        qGL_CurAln.GetBoundingBox(q_minPoint, q_maxPoint)
        Dim q_curMinPoint As Array = DirectCast(q_minPoint, Array)
        Dim q_curMaxPoint As Array = DirectCast(q_maxPoint, Array)
        qM_AutoCADcommands.solleRen_Zoom(New Autodesk.AutoCAD.Geometry.Point3d(q_curMinPoint(0), q_curMinPoint(1), 0), _
                                     New Autodesk.AutoCAD.Geometry.Point3d(q_curMaxPoint(0), q_curMaxPoint(1), 0))
        Dim q_PickPoint As Point3d = PickPoint(" station on highlighted Alignment: ")
        If q_PickPoint = Nothing Then GoTo EndSub

        Dim q_Station As Double
        Dim q_Offset As Double
        qGL_CurAln.StationOffset(q_PickPoint.X, q_PickPoint.Y, q_Station, q_Offset)
        If q_Station >= Convert.ToDouble(txtES.Minimum) And q_Station <= Convert.ToDouble(txtES.Maximum) Then
            txtES.Value = Math.Round(q_Station, 2)
        End If
EndSub:
        qGL_CurAln.Highlight(False)
        Me.Show()
    End Sub


    ''' <summary>
    ''' Prompts in the active document's editor. Only an OK status stores the picked point; cancel
    ''' and any other status leave the default point. An exception is caught, and the function still
    ''' returns whatever point it holds.
    ''' </summary>
    Public Function PickPoint(ByVal q_PromtString As String) As Point3d
        Dim q_Point As Point3d
        Dim tm As Transaction = Nothing
        Try
            Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            Dim part2 As PromptPointResult
            part2 = ed.GetPoint(vbCrLf & "Pick " + q_PromtString + ": ")
            If part2.Status = PromptStatus.Cancel Then
                GoTo endsub
            ElseIf part2.Status = PromptStatus.OK Then
                q_Point = part2.Value
            End If
endsub:
            If Not tm Is Nothing Then
                tm.Dispose()
            End If
        Catch ex As System.Exception
            If tm IsNot Nothing AndAlso Not tm.IsDisposed And Not tm Is Nothing Then
                tm.Dispose()
            End If
        Finally
            If tm IsNot Nothing AndAlso Not tm.IsDisposed And Not tm Is Nothing Then
                tm.Dispose()
            End If
        End Try
        Return q_Point
    End Function

End Class
