' Renumbers Civil 3D COGO points so that every point numbered at or above a user-entered start
' becomes a consecutive run from that start, keeping their original order. Loading the form caches
' the active drawing's point database. The OK button runs PackPoints and then hides the form.
' PackPoints builds an old-to-new number table, finds a spare number to park points on, and then
' renumbers one point at a time.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Runtime.InteropServices

Public Class frmPackPoints

    ''' <summary>
    ''' Set on form load and read by PackPoints, so the form must be loaded before packing.
    ''' </summary>
    Private g_odocument As Autodesk.AECC.Interop.Land.AeccDatabase

    Private Sub frmPackPoints_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim acadVersion As String

        g_odocument = ceApp.AeccCOMApp.ActiveDocument.Database

        acadVersion = ceApp.AcadCOMApp.Version

    End Sub

    Private Sub PackPoints()
        Dim pointRange(,) As Long
        Dim sortPoints() As Long
        Dim lszStart As Long
        Dim lszSort As Long
        Dim lszPoint As Long
        Dim lszAvaliableNum As Long
        Dim myPoint As Autodesk.AECC.Interop.Land.AeccPoint
        Dim nPoint As Autodesk.AECC.Interop.Land.AeccPoint
        Dim mPoint As Autodesk.AECC.Interop.Land.AeccPoint


        ' A start value that is not a number aborts the pack before any point is touched.
        Try
            lszStart = CLng(txtStart.Text)
        Catch ex As System.Exception
            MsgBox("Please enter a valid starting point number.")
            Exit Sub
        End Try

        ' This first pass only counts the qualifying points so the arrays can be sized. When none
        ' qualify, the arrays are empty and no point is renumbered.
        lszSort = 0
        lszPoint = 0
        For Each myPoint In g_odocument.Points
            If myPoint.Number >= lszStart Then
                lszSort += 1
            End If
        Next
        ReDim pointRange(lszSort - 1, 1)
        ReDim sortPoints(lszSort - 1)


        For Each myPoint In g_odocument.Points
            If myPoint.Number >= lszStart Then
                sortPoints(lszPoint) = myPoint.Number
                lszPoint += 1
            End If
        Next

        ' Sorting keeps the original order in the new numbers.
        Array.Sort(sortPoints)

        ' For example, with start 5 and points 5, 8 and 12, the pairs are 5→5, 8→6 and 12→7.
        For lszPoint = 0 To lszSort - 1
            pointRange(lszPoint, 0) = sortPoints(lszPoint)
            pointRange(lszPoint, 1) = lszStart
            lszStart += 1
        Next

        ' This looks for an unused number to park a point on, trying 32000, then 35000, and so on,
        ' and stops once the candidate passes 99999. A failed Find counts as a free number.
        myPoint = Nothing
        lszAvaliableNum = 32000
        Try
            myPoint = g_odocument.Points.Find(CInt(lszAvaliableNum))
        Catch ex As Exception
            myPoint = Nothing
        End Try
        Do While lszAvaliableNum <= 99999 And myPoint IsNot Nothing
            lszAvaliableNum += 3000
            Try
                myPoint = g_odocument.Points.Find(CInt(lszAvaliableNum))
            Catch ex As Exception
                myPoint = Nothing
            End Try
        Loop

        For lszPoint = 0 To lszSort - 1
            Try
                mPoint = g_odocument.Points.Find(CInt(pointRange(lszPoint, 0)))
            Catch ex As Exception
                mPoint = Nothing
            End Try

            If mPoint Is Nothing Then
                MsgBox("Could not retrieve point number " & pointRange(lszPoint, 0))
            Else
                Try
                    nPoint = g_odocument.Points.Find(CInt(pointRange(lszPoint, 1)))
                Catch ex As Exception
                    nPoint = Nothing
                End Try
                ' A point already holding the target number is parked on the spare number so that
                ' number is free. Afterwards it takes the moved point's old number, which swaps
                ' the two points.
                If Not nPoint Is Nothing Then
                    nPoint.Number = CInt(lszAvaliableNum)
                End If
                mPoint.Number = CInt(pointRange(lszPoint, 1))
                If Not nPoint Is Nothing Then
                    nPoint.Number = CInt(pointRange(lszPoint, 0))
                End If
            End If
        Next

    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Call PackPoints()
        Me.Hide()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Hide()
    End Sub

    Private Sub Label3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label3.Click

    End Sub
End Class
