''' <summary>
''' Collects a sideshot reading (instrument height, rod height, horizontal and vertical angles,
''' slope distance and a description) and hands it back through the public Arguments buffer. On
''' load, any named groups already in Arguments fill the matching boxes. Each button then replaces
''' the buffer with fresh entries and a returncode of exit, place or next. Ok and Next run
''' MeasurementsValid first so the numeric conversions after it cannot throw, while Exit skips it
''' and returns only the description.
''' </summary>
Public Class frmAddBySideshot
    ''' <summary>
    ''' Carries data both ways: the caller may set it before showing the form, and every button
    ''' swaps in a new buffer holding the result.
    ''' </summary>
    Public Arguments As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
    Private Sub frmAddBySideshot_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With no buffer supplied, the boxes keep their designer defaults. A group that GetGroup
        ' cannot find is skipped, so only supplied values are filled, and only the first element
        ' of each group is read.
        If IsNothing(Arguments) = False Then
            Dim Darguments As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
            Darguments = ceResultBuffer.GetGroup(Arguments, "hi")
            If IsNothing(Darguments) = False Then
                Me.txtHI.Text = Darguments.AsArray()(0).Value.ToString
            End If
            Darguments = ceResultBuffer.GetGroup(Arguments, "rodheight")
            If IsNothing(Darguments) = False Then
                Me.txtRodHeight.Text = Darguments.AsArray()(0).Value.ToString
            End If
            Darguments = ceResultBuffer.GetGroup(Arguments, "horizontalangle")
            If IsNothing(Darguments) = False Then
                Me.txtHorizontalAngle.Text = Darguments.AsArray()(0).Value.ToString
            End If
            Darguments = ceResultBuffer.GetGroup(Arguments, "verticalangle")
            If IsNothing(Darguments) = False Then
                Me.txtVerticalAngle.Text = Darguments.AsArray()(0).Value.ToString
            End If
            Darguments = ceResultBuffer.GetGroup(Arguments, "slopedistance")
            If IsNothing(Darguments) = False Then
                Me.txtSlopeDistance.Text = Darguments.AsArray()(0).Value.ToString
            End If
            Darguments = ceResultBuffer.GetGroup(Arguments, "description")
            If IsNothing(Darguments) = False Then
                Me.txtDescription.Text = Darguments.AsArray()(0).Value.ToString
            End If
        End If
    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        ' A new buffer drops the incoming values, so after Exit the caller sees only description
        ' and returncode, and the measurement boxes go unchecked.
        Me.Arguments = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        ceResultBuffer.AddStringToResult(Me.Arguments, "description", Me.txtDescription.Text)
        ceResultBuffer.AddStringToResult(Me.Arguments, "returncode", "exit")
        ' Hide keeps the form instance alive, so the caller can still read Arguments once the
        ' dialog returns.
        Me.Hide()
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        If Not MeasurementsValid() Then
            MsgBox("Enter a number in each measurement box.")
            Return
        End If
        Me.Arguments = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        ' Every measurement box has been checked above, so CDec cannot fail on their text here.
        ceResultBuffer.AddDecimalToResult(Me.Arguments, "hi", CDec(Me.txtHI.Text))
        ceResultBuffer.AddDecimalToResult(Me.Arguments, "rodheight", CDec(Me.txtRodHeight.Text))
        ' Unlike the other measurements, which go in as decimals, the horizontal angle is passed
        ' through Decimal and then written as a string.
        ceResultBuffer.AddStringToResult(Me.Arguments, "horizontalangle", CStr(CDec(Me.txtHorizontalAngle.Text)))
        ceResultBuffer.AddDecimalToResult(Me.Arguments, "verticalangle", CDec(Me.txtVerticalAngle.Text))
        ceResultBuffer.AddDecimalToResult(Me.Arguments, "slopedistance", CDec(Me.txtSlopeDistance.Text))
        ceResultBuffer.AddStringToResult(Me.Arguments, "description", Me.txtDescription.Text)
        ceResultBuffer.AddStringToResult(Me.Arguments, "returncode", "place")
        Me.Hide()
    End Sub

    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        If Not MeasurementsValid() Then
            MsgBox("Enter a number in each measurement box.")
            Return
        End If
        Me.Arguments = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        ceResultBuffer.AddDecimalToResult(Me.Arguments, "hi", CDec(Me.txtHI.Text))
        ceResultBuffer.AddDecimalToResult(Me.Arguments, "rodheight", CDec(Me.txtRodHeight.Text))
        ceResultBuffer.AddStringToResult(Me.Arguments, "horizontalangle", CStr(CDec(Me.txtHorizontalAngle.Text)))
        ceResultBuffer.AddDecimalToResult(Me.Arguments, "verticalangle", CDec(Me.txtVerticalAngle.Text))
        ceResultBuffer.AddDecimalToResult(Me.Arguments, "slopedistance", CDec(Me.txtSlopeDistance.Text))
        ceResultBuffer.AddStringToResult(Me.Arguments, "description", Me.txtDescription.Text)
        ' The entries match those built by Ok, and only this returncode lets the caller tell the
        ' two buttons apart.
        ceResultBuffer.AddStringToResult(Me.Arguments, "returncode", "next")
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Returns False at the first of the five measurement boxes that CDec rejects. An empty box
    ''' raises InvalidCastException and a number too large for Decimal raises OverflowException, and
    ''' both count as invalid. The description box is free text and is never checked.
    ''' </summary>
    Private Function MeasurementsValid() As Boolean
        Try
            For Each value As String In {Me.txtHI.Text, Me.txtRodHeight.Text, Me.txtHorizontalAngle.Text, Me.txtVerticalAngle.Text, Me.txtSlopeDistance.Text}
                Dim parsed As Decimal = CDec(value)
            Next
            Return True
        Catch ex As InvalidCastException
            Return False
        Catch ex As OverflowException
            Return False
        End Try
    End Function
End Class
