' Collects the settings for a grade-based placement into an AutoCAD ResultBuffer of named groups,
' keyed by strings such as "deltagrade" and "placeblock". A caller can preload ReturnValue and
' call LoadData to copy saved values into the controls before showing the form. When the form
' closes, ReturnValue holds the fresh values plus returncode "OK" if OK was pressed, and is
' Nothing on any other close. The confirmed flag carries the OK decision into FormClosing.
Imports autocad = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports acdb = Autodesk.AutoCAD.DatabaseServices
Imports adsk = Autodesk.AutoCAD
Imports geom = Autodesk.AutoCAD.Geometry
Imports edit = Autodesk.AutoCAD.EditorInput

Public Class frmZCL

    ''' <summary>
    ''' Serves as both input to LoadData and output after closing.
    ''' </summary>
    Public ReturnValue As New acdb.ResultBuffer

    ''' <summary>
    ''' Set only by cmdOk just before Close, so FormClosing can tell an OK close from a Cancel or
    ''' close-box close.
    ''' </summary>
    Private confirmed As Boolean = False


    Private Sub frmZCL_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub frmZCL_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Reset after each close so a reused form instance again needs an explicit OK to keep its
        ' result.
        If Not confirmed Then ReturnValue = Nothing
        confirmed = False
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ReturnValue = Nothing
        Me.Close()
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click

        ' A fresh buffer keeps groups from a preloaded ReturnValue out of the result.
        ReturnValue = New acdb.ResultBuffer

        ceResultBuffer.AddBooleanToResult(ReturnValue, "upgradeexisting", rbUpgradeBlocks.Checked)
        ceResultBuffer.AddBooleanToResult(ReturnValue, "placeblock", rbPlaceBlock.Checked)

        ceResultBuffer.AddDecimalToResult(ReturnValue, "deltagrade", txtPercentGrade.Value)
        ceResultBuffer.AddDecimalToResult(ReturnValue, "deltaoffset", txtDeltaOffset.Value)
        ceResultBuffer.AddDecimalToResult(ReturnValue, "deltaelevation", txtDeltaElevation.Value)

        ceResultBuffer.AddBooleanToResult(ReturnValue, "adddescriptor", chkAddDescriptor.Checked)
        ceResultBuffer.AddBooleanToResult(ReturnValue, "addoffset", chkAddOffset.Checked)

        ceResultBuffer.AddStringToResult(ReturnValue, "returncode", "OK")

        confirmed = True
        Me.Close()

    End Sub

    Public Sub LoadData()
        Dim resGroup As acdb.ResultBuffer
        ' Any key missing from the buffer leaves its control at its current value.
        If ReturnValue IsNot Nothing Then
            resGroup = ceResultBuffer.GetGroup(ReturnValue, "upgradeexisting")
            If resGroup IsNot Nothing Then rbUpgradeBlocks.Checked = resGroup.AsArray(0).Value
            resGroup = ceResultBuffer.GetGroup(ReturnValue, "placeblock")
            If resGroup IsNot Nothing Then rbPlaceBlock.Checked = resGroup.AsArray(0).Value

            resGroup = ceResultBuffer.GetGroup(ReturnValue, "deltagrade")
            If resGroup IsNot Nothing Then txtPercentGrade.Value = resGroup.AsArray(0).Value
            resGroup = ceResultBuffer.GetGroup(ReturnValue, "deltaoffset")
            If resGroup IsNot Nothing Then txtDeltaOffset.Value = resGroup.AsArray(0).Value
            resGroup = ceResultBuffer.GetGroup(ReturnValue, "deltaelevation")
            If resGroup IsNot Nothing Then txtDeltaElevation.Value = resGroup.AsArray(0).Value

            resGroup = ceResultBuffer.GetGroup(ReturnValue, "adddescriptor")
            If resGroup IsNot Nothing Then chkAddDescriptor.Checked = resGroup.AsArray(0).Value
            resGroup = ceResultBuffer.GetGroup(ReturnValue, "addoffset")
            If resGroup IsNot Nothing Then chkAddOffset.Checked = resGroup.AsArray(0).Value

        End If
    End Sub

End Class
