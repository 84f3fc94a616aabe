' Lot-line settings form that trades its state with the caller through an AutoCAD ResultBuffer.
' The caller assigns Arguments to fill the form before showing it. Each button handler records a
' return code and hides the form, so the caller can still read Arguments afterwards. Arguments
' then turns the return code, the edited text fields and every grid row back into a buffer. The
' caller can branch on the code, for example to pick a point, and then show the form again.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmLotLine
    ''' <summary>
    ''' Starts as "CANCEL" and stays that way unless one of the button handlers below replaces it;
    ''' the getter reports it under the "returncode" key.
    ''' </summary>
    Private _ReturnCode As String = "CANCEL"

    Public Property Arguments As ResultBuffer
        Get
            ' A new buffer is built on every read, with field values taken as the raw displayed
            ' text, so nothing here checks that they are numbers.
            Dim result As New ResultBuffer
            ceResultBuffer.AddStringToResult(result, "returncode", _ReturnCode)
            ceResultBuffer.AddStringToResult(result, "totallotlengthleft", lblTotalLotLengthLeft.Text)
            ceResultBuffer.AddStringToResult(result, "frontwidthalongsetback", txtFrontWidthalongSetback.Text)
            ceResultBuffer.AddStringToResult(result, "setbackosdistance", txtSetbackOSDistance.Text)
            ceResultBuffer.AddStringToResult(result, "backwidth", txtBackWidth.Text)
            ceResultBuffer.AddStringToResult(result, "approxarea", lblApproxArea.Text)

            ' Each grid row becomes a nested buffer keyed by its 1-based position, so a grid with
            ' three rows yields groups "1", "2" and "3". The three label columns are written as
            ' Booleans and the rest as strings, with cell values passed through unconverted.
            For i = 0 To Me.dginfo.RowCount - 1
                Dim rowRB As New ResultBuffer
                Dim dgrLine = Me.dginfo.Rows(i)
                ceResultBuffer.AddStringToResult(rowRB, "setback", dgrLine.Cells("setback").Value)
                ceResultBuffer.AddStringToResult(rowRB, "redos", dgrLine.Cells("redos").Value)
                ceResultBuffer.AddStringToResult(rowRB, "redwidth", dgrLine.Cells("redwidth").Value)
                ceResultBuffer.AddBooleanToResult(rowRB, "redlabel", dgrLine.Cells("redlabel").Value)
                ceResultBuffer.AddStringToResult(rowRB, "yellowos", dgrLine.Cells("yellowos").Value)
                ceResultBuffer.AddStringToResult(rowRB, "yellowwidth", dgrLine.Cells("yellowwidth").Value)
                ceResultBuffer.AddBooleanToResult(rowRB, "yellowlabel", dgrLine.Cells("yellowlabel").Value)
                ceResultBuffer.AddStringToResult(rowRB, "cyanos", dgrLine.Cells("cyanos").Value)
                ceResultBuffer.AddStringToResult(rowRB, "cyanwidth", dgrLine.Cells("cyanwidth").Value)
                ceResultBuffer.AddBooleanToResult(rowRB, "cyanlabel", dgrLine.Cells("cyanlabel").Value)
                ' The i + 1 key matches the 1-to-6 numbering that the setter looks up.
                ceResultBuffer.AddResultBufferToResult(result, (i + 1).ToString, rowRB)
            Next
            Return result
        End Get
        Set(value As ResultBuffer)
            ' Only fields whose group is present are updated, and a missing group leaves the
            ' control's current text as it is. Each group supplies just the value of its first
            ' element.
            Dim rbGroup As ResultBuffer
            rbGroup = ceResultBuffer.GetGroup(value, "totallotlengthleft")
            If rbGroup IsNot Nothing Then
                lblTotalLotLengthLeft.Text = rbGroup.AsArray()(0).Value
            End If
            rbGroup = ceResultBuffer.GetGroup(value, "frontwidthalongsetback")
            If rbGroup IsNot Nothing Then
                txtFrontWidthalongSetback.Text = rbGroup.AsArray()(0).Value
            End If
            rbGroup = ceResultBuffer.GetGroup(value, "setbackosdistance")
            If rbGroup IsNot Nothing Then
                txtSetbackOSDistance.Text = rbGroup.AsArray()(0).Value
            End If
            rbGroup = ceResultBuffer.GetGroup(value, "backwidth")
            If rbGroup IsNot Nothing Then
                txtBackWidth.Text = rbGroup.AsArray()(0).Value
            End If
            rbGroup = ceResultBuffer.GetGroup(value, "approxarea")
            If rbGroup IsNot Nothing Then
                lblApproxArea.Text = rbGroup.AsArray()(0).Value
            End If
            ' Only row keys "1" through "6" are looked up, so any higher-numbered group is
            ' ignored. Gaps are skipped: groups 1, 2 and 4 produce three consecutive rows, which
            ' the getter later renumbers as 1, 2 and 3. Rows are appended to whatever the grid
            ' already holds, because nothing clears it first.
            For i = 1 To 6
                rbGroup = ceResultBuffer.GetGroup(value, i.ToString)
                If rbGroup IsNot Nothing Then
                    ' An entry missing from a row group falls back to Nothing for text columns and
                    ' to False for the label flags.
                    Dim setbackValue As String = Nothing
                    Dim rbValues As ResultBuffer = ceResultBuffer.GetGroup(rbGroup, "setback")
                    If rbValues IsNot Nothing Then
                        setbackValue = rbValues.AsArray()(0).Value
                    End If
                    Dim redOSValue As String = Nothing
                    rbValues = ceResultBuffer.GetGroup(rbGroup, "redos")
                    If rbValues IsNot Nothing Then
                        redOSValue = rbValues.AsArray()(0).Value
                    End If
                    Dim redWidthValue As String = Nothing
                    rbValues = ceResultBuffer.GetGroup(rbGroup, "redwidth")
                    If rbValues IsNot Nothing Then
                        redWidthValue = rbValues.AsArray()(0).Value
                    End If
                    Dim redLabelValue As Boolean = False
                    rbValues = ceResultBuffer.GetGroup(rbGroup, "redlabel")
                    If rbValues IsNot Nothing Then
                        ' The stored value is an Object and is converted implicitly to Boolean
                        ' when it is assigned here.
                        redLabelValue = rbValues.AsArray()(0).Value
                    End If
                    Dim yellowOSValue As String = Nothing
                    rbValues = ceResultBuffer.GetGroup(rbGroup, "yellowos")
                    If rbValues IsNot Nothing Then
                        yellowOSValue = rbValues.AsArray()(0).Value
                    End If
                    Dim yellowWidthValue As String = Nothing
                    rbValues = ceResultBuffer.GetGroup(rbGroup, "yellowwidth")
                    If rbValues IsNot Nothing Then
                        yellowWidthValue = rbValues.AsArray()(0).Value
                    End If
                    Dim yellowLabelValue As Boolean = False
                    rbValues = ceResultBuffer.GetGroup(rbGroup, "yellowlabel")
                    If rbValues IsNot Nothing Then
                        yellowLabelValue = rbValues.AsArray()(0).Value
                    End If
                    Dim cyanOSValue As String = Nothing
                    rbValues = ceResultBuffer.GetGroup(rbGroup, "cyanos")
                    If rbValues IsNot Nothing Then
                        cyanOSValue = rbValues.AsArray()(0).Value
                    End If
                    Dim cyanWidthValue As String = Nothing
                    rbValues = ceResultBuffer.GetGroup(rbGroup, "cyanwidth")
                    If rbValues IsNot Nothing Then
                        cyanWidthValue = rbValues.AsArray()(0).Value
                    End If
                    Dim cyanLabelValue As Boolean = False
                    rbValues = ceResultBuffer.GetGroup(rbGroup, "cyanlabel")
                    If rbValues IsNot Nothing Then
                        cyanLabelValue = rbValues.AsArray()(0).Value
                    End If
                    Dim dataRow As New DataGridViewRow
                    ' Rows.Add with no arguments appends an empty row and returns its index. The
                    ' cells are then addressed by column name, so the grid's column names must
                    ' match the buffer keys used above.
                    Dim rowIndex = Me.dginfo.Rows.Add
                    Dim dgrLine = Me.dginfo.Rows(rowIndex)
                    dgrLine.Cells("setback").Value = setbackValue
                    dgrLine.Cells("redos").Value = redOSValue
                    dgrLine.Cells("redwidth").Value = redWidthValue
                    dgrLine.Cells("redlabel").Value = redLabelValue
                    dgrLine.Cells("yellowos").Value = yellowOSValue
                    dgrLine.Cells("yellowwidth").Value = yellowWidthValue
                    dgrLine.Cells("yellowlabel").Value = yellowLabelValue
                    dgrLine.Cells("cyanos").Value = cyanOSValue
                    dgrLine.Cells("cyanwidth").Value = cyanWidthValue
                    dgrLine.Cells("cyanlabel").Value = cyanLabelValue
                End If
            Next

        End Set
    End Property

    ''' <summary>
    ''' Hide rather than Close keeps the form and its control values alive, so the caller can still
    ''' read Arguments once ShowDialog or Show returns.
    ''' </summary>
    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        _ReturnCode = "OK"
        Me.Hide()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        _ReturnCode = "CANCEL"
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Like the other button handlers, this one only sets a distinct return code and hides the
    ''' form; the caller decides what the code means.
    ''' </summary>
    Private Sub cmdPrepBack_Click(sender As Object, e As EventArgs) Handles cmdPrepBack.Click
        _ReturnCode = "PREPBACK"
        Me.Hide()
    End Sub

    Private Sub cmdPrepFront_Click(sender As Object, e As EventArgs) Handles cmdPrepFront.Click
        _ReturnCode = "PREPFRONT"
        Me.Hide()
    End Sub

    ''' <summary>
    ''' The point-picking codes hand control back to the caller with the current field values
    ''' intact, so it can re-show the form afterwards.
    ''' </summary>
    Private Sub cmdPickBackPoint_Click(sender As Object, e As EventArgs) Handles cmdPickBackPoint.Click
        _ReturnCode = "PICKBACKPOINT"
        Me.Hide()
    End Sub

    Private Sub cmdPickFrontPoint_Click(sender As Object, e As EventArgs) Handles cmdPickFrontPoint.Click
        _ReturnCode = "PICKFRONTPOINT"
        Me.Hide()
    End Sub

    Private Sub frmLotLine_Load(sender As Object, e As System.EventArgs) Handles Me.Load
    End Sub

    ''' <summary>
    ''' "HELP" also hides the form, so the help request is handled by the caller rather than by the
    ''' form itself.
    ''' </summary>
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        _ReturnCode = "HELP"
        Me.Hide()
    End Sub
End Class
