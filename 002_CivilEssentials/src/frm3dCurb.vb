' Collects three curb values as text in a dialog and records whether the user accepted it. The
' Radius, SetBackLength and ChordLength properties read and write their text boxes directly, with
' no parsing or checks, so whoever reads them must convert the strings. ReturnStatus is reset to 0
' on load, set to 1 by OK and 0 by Cancel. Both buttons only hide the form, so its fields stay
' readable afterwards.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Microsoft.Office.Interop
Imports Autodesk.AutoCAD.Colors

Partial Public Class frm3dCurb
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Backs ReturnStatus: 1 after OK, and 0 after Cancel or on load.
    ''' </summary>
    Private InternalReturnCode As Integer
    Public Property Radius() As String
        Get
            Radius = txtRadius.Text
        End Get
        Set(ByVal Value As String)
            txtRadius.Text = Value
        End Set
    End Property
    Public Property SetBackLength() As String
        Get
            SetBackLength = txtSetBackLength.Text
        End Get
        Set(ByVal Value As String)
            txtSetBackLength.Text = Value
        End Set
    End Property
    Public Property ChordLength() As String
        Get
            ChordLength = txtChordLength.Text
        End Get
        Set(ByVal Value As String)
            txtChordLength.Text = Value
        End Set
    End Property

    Public Property ReturnStatus() As Integer
        Get
            ReturnStatus = InternalReturnCode
        End Get
        Set(ByVal Value As Integer)
            InternalReturnCode = Value
        End Set
    End Property



    Private Sub frm3dCurb_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InternalReturnCode = 0
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        InternalReturnCode = 1
        ' Hide rather than Close, so the text boxes and ReturnStatus can still be read from this
        ' instance.
        Hide()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        InternalReturnCode = 0
        Hide()
    End Sub
End Class
