' Collects two option choices, three decimal amounts and two flags, and hands them back through
' the public ReturnValue result buffer. A caller can seed ReturnValue and call LoadData to prefill
' the controls before showing the form. OK rebuilds the buffer with keyed groups plus a
' "returncode" of "OK". Cancel, or any close without OK, leaves ReturnValue as Nothing, and the
' confirmed flag carries the OK decision into FormClosing.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Public Class frmZCL
    Public ReturnValue As New ResultBuffer()
    ''' <summary>
    ''' Only OK sets this; FormClosing reads it to keep or discard the result, then resets it so a
    ''' reused form starts unconfirmed.
    ''' </summary>
    Private confirmed As Boolean = False
    Private Sub frmZCL_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

    Private Sub frmZCL_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Closing through the window's close box also lands here, so the caller sees Nothing just
        ' as after Cancel.
        If Not confirmed Then ReturnValue = Nothing
        confirmed = False
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ReturnValue = Nothing
        Me.Close()
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ' Starts from an empty buffer instead of adding to whatever LoadData was seeded with.
        ReturnValue = New ResultBuffer()
        ceResultBuffer.AddBooleanToResult(ReturnValue, "upgradeexisting", rbUpgradeBlocks.Checked)
        ceResultBuffer.AddBooleanToResult(ReturnValue, "placeblock", rbPlaceBlock.Checked)
        ceResultBuffer.AddDecimalToResult(ReturnValue, "deltagrade", txtPercentGrade.Value)
        ceResultBuffer.AddDecimalToResult(ReturnValue, "deltaoffset", txtDeltaOffset.Value)
        ceResultBuffer.AddDecimalToResult(ReturnValue, "deltaelevation", txtDeltaElevation.Value)
        ceResultBuffer.AddBooleanToResult(ReturnValue, "adddescriptor", chkAddDescriptor.Checked)
        ceResultBuffer.AddBooleanToResult(ReturnValue, "addoffset", chkAddOffset.Checked)
        ceResultBuffer.AddStringToResult(ReturnValue, "returncode", "OK")
        ' Must be set before Close, because Close raises FormClosing, which would otherwise
        ' discard the result just built.
        confirmed = True
        Me.Close()
    End Sub
    ''' <summary>
    ''' Each group is optional: a missing key leaves that control at its current value, and only the
    ''' first value of a group is read.
    ''' </summary>
    Public Sub LoadData()
        If ReturnValue IsNot Nothing Then
            Dim returnGroup As ResultBuffer
            returnGroup = ceResultBuffer.GetGroup(ReturnValue, "upgradeexisting")
            If returnGroup IsNot Nothing Then
                ' The cast throws if the stored value cannot convert to Boolean.
                rbUpgradeBlocks.Checked = CType(returnGroup.AsArray()(0).Value, Boolean)
            End If
            returnGroup = ceResultBuffer.GetGroup(ReturnValue, "placeblock")
            If returnGroup IsNot Nothing Then
                rbPlaceBlock.Checked = CType(returnGroup.AsArray()(0).Value, Boolean)
            End If
            returnGroup = ceResultBuffer.GetGroup(ReturnValue, "deltagrade")
            If returnGroup IsNot Nothing Then
                txtPercentGrade.Value = CType(returnGroup.AsArray()(0).Value, Decimal)
            End If
            returnGroup = ceResultBuffer.GetGroup(ReturnValue, "deltaoffset")
            If returnGroup IsNot Nothing Then
                txtDeltaOffset.Value = CType(returnGroup.AsArray()(0).Value, Decimal)
            End If
            returnGroup = ceResultBuffer.GetGroup(ReturnValue, "deltaelevation")
            If returnGroup IsNot Nothing Then
                txtDeltaElevation.Value = CType(returnGroup.AsArray()(0).Value, Decimal)
            End If
            returnGroup = ceResultBuffer.GetGroup(ReturnValue, "adddescriptor")
            If returnGroup IsNot Nothing Then
                chkAddDescriptor.Checked = CType(returnGroup.AsArray()(0).Value, Boolean)
            End If
            returnGroup = ceResultBuffer.GetGroup(ReturnValue, "addoffset")
            If returnGroup IsNot Nothing Then
                chkAddOffset.Checked = CType(returnGroup.AsArray()(0).Value, Boolean)
            End If
        End If
    End Sub

End Class
