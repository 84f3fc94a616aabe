Imports System.ComponentModel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChangeStyle
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        GroupBox1 = New GroupBox()
        dgSurfaces = New DataGridView()
        SurfaceName = New DataGridViewTextBoxColumn()
        MinElev = New DataGridViewTextBoxColumn()
        MaxElev = New DataGridViewTextBoxColumn()
        GroupBox2 = New GroupBox()
        cmdQuit = New Button()
        cmdChange = New Button()
        txtIntDepth = New TextBox()
        txtIntervals = New TextBox()
        cmdSave = New Button()
        cmdReset = New Button()
        Label3 = New Label()
        Label2 = New Label()
        vsInts = New DataGridView()
        From = New DataGridViewTextBoxColumn()
        FillTo = New DataGridViewTextBoxColumn()
        Colour = New DataGridViewTextBoxColumn()
        GroupBox3 = New GroupBox()
        lstSurfStyles = New ComboBox()
        cmdChangeStyles = New Button()
        GroupBox1.SuspendLayout()
        CType(dgSurfaces, ComponentModel.ISupportInitialize).BeginInit()
        GroupBox2.SuspendLayout()
        CType(vsInts, ComponentModel.ISupportInitialize).BeginInit()
        GroupBox3.SuspendLayout()
        SuspendLayout()
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Controls.Add(dgSurfaces)
        GroupBox1.Location = New Point(11, 17)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(344, 565)
        GroupBox1.TabIndex = 0
        GroupBox1.TabStop = False
        GroupBox1.Text = "Surfaces"
        ' 
        ' dgSurfaces
        ' 
        dgSurfaces.AllowUserToAddRows = False
        dgSurfaces.AllowUserToDeleteRows = False
        dgSurfaces.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        dgSurfaces.Columns.AddRange(New DataGridViewColumn() {SurfaceName, MinElev, MaxElev})
        dgSurfaces.Location = New Point(4, 21)
        dgSurfaces.Name = "dgSurfaces"
        dgSurfaces.ReadOnly = True
        dgSurfaces.Size = New Size(338, 527)
        dgSurfaces.TabIndex = 1
        ' 
        ' SurfaceName
        ' 
        SurfaceName.HeaderText = "Surface Name"
        SurfaceName.Name = "SurfaceName"
        SurfaceName.ReadOnly = True
        SurfaceName.Width = 130
        ' 
        ' MinElev
        ' 
        MinElev.HeaderText = "Min Elev"
        MinElev.Name = "MinElev"
        MinElev.ReadOnly = True
        MinElev.Width = 70
        ' 
        ' MaxElev
        ' 
        MaxElev.HeaderText = "Max Elev"
        MaxElev.Name = "MaxElev"
        MaxElev.ReadOnly = True
        MaxElev.Width = 70
        ' 
        ' GroupBox2
        ' 
        GroupBox2.Controls.Add(cmdQuit)
        GroupBox2.Controls.Add(cmdChange)
        GroupBox2.Controls.Add(txtIntDepth)
        GroupBox2.Controls.Add(txtIntervals)
        GroupBox2.Controls.Add(cmdSave)
        GroupBox2.Controls.Add(cmdReset)
        GroupBox2.Controls.Add(Label3)
        GroupBox2.Controls.Add(Label2)
        GroupBox2.Controls.Add(vsInts)
        GroupBox2.Location = New Point(367, 113)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New Size(374, 469)
        GroupBox2.TabIndex = 2
        GroupBox2.TabStop = False
        GroupBox2.Text = "Cut Fill Elevation Analysis"
        ' 
        ' cmdQuit
        ' 
        cmdQuit.Location = New Point(269, 405)
        cmdQuit.Name = "cmdQuit"
        cmdQuit.Size = New Size(99, 47)
        cmdQuit.TabIndex = 6
        cmdQuit.Text = "Quit"
        cmdQuit.UseVisualStyleBackColor = True
        ' 
        ' cmdChange
        ' 
        cmdChange.Location = New Point(7, 405)
        cmdChange.Name = "cmdChange"
        cmdChange.Size = New Size(226, 39)
        cmdChange.TabIndex = 5
        cmdChange.Text = "Change Surface Elevation Analysis"
        cmdChange.UseVisualStyleBackColor = True
        ' 
        ' txtIntDepth
        ' 
        txtIntDepth.Location = New Point(254, 147)
        txtIntDepth.Name = "txtIntDepth"
        txtIntDepth.Size = New Size(100, 20)
        txtIntDepth.TabIndex = 2
        txtIntDepth.Text = "0.25"
        txtIntDepth.TextAlign = HorizontalAlignment.Center
        ' 
        ' txtIntervals
        ' 
        txtIntervals.Location = New Point(254, 55)
        txtIntervals.Name = "txtIntervals"
        txtIntervals.Size = New Size(100, 20)
        txtIntervals.TabIndex = 1
        txtIntervals.Text = "10.0"
        txtIntervals.TextAlign = HorizontalAlignment.Center
        ' 
        ' cmdSave
        ' 
        cmdSave.Location = New Point(254, 256)
        cmdSave.Name = "cmdSave"
        cmdSave.Size = New Size(100, 42)
        cmdSave.TabIndex = 4
        cmdSave.Text = "Save Settings"
        cmdSave.UseVisualStyleBackColor = True
        ' 
        ' cmdReset
        ' 
        cmdReset.Location = New Point(254, 210)
        cmdReset.Name = "cmdReset"
        cmdReset.Size = New Size(100, 40)
        cmdReset.TabIndex = 3
        cmdReset.Text = "Reset Intervals"
        cmdReset.UseVisualStyleBackColor = True
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New Point(251, 117)
        Label3.Name = "Label3"
        Label3.Size = New Size(77, 13)
        Label3.TabIndex = 2
        Label3.Text = "Interval Depth:"
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Location = New Point(251, 29)
        Label2.Name = "Label2"
        Label2.Size = New Size(102, 13)
        Label2.TabIndex = 1
        Label2.Text = "Number of Intervals:"
        ' 
        ' vsInts
        ' 
        vsInts.AllowUserToAddRows = False
        vsInts.AllowUserToDeleteRows = False
        vsInts.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        vsInts.Columns.AddRange(New DataGridViewColumn() {From, FillTo, Colour})
        vsInts.Location = New Point(7, 19)
        vsInts.Name = "vsInts"
        vsInts.ReadOnly = True
        vsInts.Size = New Size(230, 380)
        vsInts.TabIndex = 0
        ' 
        ' From
        ' 
        From.HeaderText = "From"
        From.Name = "From"
        From.ReadOnly = True
        From.Width = 60
        ' 
        ' FillTo
        ' 
        FillTo.HeaderText = "To"
        FillTo.Name = "FillTo"
        FillTo.ReadOnly = True
        FillTo.Width = 60
        ' 
        ' Colour
        ' 
        Colour.HeaderText = "Colour"
        Colour.Name = "Colour"
        Colour.ReadOnly = True
        Colour.Width = 60
        ' 
        ' GroupBox3
        ' 
        GroupBox3.Controls.Add(lstSurfStyles)
        GroupBox3.Controls.Add(cmdChangeStyles)
        GroupBox3.Location = New Point(367, 17)
        GroupBox3.Name = "GroupBox3"
        GroupBox3.Size = New Size(374, 90)
        GroupBox3.TabIndex = 1
        GroupBox3.TabStop = False
        GroupBox3.Text = "Change Style Name"
        ' 
        ' lstSurfStyles
        ' 
        lstSurfStyles.FormattingEnabled = True
        lstSurfStyles.Location = New Point(17, 20)
        lstSurfStyles.Name = "lstSurfStyles"
        lstSurfStyles.Size = New Size(337, 21)
        lstSurfStyles.TabIndex = 0
        ' 
        ' cmdChangeStyles
        ' 
        cmdChangeStyles.Location = New Point(13, 47)
        cmdChangeStyles.Name = "cmdChangeStyles"
        cmdChangeStyles.Size = New Size(341, 37)
        cmdChangeStyles.TabIndex = 1
        cmdChangeStyles.Text = "Change Selected Surface Style Name"
        cmdChangeStyles.UseVisualStyleBackColor = True
        ' 
        ' frmChangeStyle
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(756, 594)
        Controls.Add(GroupBox3)
        Controls.Add(GroupBox2)
        Controls.Add(GroupBox1)
        Name = "frmChangeStyle"
        Text = "Change Cut Fill Surface Style and Elevation Intervals"
        GroupBox1.ResumeLayout(False)
        CType(dgSurfaces, ComponentModel.ISupportInitialize).EndInit()
        GroupBox2.ResumeLayout(False)
        GroupBox2.PerformLayout()
        CType(vsInts, ComponentModel.ISupportInitialize).EndInit()
        GroupBox3.ResumeLayout(False)
        ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents cmdQuit As Button
    Friend WithEvents cmdChangeStyles As Button
    Friend WithEvents lstSurfStyles As ComboBox
    Friend WithEvents vsInts As DataGridView
    Friend WithEvents txtIntDepth As TextBox
    Friend WithEvents txtIntervals As TextBox
    Friend WithEvents cmdSave As Button
    Friend WithEvents cmdReset As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents From As DataGridViewTextBoxColumn
    Friend WithEvents FillTo As DataGridViewTextBoxColumn
    Friend WithEvents Colour As DataGridViewTextBoxColumn
    Friend WithEvents cmdChange As Button
    Friend WithEvents dgSurfaces As DataGridView
    Friend WithEvents SurfaceName As DataGridViewTextBoxColumn
    Friend WithEvents MinElev As DataGridViewTextBoxColumn
    Friend WithEvents MaxElev As DataGridViewTextBoxColumn
End Class
