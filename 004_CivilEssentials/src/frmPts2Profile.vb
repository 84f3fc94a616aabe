''' <summary>
''' Dialog that gathers settings for placing point-group data on a profile. The constructor lists
''' every point group of the active Civil document, each wrapped as a cePointGroup, and pre-fills
''' the vertical exaggeration and block scale from CEUtil. OK checks the selection, block scale and
''' text height before closing. The caller then reads the public properties.
''' </summary>
Public Class frmPts2Profile
#Region "Variables"
#End Region
#Region "Public Properties"
    Public ReadOnly Property SelectedPointGroup() As cePointGroup
        Get
            ' Yields Nothing when no item is selected.
            Return CType(CePointGroupListBox1.SelectedItem, cePointGroup)
        End Get
    End Property
    Public ReadOnly Property TextHeight() As Double
        Get
            ' CDbl throws on text that is not a number, so read this only after OK has validated
            ' the field.
            Return CDbl(txtTextHeight.Text)
        End Get
    End Property

    Public ReadOnly Property BlockScale() As Double
        Get
            Return CDbl(txtBlockScale.Text)
        End Get
    End Property

    Public ReadOnly Property BlockName() As String
        Get
            Return txtBlockName.Text
        End Get
    End Property
    Public ReadOnly Property TextPrefix() As String
        Get
            ' Returns the contents of the offset-suffix box.
            Return txtOffsetSuffix.Text
        End Get
    End Property


#End Region
#Region "Constructor"

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        Call InitializeComponent()

        Dim brd As Autodesk.AECC.Interop.UiLand.AeccDocument = CType(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AECC.Interop.UiLand.AeccDocument)
        Dim pgCol As New System.Collections.ArrayList
        Dim pgColCOM As Autodesk.AECC.Interop.Land.AeccPointGroups = brd.PointGroups
        If pgColCOM.Count > 0 Then
            ' Wraps each COM point group so the custom list box can bind to the plain collection.
            For Each pgCOM As Autodesk.AECC.Interop.Land.AeccPointGroup In pgColCOM
                Dim peg As New cePointGroup(pgCOM)
                pgCol.Add(peg)
            Next
        End If
        CePointGroupListBox1.PointGroupCollection = pgCol

        pgColCOM = Nothing
        Dim vertEx As Double = CEUtil.ProfileVertEx
        ' Only a positive stored value replaces the designer default. Zero or a negative value
        ' leaves the field unchanged.
        If vertEx > 0 Then
            Me.txtProfileVertEx.Text = CStr(vertEx)
        End If

        Dim dwgScale As Double = CEUtil.DrawingScale
        If dwgScale > 0 Then
            Me.txtBlockScale.Text = CStr(dwgScale)
        End If
    End Sub


#End Region
#Region "Methods - Private"

#End Region
#Region "Methods - Public"

#End Region
#Region "Events - Form"
    Private Sub cmdOK_Click(sender As System.Object, e As System.EventArgs) Handles cmdOK.Click
        Dim value As Double
        If CePointGroupListBox1.SelectedIndex < 0 Then
            MessageBox.Show("Please select a point group")
            Exit Sub
        End If

        ' A failed parse (empty or non-numeric text) and a zero value both give the same message.
        If Not Double.TryParse(txtBlockScale.Text, value) OrElse value = 0 Then
            MessageBox.Show("Block scale cannot be empty")
            Exit Sub
        End If

        If Not Double.TryParse(txtTextHeight.Text, value) OrElse value = 0 Then
            MessageBox.Show("Text height cannot be empty")
            Exit Sub
        End If

        Me.Close()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

    End Sub

    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub cmdFile_Click(sender As Object, e As System.EventArgs) Handles cmdFile.Click
        Dim fileDialog As New OpenFileDialog
        fileDialog.Filter = "Drawing File(*.dwg)|*.dwg"
        fileDialog.Title = "Please pick your block file:"
        fileDialog.DefaultExt = ".dwg"


        If fileDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' Stores the full path of the chosen drawing, so BlockName may hold a file path rather
            ' than a bare block name.
            txtBlockName.Text = fileDialog.FileName
        End If

        fileDialog.Dispose()
        fileDialog = Nothing

    End Sub
#End Region

End Class
