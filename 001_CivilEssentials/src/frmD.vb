''' <summary>
''' Holds three string arrays and mirrors each one into its own list box (lstSurf, lstOffset,
''' lstFGOffset) whenever it is assigned. Each getter returns the stored array, not the current list
''' box contents.
''' </summary>
Public Class frmD


    Private _SurfaceList() As String
    Public Property Surface_List() As String()
        Get
            Return _SurfaceList
        End Get
        Set(ByVal value As String())
            ' The array is stored before the list is rebuilt. Items are copied into the list box,
            ' so later edits to the array's elements do not change what lstSurf shows.
            _SurfaceList = value
            Dim i As Integer
            ' Clearing first makes each assignment replace the list rather than append to it. The
            ' value must not be Nothing, because value.Length is read after the clear.
            lstSurf.Items.Clear()
            For i = 0 To value.Length - 1
                lstSurf.Items.Add(value(i))
            Next

        End Set
    End Property
    Private _EG_OS_List() As String
    Public Property Eg_OS_List() As String()

        Get
            Return _EG_OS_List
        End Get
        Set(ByVal value As String())
            _EG_OS_List = value
            Dim i As Integer
            ' Clearing and refilling here follows the same order as Surface_List, so lstOffset
            ' always shows exactly the last assigned array.
            lstOffset.Items.Clear()
            For i = 0 To value.Length - 1
                lstOffset.Items.Add(value(i))
            Next
        End Set
    End Property

    Private _FG_OS_List() As String
    Public Property Fg_OS_List() As String()

        Get
            Return _FG_OS_List
        End Get
        Set(ByVal value As String())
            _FG_OS_List = value
            Dim i As Integer
            ' Same replace-on-assign rule as above, applied to lstFGOffset.
            lstFGOffset.Items.Clear()
            For i = 0 To value.Length - 1
                lstFGOffset.Items.Add(value(i))
            Next
        End Set
    End Property

    Private Sub frmD_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
