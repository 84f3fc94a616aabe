''' <summary>
''' Shows a list of error messages: SetList adds each array element from index 1 through the upper
''' bound to lstErrors, so element 0 never appears. The close button then closes the form.
''' </summary>
Public Class frmPipeEdit2ErrorList

    Public Sub SetList(ByVal TheList() As String)
        Dim i As Integer
        Dim n As Integer
        n = UBound(TheList)
        For i = 1 To n
            lstErrors.Items.Add(TheList(i))
        Next i
    End Sub

    Private Sub frmPipeEdit2ErrorList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()


    End Sub
End Class
