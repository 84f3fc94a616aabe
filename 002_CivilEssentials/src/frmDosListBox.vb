''' <summary>
''' Shows a prompt and a list of strings, preselects a default, and hands back the chosen text
''' through ReturnVal once the form is hidden. Picking an item copies it into TextBox1. OK or a
''' double-click stores TextBox1's text as the result, so in Combo mode a typed value can be
''' returned too. Cancel hides the form without storing anything.
''' </summary>
Public Class frmDosListBox
  Private pReturnVal As Object

  Public ReadOnly Property ReturnVal() As Object
    Get
      Return pReturnVal
    End Get
  End Property

  Sub New(ByVal title As String, ByVal prompt As String, ByVal list As List(Of String), ByVal defaultVal As String, ByVal lt As ListType)
    MyBase.New()
    InitializeComponent()
    Me.Text = title
    Me.Label1.Text = prompt
    For Each item As String In list
      Me.ListBox1.Items.Add(item)
    Next
    ' When defaultVal matches a list item, this selects it, which raises SelectedIndexChanged and
    ' fills TextBox1 before the form is shown.
    Me.ListBox1.SelectedItem = defaultVal
    Select Case lt
      Case ListType.ListBox
        Me.TextBox1.Visible = False
        Me.ListBox1.Location = New System.Drawing.Point(15, 43)
      Case ListType.Combo
        Me.TextBox1.Visible = True
        Me.ListBox1.Location = New System.Drawing.Point(15, 69)
    End Select

  End Sub

  Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
    Me.pReturnVal = Me.TextBox1.Text
    Me.Hide()
  End Sub

  Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
    Me.Hide()
  End Sub

  Private Sub ListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
    Me.TextBox1.Text = Me.ListBox1.SelectedItem
  End Sub

  Private Sub ListBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.DoubleClick
    Me.pReturnVal = Me.TextBox1.Text
    Me.Hide()
  End Sub

  Public Enum ListType
    ListBox
    Combo
    Check
    Multi
  End Enum

End Class
