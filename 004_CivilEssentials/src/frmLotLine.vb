' Moves lot-line dimensions and a grid of setback rows between a drawing command and a dialog,
' packed as named groups in a ResultBuffer. The caller sets Arguments to fill the controls, shows
' the form, and reads Arguments back after a button has hidden it. Each button handler stores a
' code in _ReturnCode and hides the form. The getter writes that code first, so one buffer carries
' both the values and the button that was pressed. Because the setter appends grid rows, setting
' Arguments twice on one instance adds the rows twice.
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' Dialog that passes its values to the drawing command in a ResultBuffer; the returncode entry
''' says which button was pressed.
''' </summary>
Public Class frmLotLine
    ''' <summary>
    ''' Setting fills the labels, text boxes and grid from named groups; getting packs them back
    ''' under the same names.
    ''' </summary>
    Public Property Arguments As ResultBuffer
        Get
            'resultbuffer to return
            Dim rb As New ResultBuffer

            ' The setter never reads "returncode", so setting Arguments leaves the button code as
            ' it was; only a click changes it.
            ceResultBuffer.AddStringToResult(rb, "returncode", _ReturnCode)
            ' Labels and text boxes are sent as their current Text exactly as typed. The getter
            ' does no parsing or checking, so the receiver has to handle any conversion.
            ceResultBuffer.AddStringToResult(rb, "totallotlengthleft", lblTotalLotLengthLeft.Text)
            ceResultBuffer.AddStringToResult(rb, "frontwidthalongsetback", txtFrontWidthalongSetback.Text)
            ceResultBuffer.AddStringToResult(rb, "setbackosdistance", txtSetbackOSDistance.Text)
            ceResultBuffer.AddStringToResult(rb, "backwidth", txtBackWidth.Text)
            ceResultBuffer.AddStringToResult(rb, "approxarea", lblApproxArea.Text)


            ' Each grid row becomes a nested buffer keyed by its 1-based position, so the first
            ' row is "1", matching the keys the setter reads.
            For i As Integer = 0 To dginfo.RowCount - 1
                ' Each row gets its own buffer, so the same ten keys can appear in every row
                ' without clashing at the top level.
                Dim rowrb As New ResultBuffer
                Dim row As DataGridViewRow = dginfo.Rows(i)
                ' Cell values go in as they are held by the grid, untyped; the helper receives
                ' whatever object each cell contains.
                ceResultBuffer.AddStringToResult(rowrb, "setback", row.Cells.Item("setback").Value)
                ceResultBuffer.AddStringToResult(rowrb, "redos", row.Cells.Item("redos").Value)
                ceResultBuffer.AddStringToResult(rowrb, "redwidth", row.Cells.Item("redwidth").Value)
                ' The three label columns go through the Boolean helper and the other seven as
                ' strings, which matches the setter reading them back into Boolean and String
                ' variables.
                ceResultBuffer.AddBooleanToResult(rowrb, "redlabel", row.Cells.Item("redlabel").Value)
                ceResultBuffer.AddStringToResult(rowrb, "yellowos", row.Cells.Item("yellowos").Value)
                ceResultBuffer.AddStringToResult(rowrb, "yellowwidth", row.Cells.Item("yellowwidth").Value)
                ceResultBuffer.AddBooleanToResult(rowrb, "yellowlabel", row.Cells.Item("yellowlabel").Value)
                ceResultBuffer.AddStringToResult(rowrb, "cyanos", row.Cells.Item("cyanos").Value)
                ceResultBuffer.AddStringToResult(rowrb, "cyanwidth", row.Cells.Item("cyanwidth").Value)
                ceResultBuffer.AddBooleanToResult(rowrb, "cyanlabel", row.Cells.Item("cyanlabel").Value)

                ' Example: with three rows in the grid, i runs 0 to 2 and writes groups "1", "2"
                ' and "3". If the grid held eight rows, groups "7" and "8" would be written but
                ' the setter reads no further than "6".
                ceResultBuffer.AddResultBufferToResult(rb, (i + 1).ToString, rowrb)
            Next

            Return rb
        End Get
        Set(value As ResultBuffer)
            ' This variable is reused for every top-level group. Each group found must hold at
            ' least one value, because index 0 is read without a length check.
            Dim rb As ResultBuffer

            ' A missing group leaves the control's current text; only the first value in each
            ' group is used.
            rb = ceResultBuffer.GetGroup(value, "totallotlengthleft")
            If rb IsNot Nothing Then
                ' Labels are filled as well as text boxes, so a round trip keeps the computed
                ' totals shown until the caller supplies new ones.
                lblTotalLotLengthLeft.Text = rb.AsArray(0).Value
            End If

            rb = ceResultBuffer.GetGroup(value, "frontwidthalongsetback")
            If rb IsNot Nothing Then
                txtFrontWidthalongSetback.Text = rb.AsArray(0).Value
            End If

            rb = ceResultBuffer.GetGroup(value, "setbackosdistance")
            If rb IsNot Nothing Then
                txtSetbackOSDistance.Text = rb.AsArray(0).Value
            End If

            rb = ceResultBuffer.GetGroup(value, "backwidth")
            If rb IsNot Nothing Then
                txtBackWidth.Text = rb.AsArray(0).Value
            End If

            rb = ceResultBuffer.GetGroup(value, "approxarea")
            If rb IsNot Nothing Then
                lblApproxArea.Text = rb.AsArray(0).Value
            End If


            ' Only keys "1" to "6" are read, so rows past the sixth are not restored; a missing
            ' key is skipped and later keys still load.
            Dim i As Integer = 1
            ' Keys are read in order and the found rows are packed together. Example: if only "1"
            ' and "3" are present, two rows are added, and the data from "3" lands in the second
            ' grid row.
            Do While i <= 6
                Dim rowrb As ResultBuffer
                Dim row As DataGridViewRow
                rowrb = ceResultBuffer.GetGroup(value, i.ToString)
                ' When a row key is missing, no grid row is added for it at all, not even a blank
                ' one.
                If rowrb IsNot Nothing Then
                    Dim temp As ResultBuffer
                    Dim setbackValue As String = Nothing
                    ' A missing group leaves a string value as Nothing and a label flag as False.
                    temp = ceResultBuffer.GetGroup(rowrb, "setback")
                    If temp IsNot Nothing Then
                        setbackValue = temp.AsArray(0).Value
                    End If
                    Dim redosValue As String = Nothing
                    temp = ceResultBuffer.GetGroup(rowrb, "redos")
                    If temp IsNot Nothing Then
                        redosValue = temp.AsArray(0).Value
                    End If
                    Dim redwidthValue As String = Nothing
                    temp = ceResultBuffer.GetGroup(rowrb, "redwidth")
                    If temp IsNot Nothing Then
                        redwidthValue = temp.AsArray(0).Value
                    End If
                    Dim redlabelValue As Boolean = False
                    temp = ceResultBuffer.GetGroup(rowrb, "redlabel")
                    If temp IsNot Nothing Then
                        ' The stored value is converted implicitly to Boolean, so a "redlabel"
                        ' group must hold a value that can convert; the same applies to the yellow
                        ' and cyan flags below.
                        redlabelValue = temp.AsArray(0).Value
                    End If
                    Dim yellowosValue As String = Nothing
                    temp = ceResultBuffer.GetGroup(rowrb, "yellowos")
                    If temp IsNot Nothing Then
                        yellowosValue = temp.AsArray(0).Value
                    End If
                    Dim yellowwidthValue As String = Nothing
                    temp = ceResultBuffer.GetGroup(rowrb, "yellowwidth")
                    If temp IsNot Nothing Then
                        yellowwidthValue = temp.AsArray(0).Value
                    End If
                    Dim yellowlabelValue As Boolean = False
                    temp = ceResultBuffer.GetGroup(rowrb, "yellowlabel")
                    If temp IsNot Nothing Then
                        yellowlabelValue = temp.AsArray(0).Value
                    End If
                    Dim cyanosValue As String = Nothing
                    temp = ceResultBuffer.GetGroup(rowrb, "cyanos")
                    If temp IsNot Nothing Then
                        cyanosValue = temp.AsArray(0).Value
                    End If
                    Dim cyanwidthValue As String = Nothing
                    temp = ceResultBuffer.GetGroup(rowrb, "cyanwidth")
                    If temp IsNot Nothing Then
                        cyanwidthValue = temp.AsArray(0).Value
                    End If
                    Dim cyanlabelValue As Boolean = False
                    temp = ceResultBuffer.GetGroup(rowrb, "cyanlabel")
                    If temp IsNot Nothing Then
                        cyanlabelValue = temp.AsArray(0).Value
                    End If

                    row = New DataGridViewRow

                    ' Rows are added after any already in the grid rather than replacing them.
                    Dim itemp As Integer = dginfo.Rows.Add()
                    ' The row is fetched by the index that Rows.Add returns, so the named-cell
                    ' writes below reach the row the grid actually holds.
                    row = dginfo.Rows(itemp)
                    ' A string left as Nothing is written into the cell as Nothing, so the getter
                    ' would later pass that missing value on for the same column.
                    row.Cells("setback").Value = setbackValue
                    row.Cells("redos").Value = redosValue
                    row.Cells("redwidth").Value = redwidthValue
                    row.Cells("redlabel").Value = redlabelValue
                    row.Cells("yellowos").Value = yellowosValue
                    row.Cells("yellowwidth").Value = yellowwidthValue
                    row.Cells("yellowlabel").Value = yellowlabelValue
                    row.Cells("cyanos").Value = cyanosValue
                    row.Cells("cyanwidth").Value = cyanwidthValue
                    row.Cells("cyanlabel").Value = cyanlabelValue


                End If

                ' The counter advances whether or not the key was found, so one missing row never
                ' stops the loop before "6".
                i = i + 1
            Loop
        End Set
    End Property

    ''' <summary>
    ''' Reads CANCEL until a button sets another code.
    ''' </summary>
    Private _ReturnCode As String = "CANCEL"

    ''' <summary>
    ''' Every button follows the same pattern: record a distinct code, then hide. The caller's next
    ''' read of Arguments is what tells it which action was chosen.
    ''' </summary>
    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        _ReturnCode = "OK"
        ' Hide rather than Close keeps the form and its values readable through Arguments
        ' afterwards.
        Me.Hide()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' This stores the same value the field starts with. A dialog reused after another button
        ' therefore still reports CANCEL when Cancel is pressed.
        _ReturnCode = "CANCEL"
        Me.Hide()
    End Sub

    Private Sub cmdPrepBack_Click(sender As Object, e As EventArgs) Handles cmdPrepBack.Click
        _ReturnCode = "PREPBACK"
        Me.Hide()
    End Sub

    Private Sub cmdPrepFront_Click(sender As Object, e As EventArgs) Handles cmdPrepFront.Click
        _ReturnCode = "PREPFRONT"
        Me.Hide()
    End Sub

    ''' <summary>
    ''' The dialog does no drawing work for these codes itself. It only hides and leaves the caller
    ''' to act on PICKBACKPOINT or PICKFRONTPOINT.
    ''' </summary>
    Private Sub cmdPickBackPoint_Click(sender As Object, e As EventArgs) Handles cmdPickBackPoint.Click
        _ReturnCode = "PICKBACKPOINT"
        Me.Hide()
    End Sub

    Private Sub cmdPickFrontPoint_Click(sender As Object, e As EventArgs) Handles cmdPickFrontPoint.Click
        _ReturnCode = "PICKFRONTPOINT"
        Me.Hide()
    End Sub

    Private Sub frmLotLine_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Help also ends the dialog the same way, so any help display is left to whatever reads the
    ''' HELP code.
    ''' </summary>
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        _ReturnCode = "HELP"
        Me.Hide()
    End Sub
End Class
