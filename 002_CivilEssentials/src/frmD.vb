' Fills three list boxes (surfaces, lstOffset and lstFGOffset) from string arrays passed in
' through properties. Each setter keeps its array and rebuilds its list box. Each getter therefore
' returns the array last assigned, not what the list box now holds or which item is selected.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Microsoft.Office.Interop
Imports Autodesk.AutoCAD.Colors
Partial Public Class frmD
    Inherits System.Windows.Forms.Form


    Public Property Surface_List() As String()
        Get
            Return _SurfaceList
        End Get
        Set(ByVal Value() As String)
            Dim i As Integer
            ' Value must not be Nothing, because its Length is read below. Until this setter runs,
            ' the getter returns Nothing.
            _SurfaceList = Value
            ' Clearing first makes a repeated assignment replace the items instead of appending to
            ' them. An empty array leaves the list empty.
            lstSurf.Items.Clear()
            For i = 0 To Value.Length - 1
                lstSurf.Items.Add(Value(i))
            Next i
        End Set
    End Property

    Public Property Eg_OS_List() As String()
        Get
            Return _EG_OS_List
        End Get
        Set(ByVal Value() As String)
            Dim i As Integer
            _EG_OS_List = Value
            lstOffset.Items.Clear()
            For i = 0 To Value.Length - 1
                lstOffset.Items.Add(Value(i))
            Next i
        End Set
    End Property

    Public Property Fg_OS_List() As String()
        Get
            Return _FG_OS_List
        End Get
        Set(ByVal Value() As String)
            Dim i As Integer
            _FG_OS_List = Value
            lstFGOffset.Items.Clear()
            For i = 0 To Value.Length - 1
                lstFGOffset.Items.Add(Value(i))
            Next i
        End Set
    End Property


    Private _SurfaceList() As String
    Private _EG_OS_List() As String
    Private _FG_OS_List() As String


    Private Sub frmD_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
