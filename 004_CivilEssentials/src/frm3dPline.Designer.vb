<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm3dPline
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm3dPline))
        Me.txtCLO = New System.Windows.Forms.TextBox()
        Me.gbCL = New System.Windows.Forms.GroupBox()
        Me.txtCLL = New System.Windows.Forms.TextBox()
        Me.txtCLE = New System.Windows.Forms.TextBox()
        Me.chkCL = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.gbnPickL = New System.Windows.Forms.Button()
        Me.imgIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.chkL1B = New System.Windows.Forms.CheckBox()
        Me.txtL1L = New System.Windows.Forms.TextBox()
        Me.txtL1E = New System.Windows.Forms.TextBox()
        Me.chkL1 = New System.Windows.Forms.CheckBox()
        Me.txtL1O = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.gbnPickL2 = New System.Windows.Forms.Button()
        Me.chkL2B = New System.Windows.Forms.CheckBox()
        Me.txtL2L = New System.Windows.Forms.TextBox()
        Me.txtL2E = New System.Windows.Forms.TextBox()
        Me.chkL2 = New System.Windows.Forms.CheckBox()
        Me.txtL2O = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.chkL3B = New System.Windows.Forms.CheckBox()
        Me.txtL3L = New System.Windows.Forms.TextBox()
        Me.txtL3E = New System.Windows.Forms.TextBox()
        Me.chkL3 = New System.Windows.Forms.CheckBox()
        Me.txtL3O = New System.Windows.Forms.TextBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.chkL4B = New System.Windows.Forms.CheckBox()
        Me.txtL4L = New System.Windows.Forms.TextBox()
        Me.txtL4E = New System.Windows.Forms.TextBox()
        Me.chkL4 = New System.Windows.Forms.CheckBox()
        Me.txtL4O = New System.Windows.Forms.TextBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.gbnPickR = New System.Windows.Forms.Button()
        Me.chkR1B = New System.Windows.Forms.CheckBox()
        Me.txtR1L = New System.Windows.Forms.TextBox()
        Me.txtR1E = New System.Windows.Forms.TextBox()
        Me.chkR1 = New System.Windows.Forms.CheckBox()
        Me.txtR1O = New System.Windows.Forms.TextBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.gbnPickR2 = New System.Windows.Forms.Button()
        Me.chkR2B = New System.Windows.Forms.CheckBox()
        Me.txtR2L = New System.Windows.Forms.TextBox()
        Me.txtR2E = New System.Windows.Forms.TextBox()
        Me.chkR2 = New System.Windows.Forms.CheckBox()
        Me.txtR2O = New System.Windows.Forms.TextBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.chkR3B = New System.Windows.Forms.CheckBox()
        Me.txtR3L = New System.Windows.Forms.TextBox()
        Me.txtR3E = New System.Windows.Forms.TextBox()
        Me.chkR3 = New System.Windows.Forms.CheckBox()
        Me.txtR3O = New System.Windows.Forms.TextBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.chkR4B = New System.Windows.Forms.CheckBox()
        Me.txtR4L = New System.Windows.Forms.TextBox()
        Me.txtR4E = New System.Windows.Forms.TextBox()
        Me.chkR4 = New System.Windows.Forms.CheckBox()
        Me.txtR4O = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdAll = New System.Windows.Forms.Button()
        Me.cmdUnAll = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdRead = New System.Windows.Forms.Button()
        Me.cmdMirror = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.gbCL.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtCLO
        '
        Me.txtCLO.Location = New System.Drawing.Point(32, 18)
        Me.txtCLO.Name = "txtCLO"
        Me.txtCLO.Size = New System.Drawing.Size(98, 20)
        Me.txtCLO.TabIndex = 1
        '
        'gbCL
        '
        Me.gbCL.BackColor = System.Drawing.SystemColors.MenuBar
        Me.gbCL.Controls.Add(Me.txtCLL)
        Me.gbCL.Controls.Add(Me.txtCLE)
        Me.gbCL.Controls.Add(Me.chkCL)
        Me.gbCL.Controls.Add(Me.txtCLO)
        Me.gbCL.Location = New System.Drawing.Point(14, 266)
        Me.gbCL.Name = "gbCL"
        Me.gbCL.Size = New System.Drawing.Size(400, 49)
        Me.gbCL.TabIndex = 0
        Me.gbCL.TabStop = False
        Me.gbCL.Text = "Center Line"
        '
        'txtCLL
        '
        Me.txtCLL.Location = New System.Drawing.Point(240, 18)
        Me.txtCLL.Name = "txtCLL"
        Me.txtCLL.Size = New System.Drawing.Size(98, 20)
        Me.txtCLL.TabIndex = 3
        Me.txtCLL.Text = "0"
        '
        'txtCLE
        '
        Me.txtCLE.Location = New System.Drawing.Point(136, 18)
        Me.txtCLE.Name = "txtCLE"
        Me.txtCLE.Size = New System.Drawing.Size(98, 20)
        Me.txtCLE.TabIndex = 2
        '
        'chkCL
        '
        Me.chkCL.AutoSize = True
        Me.chkCL.Location = New System.Drawing.Point(11, 21)
        Me.chkCL.Name = "chkCL"
        Me.chkCL.Size = New System.Drawing.Size(15, 14)
        Me.chkCL.TabIndex = 0
        Me.chkCL.TabStop = False
        Me.chkCL.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.gbnPickL)
        Me.GroupBox1.Controls.Add(Me.chkL1B)
        Me.GroupBox1.Controls.Add(Me.txtL1L)
        Me.GroupBox1.Controls.Add(Me.txtL1E)
        Me.GroupBox1.Controls.Add(Me.chkL1)
        Me.GroupBox1.Controls.Add(Me.txtL1O)
        Me.GroupBox1.Location = New System.Drawing.Point(14, 197)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(400, 49)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Left 1"
        '
        'gbnPickL
        '
        Me.gbnPickL.ImageKey = "Select.ico"
        Me.gbnPickL.ImageList = Me.imgIcons
        Me.gbnPickL.Location = New System.Drawing.Point(338, 19)
        Me.gbnPickL.Name = "gbnPickL"
        Me.gbnPickL.Size = New System.Drawing.Size(20, 20)
        Me.gbnPickL.TabIndex = 4
        Me.gbnPickL.TabStop = False
        Me.gbnPickL.UseVisualStyleBackColor = True
        '
        'imgIcons
        '
        Me.imgIcons.ImageStream = CType(resources.GetObject("imgIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgIcons.TransparentColor = System.Drawing.Color.Transparent
        Me.imgIcons.Images.SetKeyName(0, "Select.ico")
        '
        'chkL1B
        '
        Me.chkL1B.AutoSize = True
        Me.chkL1B.Location = New System.Drawing.Point(370, 21)
        Me.chkL1B.Name = "chkL1B"
        Me.chkL1B.Size = New System.Drawing.Size(15, 14)
        Me.chkL1B.TabIndex = 5
        Me.chkL1B.TabStop = False
        Me.chkL1B.UseVisualStyleBackColor = True
        '
        'txtL1L
        '
        Me.txtL1L.Location = New System.Drawing.Point(240, 18)
        Me.txtL1L.Name = "txtL1L"
        Me.txtL1L.Size = New System.Drawing.Size(98, 20)
        Me.txtL1L.TabIndex = 3
        '
        'txtL1E
        '
        Me.txtL1E.Location = New System.Drawing.Point(136, 18)
        Me.txtL1E.Name = "txtL1E"
        Me.txtL1E.Size = New System.Drawing.Size(98, 20)
        Me.txtL1E.TabIndex = 2
        '
        'chkL1
        '
        Me.chkL1.AutoSize = True
        Me.chkL1.Location = New System.Drawing.Point(11, 21)
        Me.chkL1.Name = "chkL1"
        Me.chkL1.Size = New System.Drawing.Size(15, 14)
        Me.chkL1.TabIndex = 0
        Me.chkL1.TabStop = False
        Me.chkL1.UseVisualStyleBackColor = True
        '
        'txtL1O
        '
        Me.txtL1O.Location = New System.Drawing.Point(32, 18)
        Me.txtL1O.Name = "txtL1O"
        Me.txtL1O.Size = New System.Drawing.Size(98, 20)
        Me.txtL1O.TabIndex = 1
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.gbnPickL2)
        Me.GroupBox2.Controls.Add(Me.chkL2B)
        Me.GroupBox2.Controls.Add(Me.txtL2L)
        Me.GroupBox2.Controls.Add(Me.txtL2E)
        Me.GroupBox2.Controls.Add(Me.chkL2)
        Me.GroupBox2.Controls.Add(Me.txtL2O)
        Me.GroupBox2.Location = New System.Drawing.Point(14, 144)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(400, 49)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Left 2"
        '
        'gbnPickL2
        '
        Me.gbnPickL2.ImageKey = "Select.ico"
        Me.gbnPickL2.ImageList = Me.imgIcons
        Me.gbnPickL2.Location = New System.Drawing.Point(338, 19)
        Me.gbnPickL2.Name = "gbnPickL2"
        Me.gbnPickL2.Size = New System.Drawing.Size(20, 20)
        Me.gbnPickL2.TabIndex = 4
        Me.gbnPickL2.TabStop = False
        Me.gbnPickL2.UseVisualStyleBackColor = True
        '
        'chkL2B
        '
        Me.chkL2B.AutoSize = True
        Me.chkL2B.Location = New System.Drawing.Point(370, 21)
        Me.chkL2B.Name = "chkL2B"
        Me.chkL2B.Size = New System.Drawing.Size(15, 14)
        Me.chkL2B.TabIndex = 5
        Me.chkL2B.TabStop = False
        Me.chkL2B.UseVisualStyleBackColor = True
        '
        'txtL2L
        '
        Me.txtL2L.Location = New System.Drawing.Point(240, 18)
        Me.txtL2L.Name = "txtL2L"
        Me.txtL2L.Size = New System.Drawing.Size(98, 20)
        Me.txtL2L.TabIndex = 3
        '
        'txtL2E
        '
        Me.txtL2E.Location = New System.Drawing.Point(136, 18)
        Me.txtL2E.Name = "txtL2E"
        Me.txtL2E.Size = New System.Drawing.Size(98, 20)
        Me.txtL2E.TabIndex = 2
        '
        'chkL2
        '
        Me.chkL2.AutoSize = True
        Me.chkL2.Location = New System.Drawing.Point(11, 21)
        Me.chkL2.Name = "chkL2"
        Me.chkL2.Size = New System.Drawing.Size(15, 14)
        Me.chkL2.TabIndex = 0
        Me.chkL2.TabStop = False
        Me.chkL2.UseVisualStyleBackColor = True
        '
        'txtL2O
        '
        Me.txtL2O.Location = New System.Drawing.Point(32, 18)
        Me.txtL2O.Name = "txtL2O"
        Me.txtL2O.Size = New System.Drawing.Size(98, 20)
        Me.txtL2O.TabIndex = 1
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.chkL3B)
        Me.GroupBox3.Controls.Add(Me.txtL3L)
        Me.GroupBox3.Controls.Add(Me.txtL3E)
        Me.GroupBox3.Controls.Add(Me.chkL3)
        Me.GroupBox3.Controls.Add(Me.txtL3O)
        Me.GroupBox3.Location = New System.Drawing.Point(14, 89)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(400, 49)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Left 3"
        '
        'chkL3B
        '
        Me.chkL3B.AutoSize = True
        Me.chkL3B.Location = New System.Drawing.Point(370, 21)
        Me.chkL3B.Name = "chkL3B"
        Me.chkL3B.Size = New System.Drawing.Size(15, 14)
        Me.chkL3B.TabIndex = 4
        Me.chkL3B.TabStop = False
        Me.chkL3B.UseVisualStyleBackColor = True
        '
        'txtL3L
        '
        Me.txtL3L.Location = New System.Drawing.Point(240, 18)
        Me.txtL3L.Name = "txtL3L"
        Me.txtL3L.Size = New System.Drawing.Size(98, 20)
        Me.txtL3L.TabIndex = 3
        '
        'txtL3E
        '
        Me.txtL3E.Location = New System.Drawing.Point(136, 18)
        Me.txtL3E.Name = "txtL3E"
        Me.txtL3E.Size = New System.Drawing.Size(98, 20)
        Me.txtL3E.TabIndex = 2
        '
        'chkL3
        '
        Me.chkL3.AutoSize = True
        Me.chkL3.Location = New System.Drawing.Point(11, 21)
        Me.chkL3.Name = "chkL3"
        Me.chkL3.Size = New System.Drawing.Size(15, 14)
        Me.chkL3.TabIndex = 0
        Me.chkL3.TabStop = False
        Me.chkL3.UseVisualStyleBackColor = True
        '
        'txtL3O
        '
        Me.txtL3O.Location = New System.Drawing.Point(32, 18)
        Me.txtL3O.Name = "txtL3O"
        Me.txtL3O.Size = New System.Drawing.Size(98, 20)
        Me.txtL3O.TabIndex = 1
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.chkL4B)
        Me.GroupBox4.Controls.Add(Me.txtL4L)
        Me.GroupBox4.Controls.Add(Me.txtL4E)
        Me.GroupBox4.Controls.Add(Me.chkL4)
        Me.GroupBox4.Controls.Add(Me.txtL4O)
        Me.GroupBox4.Location = New System.Drawing.Point(14, 35)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(400, 49)
        Me.GroupBox4.TabIndex = 4
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Left 4"
        '
        'chkL4B
        '
        Me.chkL4B.AutoSize = True
        Me.chkL4B.Location = New System.Drawing.Point(370, 21)
        Me.chkL4B.Name = "chkL4B"
        Me.chkL4B.Size = New System.Drawing.Size(15, 14)
        Me.chkL4B.TabIndex = 4
        Me.chkL4B.TabStop = False
        Me.chkL4B.UseVisualStyleBackColor = True
        '
        'txtL4L
        '
        Me.txtL4L.Location = New System.Drawing.Point(240, 18)
        Me.txtL4L.Name = "txtL4L"
        Me.txtL4L.Size = New System.Drawing.Size(98, 20)
        Me.txtL4L.TabIndex = 3
        '
        'txtL4E
        '
        Me.txtL4E.Location = New System.Drawing.Point(136, 18)
        Me.txtL4E.Name = "txtL4E"
        Me.txtL4E.Size = New System.Drawing.Size(98, 20)
        Me.txtL4E.TabIndex = 2
        '
        'chkL4
        '
        Me.chkL4.AutoSize = True
        Me.chkL4.Location = New System.Drawing.Point(11, 21)
        Me.chkL4.Name = "chkL4"
        Me.chkL4.Size = New System.Drawing.Size(15, 14)
        Me.chkL4.TabIndex = 0
        Me.chkL4.TabStop = False
        Me.chkL4.UseVisualStyleBackColor = True
        '
        'txtL4O
        '
        Me.txtL4O.Location = New System.Drawing.Point(32, 18)
        Me.txtL4O.Name = "txtL4O"
        Me.txtL4O.Size = New System.Drawing.Size(98, 20)
        Me.txtL4O.TabIndex = 1
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.gbnPickR)
        Me.GroupBox5.Controls.Add(Me.chkR1B)
        Me.GroupBox5.Controls.Add(Me.txtR1L)
        Me.GroupBox5.Controls.Add(Me.txtR1E)
        Me.GroupBox5.Controls.Add(Me.chkR1)
        Me.GroupBox5.Controls.Add(Me.txtR1O)
        Me.GroupBox5.Location = New System.Drawing.Point(14, 330)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(400, 49)
        Me.GroupBox5.TabIndex = 5
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Right 1"
        '
        'gbnPickR
        '
        Me.gbnPickR.ImageKey = "Select.ico"
        Me.gbnPickR.ImageList = Me.imgIcons
        Me.gbnPickR.Location = New System.Drawing.Point(338, 19)
        Me.gbnPickR.Name = "gbnPickR"
        Me.gbnPickR.Size = New System.Drawing.Size(20, 20)
        Me.gbnPickR.TabIndex = 4
        Me.gbnPickR.TabStop = False
        Me.gbnPickR.UseVisualStyleBackColor = True
        '
        'chkR1B
        '
        Me.chkR1B.AutoSize = True
        Me.chkR1B.Location = New System.Drawing.Point(370, 21)
        Me.chkR1B.Name = "chkR1B"
        Me.chkR1B.Size = New System.Drawing.Size(15, 14)
        Me.chkR1B.TabIndex = 5
        Me.chkR1B.TabStop = False
        Me.chkR1B.UseVisualStyleBackColor = True
        '
        'txtR1L
        '
        Me.txtR1L.Location = New System.Drawing.Point(240, 18)
        Me.txtR1L.Name = "txtR1L"
        Me.txtR1L.Size = New System.Drawing.Size(98, 20)
        Me.txtR1L.TabIndex = 3
        Me.txtR1L.Text = "0"
        '
        'txtR1E
        '
        Me.txtR1E.Location = New System.Drawing.Point(136, 18)
        Me.txtR1E.Name = "txtR1E"
        Me.txtR1E.Size = New System.Drawing.Size(98, 20)
        Me.txtR1E.TabIndex = 2
        '
        'chkR1
        '
        Me.chkR1.AutoSize = True
        Me.chkR1.Location = New System.Drawing.Point(11, 21)
        Me.chkR1.Name = "chkR1"
        Me.chkR1.Size = New System.Drawing.Size(15, 14)
        Me.chkR1.TabIndex = 0
        Me.chkR1.TabStop = False
        Me.chkR1.UseVisualStyleBackColor = True
        '
        'txtR1O
        '
        Me.txtR1O.Location = New System.Drawing.Point(32, 18)
        Me.txtR1O.Name = "txtR1O"
        Me.txtR1O.Size = New System.Drawing.Size(98, 20)
        Me.txtR1O.TabIndex = 1
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.gbnPickR2)
        Me.GroupBox6.Controls.Add(Me.chkR2B)
        Me.GroupBox6.Controls.Add(Me.txtR2L)
        Me.GroupBox6.Controls.Add(Me.txtR2E)
        Me.GroupBox6.Controls.Add(Me.chkR2)
        Me.GroupBox6.Controls.Add(Me.txtR2O)
        Me.GroupBox6.Location = New System.Drawing.Point(14, 385)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(400, 49)
        Me.GroupBox6.TabIndex = 6
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Right 2"
        '
        'gbnPickR2
        '
        Me.gbnPickR2.ImageKey = "Select.ico"
        Me.gbnPickR2.ImageList = Me.imgIcons
        Me.gbnPickR2.Location = New System.Drawing.Point(338, 19)
        Me.gbnPickR2.Name = "gbnPickR2"
        Me.gbnPickR2.Size = New System.Drawing.Size(20, 20)
        Me.gbnPickR2.TabIndex = 4
        Me.gbnPickR2.TabStop = False
        Me.gbnPickR2.UseVisualStyleBackColor = True
        '
        'chkR2B
        '
        Me.chkR2B.AutoSize = True
        Me.chkR2B.Location = New System.Drawing.Point(370, 21)
        Me.chkR2B.Name = "chkR2B"
        Me.chkR2B.Size = New System.Drawing.Size(15, 14)
        Me.chkR2B.TabIndex = 5
        Me.chkR2B.TabStop = False
        Me.chkR2B.UseVisualStyleBackColor = True
        '
        'txtR2L
        '
        Me.txtR2L.Location = New System.Drawing.Point(240, 18)
        Me.txtR2L.Name = "txtR2L"
        Me.txtR2L.Size = New System.Drawing.Size(98, 20)
        Me.txtR2L.TabIndex = 3
        Me.txtR2L.Text = "0"
        '
        'txtR2E
        '
        Me.txtR2E.Location = New System.Drawing.Point(136, 18)
        Me.txtR2E.Name = "txtR2E"
        Me.txtR2E.Size = New System.Drawing.Size(98, 20)
        Me.txtR2E.TabIndex = 2
        '
        'chkR2
        '
        Me.chkR2.AutoSize = True
        Me.chkR2.Location = New System.Drawing.Point(11, 21)
        Me.chkR2.Name = "chkR2"
        Me.chkR2.Size = New System.Drawing.Size(15, 14)
        Me.chkR2.TabIndex = 0
        Me.chkR2.TabStop = False
        Me.chkR2.UseVisualStyleBackColor = True
        '
        'txtR2O
        '
        Me.txtR2O.Location = New System.Drawing.Point(32, 18)
        Me.txtR2O.Name = "txtR2O"
        Me.txtR2O.Size = New System.Drawing.Size(98, 20)
        Me.txtR2O.TabIndex = 1
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.chkR3B)
        Me.GroupBox7.Controls.Add(Me.txtR3L)
        Me.GroupBox7.Controls.Add(Me.txtR3E)
        Me.GroupBox7.Controls.Add(Me.chkR3)
        Me.GroupBox7.Controls.Add(Me.txtR3O)
        Me.GroupBox7.Location = New System.Drawing.Point(14, 440)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(400, 49)
        Me.GroupBox7.TabIndex = 7
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Right 3"
        '
        'chkR3B
        '
        Me.chkR3B.AutoSize = True
        Me.chkR3B.Location = New System.Drawing.Point(370, 21)
        Me.chkR3B.Name = "chkR3B"
        Me.chkR3B.Size = New System.Drawing.Size(15, 14)
        Me.chkR3B.TabIndex = 4
        Me.chkR3B.TabStop = False
        Me.chkR3B.UseVisualStyleBackColor = True
        '
        'txtR3L
        '
        Me.txtR3L.Location = New System.Drawing.Point(240, 18)
        Me.txtR3L.Name = "txtR3L"
        Me.txtR3L.Size = New System.Drawing.Size(98, 20)
        Me.txtR3L.TabIndex = 3
        Me.txtR3L.Text = "0"
        '
        'txtR3E
        '
        Me.txtR3E.Location = New System.Drawing.Point(136, 18)
        Me.txtR3E.Name = "txtR3E"
        Me.txtR3E.Size = New System.Drawing.Size(98, 20)
        Me.txtR3E.TabIndex = 2
        '
        'chkR3
        '
        Me.chkR3.AutoSize = True
        Me.chkR3.Location = New System.Drawing.Point(11, 21)
        Me.chkR3.Name = "chkR3"
        Me.chkR3.Size = New System.Drawing.Size(15, 14)
        Me.chkR3.TabIndex = 0
        Me.chkR3.TabStop = False
        Me.chkR3.UseVisualStyleBackColor = True
        '
        'txtR3O
        '
        Me.txtR3O.Location = New System.Drawing.Point(32, 18)
        Me.txtR3O.Name = "txtR3O"
        Me.txtR3O.Size = New System.Drawing.Size(98, 20)
        Me.txtR3O.TabIndex = 1
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.chkR4B)
        Me.GroupBox8.Controls.Add(Me.txtR4L)
        Me.GroupBox8.Controls.Add(Me.txtR4E)
        Me.GroupBox8.Controls.Add(Me.chkR4)
        Me.GroupBox8.Controls.Add(Me.txtR4O)
        Me.GroupBox8.Location = New System.Drawing.Point(14, 495)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(400, 49)
        Me.GroupBox8.TabIndex = 8
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Right 4"
        '
        'chkR4B
        '
        Me.chkR4B.AutoSize = True
        Me.chkR4B.Location = New System.Drawing.Point(370, 21)
        Me.chkR4B.Name = "chkR4B"
        Me.chkR4B.Size = New System.Drawing.Size(15, 14)
        Me.chkR4B.TabIndex = 4
        Me.chkR4B.TabStop = False
        Me.chkR4B.UseVisualStyleBackColor = True
        '
        'txtR4L
        '
        Me.txtR4L.Location = New System.Drawing.Point(240, 18)
        Me.txtR4L.Name = "txtR4L"
        Me.txtR4L.Size = New System.Drawing.Size(98, 20)
        Me.txtR4L.TabIndex = 3
        Me.txtR4L.Text = "0"
        '
        'txtR4E
        '
        Me.txtR4E.Location = New System.Drawing.Point(136, 18)
        Me.txtR4E.Name = "txtR4E"
        Me.txtR4E.Size = New System.Drawing.Size(98, 20)
        Me.txtR4E.TabIndex = 2
        '
        'chkR4
        '
        Me.chkR4.AutoSize = True
        Me.chkR4.Location = New System.Drawing.Point(11, 21)
        Me.chkR4.Name = "chkR4"
        Me.chkR4.Size = New System.Drawing.Size(15, 14)
        Me.chkR4.TabIndex = 0
        Me.chkR4.TabStop = False
        Me.chkR4.UseVisualStyleBackColor = True
        '
        'txtR4O
        '
        Me.txtR4O.Location = New System.Drawing.Point(32, 18)
        Me.txtR4O.Name = "txtR4O"
        Me.txtR4O.Size = New System.Drawing.Size(98, 20)
        Me.txtR4O.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Location = New System.Drawing.Point(43, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(101, 13)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "Offset"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(350, 19)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(68, 13)
        Me.Label4.TabIndex = 24
        Me.Label4.Text = "Block at End"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(258, 589)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(75, 30)
        Me.cmdHelp.TabIndex = 16
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(179, 589)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(73, 30)
        Me.cmdCancel.TabIndex = 15
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOk
        '
        Me.cmdOk.DialogResult = System.Windows.Forms.DialogResult.None
        Me.cmdOk.Location = New System.Drawing.Point(99, 588)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(74, 31)
        Me.cmdOk.TabIndex = 14
        Me.cmdOk.Text = "&Ok"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdAll
        '
        Me.cmdAll.Location = New System.Drawing.Point(14, 554)
        Me.cmdAll.Name = "cmdAll"
        Me.cmdAll.Size = New System.Drawing.Size(76, 24)
        Me.cmdAll.TabIndex = 9
        Me.cmdAll.Text = "Check All"
        Me.cmdAll.UseVisualStyleBackColor = True
        '
        'cmdUnAll
        '
        Me.cmdUnAll.Location = New System.Drawing.Point(96, 554)
        Me.cmdUnAll.Name = "cmdUnAll"
        Me.cmdUnAll.Size = New System.Drawing.Size(76, 24)
        Me.cmdUnAll.TabIndex = 10
        Me.cmdUnAll.Text = "Uncheck All"
        Me.cmdUnAll.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(281, 554)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(64, 24)
        Me.cmdSave.TabIndex = 12
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdRead
        '
        Me.cmdRead.Location = New System.Drawing.Point(350, 554)
        Me.cmdRead.Name = "cmdRead"
        Me.cmdRead.Size = New System.Drawing.Size(64, 24)
        Me.cmdRead.TabIndex = 13
        Me.cmdRead.Text = "Read"
        Me.cmdRead.UseVisualStyleBackColor = True
        '
        'cmdMirror
        '
        Me.cmdMirror.Location = New System.Drawing.Point(176, 554)
        Me.cmdMirror.Name = "cmdMirror"
        Me.cmdMirror.Size = New System.Drawing.Size(76, 24)
        Me.cmdMirror.TabIndex = 11
        Me.cmdMirror.Text = "Mirror"
        Me.ToolTip1.SetToolTip(Me.cmdMirror, "This will copy the Rigth data ti the Left")
        Me.cmdMirror.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(151, 19)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(101, 13)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Elev Diff"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(251, 19)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(101, 13)
        Me.Label3.TabIndex = 23
        Me.Label3.Text = "Layer"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frm3dPline
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(431, 630)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.GroupBox8)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.gbCL)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdAll)
        Me.Controls.Add(Me.cmdUnAll)
        Me.Controls.Add(Me.cmdMirror)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdRead)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frm3dPline"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Multiple 3D Polyline"
        Me.gbCL.ResumeLayout(False)
        Me.gbCL.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtCLO As System.Windows.Forms.TextBox
    Friend WithEvents gbCL As System.Windows.Forms.GroupBox
    Friend WithEvents chkCL As System.Windows.Forms.CheckBox
    Friend WithEvents txtCLL As System.Windows.Forms.TextBox
    Friend WithEvents txtCLE As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents gbnPickL As System.Windows.Forms.Button
    Friend WithEvents chkL1B As CheckBox
    Friend WithEvents txtL1L As TextBox
    Friend WithEvents txtL1E As TextBox
    Friend WithEvents chkL1 As CheckBox
    Friend WithEvents txtL1O As TextBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents gbnPickL2 As Button
    Friend WithEvents chkL2B As CheckBox
    Friend WithEvents txtL2L As TextBox
    Friend WithEvents txtL2E As TextBox
    Friend WithEvents chkL2 As CheckBox
    Friend WithEvents txtL2O As TextBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents chkL3B As CheckBox
    Friend WithEvents txtL3L As TextBox
    Friend WithEvents txtL3E As TextBox
    Friend WithEvents chkL3 As CheckBox
    Friend WithEvents txtL3O As TextBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents chkL4B As CheckBox
    Friend WithEvents txtL4L As TextBox
    Friend WithEvents txtL4E As TextBox
    Friend WithEvents chkL4 As CheckBox
    Friend WithEvents txtL4O As TextBox
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents gbnPickR As Button
    Friend WithEvents chkR1B As CheckBox
    Friend WithEvents txtR1L As TextBox
    Friend WithEvents txtR1E As TextBox
    Friend WithEvents chkR1 As CheckBox
    Friend WithEvents txtR1O As TextBox
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents gbnPickR2 As Button
    Friend WithEvents chkR2B As CheckBox
    Friend WithEvents txtR2L As TextBox
    Friend WithEvents txtR2E As TextBox
    Friend WithEvents chkR2 As CheckBox
    Friend WithEvents txtR2O As TextBox
    Friend WithEvents GroupBox7 As GroupBox
    Friend WithEvents chkR3B As CheckBox
    Friend WithEvents txtR3L As TextBox
    Friend WithEvents txtR3E As TextBox
    Friend WithEvents chkR3 As CheckBox
    Friend WithEvents txtR3O As TextBox
    Friend WithEvents GroupBox8 As GroupBox
    Friend WithEvents chkR4B As CheckBox
    Friend WithEvents txtR4L As TextBox
    Friend WithEvents txtR4E As TextBox
    Friend WithEvents chkR4 As CheckBox
    Friend WithEvents txtR4O As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents cmdHelp As Button
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cmdOk As Button
    Friend WithEvents cmdAll As Button
    Friend WithEvents cmdUnAll As Button
    Friend WithEvents cmdSave As Button
    Friend WithEvents cmdRead As Button
    Friend WithEvents cmdMirror As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents imgIcons As ImageList
End Class
