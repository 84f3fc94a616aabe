''' <summary>
''' Dialog that collects settings for placing point-group data on a profile. The constructor lists
''' the active document's point groups and prefills values last stored in CEUtil. cmdOK_Click checks
''' the selection and numeric inputs, and callers read the results through the read-only properties
''' once the dialog returns OK.
''' </summary>
Public Class frmPts2Profile

#Region "Public properties"
    Public ReadOnly Property SelectedPointGroup As cePointGroup
        Get
            Return Me.CePointGroupListBox1.SelectedItem
        End Get
    End Property

    Public ReadOnly Property TextHeight As Double
        Get
            ' The text is converted to Double implicitly when read, so this depends on cmdOK_Click
            ' having rejected non-numeric input first.
            Return Me.txtTextHeight.Text
        End Get
    End Property

    Public ReadOnly Property BlockScale As Double
        Get
            Return Me.txtBlockScale.Text
        End Get
    End Property

    Public ReadOnly Property BlockName As String
        Get
            Return Me.txtBlockName.Text
        End Get
    End Property

    Public ReadOnly Property TextPrefix As String
        Get
            Return Me.txtOffsetSuffix.Text
        End Get
    End Property

#End Region

#Region "constructor"
    Public Sub New()
        InitializeComponent()

        'load CE point groups to the list box
        Dim aDoc As Autodesk.AECC.Interop.UiLand.AeccDocument
        aDoc = ceApp.AeccCOMApp.ActiveDocument

        Dim aCollection As New ArrayList
        Dim aPtsGrps As Autodesk.AECC.Interop.Land.AeccPointGroups
        aPtsGrps = aDoc.PointGroups
        If aPtsGrps.Count > 0 Then
            For Each aPtsGrp As Autodesk.AECC.Interop.Land.AeccPointGroup In aPtsGrps
                ' Each COM point group is wrapped in a cePointGroup, and SelectedPointGroup hands
                ' back that same wrapper.
                Dim aCePtsGrp As New cePointGroup(aPtsGrp)
                aCollection.Add(aCePtsGrp)
            Next
        End If
        ' Assigned even when the document has no groups, leaving an empty list that the selection
        ' check in cmdOK_Click then blocks.
        Me.CePointGroupListBox1.PointGroupCollection = aCollection
        aDoc = Nothing : aPtsGrps = Nothing

        'get the last used profile vert ex and drawing scale from CEUtil
        Dim vertEx As Double = CEUtil.ProfileVertEx
        ' Only positive stored values replace the form's initial text, so a zero or unset value
        ' keeps the designer default.
        If vertEx > 0 Then Me.txtProfileVertEx.Text = vertEx
        Dim drawingScale As Double = CEUtil.DrawingScale
        If drawingScale > 0 Then Txtblockscale.Text = drawingScale
    End Sub
#End Region

#Region "Event sinks"

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        If Me.CePointGroupListBox1.SelectedIndex < 0 Then
            MessageBox.Show("Please select a point group")
            Exit Sub
        End If

        ' Comparing Text to 0 converts the string to a number, so "0" or "0.00" is rejected while
        ' a negative such as "-2" passes.
        If Me.txtBlockScale.Text.Trim() = "" OrElse Not IsNumeric(Me.txtBlockScale.Text) OrElse Me.txtBlockScale.Text = 0 Then
            MessageBox.Show("Block scale cannot be empty")
            Exit Sub
        End If

        If Me.txtTextHeight.Text.Trim() = "" OrElse Not IsNumeric(Me.txtTextHeight.Text) OrElse Me.txtTextHeight.Text = 0 Then
            MessageBox.Show("Text height cannot be empty")
            Exit Sub
        End If

        Me.Close()
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub cmdFile_Click(sender As Object, e As EventArgs) Handles cmdFile.Click
        Dim fileD As New OpenFileDialog()
        fileD.Filter = "Drawing File(*.dwg)|*.dwg"
        fileD.Title = "Please pick your block file:"
        fileD.DefaultExt = ".dwg"

        ' The full path of the chosen .dwg becomes the BlockName value, and cancelling leaves the
        ' previous text unchanged.
        If fileD.ShowDialog() = Windows.Forms.DialogResult.OK Then Me.txtBlockName.Text = fileD.FileName

        fileD.Dispose() : fileD = Nothing
    End Sub

#End Region
End Class
