''' <summary>
''' Lets the user pick one string from a list and hands it back through ReturnVal after the form
''' hides itself. Choosing an item copies it into TextBox1. OK or a double-click then stores
''' TextBox1's text as the result. Cancel only hides the form, so ReturnVal keeps its earlier value.
''' </summary>
Public Class frmDosListBox
    Private pReturnVal
    Public ReadOnly Property ReturnVal()
        Get
            Return pReturnVal
        End Get
    End Property
    Public Sub New(ByVal title As String, ByVal prompt As String, ByVal list As List(Of String), ByVal defaultVal As String, ByVal lt As ListType)
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = title
        Label1.Text = prompt
        For Each v As String In list
            ListBox1.Items.Add(v)
        Next
        ' When defaultVal matches an item, this selection raises SelectedIndexChanged, which
        ' copies it into TextBox1, so OK returns the default without any click.
        ListBox1.SelectedItem = defaultVal

        ' Check and Multi have no case and keep the designer layout; Combo shows TextBox1 and
        ' moves the list 26 pixels lower (43 to 69).
        Select Case lt
            Case ListType.ListBox
                TextBox1.Visible = False
                ListBox1.Location = New Point(15, 43)

            Case ListType.Combo
                TextBox1.Visible = True
                ListBox1.Location = New Point(15, 69)
        End Select
    End Sub

    Enum ListType
        ListBox
        Combo
        Check
        Multi
    End Enum

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        pReturnVal = TextBox1.Text
        Me.Hide()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Hide()
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        ' SelectedItem is Nothing when the selection clears, which empties TextBox1.
        TextBox1.Text = ListBox1.SelectedItem
    End Sub

    Private Sub ListBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.DoubleClick
        pReturnVal = TextBox1.Text
        Me.Hide()
    End Sub
End Class
