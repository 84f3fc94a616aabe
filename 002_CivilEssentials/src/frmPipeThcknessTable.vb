''' <summary>
''' Edits a table of thickness ranges, where each row holds a from value, a to value and a
''' thickness, and passes the data to and from the caller through DataArray and ExitMethod. The
''' caller fills DataArray before showing the form. The first Activated event copies it into the
''' grid, and IsDataLoaded stops later activations from adding the rows again. OK writes the grid
''' back into DataArray, sets ExitMethod to "OK" and hides the form. Because the form is hidden
''' rather than closed, the caller can still read both fields afterwards.
''' </summary>
Public Class frmPipeThcknessTable
    ''' <summary>
    ''' The constructor sets this to "CANCEL", and only cmdOK changes it to "OK".
    ''' </summary>
    Public ExitMethod As String
    ''' <summary>
    ''' Each row holds three strings: from in column 0, to in column 1 and thickness in column 2. It
    ''' must be assigned before the form is first activated.
    ''' </summary>
    Public DataArray(,) As String
    Private IsDataLoaded As Boolean
    Public Sub AddRow(RowToAdd() As String)
        Dim NewRowIndex As Integer = Me.dgvThickness.Rows.Add
        Me.dgvThickness.Rows(NewRowIndex).Cells("fromthickness").Value = RowToAdd(0)
        Me.dgvThickness.Rows(NewRowIndex).Cells("tothickness").Value = RowToAdd(1)
        Me.dgvThickness.Rows(NewRowIndex).Cells("thickness").Value = RowToAdd(2)
    End Sub

    Public Function RowCount() As Integer
        RowCount = dgvThickness.RowCount
    End Function

    ''' <summary>
    ''' Returns the three cell values as strings in the same column order that DataArray uses.
    ''' </summary>
    Public Function Getrow(whichrow As Integer) As String()
        Dim thisrow(2) As String
        thisrow(0) = dgvThickness.Rows(whichrow).Cells("fromthickness").Value
        thisrow(1) = dgvThickness.Rows(whichrow).Cells("tothickness").Value
        thisrow(2) = dgvThickness.Rows(whichrow).Cells("thickness").Value
        Return thisrow

    End Function

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click

        ExitMethod = "CANCEL"
        Me.Hide()
    End Sub

    Sub New()
        InitializeComponent()
        ExitMethod = "CANCEL"
    End Sub

    Private Sub frmPipeThcknessTable_Activated(sender As Object, e As EventArgs) Handles Me.Activated

        If Not IsDataLoaded Then
            Dim NewRowIndex As Integer
            Dim RowToAdd(2) As String
            ' UBound returns the upper bound of the first dimension, so a (0 To 2, 0 To 2) array
            ' adds grid rows 0 through 2. RowToAdd can be reused because AddRow copies the values
            ' into the cells.
            For NewRowIndex = 0 To UBound(DataArray)
                RowToAdd(0) = DataArray(NewRowIndex, 0)
                RowToAdd(1) = DataArray(NewRowIndex, 1)
                RowToAdd(2) = DataArray(NewRowIndex, 2)
                AddRow(RowToAdd)
            Next
            IsDataLoaded = True
        End If

    End Sub

    Private Sub frmPipeThcknessTable_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub


    Private Sub Button1_Click(sender As Object, e As EventArgs)

    End Sub
    Private Sub cmdAdd_Click(sender As Object, e As EventArgs) Handles cmdAdd.Click
        dgvThickness.Rows.Add()
    End Sub
    Private Sub cmdDelete_Click(sender As Object, e As EventArgs) Handles cmdDelete.Click
        If dgvThickness.CurrentRow Is Nothing Then Exit Sub
        Dim NewRowIndex As Integer = dgvThickness.CurrentRow.Index 'remember where we are
        dgvThickness.Rows.Remove(dgvThickness.CurrentRow)
        ' After a delete, the row above is selected; if the top row was removed, nothing is
        ' reselected.
        If NewRowIndex > 0 Then
            NewRowIndex = NewRowIndex - 1
            dgvThickness.Rows(NewRowIndex).Selected = True
        End If
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Dim CountUp As Integer
        Dim RowCount As Integer = dgvThickness.RowCount
        ' ReDim throws away the old contents, so DataArray ends up matching the grid exactly. With
        ' 4 rows it becomes (0 To 3, 0 To 2). With 0 rows the first dimension is empty, and the
        ' Activated loop then adds nothing.
        ReDim DataArray(RowCount - 1, 2)
        For CountUp = 0 To RowCount - 1
            DataArray(CountUp, 0) = dgvThickness.Rows(CountUp).Cells("fromthickness").Value
            DataArray(CountUp, 1) = dgvThickness.Rows(CountUp).Cells("tothickness").Value
            DataArray(CountUp, 2) = dgvThickness.Rows(CountUp).Cells("thickness").Value
        Next

        ExitMethod = "OK"
        ' Hiding instead of closing keeps the instance and its fields available to the caller.
        Me.Hide()
    End Sub
End Class
