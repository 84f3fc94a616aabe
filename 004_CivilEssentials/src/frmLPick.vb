Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

''' <summary>
''' Pick from a list: the text items LISP passes in are listed; OK hands the picked one back,
''' Cancel (or OK with nothing picked) hands back nil.
''' </summary>
Public Class frmLPick
    Public qGL_RetVal As New ResultBuffer
    Public qGL_Data() As TypedValue

    Private Sub frmLPick_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        qGL_RetVal.Dispose()
        qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        If qGL_Data Is Nothing Then Exit Sub
        For Each tv As TypedValue In qGL_Data
            If tv.TypeCode = LispDataType.Text Then lstItems.Items.Add(tv.Value)
        Next
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        If lstItems.SelectedItem IsNot Nothing Then
            qGL_RetVal.Dispose()
            qGL_RetVal.Add(New TypedValue(LispDataType.Text, lstItems.SelectedItem.ToString))
        End If
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

End Class
