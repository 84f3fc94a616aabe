''' <summary>
''' Test form that lays a frmUC_DrawRect control over GroupBox1 and fills it with three sample lines
''' and two highlight points. Its buttons replace or delete lines, remove the points and set the
''' vertical exaggeration from TextBox3. Each change is followed by TransformToScr, and after
''' loading also by UpdateScreen. The control's Wscr and Hscr are refreshed from the group box when
''' a resize ends. The control is disposed when the form closes.
''' </summary>
Public Class z_TestFrm4_UC
    Dim MyControl As New frmUC_DrawRect
    Dim MyLine As Integer

    Public bbb As Boolean = False
    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Copying size, location and anchor makes the control cover GroupBox1 and follow it when
        ' the form resizes.
        MyControl.Size = GroupBox1.Size
        MyControl.Location = GroupBox1.Location
        MyControl.Anchor = GroupBox1.Anchor

        Me.MakeGraph()

        Me.Controls.Add(MyControl)
        MyControl.VerticalExaggeration = 1

        MyControl.BringToFront()
        ' Screen width and height must be set before TransformToScr, which is called again here
        ' after MakeGraph's call.
        MyControl.Wscr = MyControl.Size.Width
        MyControl.Hscr = MyControl.Size.Height
        MyControl.TransformToScr()
    End Sub

    Sub MakeGraph()
        ' Sample data in the two shapes AddLine is given: PointF arrays, and a flat Double array
        ' laid out as X, Y pairs.
        Dim pts1 As PointF() = {
            New PointF(100.2323, 800.2),
            New PointF(500.777, 802.3),
            New PointF(1000.12, 801.8),
            New PointF(1500.23, 804.9),
             New PointF(2000, 807.1)
        }
        Dim pts2 As PointF() = {
            New PointF(100.2323, 816.2),
            New PointF(500.777, 815.3),
            New PointF(1000.12, 819.8),
            New PointF(1500.23, 824.9),
             New PointF(2000, 814.1)
        }
        Dim pts4() As Double = {
            100.2323, 835.2,
            500.777, 845.3,
            1000.12, 830.8,
            1500.23, 850.9,
             2000, 820.1
        }


        Dim lines As New List(Of Integer)

        ' The first line leaves its optional style arguments as Nothing, the second sets all of
        ' them, and the third passes only a colour.
        lines.Add(MyControl.AddLine(pts1, Nothing, Nothing, Nothing, {2, 3}))
        lines.Add(MyControl.AddLine(pts2, Color.Blue, True, 3, {2, 5}))
        lines.Add(MyControl.AddLine(pts4, Color.Black))

        ' One highlight point is given as a Double pair and the other as a PointF.
        MyControl.AddHLpoint(New Double() {100.2323, 835.2})
        MyControl.AddHLpoint(New PointF(500.777, 845.1))

        MyControl.TransformToScr()
    End Sub

    ''' <summary>
    ''' ResizeEnd fires once after a drag resize, so the drawing is refitted only then; window-state
    ''' changes such as maximising do not raise it.
    ''' </summary>
    Private Sub Form2_ResizeEnd(sender As Object, e As EventArgs) Handles MyBase.ResizeEnd
        MyControl.Wscr = GroupBox1.Size.Width
        MyControl.Hscr = GroupBox1.Size.Height

        MyControl.TransformToScr()
        MyControl.UpdateScreen()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Dim pts1 As PointF() = {
            New PointF(100.2323, 1109.123),
            New PointF(500.777, 1500),
            New PointF(1000.12, 1100.12),
            New PointF(1500.23, 1650.3),
             New PointF(2000, 1000)
        }
        Dim pts2 As PointF() = {
            New PointF(100.2323, 1109.123),
            New PointF(500.777, 1500),
            New PointF(1000.12, 1100.12),
            New PointF(1500.23, 1650.3),
             New PointF(2000, 1000)
        }
        Dim pts4() As Double = {
            100.2323, 875.2,
            500.777, 855.3,
            1000.12, 880.8,
            1500.23, 890.9,
             2000, 860.1
        }

        ' Every change here is made before the single TransformToScr and UpdateScreen pair at the
        ' end.
        MyControl.VerticalExaggeration = 5
        MyControl.DeleteLine(2)
        MyControl.UpdateLine(1, pts1)
        MyControl.UpdateLine(2, pts4)

        ' These are the same values passed to AddHLpoint in MakeGraph.
        MyControl.DeleteHLpoint(New Double() {100.2323, 835.2})
        MyControl.DeleteHLpoint(New PointF(500.777, 845.1))

        MyControl.TransformToScr()
        MyControl.UpdateScreen()

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' CDbl parses with the current culture. Empty or non-numeric text, which would raise
        ' InvalidCastException, leaves the exaggeration as it was.
        If Not IsNumeric(TextBox3.Text) Then Exit Sub
        MyControl.VerticalExaggeration = CDbl(TextBox3.Text)

        MyControl.TransformToScr()
        MyControl.UpdateScreen()
    End Sub

    Private Sub Form2_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' The control was created by this form, so the form disposes it on close.
        MyControl.Dispose()
    End Sub


End Class
