Public Class frmGridToGround
    ''' <summary>
    ''' Starts as "CANCEL" when the form loads and becomes "OK" only after every input check in
    ''' cmdOk_Click passes; the caller reads it once the form is hidden.
    ''' </summary>
    Public ReturnCode As String
    Private Const X As Integer = 0
    Private Const Y As Integer = 1
    Private Const Z As Integer = 2
    Private Sub frmGridToGround_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim Surfaces As Autodesk.AECC.Interop.Land.AeccSurfaces
        Dim Surf As Autodesk.AECC.Interop.Land.AeccSurface
        Dim mDatabase As Autodesk.AECC.Interop.Land.AeccDatabase
        mDatabase = ceApp.AeccCOMApp.ActiveDocument.Database
        Surfaces = mDatabase.Surfaces
        ' Surface names are added in collection order, so a lstSurface index matches the
        ' Surfaces.Item index.
        For i = 0 To Surfaces.Count - 1
            Surf = Surfaces.Item(i)
            lstSurface.Items.Add(Surf.Name)
        Next
        Dim lay As Autodesk.AutoCAD.Interop.Common.AcadLayer
        For i = 0 To mDatabase.Layers.Count - 1
            lay = mDatabase.Layers.Item(i)
            cboLayer.Items.Add(lay.Name)
        Next
        ' A layer is preselected here, which is why cmdOk_Click never checks the layer choice.
        cboLayer.SelectedIndex = 0
        Dim SurfStyle As Autodesk.AECC.Interop.Land.AeccSurfaceStyle
        For i = 0 To mDatabase.SurfaceStyles.Count - 1
            SurfStyle = mDatabase.SurfaceStyles.Item(i)
            cboSurfaceStyle.Items.Add(SurfStyle.Name)
        Next
        ' If the form is closed without pressing a button, the caller still sees a cancel.
        ReturnCode = "CANCEL"
    End Sub
    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        If cboSurfaceStyle.SelectedIndex = -1 Then
            MsgBox("You must select a surface style ", MsgBoxStyle.ApplicationModal)
        ElseIf lstSurface.SelectedIndex = -1 Then
            MsgBox("You must select a surface", MsgBoxStyle.ApplicationModal)
        ElseIf txtSurfaceName.Text = "" Then
            MsgBox("You must supply a surface name", MsgBoxStyle.ApplicationModal)
        ElseIf txtOffsetAmount.Text = "" Or Not IsNumeric(txtOffsetAmount.Text) Then
            MsgBox("The Transformation Amount must be a valid numeric value", MsgBoxStyle.ApplicationModal)
        Else
            ReturnCode = "OK"
            ' The form is hidden rather than closed, so the caller can still read the selections
            ' and text.
            Me.Hide()
        End If
    End Sub
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ReturnCode = "CANCEL"
        Me.Hide()
    End Sub
End Class
