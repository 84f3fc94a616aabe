' Test form that lays a frmUC_DrawRect control over GroupBox1, loads it with three sample lines
' and two high-low points, and lets buttons replace that data or change the vertical exaggeration.
' Each change follows the same order: set the data or settings, set Wscr and Hscr if the size
' changed, call TransformToScr, then call UpdateScreen to redraw.
Imports System.Drawing
Imports System.Drawing.Drawing2D

Public Class z_TestFrm4_UC

    ''' <summary>
    ''' Created along with the form and disposed when the form closes.
    ''' </summary>
    Dim MyControl As New frmUC_DrawRect
    Dim MyLine As Integer
    Public bbb As Boolean = False

    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Copying GroupBox1's size, location and anchor makes the control cover the group box and
        ' resize with it, and BringToFront keeps it drawn above the box.
        MyControl.Size = GroupBox1.Size
        MyControl.Location = GroupBox1.Location
        MyControl.Anchor = GroupBox1.Anchor

        MakeGraph()
        Me.Controls.Add(MyControl)

        MyControl.VerticalExaggeration = 1
        MyControl.BringToFront()

        MyControl.Wscr = MyControl.Size.Width
        MyControl.Hscr = MyControl.Size.Height
        MyControl.TransformToScr()
    End Sub

    Public Sub MakeGraph()


        ' Lines go in either as PointF arrays or as a flat Double array of alternating x and y
        ' values, and all three lines use the same five x stations.
        Dim myLine2d1 As PointF() = {New PointF(100.2323, 800.2), New PointF(500.777, 802.3), New PointF(1000.12, 801.8), New PointF(1500.23, 804.9), New PointF(2000, 807.1)}
        Dim myLine2d2 As PointF() = {New PointF(100.2323, 816.2), New PointF(500.777, 815.3), New PointF(1000.12, 819.8), New PointF(1500.23, 824.9), New PointF(2000, 814.1)}
        Dim myLine3d As Double() = {100.2323, 835.2, 500.777, 845.3, 1000.12, 830.8, 1500.23, 850.9, 2000, 820.1}

        Dim myline3 As New List(Of Integer)
        myline3.Add(MyControl.AddLine(myLine2d1, Nothing, Nothing, Nothing, {2, 3}))
        myline3.Add(MyControl.AddLine(myLine2d2, Color.Blue, True, 3, {2, 5}))
        myline3.Add(MyControl.AddLine(myLine3d, Color.Black))

        ' A high-low point may be passed as a two-element Double array or as a PointF.
        MyControl.AddHLpoint(New Double() {100.2323, 835.2}) ''# Add 2d High-Low point
        MyControl.AddHLpoint(New PointF(500.777, 845.1)) ''# Add 2d High-Low point

        MyControl.TransformToScr()

    End Sub
    Private Sub Form2_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd

        ' GroupBox1 shares the control's anchor and starting bounds, so after a resize its size
        ' matches the control's.
        MyControl.Wscr = GroupBox1.Size.Width
        MyControl.Hscr = GroupBox1.Size.Height

        MyControl.TransformToScr()

        MyControl.UpdateScreen()
    End Sub

    'TEST CODE
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Dim myLine2d1 As PointF() = {New PointF(100.2323, 1109.123), New PointF(500.777, 1500), New PointF(1000.12, 1100.12), New PointF(1500.23, 1650.3), New PointF(2000, 1000)}
        Dim myLine2d2 As PointF() = {New PointF(100.2323, 1109.123), New PointF(500.777, 1500), New PointF(1000.12, 1100.12), New PointF(1500.23, 1650.3), New PointF(2000, 1000)}
        Dim myLine3d As Double() = {100.2323, 875.2, 500.777, 855.3, 1000.12, 880.8, 1500.23, 890.9, 2000, 860.1}
        ' The exaggeration is set before TransformToScr so that the redraw uses it.
        MyControl.VerticalExaggeration = 5
        MyControl.DeleteLine(2)
        MyControl.UpdateLine(1, myLine2d1)
        MyControl.UpdateLine(2, myLine3d)

        ' Same coordinates as the points added in MakeGraph.
        MyControl.DeleteHLpoint(New Double() {100.2323, 835.2}) ''# Delete 2d High-Low point
        MyControl.DeleteHLpoint(New PointF(500.777, 845.1)) ''# Delete 2d High-Low point

        MyControl.TransformToScr()

        MyControl.UpdateScreen()

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' CDbl throws on empty or non-numeric text, so such text leaves the exaggeration as it was.
        If Not IsNumeric(TextBox3.Text) Then Exit Sub
        MyControl.VerticalExaggeration = CDbl(TextBox3.Text)

        MyControl.TransformToScr()
        MyControl.UpdateScreen()


    End Sub

    Private Sub Form2_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        MyControl.Dispose()

    End Sub

End Class
