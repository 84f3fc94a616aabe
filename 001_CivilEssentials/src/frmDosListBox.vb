' Shows a title, a prompt and a list of strings. Selecting an item copies it into TextBox1. OK or
' a double-click stores that text in ReturnVal and hides the form, while Cancel only hides it.
' Callers read ReturnVal after the form is hidden.
Imports System.ComponentModel

Public Class frmDosListBox

    Public Enum ListType
        ListBox = 0
        Combo = 1
        Check = 2
        Multi = 3
    End Enum

    ''' <summary>
    ''' Stays Nothing until OK or a double-click sets it, and Cancel leaves it unchanged.
    ''' </summary>
    Private pReturnVal As Object


    Public ReadOnly Property ReturnVal() As Object
        Get
            Return pReturnVal
        End Get
    End Property

    Sub New(ByVal title As String, ByVal prompt As String, ByVal list As List(Of String), ByVal defaultVal As String, ByVal lt As ListType)
        InitializeComponent()
        Me.Text = title
        Label1.Text = prompt
        For Each s As String In list
            ListBox1.Items.Add(s)
        Next
        ' When defaultVal is in the list, selecting it raises SelectedIndexChanged, which copies
        ' it into TextBox1.
        ListBox1.SelectedItem = defaultVal

        ' Only ListBox and Combo change the layout, so Check and Multi keep the designer layout.
        ' Combo shows the text box and puts the list lower, at y 69.
        Select Case lt
            Case ListType.ListBox

                TextBox1.Visible = False
                ListBox1.Location = New Point(15, 43)
            Case ListType.Combo

                TextBox1.Visible = True
                ListBox1.Location = New Point(15, 69)
        End Select


    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' The text box is returned, not the list selection, so text typed in Combo mode counts.
        pReturnVal = TextBox1.Text
        Me.Hide()

    End Sub


    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Hide()

    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        TextBox1.Text = CStr(ListBox1.SelectedItem)

    End Sub

    Private Sub ListBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.DoubleClick
        pReturnVal = TextBox1.Text
        Me.Hide()
    End Sub
End Class
