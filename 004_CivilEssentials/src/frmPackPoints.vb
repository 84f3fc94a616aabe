' Renumbers the drawing's Civil points into an unbroken sequence from a start number the user
' enters. The form caches the active Civil database on load, and the OK button runs the
' renumbering and then hides the form. Each point at or above the start is mapped, in ascending
' order, to the next consecutive number. Any point that already holds a target number is swapped
' out through a free temporary number.
Imports System.Windows.Forms

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime


Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.LayerManager

Imports Autodesk.AECC.Interop.Land




Public Class frmPackPoints

    Dim g_odocument As AeccDatabase
    Private Sub frmPackPoints_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Cached here because PackPoints reads the point collection through this field.
        g_odocument = ceApp.AeccCOMApp.ActiveDocument.Database

        Dim acadMajorVersion As String = ceApp.AcadCOMApp.Version

    End Sub

    Private Sub PackPoints()

        Dim p_startNumberCounter As Long
        Try
            ' A non-numeric entry stops the routine before any point is touched.
            p_startNumberCounter = CType(Me.txtStart.Text, Long)
        Catch ex As System.Exception
            MsgBox("Please enter a valid starting point number.")
            Exit Sub
        End Try

        Dim l_PointsSorted() As Long

        Dim l_PointIndex As Long


        ' Count the existing points 
        Dim l_existingPointCount As Long = 0
        Dim l_nonCounted As Long = 0


        ' Counting first gives the size for both arrays filled below.
        For Each oPoint As AeccPoint In g_odocument.Points
            If oPoint.Number >= CType(Me.txtStart.Text, Long) Then
                l_existingPointCount += 1
            End If
        Next


        ' Column 0 holds an existing number and column 1 holds the new number it receives.
        Dim l_PointNumbers(l_existingPointCount - 1, 1) As Long
        ReDim l_PointsSorted(l_existingPointCount - 1)

        For Each oPoint As AeccPoint In g_odocument.Points
            If oPoint.Number >= CType(Me.txtStart.Text, Long) Then
                l_PointsSorted(l_nonCounted) = oPoint.Number
                l_nonCounted += 1
            End If
        Next

        ' Sorting keeps the original order, so the lowest old number gets the start number. For
        ' example, with start 10 and points 10, 12 and 15, they become 10, 11 and 12.
        Array.Sort(Of Long)(l_PointsSorted)

        l_nonCounted = 0
        For l_PointIndex = 0 To l_existingPointCount - 1

            l_PointNumbers(l_PointIndex, 0) = l_PointsSorted(l_PointIndex)

            l_PointNumbers(l_PointIndex, 1) = p_startNumberCounter
            p_startNumberCounter += 1

        Next

        Dim oPoint_1 As AeccPoint = Nothing
        Dim oPoint_2 As AeccPoint = Nothing

        Dim l_pointNumberTemp As Long = 32000
        Try
            oPoint_1 = g_odocument.Points.Find(l_pointNumberTemp)
        Catch ex As Exception
            oPoint_1 = Nothing
        End Try

        ' Steps by 3000 from 32000 until Find fails. If 32000 is taken and 35000 is free, 35000
        ' becomes the temporary number.
        While l_pointNumberTemp <= 99999 And oPoint_1 IsNot Nothing

            l_pointNumberTemp = l_pointNumberTemp + 3000

            Try
                oPoint_1 = g_odocument.Points.Find(l_pointNumberTemp)
            Catch ex As Exception
                oPoint_1 = Nothing
            End Try

        End While

        For l_PointIndex = 0 To l_existingPointCount - 1

            Try
                oPoint_1 = g_odocument.Points.Find(l_PointNumbers(l_PointIndex, 0))
            Catch ex As Exception
                oPoint_1 = Nothing
            End Try

            If oPoint_1 Is Nothing Then
                MsgBox("Could not retrieve point number " & l_PointNumbers(l_PointIndex, 0))
            Else

                Try
                    oPoint_2 = g_odocument.Points.Find(l_PointNumbers(l_PointIndex, 1))
                Catch ex As Exception
                    oPoint_2 = Nothing
                End Try
                ' A point already holding the target number is parked on the temporary number, so
                ' the two points never share a number. It then takes the vacated old number.
                If Not oPoint_2 Is Nothing Then
                    oPoint_2.Number = l_pointNumberTemp
                End If

                oPoint_1.Number = l_PointNumbers(l_PointIndex, 1)

                If Not oPoint_2 Is Nothing Then
                    oPoint_2.Number = l_PointNumbers(l_PointIndex, 0)
                End If
            End If
        Next

    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click

        Call PackPoints()

        ' Hides rather than closes, so the form instance stays available.
        Me.Hide()

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        Me.Hide()

    End Sub

    Private Sub Label3_Click(sender As Object, e As EventArgs) Handles Label3.Click

    End Sub

End Class
