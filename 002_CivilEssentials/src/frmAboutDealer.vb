''' <summary>
''' Shows details passed in an AutoCAD ResultBuffer, adding each entry to cboDetails and building a
''' matching plain-text copy in CopyText. Info fills both, always ending with a row for the running
''' assembly's file and last write time. Button1 then puts that text on the clipboard.
''' </summary>
Public Class frmAboutDealer
    ''' <summary>
    ''' Info only ever appends to this, so a second call adds a second set of lines after the first.
    ''' </summary>
    Dim CopyText As String
    Private Sub frmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim myAssName As System.Reflection.AssemblyName
        myAssName = System.Reflection.Assembly.GetExecutingAssembly().GetName
        Dim AssmeblyName As String = myAssName.CodeBase
        AssmeblyName = New Uri(AssmeblyName).LocalPath
        Dim strInfo As String
        strInfo = "Filename: " & AssmeblyName & vbCrLf & "Version:" & myAssName.Version.ToString & vbCrLf & "Modified: " & System.IO.File.GetLastWriteTime(AssmeblyName)
    End Sub
    ''' <summary>
    ''' Lone 5005 values each become one entry. Between 5016 and 5017, the first 5005 becomes the
    ''' item caption and later ones become subitems. For example, 5016,"A","B",5017 gives item "A"
    ''' with subitem "B" and the text "A B" plus a line break.
    ''' </summary>
    Public Sub Info(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer)
        Dim lvItem As ListViewItem = Nothing

        Dim rbArray = args.AsArray
        ' An empty buffer exits here, before the assembly row is added.
        If rbArray.Length < 1 Then Exit Sub
        Dim intCount As Integer = rbArray.Length - 1
        Dim i As Integer = 0
        While i <= intCount

            Dim p As Boolean = False
            Dim rByte = args.AsArray()(i)
            If rByte.TypeCode = 5005 Then
                CopyText = CopyText & rByte.Value & vbCrLf
                cboDetails.Items.Add(rByte.Value.ToString)
            End If
            If rByte.TypeCode = 5016 Then
                lvItem = Nothing
                ' This loop also stops at the last element, so an unclosed group ends with the
                ' buffer. The later i + 1 then steps past the closing 5017.
                While rByte.TypeCode <> 5017 And i < intCount
                    i = i + 1
                    rByte = args.AsArray()(i)
                    If lvItem Is Nothing And rByte.TypeCode = 5005 Then
                        lvItem = New ListViewItem(rByte.Value.ToString, 0)
                        CopyText = CopyText & rByte.Value.ToString & " "
                        Continue While
                    End If
                    If rByte.TypeCode = 5005 Then
                        lvItem.SubItems.Add(rByte.Value.ToString)
                        CopyText = CopyText & rByte.Value.ToString & vbCrLf
                    End If
                End While
                ' A group with no 5005 value adds nothing.
                If Not lvItem Is Nothing Then cboDetails.Items.Add(lvItem)
            End If
            i = i + 1
        End While
        Dim myAssName As System.Reflection.AssemblyName
        myAssName = System.Reflection.Assembly.GetExecutingAssembly().GetName
        Dim AssmeblyName As String = myAssName.CodeBase
        AssmeblyName = New Uri(AssmeblyName).LocalPath
        ' CodeBase is a URI, so it is converted to a local path first.
        lvItem = New ListViewItem(AssmeblyName, 0)
        CopyText = CopyText & AssmeblyName & " "
        lvItem.SubItems.Add(System.IO.File.GetLastWriteTime(AssmeblyName))
        CopyText = CopyText & System.IO.File.GetLastWriteTime(AssmeblyName) & vbCrLf
        cboDetails.Items.Add(lvItem)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Nothing is copied unless some text was collected.
        If Not String.IsNullOrEmpty(CopyText) Then System.Windows.Forms.Clipboard.SetText(CopyText)
    End Sub
End Class
