''' <summary>
''' Editable grid of thickness ranges, with each row holding a from value, a to value and a
''' thickness. The caller fills DataArray before showing the form, and the first activation copies
''' it into the grid. OK rebuilds DataArray from the grid and sets ExitMethod to "OK". Both OK and
''' Cancel hide the form rather than close it, so the caller can still read both fields afterwards.
''' </summary>
Public Class frmPipeThcknessTable

    ''' <summary>
    ''' Stays "CANCEL" from the constructor unless OK is pressed.
    ''' </summary>
    Public ExitMethod As String

    ''' <summary>
    ''' One row per grid row, with columns 0, 1 and 2 holding the from, to and thickness values.
    ''' </summary>
    Public DataArray As String(,)

    ''' <summary>
    ''' Activated fires every time the form regains focus, so without this flag the rows would be
    ''' appended again each time.
    ''' </summary>
    Private IsDataLoaded As Boolean

    'This Function adds a row to the grid
    Public Sub AddRow(ByVal RowToAdd As String())
        Dim rowidx As Integer
        rowidx = Me.dgvThickness.Rows.Add()
        Me.dgvThickness.Rows(rowidx).Cells("fromthickness").Value = RowToAdd(0)
        Me.dgvThickness.Rows(rowidx).Cells("tothickness").Value = RowToAdd(1)
        Me.dgvThickness.Rows(rowidx).Cells("thickness").Value = RowToAdd(2)

    End Sub

    Public Function RowCount() As Integer
        Return Me.dgvThickness.RowCount
    End Function

    Public Function Getrow(ByVal whichrow As Integer) As String()
        Dim rowtoreturn(2) As String

        rowtoreturn(0) = Me.dgvThickness.Rows(whichrow).Cells("fromthickness").Value
        rowtoreturn(1) = Me.dgvThickness.Rows(whichrow).Cells("tothickness").Value
        rowtoreturn(2) = Me.dgvThickness.Rows(whichrow).Cells("thickness").Value
        Return rowtoreturn


    End Function

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ExitMethod = "CANCEL"
        Me.Hide()
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ExitMethod = "CANCEL"
    End Sub

    Private Sub frmPipeThcknessTable_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Dim i As Integer
        Dim rowtoadd(2) As String

        If IsDataLoaded = False Then
            'Load the Thickness Data
            For i = 0 To UBound(Me.DataArray)
                rowtoadd(0) = Me.DataArray(i, 0)
                rowtoadd(1) = Me.DataArray(i, 1)
                rowtoadd(2) = Me.DataArray(i, 2)
                Me.AddRow(rowtoadd)
            Next
            IsDataLoaded = True

        End If

    End Sub

    Private Sub frmPipeThcknessTable_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Dim newrownumber As Integer

        newrownumber = Me.dgvThickness.Rows.Add()

    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        Dim currentrow As Integer

        If Me.dgvThickness.CurrentRow Is Nothing Then Exit Sub

        ' The index is taken before removal. Deleting row 3 selects row 2, and deleting row 0
        ' leaves nothing selected.
        currentrow = Me.dgvThickness.CurrentRow.Index
        Me.dgvThickness.Rows.Remove(Me.dgvThickness.CurrentRow)

        If currentrow > 0 Then
            currentrow = currentrow - 1
            Me.dgvThickness.Rows(currentrow).Selected = True
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        'Create a new data array and then exit
        Dim rc As Integer
        Dim i As Integer

        rc = Me.dgvThickness.RowCount
        ' Without Preserve the old contents are dropped. For 5 grid rows this gives bounds (4,2):
        ' five rows of three values.
        ReDim Me.DataArray(rc - 1, 2)

        For i = 0 To rc - 1
            Me.DataArray(i, 0) = Me.dgvThickness.Rows(i).Cells("fromthickness").Value
            Me.DataArray(i, 1) = Me.dgvThickness.Rows(i).Cells("tothickness").Value
            Me.DataArray(i, 2) = Me.dgvThickness.Rows(i).Cells("thickness").Value
        Next

        ExitMethod = "OK"
        Me.Hide()

    End Sub
End Class
