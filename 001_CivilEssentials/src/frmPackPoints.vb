Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.Interop

Public Class frmPackPoints
    Dim g_odocument As AeccDatabase

    Private Sub frmPackPoints_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        g_odocument = ceApp.AeccCOMApp.ActiveDocument.Database
        Dim actVersionMajor As String = ceApp.AcadCOMApp.Version
    End Sub

    Private Sub PackPoints()
        Dim start As Long
        Try
            start = CLng(txtStart.Text)
        Catch ex As Exception
            MsgBox("Please enter a valid starting point number.", , )
            Exit Sub
        End Try
        Dim ptobj As AeccPoint
        Dim PackptNum As Long = 32000
        Dim ExistCounter As Long = 0
        Dim i As Long = 0
        ' This pass only counts, so the arrays can be sized before the next pass fills them.
        For Each ptobj In g_odocument.Points
            If ptobj.Number >= start Then
                ExistCounter += 1
            End If
        Next
        ' Column 0 holds the current number, column 1 its packed number. With no points at or
        ' above start, both arrays are empty and nothing changes.
        Dim temppoints(ExistCounter - 1, 1) As Long
        Dim tempsort(ExistCounter - 1) As Long
        For Each ptobj In g_odocument.Points
            If ptobj.Number >= start Then
                tempsort(i) = ptobj.Number
                i += 1
            End If
        Next
        ' Ascending order keeps each target at or below the point's current number. Example: start
        ' 10 with points 10, 12, 15 gives 10→10, 12→11, 15→12.
        Array.Sort(tempsort)
        i = 0
        'store existing point #s
        For i = 0 To ExistCounter - 1
            temppoints(i, 0) = tempsort(i)
            'they will be packed onto here
            temppoints(i, 1) = start
            start += 1
        Next

        Dim newpt As AeccPoint = Nothing

        'see if a pack pt is already in the way
        Try
            newpt = g_odocument.Points.Find(PackptNum)
        Catch ex As Exception
            newpt = Nothing
        End Try

        'find a packpt that is not in the way of this
        While (PackptNum <= 99999) And (newpt IsNot Nothing)
            PackptNum = PackptNum + 3000
            Try
                newpt = g_odocument.Points.Find(PackptNum)
            Catch ex As Exception
                newpt = Nothing
            End Try
        End While

        'reset apropriate points
        For i = 0 To ExistCounter - 1
            'find the point to reset
            Try
                newpt = g_odocument.Points.Find(temppoints(i, 0))
            Catch ex As Exception
                newpt = Nothing
            End Try
            If newpt Is Nothing Then
                MsgBox("Could not retrieve point number " & temppoints(i, 0), , )
            Else
                'grab the point using the current number we are packing onto
                Dim temppt As AeccPoint
                Try
                    temppt = g_odocument.Points.Find(temppoints(i, 1))
                Catch ex As Exception
                    temppt = Nothing
                End Try

                ' The point already holding the target number is parked on the free number first,
                ' so no two points share a number, then it takes the number just vacated.
                If temppt IsNot Nothing Then
                    'pack it onto the place in temp storage and give the final number to that point
                    temppt.Number = PackptNum
                End If

                'give the final number to the pt using the current wrong place!
                newpt.Number = temppoints(i, 1)
                'give the final number to the pt using the packed number from temp storage
                If temppt IsNot Nothing Then
                    temppt.Number = temppoints(i, 0)
                End If
            End If
        Next
    End Sub


    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Call PackPoints()
        Hide()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Hide()
    End Sub

    Private Sub Label3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label3.Click

    End Sub
End Class
