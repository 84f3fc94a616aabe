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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.dgSurfaces = New System.Windows.Forms.DataGridView()
        Me.SurfaceName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MinElev = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MaxElev = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cmdQuit = New System.Windows.Forms.Button()
        Me.cmdChange = New System.Windows.Forms.Button()
        Me.txtIntDepth = New System.Windows.Forms.TextBox()
        Me.txtIntervals = New System.Windows.Forms.TextBox()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdReset = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.vsInts = New System.Windows.Forms.DataGridView()
        Me.From = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FillTo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Colour = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lstSurfStyles = New System.Windows.Forms.ComboBox()
        Me.cmdChangeStyles = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.dgSurfaces, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.vsInts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.dgSurfaces)
        Me.GroupBox1.Location = New System.Drawing.Point(11, 17)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(344, 565)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Surfaces"
        '
        'dgSurfaces
        '
        Me.dgSurfaces.AllowUserToAddRows = False
        Me.dgSurfaces.AllowUserToDeleteRows = False
        Me.dgSurfaces.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgSurfaces.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SurfaceName, Me.MinElev, Me.MaxElev})
        Me.dgSurfaces.Location = New System.Drawing.Point(4, 21)
        Me.dgSurfaces.Name = "dgSurfaces"
        Me.dgSurfaces.ReadOnly = True
        Me.dgSurfaces.Size = New System.Drawing.Size(338, 527)
        Me.dgSurfaces.TabIndex = 1
        '
        'SurfaceName
        '
        Me.SurfaceName.HeaderText = "Surface Name"
        Me.SurfaceName.Name = "SurfaceName"
        Me.SurfaceName.ReadOnly = True
        Me.SurfaceName.Width = 130
        '
        'MinElev
        '
        Me.MinElev.HeaderText = "Min Elev"
        Me.MinElev.Name = "MinElev"
        Me.MinElev.ReadOnly = True
        Me.MinElev.Width = 70
        '
        'MaxElev
        '
        Me.MaxElev.HeaderText = "Max Elev"
        Me.MaxElev.Name = "MaxElev"
        Me.MaxElev.ReadOnly = True
        Me.MaxElev.Width = 70
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmdQuit)
        Me.GroupBox2.Controls.Add(Me.cmdChange)
        Me.GroupBox2.Controls.Add(Me.txtIntDepth)
        Me.GroupBox2.Controls.Add(Me.txtIntervals)
        Me.GroupBox2.Controls.Add(Me.cmdSave)
        Me.GroupBox2.Controls.Add(Me.cmdReset)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.vsInts)
        Me.GroupBox2.Location = New System.Drawing.Point(367, 113)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(374, 469)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Cut Fill Elevation Analysis"
        '
        'cmdQuit
        '
        Me.cmdQuit.Location = New System.Drawing.Point(269, 405)
        Me.cmdQuit.Name = "cmdQuit"
        Me.cmdQuit.Size = New System.Drawing.Size(99, 47)
        Me.cmdQuit.TabIndex = 6
        Me.cmdQuit.Text = "Quit"
        Me.cmdQuit.UseVisualStyleBackColor = True
        '
        'cmdChange
        '
        Me.cmdChange.Location = New System.Drawing.Point(7, 405)
        Me.cmdChange.Name = "cmdChange"
        Me.cmdChange.Size = New System.Drawing.Size(226, 39)
        Me.cmdChange.TabIndex = 5
        Me.cmdChange.Text = "Change Surface Elevation Analysis"
        Me.cmdChange.UseVisualStyleBackColor = True
        '
        'txtIntDepth
        '
        Me.txtIntDepth.Location = New System.Drawing.Point(254, 147)
        Me.txtIntDepth.Name = "txtIntDepth"
        Me.txtIntDepth.Size = New System.Drawing.Size(100, 20)
        Me.txtIntDepth.TabIndex = 2
        Me.txtIntDepth.Text = "0.25"
        Me.txtIntDepth.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtIntervals
        '
        Me.txtIntervals.Location = New System.Drawing.Point(254, 55)
        Me.txtIntervals.Name = "txtIntervals"
        Me.txtIntervals.Size = New System.Drawing.Size(100, 20)
        Me.txtIntervals.TabIndex = 1
        Me.txtIntervals.Text = "10.0"
        Me.txtIntervals.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(254, 256)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(100, 42)
        Me.cmdSave.TabIndex = 4
        Me.cmdSave.Text = "Save Settings"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdReset
        '
        Me.cmdReset.Location = New System.Drawing.Point(254, 210)
        Me.cmdReset.Name = "cmdReset"
        Me.cmdReset.Size = New System.Drawing.Size(100, 40)
        Me.cmdReset.TabIndex = 3
        Me.cmdReset.Text = "Reset Intervals"
        Me.cmdReset.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(251, 117)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Interval Depth:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(251, 29)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(102, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Number of Intervals:"
        '
        'vsInts
        '
        Me.vsInts.AllowUserToAddRows = False
        Me.vsInts.AllowUserToDeleteRows = False
        Me.vsInts.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.vsInts.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.From, Me.FillTo, Me.Colour})
        Me.vsInts.Location = New System.Drawing.Point(7, 19)
        Me.vsInts.Name = "vsInts"
        Me.vsInts.ReadOnly = True
        Me.vsInts.Size = New System.Drawing.Size(230, 380)
        Me.vsInts.TabIndex = 0
        '
        'From
        '
        Me.From.HeaderText = "From"
        Me.From.Name = "From"
        Me.From.ReadOnly = True
        Me.From.Width = 60
        '
        'FillTo
        '
        Me.FillTo.HeaderText = "To"
        Me.FillTo.Name = "FillTo"
        Me.FillTo.ReadOnly = True
        Me.FillTo.Width = 60
        '
        'Colour
        '
        Me.Colour.HeaderText = "Colour"
        Me.Colour.Name = "Colour"
        Me.Colour.ReadOnly = True
        Me.Colour.Width = 60
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lstSurfStyles)
        Me.GroupBox3.Controls.Add(Me.cmdChangeStyles)
        Me.GroupBox3.Location = New System.Drawing.Point(367, 17)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(374, 90)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Change Style Name"
        '
        'lstSurfStyles
        '
        Me.lstSurfStyles.FormattingEnabled = True
        Me.lstSurfStyles.Location = New System.Drawing.Point(17, 20)
        Me.lstSurfStyles.Name = "lstSurfStyles"
        Me.lstSurfStyles.Size = New System.Drawing.Size(337, 21)
        Me.lstSurfStyles.TabIndex = 0
        '
        'cmdChangeStyles
        '
        Me.cmdChangeStyles.Location = New System.Drawing.Point(13, 47)
        Me.cmdChangeStyles.Name = "cmdChangeStyles"
        Me.cmdChangeStyles.Size = New System.Drawing.Size(341, 37)
        Me.cmdChangeStyles.TabIndex = 1
        Me.cmdChangeStyles.Text = "Change Selected Surface Style Name"
        Me.cmdChangeStyles.UseVisualStyleBackColor = True
        '
        'frmChangeStyle
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(756, 594)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "frmChangeStyle"
        Me.Text = "Change Cut Fill Surface Style and Elevation Intervals"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.dgSurfaces, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.vsInts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdQuit As System.Windows.Forms.Button
    Friend WithEvents cmdChangeStyles As System.Windows.Forms.Button
    Friend WithEvents lstSurfStyles As System.Windows.Forms.ComboBox
    Friend WithEvents vsInts As System.Windows.Forms.DataGridView
    Friend WithEvents txtIntDepth As System.Windows.Forms.TextBox
    Friend WithEvents txtIntervals As System.Windows.Forms.TextBox
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdReset As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents From As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FillTo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Colour As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cmdChange As System.Windows.Forms.Button
    Friend WithEvents dgSurfaces As System.Windows.Forms.DataGridView
    Friend WithEvents SurfaceName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MinElev As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MaxElev As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
