''' <summary>
''' Main menu of a license testing utility: each button opens one test form as a modal dialog, and
''' the close button ends the program. The borrow button first asks the user to confirm.
''' </summary>
Friend Class frmMain

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        ' The window is hidden first, then End stops the whole program at once, skipping normal
        ' form closing.
        Me.Hide()
        End
    End Sub

    Private Sub cmdOtherUtil_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOtherUtil.Click
        ' Each click builds a fresh form, and ShowDialog blocks this menu until it closes.
        Dim testForm As New frmUtilities
        testForm.ShowDialog()
    End Sub

    Private Sub cmdRaw_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRaw.Click
        Dim testForm As New frmRawFlexTest
        testForm.ShowDialog()

    End Sub

    Private Sub cmdStandard_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdStandard.Click
        Dim testForm As New frmActiveXTest
        testForm.ShowDialog()

    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim testForm As New frmBorrow

        ' Only a Yes answer reaches ShowDialog. No leaves the borrow form created but never shown.
        If MsgBox("Trying to borrow licenses in a 32 bit environment is strongly discouraged. DO NOT CONTINUE UNLESS YOU HAVE BEEN SPECIFICALLY TOLD TO TRY AND BORROW LICENSES USING THE 32 BIT SOFTWARE.     Are you sure you want to do this?", MsgBoxStyle.YesNo, "Are you Sure?") <> MsgBoxResult.Yes Then
        Else
            testForm.ShowDialog()
        End If
    End Sub
End Class
