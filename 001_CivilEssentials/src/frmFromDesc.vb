' Shows a dialog that reads its starting values from a LISP-style association list and hands the
' user's choices back as a ResultBuffer. The caller fills qGL_Data before the form loads, and
' reads qGL_RetVal after it closes. Load seeds the result with a single Nil and pre-fills the file
' and point-number boxes. OK replaces that Nil with seven positional values. Cancel closes without
' touching the result, so the caller still sees Nil. The radio and check handlers switch which
' inputs are enabled.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AECC.Interop.Land


Public Class frmFromDesc
    ''' <summary>
    ''' Result read by the caller after the form closes. It holds Nil unless OK was pressed.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer()
    ''' <summary>
    ''' Input association list that must be set before Load runs, because Load searches it for the
    ''' "txtfile" and "pointnumber" keys.
    ''' </summary>
    Public qGL_Data() As TypedValue
    Public qOK As Boolean = False


    Private Sub cmdFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFile.Click
        Dim qPathMade As Boolean = True

        Dim OpenFileDialog1 As New OpenFileDialog()

        ' An empty box starts browsing at the drive root. Otherwise browsing starts in the
        ' directory of the typed path, and no dialog opens if that directory is missing.
        If Me.txtFile.Text = "" Then
            OpenFileDialog1.InitialDirectory = "c:\"
        Else
            Dim qPath As String
            Dim qFile As String

            qFile = Me.txtFile.Text
            qPath = System.IO.Path.GetDirectoryName(qFile)
            qFile = System.IO.Path.GetFileName(qFile)

            If Not System.IO.Directory.Exists(qPath) Then
                MsgBox("Directory doesn't exist")
                qPathMade = False
            Else
                OpenFileDialog1.InitialDirectory = qPath

            End If
        End If

        If qPathMade = True Then
            OpenFileDialog1.Filter = "Debug Log Files (*.txt)|*.txt|All Files (*.*)|*.*"
            ' A cancelled dialog leaves the text box as it was.
            If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then Me.txtFile.Text = OpenFileDialog1.FileName
        End If

    End Sub

    ''' <summary>
    ''' Each mode handler acts only on the control becoming checked. The newly selected option's
    ''' handler sets the enabled state, so unchecking needs no handling.
    ''' </summary>
    Private Sub rbUseAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbUseAll.CheckedChanged
        If Me.rbUseAll.Checked Then
            Me.txtPtNo.Enabled = False
            Me.ListBox1.Enabled = False
        End If
    End Sub

    Private Sub chksortPtNo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chksortPtNo.CheckedChanged
        If Me.chksortPtNo.Checked Then
            Me.txtPtNo.Enabled = True
            Me.ListBox1.Enabled = False
        End If
    End Sub

    Private Sub chkSelect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelect.CheckedChanged
        If Me.chkSelect.Checked Then
            Me.txtPtNo.Enabled = False
            Me.ListBox1.Enabled = False
        End If
    End Sub

    Private Sub rbPointGroup_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPointGroup.CheckedChanged
        If Me.rbPointGroup.Checked Then
            Me.txtPtNo.Enabled = False
            Me.ListBox1.Enabled = True
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim qCurDwg As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg()
        Try
            ' The help file is located through the host application's file search for the current
            ' drawing. A lookup failure raised as an AutoCAD runtime exception is swallowed, so
            ' Help then does nothing.
            Dim hlpPath As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", qCurDwg, FindFileHint.Default)
            Help.ShowHelp(cmdHelp, hlpPath, "F_Desc.htm")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Sub

    Private Sub frmFromDesc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim qPointNumber As String
        Dim qFile As String

        ' Nil is the default answer, which stays in place if the dialog is cancelled or closed.
        qGL_RetVal.Add(New TypedValue(LispDataType.Nil))

        Dim qAL As New ArrayList
        qAL.Clear()
        ' Only the first value found for the key is used. A missing or Nothing value leaves the
        ' text box unchanged.
        qAL = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtfile")
        If qAL.Count > 0 AndAlso Not qAL(0) Is Nothing Then
            qFile = qAL(0).ToString()
            Me.txtFile.Text = qFile
        End If

        qAL.Clear()
        qAL = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "pointnumber")
        If qAL.Count > 0 AndAlso Not qAL(0) Is Nothing Then
            qPointNumber = qAL(0).ToString()
            Me.txtPtNo.Text = qPointNumber
        End If

        qAL.Clear()

        Dim qPointGroups As AeccPointGroups = ceApp.AeccCOMApp.ActiveDocument.PointGroups

        If qPointGroups.Count > 0 Then
            ' The array starts one slot per group and shrinks by one when "_All Points" is met.
            ' For example, three groups including "_All Points" give a two-element array holding
            ' the other two names in their original order, with qI2 tracking the next free slot.
            Dim qArray(qPointGroups.Count - 1) As String
            Dim qI2 As Integer = 0
            For qi As Integer = 0 To qPointGroups.Count - 1
                If (qPointGroups.Item(qi).Name <> "_All Points") Then
                    qArray(qI2) = qPointGroups.Item(qi).Name
                    qI2 += 1
                Else
                    ReDim Preserve qArray(qArray.Length - 2)
                End If
            Next
            ListBox1.Items.AddRange(qArray)

            If ListBox1.Items.Count > 0 Then
                ' Preselecting the first group means SelectedItem is set whenever at least one
                ' group is listed.
                ListBox1.SelectedIndex = 0
            End If

        End If

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' The seeded Nil buffer is released before the answer is built in a fresh buffer.
        qGL_RetVal.Dispose()
        qGL_RetVal = New ResultBuffer()
        ' The caller reads these values by position, in this order: file, polyline type,
        ' sort-by-point-number flag, point number, select flag, point-group flag, and group name.
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtFile.Text))

        Dim qType As String = Nothing
        If rb2dPline.Checked = True Then
            qType = "2D"
        ElseIf rb3dPline.Checked = True Then
            qType = "3D"
        ElseIf rbFeatureLine.Checked = True Then
            qType = "FEATURELINE"
        End If
        ' qType stays Nothing when none of the three type options is checked.
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, qType))

        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chksortPtNo.Checked)))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtPtNo.Text))

        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkSelect.Checked)))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(rbPointGroup.Checked)))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, ListBox1.SelectedItem))

        Me.Close()
    End Sub

End Class
