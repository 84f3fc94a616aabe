' Shows a sideshot measurement form that reads its starting values from, and writes its answer to,
' the public Arguments buffer of named groups. On load, each group found (hi, rodheight,
' horizontalangle, verticalangle, slopedistance, description) fills its box. Each button replaces
' Arguments with a new buffer that ends in a returncode of exit, place or next, then hides the
' form. Arguments must be set before the form first loads. Hiding keeps the instance, so the field
' stays readable afterwards.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmAddBySideshot
    ''' <summary>
    ''' Serves as both input and output: the named groups read on load, then the fresh buffer built
    ''' by whichever button was pressed.
    ''' </summary>
    Public Arguments As ResultBuffer

    Private Sub frmAddBySideshot_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' With no input buffer, every box keeps its designer text.
        If Not Arguments Is Nothing Then

            Dim value As ResultBuffer
            value = ceResultBuffer.GetGroup(Arguments, "hi")
            If Not value Is Nothing Then
                ' Only the first item of the group is used, turned into text with the current
                ' culture.
                txtHI.Text = value.AsArray(0).Value.ToString
            End If


            value = ceResultBuffer.GetGroup(Arguments, "rodheight")
            If Not value Is Nothing Then
                txtRodHeight.Text = value.AsArray(0).Value.ToString
            End If

            value = ceResultBuffer.GetGroup(Arguments, "horizontalangle")
            If Not value Is Nothing Then
                txtHorizontalAngle.Text = value.AsArray(0).Value.ToString
            End If

            value = ceResultBuffer.GetGroup(Arguments, "verticalangle")
            If Not value Is Nothing Then
                txtVerticalAngle.Text = value.AsArray(0).Value.ToString
            End If

            value = ceResultBuffer.GetGroup(Arguments, "slopedistance")
            If Not value Is Nothing Then
                txtSlopeDistance.Text = value.AsArray(0).Value.ToString
            End If


            value = ceResultBuffer.GetGroup(Arguments, "description")
            If Not value Is Nothing Then
                txtDescription.Text = value.AsArray(0).Value.ToString
            End If

        End If
    End Sub
    Private Sub cmdExit_Click(sender As Object, e As EventArgs) Handles cmdExit.Click
        ' Exit skips validation and returns only the description, so unparseable measurement boxes
        ' never block leaving.
        Arguments = New ResultBuffer
        ceResultBuffer.AddStringToResult(Arguments, "description", txtDescription.Text)
        ceResultBuffer.AddStringToResult(Arguments, "returncode", "exit")
        Me.Hide()
    End Sub
    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ' A failed check returns before Arguments is touched, so the form stays open and the
        ' previous buffer is kept.
        If Not MeasurementsValid() Then
            MsgBox("Enter a number in each measurement box.")
            Return
        End If
        Arguments = New ResultBuffer
        ' CDec follows the current culture; every measurement box has been checked above, so it
        ' cannot fail on their text here.
        ceResultBuffer.AddDecimalToResult(Arguments, "hi", CDec(txtHI.Text))
        ceResultBuffer.AddDecimalToResult(Arguments, "rodheight", CDec(txtRodHeight.Text))
        ceResultBuffer.AddStringToResult(Arguments, "horizontalangle", CDec(txtHorizontalAngle.Text))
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
        ceResultBuffer.AddDecimalToResult(Arguments, "hi", CDec(txtHI.Text))
        ceResultBuffer.AddDecimalToResult(Arguments, "rodheight", CDec(txtRodHeight.Text))
        ceResultBuffer.AddStringToResult(Arguments, "horizontalangle", CDec(txtHorizontalAngle.Text))
        ceResultBuffer.AddDecimalToResult(Arguments, "verticalangle", CDec(txtVerticalAngle.Text))
        ceResultBuffer.AddDecimalToResult(Arguments, "slopedistance", CDec(txtSlopeDistance.Text))
        ceResultBuffer.AddStringToResult(Arguments, "description", txtDescription.Text)
        ' Carries the same groups as the OK button, so the two differ only in this returncode.
        ceResultBuffer.AddStringToResult(Arguments, "returncode", "next")
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Returns True only when all five measurement boxes convert with CDec; for example "12.5"
    ''' passes, while "abc" or an empty box raises InvalidCastException and gives False.
    ''' </summary>
    Private Function MeasurementsValid() As Boolean
        Try
            ' The description box is left out because it holds free text.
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
