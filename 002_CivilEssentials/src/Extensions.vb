Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode
Imports Autodesk.AutoCAD.DatabaseServices.TextVerticalMode
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Helper methods for measuring text in the drawing
''' </summary>
Module Extensions
    ''' <summary>
    ''' The width is the MText width plus four paddings, e.g. 12.5 + 4 × 0.5 = 14.5. Any exception
    ''' returns a fixed 10.
    ''' </summary>
    Public Function GetTextWidth(ByVal source As String, ByVal textHeight As Double, ByVal textStyleId As ObjectId, ByVal cellWidthPadding As Double) As Double

        Try
            'Add the contents of the String to a MText object.
            Using thisMText As New MText()
                thisMText.Contents = source
                thisMText.TextHeight = textHeight
                thisMText.TextStyleId = textStyleId
                Return thisMText.ActualWidth + 4 * cellWidthPadding
            End Using
        Catch e As System.Exception
            Return 10
        End Try
    End Function
End Module
