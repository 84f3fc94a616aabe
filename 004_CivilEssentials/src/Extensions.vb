''' <summary>
''' Measures the rendered width of a string as MText at a given height and text style, plus padding.
''' </summary>
Module Extensions

    Public Function GetTextWidth(ByVal source As String, ByVal textHeight As Double, ByVal textStyleId As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByVal cellWidthPadding As Double) As Double
        Try
            Using mText As New Autodesk.AutoCAD.DatabaseServices.MText
                mText.Contents = source
                mText.TextHeight = textHeight
                mText.TextStyleId = textStyleId
                ' Adds four times the padding, so a width of 20 with padding 0.5 gives 22. Any
                ' exception returns 10.
                Return mText.ActualWidth + (cellWidthPadding * 4)
            End Using
        Catch ex As Exception
            Return 10
        End Try
    End Function


End Module
