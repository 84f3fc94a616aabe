Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmSurf
    Public qGL_RetVal As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer 'Variable to store return value.
    Public SurfObjId As Autodesk.AutoCAD.DatabaseServices.ObjectId

    Private Sub frmSurf_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        'The return value of this function on return should be a string containing the name of the surface selected by the user.
        qGL_RetVal = New ResultBuffer(New TypedValue(CInt(LispDataType.Nil)))

        'Populate the list with surfaces from the database.
        Dim colNames As New List(Of String)
        For Each surf As Autodesk.AECC.Interop.Land.AeccSurface In CType(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AutoCAD.Interop.IAcadDocument).Database.Surfaces
            colNames.Add(surf.Name)
        Next

        ' With no surfaces the list stays empty and nothing is selected, so OK closes without
        ' setting SurfObjId.
        If colNames.Count > 0 Then
            ' Names are sorted before being added, so index 0 preselects the alphabetically first
            ' surface.
            colNames.Sort()
            For Each strName As String In colNames
                Me.lstSurf.Items.Add(strName)
            Next
            Me.lstSurf.SelectedIndex = 0
        End If
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        MsgBox("Under Construction.")
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Dim strName As String = ""
        ' SurfObjId is set only when a row is selected; otherwise it keeps its prior value.
        If Me.lstSurf.SelectedIndex >= 0 Then
            strName = Me.lstSurf.SelectedItem.ToString
            Dim qmySurf As Autodesk.AECC.Interop.Land.AeccSurface = solleRen_GetSurfaceByName(Me.lstSurf.SelectedItem.ToString)
            SurfObjId = DBObject.FromAcadObject(qmySurf)
        End If

        'Store the string in the result buffer.
        If strName <> "" Then qGL_RetVal = New ResultBuffer(New TypedValue(CInt(LispDataType.Text), strName))
        'Close the form.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Esc also lands here, because this button is the form's CancelButton.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
End Class
