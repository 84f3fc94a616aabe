''' <summary>
''' A dialog that gathers a point group, a text height, a block scale, a block drawing path and a
''' text string, and exposes them as read-only properties. The constructor fills the list with the
''' active Civil document's point groups and prefills the vertical exaggeration and block scale
''' boxes from CEUtil. The OK handler checks the selection and both numeric boxes before closing
''' with DialogResult.OK, so callers should read the properties only after that result.
''' </summary>
Public Class frmPts2Profile
    ''' <summary>
    ''' Returns Nothing when no row is selected.
    ''' </summary>
    Public ReadOnly Property SelectedPointGroup As cePointGroup
        Get
            Return CType(Me.CePointGroupListBox1.SelectedItem, cePointGroup)
        End Get
    End Property

    Public ReadOnly Property TextHeight As Double
        Get
            ' CType throws on empty or non-numeric text, and cmdOK_Click rejects such text before
            ' returning OK.
            Return CType(Me.txtTextHeight.Text, Double)
        End Get
    End Property
    Public ReadOnly Property BlockScale As Double
        Get
            Return CType(Me.txtBlockScale.Text, Double)
        End Get
    End Property
    Public ReadOnly Property BlockName As String
        Get
            Return (Me.txtBlockName.Text)
        End Get
    End Property
    Public ReadOnly Property TextPrefix As String
        Get
            Return Me.txtOffsetSuffix.Text
        End Get
    End Property

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        Dim doc As Autodesk.AECC.Interop.UiLand.AeccDocument = CType(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AECC.Interop.UiLand.AeccDocument)
        Dim cgList As New ArrayList
        Dim pointGroups As Autodesk.AECC.Interop.Land.AeccPointGroups = doc.PointGroups
        ' Each Civil point group is wrapped in a cePointGroup for the list, so a drawing with no
        ' groups gives an empty list.
        If pointGroups.Count > 0 Then
            For Each pg As Autodesk.AECC.Interop.Land.AeccPointGroup In pointGroups
                Dim clspg As New CivilEssentials.cePointGroup(pg)
                cgList.Add(clspg)
            Next
        End If
        Me.CePointGroupListBox1.PointGroupCollection = cgList
        pointGroups = Nothing
        Dim ProfileVertEx As Double = CEUtil.ProfileVertEx
        ' A stored value of zero or less leaves the box as the designer set it.
        If ProfileVertEx > 0 Then
            Me.txtProfileVertEx.Text = CStr(ProfileVertEx)
        End If
        Dim BlockScale As Double = CEUtil.DrawingScale
        If BlockScale > 0 Then
            Me.txtBlockScale.Text = CStr(BlockScale)
        End If
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        If Me.CePointGroupListBox1.SelectedIndex < 0 Then
            MessageBox.Show("Please select a point group")
            Exit Sub
        End If
        Dim scaleValue As Double
        ' TryParse fails on blank or non-numeric text, and zero is also refused, so both "" and
        ' "0" show the message and keep the dialog open.
        If Not Double.TryParse(Me.txtBlockScale.Text, scaleValue) OrElse scaleValue = 0.0 Then
            MessageBox.Show("Block scale cannot be empty")
            Exit Sub
        End If
        Dim heightValue As Double
        If Not Double.TryParse(Me.txtTextHeight.Text, heightValue) OrElse heightValue = 0.0 Then
            MessageBox.Show("Text height cannot be empty")
            Exit Sub
        End If
        ' The dialog closes with OK only after all three checks above pass.
        Me.Close()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub cmdFile_Click(sender As Object, e As EventArgs) Handles cmdFile.Click

        Dim dwgDlg As New OpenFileDialog
        dwgDlg.Filter = "Drawing File(*.dwg)|*.dwg"
        dwgDlg.Title = "Please pick your block file:"
        dwgDlg.DefaultExt = ".dwg"

        ' The box receives the full path of the chosen drawing, and cancelling the file dialog
        ' leaves it unchanged.
        If dwgDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            txtBlockName.Text = dwgDlg.FileName
        End If

        dwgDlg.Dispose()
        dwgDlg = Nothing
    End Sub
End Class
