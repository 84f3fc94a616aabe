' Gathers grading and block-placement options and returns them as a tagged ResultBuffer built
' through the ceResultBuffer helpers. A caller can set ReturnValue and call LoadData to prefill
' the controls, then show the form and read ReturnValue after it closes. The OK handler writes the
' same tag names that LoadData reads, so a buffer from one run can seed the next.
Imports Autodesk.AutoCAD.DatabaseServices
Public Class frmZCL

    ''' <summary>
    ''' Nothing after Cancel or any other close; a new tagged buffer after OK.
    ''' </summary>
    Public ReturnValue As New ResultBuffer

    ''' <summary>
    ''' Set only by OK, so FormClosing can tell an OK close from every other way the form closes.
    ''' </summary>
    Private confirmed As Boolean = False

    Private Sub frmZCL_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub frmZCL_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If Not confirmed Then ReturnValue = Nothing
        ' Reset so that a later close of the same instance without OK still clears ReturnValue.
        confirmed = False
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ReturnValue = Nothing
        Me.Close()
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ' A fresh buffer replaces whatever LoadData was given, so only the current control values
        ' end up in the result.
        ReturnValue = New ResultBuffer
        Call ceResultBuffer.AddBooleanToResult(ReturnValue, "upgradeexisting", rbUpgradeBlocks.Checked)
        Call ceResultBuffer.AddBooleanToResult(ReturnValue, "placeblock", rbPlaceBlock.Checked)
        Call ceResultBuffer.AddDecimalToResult(ReturnValue, "deltagrade", txtPercentGrade.Value)
        Call ceResultBuffer.AddDecimalToResult(ReturnValue, "deltaoffset", txtDeltaOffset.Value)
        Call ceResultBuffer.AddDecimalToResult(ReturnValue, "deltaelevation", txtDeltaElevation.Value)
        Call ceResultBuffer.AddBooleanToResult(ReturnValue, "adddescriptor", chkAddDescriptor.Checked)
        Call ceResultBuffer.AddBooleanToResult(ReturnValue, "addoffset", chkAddOffset.Checked)
        Call ceResultBuffer.AddStringToResult(ReturnValue, "returncode", "OK")
        ' Must be set before Close, because Close raises FormClosing, which would otherwise
        ' discard the buffer just built.
        confirmed = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' A tag missing from the buffer leaves its control unchanged, and a present tag supplies only
    ''' the first value of its group. The "returncode" entry is never read back.
    ''' </summary>
    Public Sub LoadData()
        If ReturnValue IsNot Nothing Then
            Dim tmpBuf As ResultBuffer

            tmpBuf = ceResultBuffer.GetGroup(ReturnValue, "upgradeexisting")
            If tmpBuf IsNot Nothing Then rbUpgradeBlocks.Checked = CType(tmpBuf.AsArray(0).Value, Boolean)

            tmpBuf = ceResultBuffer.GetGroup(ReturnValue, "placeblock")
            If tmpBuf IsNot Nothing Then rbPlaceBlock.Checked = CType(tmpBuf.AsArray(0).Value, Boolean)

            tmpBuf = ceResultBuffer.GetGroup(ReturnValue, "deltagrade")
            If tmpBuf IsNot Nothing Then txtPercentGrade.Value = CType(tmpBuf.AsArray(0).Value, Decimal)

            tmpBuf = ceResultBuffer.GetGroup(ReturnValue, "deltaoffset")
            If tmpBuf IsNot Nothing Then txtDeltaOffset.Value = CType(tmpBuf.AsArray(0).Value, Decimal)

            tmpBuf = ceResultBuffer.GetGroup(ReturnValue, "deltaelevation")
            If tmpBuf IsNot Nothing Then txtDeltaElevation.Value = CType(tmpBuf.AsArray(0).Value, Decimal)

            tmpBuf = ceResultBuffer.GetGroup(ReturnValue, "adddescriptor")
            If tmpBuf IsNot Nothing Then chkAddDescriptor.Checked = CType(tmpBuf.AsArray(0).Value, Boolean)

            tmpBuf = ceResultBuffer.GetGroup(ReturnValue, "addoffset")
            If tmpBuf IsNot Nothing Then chkAddOffset.Checked = CType(tmpBuf.AsArray(0).Value, Boolean)
        End If
    End Sub
End Class
