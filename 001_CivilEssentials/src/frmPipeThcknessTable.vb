''' <summary>
''' Edits a table of thickness ranges, each row holding a from value, a to value and a thickness.
''' Data moves in and out through DataArray and ExitMethod. The caller fills DataArray before the
''' form first activates, and the Activated handler copies it into the grid once. OK rewrites
''' DataArray from the grid and sets ExitMethod to "OK", while Cancel leaves it "CANCEL". Both only
''' hide the form, so the caller reads the results from the same instance.
''' </summary>
Public Class frmPipeThcknessTable
    Public ExitMethod As String
    Public DataArray(,) As String
    ''' <summary>
    ''' Guards the Activated handler so rows load once, not every time the form regains focus.
    ''' </summary>
    Private isDataLoaded As Boolean

    Public Sub AddRow(RowToAdd() As String)
        'Add a new row and store its index
        Dim i As Integer = dgvThickness.Rows.Add()

        'Set the values of the cells in the new row
        dgvThickness.Rows(i).Cells("fromthickness").Value = RowToAdd(0)
        dgvThickness.Rows(i).Cells("tothickness").Value = RowToAdd(1)
        dgvThickness.Rows(i).Cells("thickness").Value = RowToAdd(2)
    End Sub
    Public Function RowCount() As Integer
        Return dgvThickness.RowCount
    End Function

    Public Function Getrow(ByVal whichrow As Integer) As String()


        Getrow = {dgvThickness.Rows(whichrow).Cells("fromthickness").Value(), dgvThickness.Rows(whichrow).Cells("tothickness").Value(), dgvThickness.Rows(whichrow).Cells("thickness").Value()}

    End Function


    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ExitMethod = "CANCEL"
        Me.Hide()
    End Sub
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ExitMethod = "CANCEL"

    End Sub

    Private Sub frmPipeThcknessTable_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If Me.isDataLoaded = False Then
            Dim rowToAdd(2) As String
            ' DataArray must be assigned before the form activates. Dimension 0 indexes rows, and
            ' dimension 1 holds from, to and thickness in that order.
            For i As Integer = 0 To UBound(DataArray, 1)
                rowToAdd(0) = DataArray(i, 0)
                rowToAdd(1) = DataArray(i, 1)
                rowToAdd(2) = DataArray(i, 2)
                AddRow(rowToAdd)
            Next
            Me.isDataLoaded = True
        End If
    End Sub

    Private Sub frmPipeThcknessTable_Load(sender As Object, e As EventArgs) Handles Me.Load
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        dgvThickness.Rows.Add()
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, _
 ByVal e As System.EventArgs) Handles cmdDelete.Click
        If dgvThickness.CurrentRow Is Nothing Then Exit Sub
        Dim index As Integer = dgvThickness.CurrentRow.Index
        dgvThickness.Rows.Remove(dgvThickness.CurrentRow)
        ' After deleting row 3, the selection moves to row 2. Deleting row 0 leaves the selection
        ' to the grid.
        If index > 0 Then
            index -= 1
            dgvThickness.Rows(index).Selected = True
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Dim transferNumberOfRows As Integer = dgvThickness.RowCount
        ' Sized to the grid's row count, so a 4-row grid gives DataArray(3, 2). Cell values are
        ' converted to strings as they are stored.
        ReDim DataArray(transferNumberOfRows - 1, 2)
        For i As Integer = 0 To transferNumberOfRows - 1
            DataArray(i, 0) = dgvThickness.Rows(i).Cells("fromthickness").Value
            DataArray(i, 1) = dgvThickness.Rows(i).Cells("tothickness").Value
            DataArray(i, 2) = dgvThickness.Rows(i).Cells("thickness").Value
        Next
        ExitMethod = "OK"
        Me.Hide()
    End Sub

End Class
