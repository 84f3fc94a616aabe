<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLotLineDesignerOld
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
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.clPointStyle = New System.Windows.Forms.ComboBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.rearpropertygrade = New System.Windows.Forms.TextBox
        Me.gutterpointlabelstyle = New System.Windows.Forms.ComboBox
        Me.topofcurbpointlabelstyle = New System.Windows.Forms.ComboBox
        Me.frontofhousepointlabelstyle = New System.Windows.Forms.ComboBox
        Me.swalepointlabelstyle = New System.Windows.Forms.ComboBox
        Me.backofhousepointlabelstyle = New System.Windows.Forms.ComboBox
        Me.rearpropertydelta = New System.Windows.Forms.TextBox
        Me.swalegrade = New System.Windows.Forms.TextBox
        Me.swaledelta = New System.Windows.Forms.TextBox
        Me.backofhousegrade = New System.Windows.Forms.TextBox
        Me.clroadpointlabelstyle = New System.Windows.Forms.ComboBox
        Me.backofhousedelta = New System.Windows.Forms.TextBox
        Me.frontofhousegrade = New System.Windows.Forms.TextBox
        Me.frontofhousedelta = New System.Windows.Forms.TextBox
        Me.frontpropertygrade = New System.Windows.Forms.TextBox
        Me.frontpropertydelta = New System.Windows.Forms.TextBox
        Me.topofcurbgrade = New System.Windows.Forms.TextBox
        Me.topofcurbdelta = New System.Windows.Forms.TextBox
        Me.guttergrade = New System.Windows.Forms.TextBox
        Me.gutterdelta = New System.Windows.Forms.TextBox
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.rearpropertyelevationedit = New System.Windows.Forms.CheckBox
        Me.rearpropertyoffset = New System.Windows.Forms.Label
        Me.rearpropertyabsolute = New System.Windows.Forms.Label
        Me.rearpropertydescription = New System.Windows.Forms.TextBox
        Me.rearpropertyelevation = New System.Windows.Forms.TextBox
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.swaleabsolute = New System.Windows.Forms.Label
        Me.swaleperpendicular = New System.Windows.Forms.RadioButton
        Me.swaleparallel = New System.Windows.Forms.RadioButton
        Me.swaledescription = New System.Windows.Forms.TextBox
        Me.swaleelevation = New System.Windows.Forms.TextBox
        Me.swaleoffset = New System.Windows.Forms.TextBox
        Me.swaleinsert = New System.Windows.Forms.CheckBox
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.backofhouseabsolute = New System.Windows.Forms.Label
        Me.backofhouseperpendicular = New System.Windows.Forms.RadioButton
        Me.backofhouseparallel = New System.Windows.Forms.RadioButton
        Me.backofhousedescription = New System.Windows.Forms.TextBox
        Me.backofhouseelevation = New System.Windows.Forms.TextBox
        Me.backofhouseoffset = New System.Windows.Forms.TextBox
        Me.backofhouseinsert = New System.Windows.Forms.CheckBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.frontofhouseabsolute = New System.Windows.Forms.Label
        Me.frontofhouseperpendicular = New System.Windows.Forms.RadioButton
        Me.frontofhouseparallel = New System.Windows.Forms.RadioButton
        Me.frontofhousedescription = New System.Windows.Forms.TextBox
        Me.frontofhouseelevation = New System.Windows.Forms.TextBox
        Me.frontofhouseoffset = New System.Windows.Forms.TextBox
        Me.frontofhouseinsert = New System.Windows.Forms.CheckBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.frontpropertyabsolute = New System.Windows.Forms.Label
        Me.frontpropertyoffset = New System.Windows.Forms.Label
        Me.frontpropertyelevation = New System.Windows.Forms.TextBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.topofcurbabsolute = New System.Windows.Forms.Label
        Me.topofcurbperpendicular = New System.Windows.Forms.RadioButton
        Me.topofcurbparallel = New System.Windows.Forms.RadioButton
        Me.topofcurbdescription = New System.Windows.Forms.TextBox
        Me.topofcurbelevation = New System.Windows.Forms.TextBox
        Me.topofcurboffset = New System.Windows.Forms.TextBox
        Me.topofcurbinsert = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.gutterabsolute = New System.Windows.Forms.Label
        Me.gutterperpendicular = New System.Windows.Forms.RadioButton
        Me.gutterparallel = New System.Windows.Forms.RadioButton
        Me.gutterdescription = New System.Windows.Forms.TextBox
        Me.gutterelevation = New System.Windows.Forms.TextBox
        Me.gutteroffset = New System.Windows.Forms.TextBox
        Me.gutterinsert = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.clroadoffset = New System.Windows.Forms.Label
        Me.clroadelevation = New System.Windows.Forms.Label
        Me.clroadabsolute = New System.Windows.Forms.Label
        Me.clroadperpendicular = New System.Windows.Forms.RadioButton
        Me.clroadparallel = New System.Windows.Forms.RadioButton
        Me.clroaddescription = New System.Windows.Forms.TextBox
        Me.clroadinsert = New System.Windows.Forms.CheckBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.cmdLoad = New System.Windows.Forms.Button
        Me.cmdSave = New System.Windows.Forms.Button
        Me.cmdOk = New System.Windows.Forms.Button
        Me.cmdSkip = New System.Windows.Forms.Button
        Me.cmdExit = New System.Windows.Forms.Button
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(929, 310)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.clPointStyle)
        Me.TabPage1.Controls.Add(Me.Label10)
        Me.TabPage1.Controls.Add(Me.rearpropertygrade)
        Me.TabPage1.Controls.Add(Me.gutterpointlabelstyle)
        Me.TabPage1.Controls.Add(Me.topofcurbpointlabelstyle)
        Me.TabPage1.Controls.Add(Me.frontofhousepointlabelstyle)
        Me.TabPage1.Controls.Add(Me.swalepointlabelstyle)
        Me.TabPage1.Controls.Add(Me.backofhousepointlabelstyle)
        Me.TabPage1.Controls.Add(Me.rearpropertydelta)
        Me.TabPage1.Controls.Add(Me.swalegrade)
        Me.TabPage1.Controls.Add(Me.swaledelta)
        Me.TabPage1.Controls.Add(Me.backofhousegrade)
        Me.TabPage1.Controls.Add(Me.clroadpointlabelstyle)
        Me.TabPage1.Controls.Add(Me.backofhousedelta)
        Me.TabPage1.Controls.Add(Me.frontofhousegrade)
        Me.TabPage1.Controls.Add(Me.frontofhousedelta)
        Me.TabPage1.Controls.Add(Me.frontpropertygrade)
        Me.TabPage1.Controls.Add(Me.frontpropertydelta)
        Me.TabPage1.Controls.Add(Me.topofcurbgrade)
        Me.TabPage1.Controls.Add(Me.topofcurbdelta)
        Me.TabPage1.Controls.Add(Me.guttergrade)
        Me.TabPage1.Controls.Add(Me.gutterdelta)
        Me.TabPage1.Controls.Add(Me.GroupBox8)
        Me.TabPage1.Controls.Add(Me.GroupBox7)
        Me.TabPage1.Controls.Add(Me.GroupBox6)
        Me.TabPage1.Controls.Add(Me.GroupBox5)
        Me.TabPage1.Controls.Add(Me.GroupBox4)
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(921, 284)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Main"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'clPointStyle
        '
        Me.clPointStyle.FormattingEnabled = True
        Me.clPointStyle.Location = New System.Drawing.Point(133, 250)
        Me.clPointStyle.Name = "clPointStyle"
        Me.clPointStyle.Size = New System.Drawing.Size(87, 21)
        Me.clPointStyle.TabIndex = 39
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(66, 253)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(57, 13)
        Me.Label10.TabIndex = 38
        Me.Label10.Text = "Point Style"
        '
        'rearpropertygrade
        '
        Me.rearpropertygrade.Location = New System.Drawing.Point(787, 92)
        Me.rearpropertygrade.Name = "rearpropertygrade"
        Me.rearpropertygrade.Size = New System.Drawing.Size(64, 20)
        Me.rearpropertygrade.TabIndex = 37
        '
        'gutterpointlabelstyle
        '
        Me.gutterpointlabelstyle.FormattingEnabled = True
        Me.gutterpointlabelstyle.Location = New System.Drawing.Point(226, 226)
        Me.gutterpointlabelstyle.Name = "gutterpointlabelstyle"
        Me.gutterpointlabelstyle.Size = New System.Drawing.Size(87, 21)
        Me.gutterpointlabelstyle.TabIndex = 6
        '
        'topofcurbpointlabelstyle
        '
        Me.topofcurbpointlabelstyle.FormattingEnabled = True
        Me.topofcurbpointlabelstyle.Location = New System.Drawing.Point(323, 226)
        Me.topofcurbpointlabelstyle.Name = "topofcurbpointlabelstyle"
        Me.topofcurbpointlabelstyle.Size = New System.Drawing.Size(87, 21)
        Me.topofcurbpointlabelstyle.TabIndex = 6
        '
        'frontofhousepointlabelstyle
        '
        Me.frontofhousepointlabelstyle.FormattingEnabled = True
        Me.frontofhousepointlabelstyle.Location = New System.Drawing.Point(513, 226)
        Me.frontofhousepointlabelstyle.Name = "frontofhousepointlabelstyle"
        Me.frontofhousepointlabelstyle.Size = New System.Drawing.Size(87, 21)
        Me.frontofhousepointlabelstyle.TabIndex = 6
        '
        'swalepointlabelstyle
        '
        Me.swalepointlabelstyle.FormattingEnabled = True
        Me.swalepointlabelstyle.Location = New System.Drawing.Point(708, 226)
        Me.swalepointlabelstyle.Name = "swalepointlabelstyle"
        Me.swalepointlabelstyle.Size = New System.Drawing.Size(87, 21)
        Me.swalepointlabelstyle.TabIndex = 6
        '
        'backofhousepointlabelstyle
        '
        Me.backofhousepointlabelstyle.FormattingEnabled = True
        Me.backofhousepointlabelstyle.Location = New System.Drawing.Point(608, 226)
        Me.backofhousepointlabelstyle.Name = "backofhousepointlabelstyle"
        Me.backofhousepointlabelstyle.Size = New System.Drawing.Size(87, 21)
        Me.backofhousepointlabelstyle.TabIndex = 6
        '
        'rearpropertydelta
        '
        Me.rearpropertydelta.Location = New System.Drawing.Point(787, 70)
        Me.rearpropertydelta.Name = "rearpropertydelta"
        Me.rearpropertydelta.Size = New System.Drawing.Size(64, 20)
        Me.rearpropertydelta.TabIndex = 36
        '
        'swalegrade
        '
        Me.swalegrade.Location = New System.Drawing.Point(687, 92)
        Me.swalegrade.Name = "swalegrade"
        Me.swalegrade.Size = New System.Drawing.Size(64, 20)
        Me.swalegrade.TabIndex = 35
        '
        'swaledelta
        '
        Me.swaledelta.Location = New System.Drawing.Point(687, 70)
        Me.swaledelta.Name = "swaledelta"
        Me.swaledelta.Size = New System.Drawing.Size(64, 20)
        Me.swaledelta.TabIndex = 34
        '
        'backofhousegrade
        '
        Me.backofhousegrade.Location = New System.Drawing.Point(591, 92)
        Me.backofhousegrade.Name = "backofhousegrade"
        Me.backofhousegrade.Size = New System.Drawing.Size(64, 20)
        Me.backofhousegrade.TabIndex = 33
        '
        'clroadpointlabelstyle
        '
        Me.clroadpointlabelstyle.FormattingEnabled = True
        Me.clroadpointlabelstyle.Location = New System.Drawing.Point(133, 226)
        Me.clroadpointlabelstyle.Name = "clroadpointlabelstyle"
        Me.clroadpointlabelstyle.Size = New System.Drawing.Size(87, 21)
        Me.clroadpointlabelstyle.TabIndex = 7
        '
        'backofhousedelta
        '
        Me.backofhousedelta.Location = New System.Drawing.Point(591, 70)
        Me.backofhousedelta.Name = "backofhousedelta"
        Me.backofhousedelta.Size = New System.Drawing.Size(64, 20)
        Me.backofhousedelta.TabIndex = 32
        '
        'frontofhousegrade
        '
        Me.frontofhousegrade.Location = New System.Drawing.Point(498, 92)
        Me.frontofhousegrade.Name = "frontofhousegrade"
        Me.frontofhousegrade.Size = New System.Drawing.Size(64, 20)
        Me.frontofhousegrade.TabIndex = 31
        '
        'frontofhousedelta
        '
        Me.frontofhousedelta.Location = New System.Drawing.Point(498, 70)
        Me.frontofhousedelta.Name = "frontofhousedelta"
        Me.frontofhousedelta.Size = New System.Drawing.Size(64, 20)
        Me.frontofhousedelta.TabIndex = 30
        '
        'frontpropertygrade
        '
        Me.frontpropertygrade.Location = New System.Drawing.Point(401, 92)
        Me.frontpropertygrade.Name = "frontpropertygrade"
        Me.frontpropertygrade.Size = New System.Drawing.Size(64, 20)
        Me.frontpropertygrade.TabIndex = 29
        '
        'frontpropertydelta
        '
        Me.frontpropertydelta.Location = New System.Drawing.Point(401, 70)
        Me.frontpropertydelta.Name = "frontpropertydelta"
        Me.frontpropertydelta.Size = New System.Drawing.Size(64, 20)
        Me.frontpropertydelta.TabIndex = 28
        '
        'topofcurbgrade
        '
        Me.topofcurbgrade.Location = New System.Drawing.Point(306, 92)
        Me.topofcurbgrade.Name = "topofcurbgrade"
        Me.topofcurbgrade.Size = New System.Drawing.Size(64, 20)
        Me.topofcurbgrade.TabIndex = 27
        '
        'topofcurbdelta
        '
        Me.topofcurbdelta.Location = New System.Drawing.Point(306, 70)
        Me.topofcurbdelta.Name = "topofcurbdelta"
        Me.topofcurbdelta.Size = New System.Drawing.Size(64, 20)
        Me.topofcurbdelta.TabIndex = 26
        '
        'guttergrade
        '
        Me.guttergrade.Location = New System.Drawing.Point(212, 92)
        Me.guttergrade.Name = "guttergrade"
        Me.guttergrade.Size = New System.Drawing.Size(64, 20)
        Me.guttergrade.TabIndex = 25
        '
        'gutterdelta
        '
        Me.gutterdelta.Location = New System.Drawing.Point(212, 70)
        Me.gutterdelta.Name = "gutterdelta"
        Me.gutterdelta.Size = New System.Drawing.Size(64, 20)
        Me.gutterdelta.TabIndex = 24
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.rearpropertyelevationedit)
        Me.GroupBox8.Controls.Add(Me.rearpropertyoffset)
        Me.GroupBox8.Controls.Add(Me.rearpropertyabsolute)
        Me.GroupBox8.Controls.Add(Me.rearpropertydescription)
        Me.GroupBox8.Controls.Add(Me.rearpropertyelevation)
        Me.GroupBox8.Location = New System.Drawing.Point(804, 9)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(94, 213)
        Me.GroupBox8.TabIndex = 16
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Rear Property"
        '
        'rearpropertyelevationedit
        '
        Me.rearpropertyelevationedit.AutoSize = True
        Me.rearpropertyelevationedit.Location = New System.Drawing.Point(56, 87)
        Me.rearpropertyelevationedit.Name = "rearpropertyelevationedit"
        Me.rearpropertyelevationedit.Size = New System.Drawing.Size(44, 17)
        Me.rearpropertyelevationedit.TabIndex = 17
        Me.rearpropertyelevationedit.Text = "Edit"
        Me.rearpropertyelevationedit.UseVisualStyleBackColor = True
        '
        'rearpropertyoffset
        '
        Me.rearpropertyoffset.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.rearpropertyoffset.Location = New System.Drawing.Point(4, 38)
        Me.rearpropertyoffset.Name = "rearpropertyoffset"
        Me.rearpropertyoffset.Size = New System.Drawing.Size(80, 19)
        Me.rearpropertyoffset.TabIndex = 18
        '
        'rearpropertyabsolute
        '
        Me.rearpropertyabsolute.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rearpropertyabsolute.Location = New System.Drawing.Point(4, 188)
        Me.rearpropertyabsolute.Name = "rearpropertyabsolute"
        Me.rearpropertyabsolute.Size = New System.Drawing.Size(84, 20)
        Me.rearpropertyabsolute.TabIndex = 17
        '
        'rearpropertydescription
        '
        Me.rearpropertydescription.Location = New System.Drawing.Point(4, 132)
        Me.rearpropertydescription.Name = "rearpropertydescription"
        Me.rearpropertydescription.Size = New System.Drawing.Size(84, 20)
        Me.rearpropertydescription.TabIndex = 3
        Me.rearpropertydescription.Visible = False
        '
        'rearpropertyelevation
        '
        Me.rearpropertyelevation.Enabled = False
        Me.rearpropertyelevation.Location = New System.Drawing.Point(4, 107)
        Me.rearpropertyelevation.Name = "rearpropertyelevation"
        Me.rearpropertyelevation.Size = New System.Drawing.Size(84, 20)
        Me.rearpropertyelevation.TabIndex = 2
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.swaleabsolute)
        Me.GroupBox7.Controls.Add(Me.swaleperpendicular)
        Me.GroupBox7.Controls.Add(Me.swaleparallel)
        Me.GroupBox7.Controls.Add(Me.swaledescription)
        Me.GroupBox7.Controls.Add(Me.swaleelevation)
        Me.GroupBox7.Controls.Add(Me.swaleoffset)
        Me.GroupBox7.Controls.Add(Me.swaleinsert)
        Me.GroupBox7.Location = New System.Drawing.Point(704, 9)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(94, 213)
        Me.GroupBox7.TabIndex = 15
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Swale"
        '
        'swaleabsolute
        '
        Me.swaleabsolute.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.swaleabsolute.Location = New System.Drawing.Point(4, 188)
        Me.swaleabsolute.Name = "swaleabsolute"
        Me.swaleabsolute.Size = New System.Drawing.Size(84, 20)
        Me.swaleabsolute.TabIndex = 16
        '
        'swaleperpendicular
        '
        Me.swaleperpendicular.AutoSize = True
        Me.swaleperpendicular.Location = New System.Drawing.Point(35, 171)
        Me.swaleperpendicular.Name = "swaleperpendicular"
        Me.swaleperpendicular.Size = New System.Drawing.Size(14, 13)
        Me.swaleperpendicular.TabIndex = 5
        Me.swaleperpendicular.UseVisualStyleBackColor = True
        '
        'swaleparallel
        '
        Me.swaleparallel.AutoSize = True
        Me.swaleparallel.Checked = True
        Me.swaleparallel.Location = New System.Drawing.Point(35, 156)
        Me.swaleparallel.Name = "swaleparallel"
        Me.swaleparallel.Size = New System.Drawing.Size(14, 13)
        Me.swaleparallel.TabIndex = 4
        Me.swaleparallel.TabStop = True
        Me.swaleparallel.UseVisualStyleBackColor = True
        '
        'swaledescription
        '
        Me.swaledescription.Location = New System.Drawing.Point(4, 132)
        Me.swaledescription.Name = "swaledescription"
        Me.swaledescription.Size = New System.Drawing.Size(84, 20)
        Me.swaledescription.TabIndex = 3
        '
        'swaleelevation
        '
        Me.swaleelevation.Location = New System.Drawing.Point(4, 107)
        Me.swaleelevation.Name = "swaleelevation"
        Me.swaleelevation.Size = New System.Drawing.Size(84, 20)
        Me.swaleelevation.TabIndex = 2
        '
        'swaleoffset
        '
        Me.swaleoffset.Location = New System.Drawing.Point(4, 38)
        Me.swaleoffset.Name = "swaleoffset"
        Me.swaleoffset.Size = New System.Drawing.Size(84, 20)
        Me.swaleoffset.TabIndex = 1
        '
        'swaleinsert
        '
        Me.swaleinsert.AutoSize = True
        Me.swaleinsert.Checked = True
        Me.swaleinsert.CheckState = System.Windows.Forms.CheckState.Checked
        Me.swaleinsert.Location = New System.Drawing.Point(32, 19)
        Me.swaleinsert.Name = "swaleinsert"
        Me.swaleinsert.Size = New System.Drawing.Size(15, 14)
        Me.swaleinsert.TabIndex = 0
        Me.swaleinsert.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.backofhouseabsolute)
        Me.GroupBox6.Controls.Add(Me.backofhouseperpendicular)
        Me.GroupBox6.Controls.Add(Me.backofhouseparallel)
        Me.GroupBox6.Controls.Add(Me.backofhousedescription)
        Me.GroupBox6.Controls.Add(Me.backofhouseelevation)
        Me.GroupBox6.Controls.Add(Me.backofhouseoffset)
        Me.GroupBox6.Controls.Add(Me.backofhouseinsert)
        Me.GroupBox6.Location = New System.Drawing.Point(604, 9)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(94, 213)
        Me.GroupBox6.TabIndex = 14
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Back of House"
        '
        'backofhouseabsolute
        '
        Me.backofhouseabsolute.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.backofhouseabsolute.Location = New System.Drawing.Point(4, 188)
        Me.backofhouseabsolute.Name = "backofhouseabsolute"
        Me.backofhouseabsolute.Size = New System.Drawing.Size(84, 20)
        Me.backofhouseabsolute.TabIndex = 15
        '
        'backofhouseperpendicular
        '
        Me.backofhouseperpendicular.AutoSize = True
        Me.backofhouseperpendicular.Location = New System.Drawing.Point(35, 171)
        Me.backofhouseperpendicular.Name = "backofhouseperpendicular"
        Me.backofhouseperpendicular.Size = New System.Drawing.Size(14, 13)
        Me.backofhouseperpendicular.TabIndex = 5
        Me.backofhouseperpendicular.UseVisualStyleBackColor = True
        '
        'backofhouseparallel
        '
        Me.backofhouseparallel.AutoSize = True
        Me.backofhouseparallel.Checked = True
        Me.backofhouseparallel.Location = New System.Drawing.Point(35, 156)
        Me.backofhouseparallel.Name = "backofhouseparallel"
        Me.backofhouseparallel.Size = New System.Drawing.Size(14, 13)
        Me.backofhouseparallel.TabIndex = 4
        Me.backofhouseparallel.TabStop = True
        Me.backofhouseparallel.UseVisualStyleBackColor = True
        '
        'backofhousedescription
        '
        Me.backofhousedescription.Location = New System.Drawing.Point(4, 132)
        Me.backofhousedescription.Name = "backofhousedescription"
        Me.backofhousedescription.Size = New System.Drawing.Size(84, 20)
        Me.backofhousedescription.TabIndex = 3
        '
        'backofhouseelevation
        '
        Me.backofhouseelevation.Location = New System.Drawing.Point(4, 107)
        Me.backofhouseelevation.Name = "backofhouseelevation"
        Me.backofhouseelevation.Size = New System.Drawing.Size(84, 20)
        Me.backofhouseelevation.TabIndex = 2
        '
        'backofhouseoffset
        '
        Me.backofhouseoffset.Location = New System.Drawing.Point(4, 38)
        Me.backofhouseoffset.Name = "backofhouseoffset"
        Me.backofhouseoffset.Size = New System.Drawing.Size(84, 20)
        Me.backofhouseoffset.TabIndex = 1
        '
        'backofhouseinsert
        '
        Me.backofhouseinsert.AutoSize = True
        Me.backofhouseinsert.Checked = True
        Me.backofhouseinsert.CheckState = System.Windows.Forms.CheckState.Checked
        Me.backofhouseinsert.Location = New System.Drawing.Point(32, 19)
        Me.backofhouseinsert.Name = "backofhouseinsert"
        Me.backofhouseinsert.Size = New System.Drawing.Size(15, 14)
        Me.backofhouseinsert.TabIndex = 0
        Me.backofhouseinsert.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.frontofhouseabsolute)
        Me.GroupBox5.Controls.Add(Me.frontofhouseperpendicular)
        Me.GroupBox5.Controls.Add(Me.frontofhouseparallel)
        Me.GroupBox5.Controls.Add(Me.frontofhousedescription)
        Me.GroupBox5.Controls.Add(Me.frontofhouseelevation)
        Me.GroupBox5.Controls.Add(Me.frontofhouseoffset)
        Me.GroupBox5.Controls.Add(Me.frontofhouseinsert)
        Me.GroupBox5.Location = New System.Drawing.Point(509, 9)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(94, 213)
        Me.GroupBox5.TabIndex = 13
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Front of House"
        '
        'frontofhouseabsolute
        '
        Me.frontofhouseabsolute.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.frontofhouseabsolute.Location = New System.Drawing.Point(4, 188)
        Me.frontofhouseabsolute.Name = "frontofhouseabsolute"
        Me.frontofhouseabsolute.Size = New System.Drawing.Size(84, 20)
        Me.frontofhouseabsolute.TabIndex = 14
        '
        'frontofhouseperpendicular
        '
        Me.frontofhouseperpendicular.AutoSize = True
        Me.frontofhouseperpendicular.Location = New System.Drawing.Point(35, 171)
        Me.frontofhouseperpendicular.Name = "frontofhouseperpendicular"
        Me.frontofhouseperpendicular.Size = New System.Drawing.Size(14, 13)
        Me.frontofhouseperpendicular.TabIndex = 5
        Me.frontofhouseperpendicular.UseVisualStyleBackColor = True
        '
        'frontofhouseparallel
        '
        Me.frontofhouseparallel.AutoSize = True
        Me.frontofhouseparallel.Checked = True
        Me.frontofhouseparallel.Location = New System.Drawing.Point(35, 156)
        Me.frontofhouseparallel.Name = "frontofhouseparallel"
        Me.frontofhouseparallel.Size = New System.Drawing.Size(14, 13)
        Me.frontofhouseparallel.TabIndex = 4
        Me.frontofhouseparallel.TabStop = True
        Me.frontofhouseparallel.UseVisualStyleBackColor = True
        '
        'frontofhousedescription
        '
        Me.frontofhousedescription.Location = New System.Drawing.Point(4, 132)
        Me.frontofhousedescription.Name = "frontofhousedescription"
        Me.frontofhousedescription.Size = New System.Drawing.Size(84, 20)
        Me.frontofhousedescription.TabIndex = 3
        '
        'frontofhouseelevation
        '
        Me.frontofhouseelevation.Location = New System.Drawing.Point(4, 107)
        Me.frontofhouseelevation.Name = "frontofhouseelevation"
        Me.frontofhouseelevation.Size = New System.Drawing.Size(84, 20)
        Me.frontofhouseelevation.TabIndex = 2
        '
        'frontofhouseoffset
        '
        Me.frontofhouseoffset.Location = New System.Drawing.Point(4, 38)
        Me.frontofhouseoffset.Name = "frontofhouseoffset"
        Me.frontofhouseoffset.Size = New System.Drawing.Size(84, 20)
        Me.frontofhouseoffset.TabIndex = 1
        '
        'frontofhouseinsert
        '
        Me.frontofhouseinsert.AutoSize = True
        Me.frontofhouseinsert.Checked = True
        Me.frontofhouseinsert.CheckState = System.Windows.Forms.CheckState.Checked
        Me.frontofhouseinsert.Location = New System.Drawing.Point(32, 19)
        Me.frontofhouseinsert.Name = "frontofhouseinsert"
        Me.frontofhouseinsert.Size = New System.Drawing.Size(15, 14)
        Me.frontofhouseinsert.TabIndex = 0
        Me.frontofhouseinsert.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.frontpropertyabsolute)
        Me.GroupBox4.Controls.Add(Me.frontpropertyoffset)
        Me.GroupBox4.Controls.Add(Me.frontpropertyelevation)
        Me.GroupBox4.Location = New System.Drawing.Point(414, 9)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(94, 213)
        Me.GroupBox4.TabIndex = 12
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Front Property"
        '
        'frontpropertyabsolute
        '
        Me.frontpropertyabsolute.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.frontpropertyabsolute.Location = New System.Drawing.Point(4, 188)
        Me.frontpropertyabsolute.Name = "frontpropertyabsolute"
        Me.frontpropertyabsolute.Size = New System.Drawing.Size(84, 20)
        Me.frontpropertyabsolute.TabIndex = 13
        '
        'frontpropertyoffset
        '
        Me.frontpropertyoffset.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.frontpropertyoffset.Location = New System.Drawing.Point(6, 38)
        Me.frontpropertyoffset.Name = "frontpropertyoffset"
        Me.frontpropertyoffset.Size = New System.Drawing.Size(80, 19)
        Me.frontpropertyoffset.TabIndex = 7
        '
        'frontpropertyelevation
        '
        Me.frontpropertyelevation.Location = New System.Drawing.Point(4, 107)
        Me.frontpropertyelevation.Name = "frontpropertyelevation"
        Me.frontpropertyelevation.Size = New System.Drawing.Size(84, 20)
        Me.frontpropertyelevation.TabIndex = 2
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.topofcurbabsolute)
        Me.GroupBox3.Controls.Add(Me.topofcurbperpendicular)
        Me.GroupBox3.Controls.Add(Me.topofcurbparallel)
        Me.GroupBox3.Controls.Add(Me.topofcurbdescription)
        Me.GroupBox3.Controls.Add(Me.topofcurbelevation)
        Me.GroupBox3.Controls.Add(Me.topofcurboffset)
        Me.GroupBox3.Controls.Add(Me.topofcurbinsert)
        Me.GroupBox3.Location = New System.Drawing.Point(319, 9)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(94, 213)
        Me.GroupBox3.TabIndex = 11
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Top of Curb"
        '
        'topofcurbabsolute
        '
        Me.topofcurbabsolute.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.topofcurbabsolute.Location = New System.Drawing.Point(4, 188)
        Me.topofcurbabsolute.Name = "topofcurbabsolute"
        Me.topofcurbabsolute.Size = New System.Drawing.Size(84, 20)
        Me.topofcurbabsolute.TabIndex = 12
        '
        'topofcurbperpendicular
        '
        Me.topofcurbperpendicular.AutoSize = True
        Me.topofcurbperpendicular.Location = New System.Drawing.Point(35, 171)
        Me.topofcurbperpendicular.Name = "topofcurbperpendicular"
        Me.topofcurbperpendicular.Size = New System.Drawing.Size(14, 13)
        Me.topofcurbperpendicular.TabIndex = 5
        Me.topofcurbperpendicular.UseVisualStyleBackColor = True
        '
        'topofcurbparallel
        '
        Me.topofcurbparallel.AutoSize = True
        Me.topofcurbparallel.Checked = True
        Me.topofcurbparallel.Location = New System.Drawing.Point(35, 156)
        Me.topofcurbparallel.Name = "topofcurbparallel"
        Me.topofcurbparallel.Size = New System.Drawing.Size(14, 13)
        Me.topofcurbparallel.TabIndex = 4
        Me.topofcurbparallel.TabStop = True
        Me.topofcurbparallel.UseVisualStyleBackColor = True
        '
        'topofcurbdescription
        '
        Me.topofcurbdescription.Location = New System.Drawing.Point(4, 132)
        Me.topofcurbdescription.Name = "topofcurbdescription"
        Me.topofcurbdescription.Size = New System.Drawing.Size(84, 20)
        Me.topofcurbdescription.TabIndex = 3
        '
        'topofcurbelevation
        '
        Me.topofcurbelevation.Location = New System.Drawing.Point(4, 107)
        Me.topofcurbelevation.Name = "topofcurbelevation"
        Me.topofcurbelevation.Size = New System.Drawing.Size(84, 20)
        Me.topofcurbelevation.TabIndex = 2
        '
        'topofcurboffset
        '
        Me.topofcurboffset.Location = New System.Drawing.Point(4, 38)
        Me.topofcurboffset.Name = "topofcurboffset"
        Me.topofcurboffset.Size = New System.Drawing.Size(84, 20)
        Me.topofcurboffset.TabIndex = 1
        '
        'topofcurbinsert
        '
        Me.topofcurbinsert.AutoSize = True
        Me.topofcurbinsert.Checked = True
        Me.topofcurbinsert.CheckState = System.Windows.Forms.CheckState.Checked
        Me.topofcurbinsert.Location = New System.Drawing.Point(32, 19)
        Me.topofcurbinsert.Name = "topofcurbinsert"
        Me.topofcurbinsert.Size = New System.Drawing.Size(15, 14)
        Me.topofcurbinsert.TabIndex = 0
        Me.topofcurbinsert.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.gutterabsolute)
        Me.GroupBox2.Controls.Add(Me.gutterperpendicular)
        Me.GroupBox2.Controls.Add(Me.gutterparallel)
        Me.GroupBox2.Controls.Add(Me.gutterdescription)
        Me.GroupBox2.Controls.Add(Me.gutterelevation)
        Me.GroupBox2.Controls.Add(Me.gutteroffset)
        Me.GroupBox2.Controls.Add(Me.gutterinsert)
        Me.GroupBox2.Location = New System.Drawing.Point(224, 9)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(94, 213)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Gutter"
        '
        'gutterabsolute
        '
        Me.gutterabsolute.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.gutterabsolute.Location = New System.Drawing.Point(4, 188)
        Me.gutterabsolute.Name = "gutterabsolute"
        Me.gutterabsolute.Size = New System.Drawing.Size(84, 20)
        Me.gutterabsolute.TabIndex = 11
        '
        'gutterperpendicular
        '
        Me.gutterperpendicular.AutoSize = True
        Me.gutterperpendicular.Location = New System.Drawing.Point(35, 171)
        Me.gutterperpendicular.Name = "gutterperpendicular"
        Me.gutterperpendicular.Size = New System.Drawing.Size(14, 13)
        Me.gutterperpendicular.TabIndex = 5
        Me.gutterperpendicular.UseVisualStyleBackColor = True
        '
        'gutterparallel
        '
        Me.gutterparallel.AutoSize = True
        Me.gutterparallel.Checked = True
        Me.gutterparallel.Location = New System.Drawing.Point(35, 156)
        Me.gutterparallel.Name = "gutterparallel"
        Me.gutterparallel.Size = New System.Drawing.Size(14, 13)
        Me.gutterparallel.TabIndex = 4
        Me.gutterparallel.TabStop = True
        Me.gutterparallel.UseVisualStyleBackColor = True
        '
        'gutterdescription
        '
        Me.gutterdescription.Location = New System.Drawing.Point(4, 132)
        Me.gutterdescription.Name = "gutterdescription"
        Me.gutterdescription.Size = New System.Drawing.Size(84, 20)
        Me.gutterdescription.TabIndex = 3
        '
        'gutterelevation
        '
        Me.gutterelevation.Location = New System.Drawing.Point(4, 107)
        Me.gutterelevation.Name = "gutterelevation"
        Me.gutterelevation.Size = New System.Drawing.Size(84, 20)
        Me.gutterelevation.TabIndex = 2
        '
        'gutteroffset
        '
        Me.gutteroffset.Location = New System.Drawing.Point(5, 38)
        Me.gutteroffset.Name = "gutteroffset"
        Me.gutteroffset.Size = New System.Drawing.Size(84, 20)
        Me.gutteroffset.TabIndex = 1
        '
        'gutterinsert
        '
        Me.gutterinsert.AutoSize = True
        Me.gutterinsert.Checked = True
        Me.gutterinsert.CheckState = System.Windows.Forms.CheckState.Checked
        Me.gutterinsert.Location = New System.Drawing.Point(32, 19)
        Me.gutterinsert.Name = "gutterinsert"
        Me.gutterinsert.Size = New System.Drawing.Size(15, 14)
        Me.gutterinsert.TabIndex = 0
        Me.gutterinsert.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.clroadoffset)
        Me.GroupBox1.Controls.Add(Me.clroadelevation)
        Me.GroupBox1.Controls.Add(Me.clroadabsolute)
        Me.GroupBox1.Controls.Add(Me.clroadperpendicular)
        Me.GroupBox1.Controls.Add(Me.clroadparallel)
        Me.GroupBox1.Controls.Add(Me.clroaddescription)
        Me.GroupBox1.Controls.Add(Me.clroadinsert)
        Me.GroupBox1.Location = New System.Drawing.Point(129, 9)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(94, 213)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "CL Road"
        '
        'clroadoffset
        '
        Me.clroadoffset.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.clroadoffset.Location = New System.Drawing.Point(4, 38)
        Me.clroadoffset.Name = "clroadoffset"
        Me.clroadoffset.Size = New System.Drawing.Size(58, 19)
        Me.clroadoffset.TabIndex = 15
        '
        'clroadelevation
        '
        Me.clroadelevation.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.clroadelevation.Location = New System.Drawing.Point(4, 109)
        Me.clroadelevation.Name = "clroadelevation"
        Me.clroadelevation.Size = New System.Drawing.Size(84, 19)
        Me.clroadelevation.TabIndex = 14
        '
        'clroadabsolute
        '
        Me.clroadabsolute.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.clroadabsolute.Location = New System.Drawing.Point(4, 188)
        Me.clroadabsolute.Name = "clroadabsolute"
        Me.clroadabsolute.Size = New System.Drawing.Size(84, 20)
        Me.clroadabsolute.TabIndex = 10
        '
        'clroadperpendicular
        '
        Me.clroadperpendicular.AutoSize = True
        Me.clroadperpendicular.Location = New System.Drawing.Point(40, 171)
        Me.clroadperpendicular.Name = "clroadperpendicular"
        Me.clroadperpendicular.Size = New System.Drawing.Size(14, 13)
        Me.clroadperpendicular.TabIndex = 9
        Me.clroadperpendicular.UseVisualStyleBackColor = True
        '
        'clroadparallel
        '
        Me.clroadparallel.AutoSize = True
        Me.clroadparallel.Checked = True
        Me.clroadparallel.Location = New System.Drawing.Point(40, 156)
        Me.clroadparallel.Name = "clroadparallel"
        Me.clroadparallel.Size = New System.Drawing.Size(14, 13)
        Me.clroadparallel.TabIndex = 8
        Me.clroadparallel.TabStop = True
        Me.clroadparallel.UseVisualStyleBackColor = True
        '
        'clroaddescription
        '
        Me.clroaddescription.Location = New System.Drawing.Point(4, 132)
        Me.clroaddescription.Name = "clroaddescription"
        Me.clroaddescription.Size = New System.Drawing.Size(84, 20)
        Me.clroaddescription.TabIndex = 4
        '
        'clroadinsert
        '
        Me.clroadinsert.AutoSize = True
        Me.clroadinsert.Checked = True
        Me.clroadinsert.CheckState = System.Windows.Forms.CheckState.Checked
        Me.clroadinsert.Location = New System.Drawing.Point(32, 19)
        Me.clroadinsert.Name = "clroadinsert"
        Me.clroadinsert.Size = New System.Drawing.Size(15, 14)
        Me.clroadinsert.TabIndex = 0
        Me.clroadinsert.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(37, 229)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(86, 13)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "Point Label Style"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(51, 180)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(72, 13)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "Perpendicular"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(82, 165)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(41, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Parallel"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(63, 144)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(60, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Description"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(72, 119)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(51, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Elevation"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(87, 95)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(36, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Grade"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(91, 73)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(32, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Delta"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(88, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Offset"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(90, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(33, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Insert"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.cmdLoad)
        Me.TabPage2.Controls.Add(Me.cmdSave)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(921, 284)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Option"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'cmdLoad
        '
        Me.cmdLoad.Location = New System.Drawing.Point(143, 37)
        Me.cmdLoad.Name = "cmdLoad"
        Me.cmdLoad.Size = New System.Drawing.Size(79, 30)
        Me.cmdLoad.TabIndex = 1
        Me.cmdLoad.Text = "Load"
        Me.cmdLoad.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(40, 37)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(79, 30)
        Me.cmdSave.TabIndex = 0
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(14, 328)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(104, 27)
        Me.cmdOk.TabIndex = 1
        Me.cmdOk.Text = "OK"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdSkip
        '
        Me.cmdSkip.Location = New System.Drawing.Point(124, 328)
        Me.cmdSkip.Name = "cmdSkip"
        Me.cmdSkip.Size = New System.Drawing.Size(104, 27)
        Me.cmdSkip.TabIndex = 2
        Me.cmdSkip.Text = "Skip"
        Me.cmdSkip.UseVisualStyleBackColor = True
        '
        'cmdExit
        '
        Me.cmdExit.Location = New System.Drawing.Point(234, 328)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(104, 27)
        Me.cmdExit.TabIndex = 3
        Me.cmdExit.Text = "Exit"
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(344, 328)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(104, 27)
        Me.cmdHelp.TabIndex = 4
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'frmLotLineDesignerOld
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(954, 371)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.cmdSkip)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "frmLotLineDesignerOld"
        Me.Text = "Lot Line Designer     Copyright www.lotlinetools.example"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents rearpropertydescription As System.Windows.Forms.TextBox
    Friend WithEvents rearpropertyelevation As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents swalepointlabelstyle As System.Windows.Forms.ComboBox
    Friend WithEvents swaleperpendicular As System.Windows.Forms.RadioButton
    Friend WithEvents swaleparallel As System.Windows.Forms.RadioButton
    Friend WithEvents swaledescription As System.Windows.Forms.TextBox
    Friend WithEvents swaleelevation As System.Windows.Forms.TextBox
    Friend WithEvents swaleoffset As System.Windows.Forms.TextBox
    Friend WithEvents swaleinsert As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents backofhousepointlabelstyle As System.Windows.Forms.ComboBox
    Friend WithEvents backofhouseperpendicular As System.Windows.Forms.RadioButton
    Friend WithEvents backofhouseparallel As System.Windows.Forms.RadioButton
    Friend WithEvents backofhousedescription As System.Windows.Forms.TextBox
    Friend WithEvents backofhouseelevation As System.Windows.Forms.TextBox
    Friend WithEvents backofhouseoffset As System.Windows.Forms.TextBox
    Friend WithEvents backofhouseinsert As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents frontofhousepointlabelstyle As System.Windows.Forms.ComboBox
    Friend WithEvents frontofhouseperpendicular As System.Windows.Forms.RadioButton
    Friend WithEvents frontofhouseparallel As System.Windows.Forms.RadioButton
    Friend WithEvents frontofhousedescription As System.Windows.Forms.TextBox
    Friend WithEvents frontofhouseelevation As System.Windows.Forms.TextBox
    Friend WithEvents frontofhouseoffset As System.Windows.Forms.TextBox
    Friend WithEvents frontofhouseinsert As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents frontpropertyoffset As System.Windows.Forms.Label
    Friend WithEvents frontpropertyelevation As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents topofcurbpointlabelstyle As System.Windows.Forms.ComboBox
    Friend WithEvents topofcurbperpendicular As System.Windows.Forms.RadioButton
    Friend WithEvents topofcurbparallel As System.Windows.Forms.RadioButton
    Friend WithEvents topofcurbdescription As System.Windows.Forms.TextBox
    Friend WithEvents topofcurbelevation As System.Windows.Forms.TextBox
    Friend WithEvents topofcurboffset As System.Windows.Forms.TextBox
    Friend WithEvents topofcurbinsert As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents gutterpointlabelstyle As System.Windows.Forms.ComboBox
    Friend WithEvents gutterperpendicular As System.Windows.Forms.RadioButton
    Friend WithEvents gutterparallel As System.Windows.Forms.RadioButton
    Friend WithEvents gutterdescription As System.Windows.Forms.TextBox
    Friend WithEvents gutterelevation As System.Windows.Forms.TextBox
    Friend WithEvents gutteroffset As System.Windows.Forms.TextBox
    Friend WithEvents gutterinsert As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents clroadperpendicular As System.Windows.Forms.RadioButton
    Friend WithEvents clroadparallel As System.Windows.Forms.RadioButton
    Friend WithEvents clroadpointlabelstyle As System.Windows.Forms.ComboBox
    Friend WithEvents clroaddescription As System.Windows.Forms.TextBox
    Friend WithEvents clroadinsert As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdSkip As System.Windows.Forms.Button
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents rearpropertyabsolute As System.Windows.Forms.Label
    Friend WithEvents swaleabsolute As System.Windows.Forms.Label
    Friend WithEvents backofhouseabsolute As System.Windows.Forms.Label
    Friend WithEvents frontofhouseabsolute As System.Windows.Forms.Label
    Friend WithEvents frontpropertyabsolute As System.Windows.Forms.Label
    Friend WithEvents topofcurbabsolute As System.Windows.Forms.Label
    Friend WithEvents gutterabsolute As System.Windows.Forms.Label
    Friend WithEvents clroadabsolute As System.Windows.Forms.Label
    Friend WithEvents clroadelevation As System.Windows.Forms.Label
    Friend WithEvents clroadoffset As System.Windows.Forms.Label
    Friend WithEvents rearpropertyoffset As System.Windows.Forms.Label
    Friend WithEvents rearpropertyelevationedit As System.Windows.Forms.CheckBox
    Friend WithEvents rearpropertygrade As System.Windows.Forms.TextBox
    Friend WithEvents rearpropertydelta As System.Windows.Forms.TextBox
    Friend WithEvents swalegrade As System.Windows.Forms.TextBox
    Friend WithEvents swaledelta As System.Windows.Forms.TextBox
    Friend WithEvents backofhousegrade As System.Windows.Forms.TextBox
    Friend WithEvents backofhousedelta As System.Windows.Forms.TextBox
    Friend WithEvents frontofhousegrade As System.Windows.Forms.TextBox
    Friend WithEvents frontofhousedelta As System.Windows.Forms.TextBox
    Friend WithEvents frontpropertygrade As System.Windows.Forms.TextBox
    Friend WithEvents frontpropertydelta As System.Windows.Forms.TextBox
    Friend WithEvents topofcurbgrade As System.Windows.Forms.TextBox
    Friend WithEvents topofcurbdelta As System.Windows.Forms.TextBox
    Friend WithEvents guttergrade As System.Windows.Forms.TextBox
    Friend WithEvents gutterdelta As System.Windows.Forms.TextBox
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdLoad As System.Windows.Forms.Button
    Friend WithEvents clPointStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
End Class
