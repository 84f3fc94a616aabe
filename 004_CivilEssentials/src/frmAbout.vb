' Shows an about dialog for the add-in. The label shows either text passed in from Lisp through
' Info or, failing that, the add-in assembly's path, version and last write time. Info turns a
' Lisp result buffer into a title plus rows in the details list, and builds matching plain text in
' CopyText for the copy button. Info must run before the form loads for its title to remain,
' because Load only fills the label while it is still empty.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Public Class frmAbout
    ''' <summary>
    ''' Clipboard text built by Info: the title line, then for each row its first value followed by
    ''' a space, and each later value ended by a line break.
    ''' </summary>
    Dim CopyText As String

    ''' <summary>
    ''' Reads and writes the label directly, so an empty label here is what lets Load put in the
    ''' assembly details.
    ''' </summary>
    Public Property ToolsVersion() As String
        Get
            Return lblAbout.Text
        End Get
        Set(ByVal value As String)
            lblAbout.Text = value
        End Set
    End Property

    Private Sub linkRseldador_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkRseldador.LinkClicked
        System.Diagnostics.Process.Start("http:\\www.software-vendor.example")
    End Sub

    Private Sub linksupport_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linksupport.LinkClicked
        System.Diagnostics.Process.Start("mailto:support@software-vendor.example")
    End Sub

    Private Sub frmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim assemblyname As System.Reflection.AssemblyName = System.Reflection.Assembly.GetExecutingAssembly.GetName
        ' CodeBase is a URI; LocalPath turns it into a file path that GetLastWriteTime can read.
        Dim AssemblyLocation As String = assemblyname.CodeBase
        AssemblyLocation = New Uri(AssemblyLocation).LocalPath
        Dim output As String = "Filename: " & AssemblyLocation & vbCrLf _
        & "Version:" & assemblyname.Version.ToString & vbCrLf _
        & "Modified: " & System.IO.File.GetLastWriteTime(AssemblyLocation)
        ' Text already set by Info or through ToolsVersion is kept.
        If ToolsVersion.Length = 0 Then
            lblAbout.Text = output
        End If
    End Sub

    ''' <summary>
    ''' Example: Text "Tools", ListBegin, Text "A", Text "1", ListEnd gives the label "Tools", one
    ''' row A | 1, and CopyText "Tools", line break, "A 1", line break. An empty buffer leaves the
    ''' form unchanged.
    ''' </summary>
    Public Sub Info(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer)
        Dim lwi As ListViewItem = Nothing
        If args.AsArray.Length >= 1 Then
            Dim len As Integer = args.AsArray.Length - 1
            Dim argIndex As Integer = 0
            Dim val As TypedValue
            If args.AsArray(0).TypeCode = LispDataType.Text Then
                val = args.AsArray(0)
                lblAbout.Text = val.Value
                CopyText = val.Value & vbCrLf
                argIndex = 1
            End If
            ' Handles the layout where the whole buffer is one list whose first member is the
            ' title; starting at index 2 skips that opening ListBegin so it is not read as a row.
            If len > 1 Then
                If (args.AsArray(0).TypeCode = LispDataType.ListBegin) And (args.AsArray(1).TypeCode = LispDataType.Text) Then
                    val = args.AsArray(1)
                    lblAbout.Text = val.Value
                    CopyText = val.Value & vbCrLf
                    argIndex = 2
                End If
            End If
            ' Only ListBegin starts a row; any other element outside a list is skipped.
            While argIndex <= len
                val = args.AsArray(argIndex)
                If val.TypeCode = LispDataType.ListBegin Then
                    lwi = Nothing
                    ' Stops at ListEnd or at the last element, so an unclosed list still ends
                    ' without reading past the buffer.
                    While (Not (val.TypeCode = LispDataType.ListEnd)) And argIndex < len
                        argIndex = argIndex + 1
                        val = args.AsArray(argIndex)
                        ' The first text in a list becomes the row's main item, and each later
                        ' text becomes a subitem.
                        If lwi Is Nothing And val.TypeCode = LispDataType.Text Then
                            lwi = New ListViewItem(val.Value.ToString(), 0)
                            CopyText = CopyText & val.Value.ToString() & " "
                        ElseIf val.TypeCode = LispDataType.Text Then
                            lwi.SubItems.Add(val.Value.ToString)
                            CopyText = CopyText & val.Value.ToString() & vbCrLf
                        End If
                    End While
                    If Not lwi Is Nothing Then
                        cboDetails.Items.Add(lwi)
                    End If

                End If
                argIndex = argIndex + 1
            End While


            Dim executing As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim assemblyname As System.Reflection.AssemblyName = executing.GetName
            Dim AssemblyLocation As String = assemblyname.CodeBase
            AssemblyLocation = New Uri(AssemblyLocation).LocalPath

            ' After the rows from the buffer, one more row records this assembly's file path and
            ' last write time.
            Dim lwia As New ListViewItem(AssemblyLocation, 0)

            CopyText = CopyText & AssemblyLocation & " "

            lwia.SubItems.Add(System.IO.File.GetLastWriteTime(AssemblyLocation))
            CopyText = CopyText & System.IO.File.GetLastWriteTime(AssemblyLocation) & vbCrLf

            cboDetails.Items.Add(lwia)
            cboDetails.AutoResizeColumn(0, ColumnHeaderAutoResizeStyle.ColumnContent)
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' Nothing is copied until Info has run and produced text.
        If Not String.IsNullOrEmpty(CopyText) Then Clipboard.SetText(CopyText)
    End Sub

    Private Sub cmdDownload_Click(sender As System.Object, e As System.EventArgs) Handles cmdDownload.Click
        System.Diagnostics.Process.Start("http://www.software-vendor.example/content/downloads/setup.exe")
    End Sub

    Private Sub Label1_Click(sender As System.Object, e As System.EventArgs) Handles Label1.Click

    End Sub
End Class
