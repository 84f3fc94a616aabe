' Shows and edits one set of sideshot measurements (HI, rod height, horizontal and vertical
' angles, slope distance) plus a description, exchanged through the public ResultBuffer field. On
' load, any named groups already in Arguments fill the text boxes. Each button replaces Arguments
' with a fresh buffer whose "returncode" group is "exit", "place" or "next", then hides the form
' rather than closing it, so the instance and its Arguments stay readable afterwards. Set
' Arguments before showing the form and read it once the form is hidden.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmAddBySideshot
    ''' <summary>
    ''' Input and output share this field: it is read on Load and overwritten by whichever button is
    ''' clicked.
    ''' </summary>
    Public Arguments As ResultBuffer

    Private Sub frmAddBySideshot_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' This reads as (Arguments Is Nothing) = False, so the boxes are filled only when a buffer
        ' was supplied; otherwise they keep their designer text.
        If Arguments Is Nothing = False Then
            Dim groupTemp As ResultBuffer

            ' Each lookup is independent, so a missing group leaves only its own box untouched;
            ' only the first value of a found group is shown.
            groupTemp = ceResultBuffer.GetGroup(Arguments, "hi")
            If groupTemp Is Nothing = False Then
                txtHI.Text = groupTemp.AsArray()(0).Value.ToString
            End If

            groupTemp = ceResultBuffer.GetGroup(Arguments, "rodheight")
            If groupTemp Is Nothing = False Then
                txtRodHeight.Text = groupTemp.AsArray()(0).Value.ToString
            End If

            groupTemp = ceResultBuffer.GetGroup(Arguments, "horizontalangle")
            If groupTemp Is Nothing = False Then
                txtHorizontalAngle.Text = groupTemp.AsArray()(0).Value.ToString
            End If

            groupTemp = ceResultBuffer.GetGroup(Arguments, "verticalangle")
            If groupTemp Is Nothing = False Then
                txtVerticalAngle.Text = groupTemp.AsArray()(0).Value.ToString
            End If

            groupTemp = ceResultBuffer.GetGroup(Arguments, "slopedistance")
            If groupTemp Is Nothing = False Then
                txtSlopeDistance.Text = groupTemp.AsArray()(0).Value.ToString
            End If

            groupTemp = ceResultBuffer.GetGroup(Arguments, "description")
            If groupTemp Is Nothing = False Then
                txtDescription.Text = groupTemp.AsArray()(0).Value.ToString
            End If

        End If
    End Sub

    Private Sub cmdExit_Click(sender As Object, e As EventArgs) Handles cmdExit.Click
        ' Exiting keeps only the description, so the typed measurements are not passed back.
        Arguments = New ResultBuffer
        ceResultBuffer.AddStringToResult(Arguments, "description", txtDescription.Text)
        ceResultBuffer.AddStringToResult(Arguments, "returncode", "exit")
        Me.Hide()
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        If Not MeasurementsValid() Then
            MsgBox("Enter a number in each measurement box.")
            Return
        End If
        Arguments = New ResultBuffer
        ' Every measurement box has been checked above, so CDec cannot fail on their text here.
        ceResultBuffer.AddDecimalToResult(Arguments, "hi", CDec(txtHI.Text))
        ceResultBuffer.AddDecimalToResult(Arguments, "rodheight", CDec(txtRodHeight.Text))
        ' The horizontal angle is sent as text, unlike the other measurements, after a round trip
        ' through Decimal that normalises it, e.g. "045.5" becomes "45.5".
        ceResultBuffer.AddStringToResult(Arguments, "horizontalangle", CStr(CDec(txtHorizontalAngle.Text)))
        ceResultBuffer.AddDecimalToResult(Arguments, "verticalangle", CDec(txtVerticalAngle.Text))
        ceResultBuffer.AddDecimalToResult(Arguments, "slopedistance", CDec(txtSlopeDistance.Text))
        ceResultBuffer.AddStringToResult(Arguments, "description", txtDescription.Text)
        ceResultBuffer.AddStringToResult(Arguments, "returncode", "place")
        Me.Hide()
    End Sub

    Private Sub cmdNext_Click(sender As Object, e As EventArgs) Handles cmdNext.Click
        If Not MeasurementsValid() Then
            MsgBox("Enter a number in each measurement box.")
            Return
        End If
        Arguments = New ResultBuffer
        ' Same payload as the OK button; only the return code differs, so changes to one should be
        ' mirrored in the other.
        ceResultBuffer.AddDecimalToResult(Arguments, "hi", CDec(txtHI.Text))
        ceResultBuffer.AddDecimalToResult(Arguments, "rodheight", CDec(txtRodHeight.Text))
        ceResultBuffer.AddStringToResult(Arguments, "horizontalangle", CStr(CDec(txtHorizontalAngle.Text)))
        ceResultBuffer.AddDecimalToResult(Arguments, "verticalangle", CDec(txtVerticalAngle.Text))
        ceResultBuffer.AddDecimalToResult(Arguments, "slopedistance", CDec(txtSlopeDistance.Text))
        ceResultBuffer.AddStringToResult(Arguments, "description", txtDescription.Text)
        ceResultBuffer.AddStringToResult(Arguments, "returncode", "next")
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Converts the five measurement boxes with the same CDec used by the buttons, so passing here
    ''' means those conversions will succeed; the description is not checked.
    ''' </summary>
    Private Function MeasurementsValid() As Boolean
        Try
            For Each value As String In {txtHI.Text, txtRodHeight.Text, txtHorizontalAngle.Text, txtVerticalAngle.Text, txtSlopeDistance.Text}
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
