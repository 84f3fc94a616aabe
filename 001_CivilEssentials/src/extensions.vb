' Measures how wide a string renders by laying it out in a temporary MText, for sizing cells.
Imports Autodesk.AutoCAD.DatabaseServices

Module Extensions

    <System.Runtime.CompilerServices.Extension()>
    Function GetTextWidth(source As String, textHeight As Double, textStyleId As ObjectId, cellWidthPadding As Double) As Double

        Try
            Using mtext As New MText
                mtext.Contents = source
                mtext.TextHeight = textHeight
                mtext.TextStyleId = textStyleId
                ' Padding is added four times: width 20 with padding 0.5 gives 22.
                Dim _returnvalue As Double = mtext.ActualWidth + (4 * cellWidthPadding)
                Return _returnvalue
            End Using
        Catch ex As System.Exception
            ' Any exception while measuring falls back to a fixed width of 10.
            Return 10
        End Try
    End Function

End Module
