' Form with an empty load handler and no other behavior.
Option Strict On
Option Explicit On

Imports System.Windows.Forms
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Public Class frmPipeOrgainze

    Private Sub frmPipeOrgainze_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
