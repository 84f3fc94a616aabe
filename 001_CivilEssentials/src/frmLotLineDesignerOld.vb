' Windows Forms dialog that holds state for a lot-line design session: element handle strings,
' centerline delta and grade, and a front-property insert flag.
Imports Autodesk.AutoCAD.ApplicationServices.Application

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmLotLineDesignerOld
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Dim InProcess As Boolean = False
    ''' <summary>
    ''' Public so callers can read the outcome; it stays "cancel" unless reassigned.
    ''' </summary>
    Public _retcode As String = "cancel"
    Dim clHandle As String = ""
    Dim GutterHandle As String = ""
    Dim TopOfCurbHandle As String = ""
    Dim FrontPropertyHandle As String = ""
    Dim FrontofHouseHandle As String = ""
    Dim BackofHouseHandle As String = ""
    Dim SwaleHandle As String = ""
    Dim RearPropertyHandle As String = ""
    Dim CLDelta As Double = 0.0
    Dim ClGrade As Double = 0.0
    Dim FrontPropertyInsert As Boolean = False
    Dim FrontProeprtyDescription As String = ""

    ''' <summary>
    ''' InitializeComponent must run first so that the designer's controls exist.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally runs the base Dispose even if disposing components throws; components are
        ' disposed only when disposing is True.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
