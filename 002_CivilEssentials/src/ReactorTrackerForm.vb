Imports System.Windows.Forms

''' <summary>
''' Lets the user switch the tracked reactor classifications on and off. It works on the live
''' ReactorInformation it is given: OK copies the ticks into its classifications and the caller
''' then writes the file; Cancel leaves them as they were.
''' </summary>
Public Class ReactorTrackerForm
    Private _HelpTopic As String
    Private _ReactorInfo As ReactorInformation
    Private _Filling As Boolean

    Public Sub New(ByVal hlpTopic As String, ByVal reactorInfo As ReactorInformation)
        InitializeComponent()
        _HelpTopic = hlpTopic
        _ReactorInfo = reactorInfo

        _Filling = True
        For Each reactor As ReactorClassification In reactorInfo.Classifications
            lstReactors.Items.Add(reactor.Name & " - " & reactor.Description, reactor.IsEnabled)
        Next
        ' 1 all enabled, 0 none, 2 mixed: the same values as Checked, Unchecked and Indeterminate.
        chkAll.CheckState = CType(reactorInfo.GetIsEnabledCheckBox(), CheckState)
        _Filling = False
    End Sub

    Private Sub chkAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkAll.CheckedChanged
        If _Filling Or chkAll.CheckState = CheckState.Indeterminate Then Exit Sub
        _Filling = True
        For i As Integer = 0 To lstReactors.Items.Count - 1
            lstReactors.SetItemChecked(i, chkAll.Checked)
        Next
        _Filling = False
    End Sub

    Private Sub lstReactors_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles lstReactors.ItemCheck
        If _Filling Then Exit Sub
        ' ItemCheck comes before the item changes, so the new value is counted from the event.
        Dim enabledCount As Integer = If(e.NewValue = CheckState.Checked, 1, 0)
        For i As Integer = 0 To lstReactors.Items.Count - 1
            If i <> e.Index AndAlso lstReactors.GetItemChecked(i) Then enabledCount += 1
        Next
        _Filling = True
        If enabledCount = lstReactors.Items.Count Then
            chkAll.CheckState = CheckState.Checked
        ElseIf enabledCount = 0 Then
            chkAll.CheckState = CheckState.Unchecked
        Else
            chkAll.CheckState = CheckState.Indeterminate
        End If
        _Filling = False
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        For i As Integer = 0 To lstReactors.Items.Count - 1
            _ReactorInfo.Classifications(i).IsEnabled = lstReactors.GetItemChecked(i)
        Next
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Dim obj As Object = cmdHelp
        HelpHelper.ShowHelp(obj, _HelpTopic)
    End Sub
End Class
