' Fills a surface list, a layer combo and a surface style combo from the active Civil 3D drawing,
' then validates the user's choices when OK is clicked. The caller reads ReturnCode, which becomes
' "OK" only after every check in cmdOk_Click passes and stays "CANCEL" otherwise.
Option Compare Text
Option Explicit On
Imports System.Runtime.InteropServices.Marshal
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.Interop.Common

Public Class frmGridToGround
    Public ReturnCode As String
    Private Const X As Integer = 0
    Private Const Y As Integer = 1
    Private Const Z As Integer = 2


    Private Sub frmGridToGround_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim CiSurfs As AeccSurfaces
        Dim ciSurf As AeccSurface
        Dim layer As AcadLayer
        Dim surfStyle As AeccSurfaceStyle
        Dim ciDWG As AeccDatabase
        Dim i As Integer

        'get access to the current drawing
        ciDWG = ceApp.AeccCOMApp.ActiveDocument.Database

        'get a pointer to the surface object
        CiSurfs = ciDWG.Surfaces
        For i = 0 To CiSurfs.Count - 1
            ciSurf = CiSurfs(i)
            lstSurface.Items.Add(ciSurf.Name)
        Next

        'get the system layers
        For i = 0 To ciDWG.Layers.Count - 1
            layer = ciDWG.Layers.Item(i)
            cboLayer.Items.Add(layer.Name)
        Next
        ' Preselects the first layer, so OK never has to check for a missing layer; an AutoCAD
        ' drawing always has at least one layer.
        cboLayer.SelectedIndex = 0

        'get the surface styles
        For i = 0 To ciDWG.SurfaceStyles.Count - 1
            surfStyle = ciDWG.SurfaceStyles(i)
            cboSurfaceStyle.Items.Add(surfStyle.Name)
        Next

        ' Default result, so dismissing the form any way other than a validated OK reads as a
        ' cancel.
        ReturnCode = "CANCEL"

    End Sub
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click

        If cboSurfaceStyle.SelectedIndex = -1 Then
            MsgBox("You must select a surface style ")
            Exit Sub
        End If

        If lstSurface.SelectedIndex = -1 Then
            MsgBox("You must select a surface")
            Exit Sub
        End If

        If txtSurfaceName.Text = "" Then
            MsgBox("You must supply a surface name")
            Exit Sub
        End If
        ' The offset only has to parse as a number, so zero or negative values pass.
        If txtOffsetAmount.Text = "" Or Not IsNumeric(txtOffsetAmount.Text) Then
            MsgBox("The Transformation Amount must be a valid numeric value")
            Exit Sub
        End If

        ReturnCode = "OK"
        ' Hiding instead of closing keeps the form and its entered values available to the caller.
        Me.Hide()

    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ReturnCode = "CANCEL"
        Me.Hide()
    End Sub
End Class
