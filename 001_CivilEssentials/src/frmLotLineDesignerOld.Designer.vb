Partial Class frmLotLineDesignerOld
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        TabControl1 = New TabControl()
        TabPage1 = New TabPage()
        clPointStyle = New ComboBox()
        Label10 = New Label()
        rearpropertygrade = New TextBox()
        gutterpointlabelstyle = New ComboBox()
        topofcurbpointlabelstyle = New ComboBox()
        frontofhousepointlabelstyle = New ComboBox()
        swalepointlabelstyle = New ComboBox()
        backofhousepointlabelstyle = New ComboBox()
        rearpropertydelta = New TextBox()
        swalegrade = New TextBox()
        swaledelta = New TextBox()
        backofhousegrade = New TextBox()
        clroadpointlabelstyle = New ComboBox()
        backofhousedelta = New TextBox()
        frontofhousegrade = New TextBox()
        frontofhousedelta = New TextBox()
        frontpropertygrade = New TextBox()
        frontpropertydelta = New TextBox()
        topofcurbgrade = New TextBox()
        topofcurbdelta = New TextBox()
        guttergrade = New TextBox()
        gutterdelta = New TextBox()
        GroupBox8 = New GroupBox()
        rearpropertyelevationedit = New CheckBox()
        rearpropertyoffset = New Label()
        rearpropertyabsolute = New Label()
        rearpropertydescription = New TextBox()
        rearpropertyelevation = New TextBox()
        GroupBox7 = New GroupBox()
        swaleabsolute = New Label()
        swaleperpendicular = New RadioButton()
        swaleparallel = New RadioButton()
        swaledescription = New TextBox()
        swaleelevation = New TextBox()
        swaleoffset = New TextBox()
        swaleinsert = New CheckBox()
        GroupBox6 = New GroupBox()
        backofhouseabsolute = New Label()
        backofhouseperpendicular = New RadioButton()
        backofhouseparallel = New RadioButton()
        backofhousedescription = New TextBox()
        backofhouseelevation = New TextBox()
        backofhouseoffset = New TextBox()
        backofhouseinsert = New CheckBox()
        GroupBox5 = New GroupBox()
        frontofhouseabsolute = New Label()
        frontofhouseperpendicular = New RadioButton()
        frontofhouseparallel = New RadioButton()
        frontofhousedescription = New TextBox()
        frontofhouseelevation = New TextBox()
        frontofhouseoffset = New TextBox()
        frontofhouseinsert = New CheckBox()
        GroupBox4 = New GroupBox()
        frontpropertyabsolute = New Label()
        frontpropertyoffset = New Label()
        frontpropertyelevation = New TextBox()
        GroupBox3 = New GroupBox()
        topofcurbabsolute = New Label()
        topofcurbperpendicular = New RadioButton()
        topofcurbparallel = New RadioButton()
        topofcurbdescription = New TextBox()
        topofcurbelevation = New TextBox()
        topofcurboffset = New TextBox()
        topofcurbinsert = New CheckBox()
        GroupBox2 = New GroupBox()
        gutterabsolute = New Label()
        gutterperpendicular = New RadioButton()
        gutterparallel = New RadioButton()
        gutterdescription = New TextBox()
        gutterelevation = New TextBox()
        gutteroffset = New TextBox()
        gutterinsert = New CheckBox()
        GroupBox1 = New GroupBox()
        clroadoffset = New Label()
        clroadelevation = New Label()
        clroadabsolute = New Label()
        clroadperpendicular = New RadioButton()
        clroadparallel = New RadioButton()
        clroaddescription = New TextBox()
        clroadinsert = New CheckBox()
        Label9 = New Label()
        Label8 = New Label()
        Label7 = New Label()
        Label6 = New Label()
        Label5 = New Label()
        Label4 = New Label()
        Label3 = New Label()
        Label2 = New Label()
        Label1 = New Label()
        TabPage2 = New TabPage()
        cmdLoad = New Button()
        cmdSave = New Button()
        cmdOk = New Button()
        cmdSkip = New Button()
        cmdExit = New Button()
        cmdHelp = New Button()
        TabControl1.SuspendLayout()
        TabPage1.SuspendLayout()
        GroupBox8.SuspendLayout()
        GroupBox7.SuspendLayout()
        GroupBox6.SuspendLayout()
        GroupBox5.SuspendLayout()
        GroupBox4.SuspendLayout()
        GroupBox3.SuspendLayout()
        GroupBox2.SuspendLayout()
        GroupBox1.SuspendLayout()
        TabPage2.SuspendLayout()
        SuspendLayout()
        ' 
        ' TabControl1
        ' 
        TabControl1.Controls.Add(TabPage1)
        TabControl1.Controls.Add(TabPage2)
        TabControl1.Location = New Point(12, 12)
        TabControl1.Name = "TabControl1"
        TabControl1.SelectedIndex = 0
        TabControl1.Size = New Size(929, 310)
        TabControl1.TabIndex = 0
        ' 
        ' TabPage1
        ' 
        TabPage1.Controls.Add(clPointStyle)
        TabPage1.Controls.Add(Label10)
        TabPage1.Controls.Add(rearpropertygrade)
        TabPage1.Controls.Add(gutterpointlabelstyle)
        TabPage1.Controls.Add(topofcurbpointlabelstyle)
        TabPage1.Controls.Add(frontofhousepointlabelstyle)
        TabPage1.Controls.Add(swalepointlabelstyle)
        TabPage1.Controls.Add(backofhousepointlabelstyle)
        TabPage1.Controls.Add(rearpropertydelta)
        TabPage1.Controls.Add(swalegrade)
        TabPage1.Controls.Add(swaledelta)
        TabPage1.Controls.Add(backofhousegrade)
        TabPage1.Controls.Add(clroadpointlabelstyle)
        TabPage1.Controls.Add(backofhousedelta)
        TabPage1.Controls.Add(frontofhousegrade)
        TabPage1.Controls.Add(frontofhousedelta)
        TabPage1.Controls.Add(frontpropertygrade)
        TabPage1.Controls.Add(frontpropertydelta)
        TabPage1.Controls.Add(topofcurbgrade)
        TabPage1.Controls.Add(topofcurbdelta)
        TabPage1.Controls.Add(guttergrade)
        TabPage1.Controls.Add(gutterdelta)
        TabPage1.Controls.Add(GroupBox8)
        TabPage1.Controls.Add(GroupBox7)
        TabPage1.Controls.Add(GroupBox6)
        TabPage1.Controls.Add(GroupBox5)
        TabPage1.Controls.Add(GroupBox4)
        TabPage1.Controls.Add(GroupBox3)
        TabPage1.Controls.Add(GroupBox2)
        TabPage1.Controls.Add(GroupBox1)
        TabPage1.Controls.Add(Label9)
        TabPage1.Controls.Add(Label8)
        TabPage1.Controls.Add(Label7)
        TabPage1.Controls.Add(Label6)
        TabPage1.Controls.Add(Label5)
        TabPage1.Controls.Add(Label4)
        TabPage1.Controls.Add(Label3)
        TabPage1.Controls.Add(Label2)
        TabPage1.Controls.Add(Label1)
        TabPage1.Location = New Point(4, 22)
        TabPage1.Name = "TabPage1"
        TabPage1.Padding = New Padding(3)
        TabPage1.Size = New Size(921, 284)
        TabPage1.TabIndex = 0
        TabPage1.Text = "Main"
        TabPage1.UseVisualStyleBackColor = True
        ' 
        ' clPointStyle
        ' 
        clPointStyle.FormattingEnabled = True
        clPointStyle.Location = New Point(133, 250)
        clPointStyle.Name = "clPointStyle"
        clPointStyle.Size = New Size(87, 21)
        clPointStyle.TabIndex = 39
        ' 
        ' Label10
        ' 
        Label10.AutoSize = True
        Label10.Location = New Point(66, 253)
        Label10.Name = "Label10"
        Label10.Size = New Size(57, 13)
        Label10.TabIndex = 38
        Label10.Text = "Point Style"
        ' 
        ' rearpropertygrade
        ' 
        rearpropertygrade.Location = New Point(787, 92)
        rearpropertygrade.Name = "rearpropertygrade"
        rearpropertygrade.Size = New Size(64, 20)
        rearpropertygrade.TabIndex = 37
        ' 
        ' gutterpointlabelstyle
        ' 
        gutterpointlabelstyle.FormattingEnabled = True
        gutterpointlabelstyle.Location = New Point(226, 226)
        gutterpointlabelstyle.Name = "gutterpointlabelstyle"
        gutterpointlabelstyle.Size = New Size(87, 21)
        gutterpointlabelstyle.TabIndex = 6
        ' 
        ' topofcurbpointlabelstyle
        ' 
        topofcurbpointlabelstyle.FormattingEnabled = True
        topofcurbpointlabelstyle.Location = New Point(323, 226)
        topofcurbpointlabelstyle.Name = "topofcurbpointlabelstyle"
        topofcurbpointlabelstyle.Size = New Size(87, 21)
        topofcurbpointlabelstyle.TabIndex = 6
        ' 
        ' frontofhousepointlabelstyle
        ' 
        frontofhousepointlabelstyle.FormattingEnabled = True
        frontofhousepointlabelstyle.Location = New Point(513, 226)
        frontofhousepointlabelstyle.Name = "frontofhousepointlabelstyle"
        frontofhousepointlabelstyle.Size = New Size(87, 21)
        frontofhousepointlabelstyle.TabIndex = 6
        ' 
        ' swalepointlabelstyle
        ' 
        swalepointlabelstyle.FormattingEnabled = True
        swalepointlabelstyle.Location = New Point(708, 226)
        swalepointlabelstyle.Name = "swalepointlabelstyle"
        swalepointlabelstyle.Size = New Size(87, 21)
        swalepointlabelstyle.TabIndex = 6
        ' 
        ' backofhousepointlabelstyle
        ' 
        backofhousepointlabelstyle.FormattingEnabled = True
        backofhousepointlabelstyle.Location = New Point(608, 226)
        backofhousepointlabelstyle.Name = "backofhousepointlabelstyle"
        backofhousepointlabelstyle.Size = New Size(87, 21)
        backofhousepointlabelstyle.TabIndex = 6
        ' 
        ' rearpropertydelta
        ' 
        rearpropertydelta.Location = New Point(787, 70)
        rearpropertydelta.Name = "rearpropertydelta"
        rearpropertydelta.Size = New Size(64, 20)
        rearpropertydelta.TabIndex = 36
        ' 
        ' swalegrade
        ' 
        swalegrade.Location = New Point(687, 92)
        swalegrade.Name = "swalegrade"
        swalegrade.Size = New Size(64, 20)
        swalegrade.TabIndex = 35
        ' 
        ' swaledelta
        ' 
        swaledelta.Location = New Point(687, 70)
        swaledelta.Name = "swaledelta"
        swaledelta.Size = New Size(64, 20)
        swaledelta.TabIndex = 34
        ' 
        ' backofhousegrade
        ' 
        backofhousegrade.Location = New Point(591, 92)
        backofhousegrade.Name = "backofhousegrade"
        backofhousegrade.Size = New Size(64, 20)
        backofhousegrade.TabIndex = 33
        ' 
        ' clroadpointlabelstyle
        ' 
        clroadpointlabelstyle.FormattingEnabled = True
        clroadpointlabelstyle.Location = New Point(133, 226)
        clroadpointlabelstyle.Name = "clroadpointlabelstyle"
        clroadpointlabelstyle.Size = New Size(87, 21)
        clroadpointlabelstyle.TabIndex = 7
        ' 
        ' backofhousedelta
        ' 
        backofhousedelta.Location = New Point(591, 70)
        backofhousedelta.Name = "backofhousedelta"
        backofhousedelta.Size = New Size(64, 20)
        backofhousedelta.TabIndex = 32
        ' 
        ' frontofhousegrade
        ' 
        frontofhousegrade.Location = New Point(498, 92)
        frontofhousegrade.Name = "frontofhousegrade"
        frontofhousegrade.Size = New Size(64, 20)
        frontofhousegrade.TabIndex = 31
        ' 
        ' frontofhousedelta
        ' 
        frontofhousedelta.Location = New Point(498, 70)
        frontofhousedelta.Name = "frontofhousedelta"
        frontofhousedelta.Size = New Size(64, 20)
        frontofhousedelta.TabIndex = 30
        ' 
        ' frontpropertygrade
        ' 
        frontpropertygrade.Location = New Point(401, 92)
        frontpropertygrade.Name = "frontpropertygrade"
        frontpropertygrade.Size = New Size(64, 20)
        frontpropertygrade.TabIndex = 29
        ' 
        ' frontpropertydelta
        ' 
        frontpropertydelta.Location = New Point(401, 70)
        frontpropertydelta.Name = "frontpropertydelta"
        frontpropertydelta.Size = New Size(64, 20)
        frontpropertydelta.TabIndex = 28
        ' 
        ' topofcurbgrade
        ' 
        topofcurbgrade.Location = New Point(306, 92)
        topofcurbgrade.Name = "topofcurbgrade"
        topofcurbgrade.Size = New Size(64, 20)
        topofcurbgrade.TabIndex = 27
        ' 
        ' topofcurbdelta
        ' 
        topofcurbdelta.Location = New Point(306, 70)
        topofcurbdelta.Name = "topofcurbdelta"
        topofcurbdelta.Size = New Size(64, 20)
        topofcurbdelta.TabIndex = 26
        ' 
        ' guttergrade
        ' 
        guttergrade.Location = New Point(212, 92)
        guttergrade.Name = "guttergrade"
        guttergrade.Size = New Size(64, 20)
        guttergrade.TabIndex = 25
        ' 
        ' gutterdelta
        ' 
        gutterdelta.Location = New Point(212, 70)
        gutterdelta.Name = "gutterdelta"
        gutterdelta.Size = New Size(64, 20)
        gutterdelta.TabIndex = 24
        ' 
        ' GroupBox8
        ' 
        GroupBox8.Controls.Add(rearpropertyelevationedit)
        GroupBox8.Controls.Add(rearpropertyoffset)
        GroupBox8.Controls.Add(rearpropertyabsolute)
        GroupBox8.Controls.Add(rearpropertydescription)
        GroupBox8.Controls.Add(rearpropertyelevation)
        GroupBox8.Location = New Point(804, 9)
        GroupBox8.Name = "GroupBox8"
        GroupBox8.Size = New Size(94, 213)
        GroupBox8.TabIndex = 16
        GroupBox8.TabStop = False
        GroupBox8.Text = "Rear Property"
        ' 
        ' rearpropertyelevationedit
        ' 
        rearpropertyelevationedit.AutoSize = True
        rearpropertyelevationedit.Location = New Point(56, 87)
        rearpropertyelevationedit.Name = "rearpropertyelevationedit"
        rearpropertyelevationedit.Size = New Size(44, 17)
        rearpropertyelevationedit.TabIndex = 17
        rearpropertyelevationedit.Text = "Edit"
        rearpropertyelevationedit.UseVisualStyleBackColor = True
        ' 
        ' rearpropertyoffset
        ' 
        rearpropertyoffset.BorderStyle = BorderStyle.Fixed3D
        rearpropertyoffset.Location = New Point(4, 38)
        rearpropertyoffset.Name = "rearpropertyoffset"
        rearpropertyoffset.Size = New Size(80, 19)
        rearpropertyoffset.TabIndex = 18
        ' 
        ' rearpropertyabsolute
        ' 
        rearpropertyabsolute.BorderStyle = BorderStyle.FixedSingle
        rearpropertyabsolute.Location = New Point(4, 188)
        rearpropertyabsolute.Name = "rearpropertyabsolute"
        rearpropertyabsolute.Size = New Size(84, 20)
        rearpropertyabsolute.TabIndex = 17
        ' 
        ' rearpropertydescription
        ' 
        rearpropertydescription.Location = New Point(4, 132)
        rearpropertydescription.Name = "rearpropertydescription"
        rearpropertydescription.Size = New Size(84, 20)
        rearpropertydescription.TabIndex = 3
        rearpropertydescription.Visible = False
        ' 
        ' rearpropertyelevation
        ' 
        rearpropertyelevation.Enabled = False
        rearpropertyelevation.Location = New Point(4, 107)
        rearpropertyelevation.Name = "rearpropertyelevation"
        rearpropertyelevation.Size = New Size(84, 20)
        rearpropertyelevation.TabIndex = 2
        ' 
        ' GroupBox7
        ' 
        GroupBox7.Controls.Add(swaleabsolute)
        GroupBox7.Controls.Add(swaleperpendicular)
        GroupBox7.Controls.Add(swaleparallel)
        GroupBox7.Controls.Add(swaledescription)
        GroupBox7.Controls.Add(swaleelevation)
        GroupBox7.Controls.Add(swaleoffset)
        GroupBox7.Controls.Add(swaleinsert)
        GroupBox7.Location = New Point(704, 9)
        GroupBox7.Name = "GroupBox7"
        GroupBox7.Size = New Size(94, 213)
        GroupBox7.TabIndex = 15
        GroupBox7.TabStop = False
        GroupBox7.Text = "Swale"
        ' 
        ' swaleabsolute
        ' 
        swaleabsolute.BorderStyle = BorderStyle.FixedSingle
        swaleabsolute.Location = New Point(4, 188)
        swaleabsolute.Name = "swaleabsolute"
        swaleabsolute.Size = New Size(84, 20)
        swaleabsolute.TabIndex = 16
        ' 
        ' swaleperpendicular
        ' 
        swaleperpendicular.AutoSize = True
        swaleperpendicular.Location = New Point(35, 171)
        swaleperpendicular.Name = "swaleperpendicular"
        swaleperpendicular.Size = New Size(14, 13)
        swaleperpendicular.TabIndex = 5
        swaleperpendicular.UseVisualStyleBackColor = True
        ' 
        ' swaleparallel
        ' 
        swaleparallel.AutoSize = True
        swaleparallel.Checked = True
        swaleparallel.Location = New Point(35, 156)
        swaleparallel.Name = "swaleparallel"
        swaleparallel.Size = New Size(14, 13)
        swaleparallel.TabIndex = 4
        swaleparallel.TabStop = True
        swaleparallel.UseVisualStyleBackColor = True
        ' 
        ' swaledescription
        ' 
        swaledescription.Location = New Point(4, 132)
        swaledescription.Name = "swaledescription"
        swaledescription.Size = New Size(84, 20)
        swaledescription.TabIndex = 3
        ' 
        ' swaleelevation
        ' 
        swaleelevation.Location = New Point(4, 107)
        swaleelevation.Name = "swaleelevation"
        swaleelevation.Size = New Size(84, 20)
        swaleelevation.TabIndex = 2
        ' 
        ' swaleoffset
        ' 
        swaleoffset.Location = New Point(4, 38)
        swaleoffset.Name = "swaleoffset"
        swaleoffset.Size = New Size(84, 20)
        swaleoffset.TabIndex = 1
        ' 
        ' swaleinsert
        ' 
        swaleinsert.AutoSize = True
        swaleinsert.Checked = True
        swaleinsert.CheckState = CheckState.Checked
        swaleinsert.Location = New Point(32, 19)
        swaleinsert.Name = "swaleinsert"
        swaleinsert.Size = New Size(15, 14)
        swaleinsert.TabIndex = 0
        swaleinsert.UseVisualStyleBackColor = True
        ' 
        ' GroupBox6
        ' 
        GroupBox6.Controls.Add(backofhouseabsolute)
        GroupBox6.Controls.Add(backofhouseperpendicular)
        GroupBox6.Controls.Add(backofhouseparallel)
        GroupBox6.Controls.Add(backofhousedescription)
        GroupBox6.Controls.Add(backofhouseelevation)
        GroupBox6.Controls.Add(backofhouseoffset)
        GroupBox6.Controls.Add(backofhouseinsert)
        GroupBox6.Location = New Point(604, 9)
        GroupBox6.Name = "GroupBox6"
        GroupBox6.Size = New Size(94, 213)
        GroupBox6.TabIndex = 14
        GroupBox6.TabStop = False
        GroupBox6.Text = "Back of House"
        ' 
        ' backofhouseabsolute
        ' 
        backofhouseabsolute.BorderStyle = BorderStyle.FixedSingle
        backofhouseabsolute.Location = New Point(4, 188)
        backofhouseabsolute.Name = "backofhouseabsolute"
        backofhouseabsolute.Size = New Size(84, 20)
        backofhouseabsolute.TabIndex = 15
        ' 
        ' backofhouseperpendicular
        ' 
        backofhouseperpendicular.AutoSize = True
        backofhouseperpendicular.Location = New Point(35, 171)
        backofhouseperpendicular.Name = "backofhouseperpendicular"
        backofhouseperpendicular.Size = New Size(14, 13)
        backofhouseperpendicular.TabIndex = 5
        backofhouseperpendicular.UseVisualStyleBackColor = True
        ' 
        ' backofhouseparallel
        ' 
        backofhouseparallel.AutoSize = True
        backofhouseparallel.Checked = True
        backofhouseparallel.Location = New Point(35, 156)
        backofhouseparallel.Name = "backofhouseparallel"
        backofhouseparallel.Size = New Size(14, 13)
        backofhouseparallel.TabIndex = 4
        backofhouseparallel.TabStop = True
        backofhouseparallel.UseVisualStyleBackColor = True
        ' 
        ' backofhousedescription
        ' 
        backofhousedescription.Location = New Point(4, 132)
        backofhousedescription.Name = "backofhousedescription"
        backofhousedescription.Size = New Size(84, 20)
        backofhousedescription.TabIndex = 3
        ' 
        ' backofhouseelevation
        ' 
        backofhouseelevation.Location = New Point(4, 107)
        backofhouseelevation.Name = "backofhouseelevation"
        backofhouseelevation.Size = New Size(84, 20)
        backofhouseelevation.TabIndex = 2
        ' 
        ' backofhouseoffset
        ' 
        backofhouseoffset.Location = New Point(4, 38)
        backofhouseoffset.Name = "backofhouseoffset"
        backofhouseoffset.Size = New Size(84, 20)
        backofhouseoffset.TabIndex = 1
        ' 
        ' backofhouseinsert
        ' 
        backofhouseinsert.AutoSize = True
        backofhouseinsert.Checked = True
        backofhouseinsert.CheckState = CheckState.Checked
        backofhouseinsert.Location = New Point(32, 19)
        backofhouseinsert.Name = "backofhouseinsert"
        backofhouseinsert.Size = New Size(15, 14)
        backofhouseinsert.TabIndex = 0
        backofhouseinsert.UseVisualStyleBackColor = True
        ' 
        ' GroupBox5
        ' 
        GroupBox5.Controls.Add(frontofhouseabsolute)
        GroupBox5.Controls.Add(frontofhouseperpendicular)
        GroupBox5.Controls.Add(frontofhouseparallel)
        GroupBox5.Controls.Add(frontofhousedescription)
        GroupBox5.Controls.Add(frontofhouseelevation)
        GroupBox5.Controls.Add(frontofhouseoffset)
        GroupBox5.Controls.Add(frontofhouseinsert)
        GroupBox5.Location = New Point(509, 9)
        GroupBox5.Name = "GroupBox5"
        GroupBox5.Size = New Size(94, 213)
        GroupBox5.TabIndex = 13
        GroupBox5.TabStop = False
        GroupBox5.Text = "Front of House"
        ' 
        ' frontofhouseabsolute
        ' 
        frontofhouseabsolute.BorderStyle = BorderStyle.FixedSingle
        frontofhouseabsolute.Location = New Point(4, 188)
        frontofhouseabsolute.Name = "frontofhouseabsolute"
        frontofhouseabsolute.Size = New Size(84, 20)
        frontofhouseabsolute.TabIndex = 14
        ' 
        ' frontofhouseperpendicular
        ' 
        frontofhouseperpendicular.AutoSize = True
        frontofhouseperpendicular.Location = New Point(35, 171)
        frontofhouseperpendicular.Name = "frontofhouseperpendicular"
        frontofhouseperpendicular.Size = New Size(14, 13)
        frontofhouseperpendicular.TabIndex = 5
        frontofhouseperpendicular.UseVisualStyleBackColor = True
        ' 
        ' frontofhouseparallel
        ' 
        frontofhouseparallel.AutoSize = True
        frontofhouseparallel.Checked = True
        frontofhouseparallel.Location = New Point(35, 156)
        frontofhouseparallel.Name = "frontofhouseparallel"
        frontofhouseparallel.Size = New Size(14, 13)
        frontofhouseparallel.TabIndex = 4
        frontofhouseparallel.TabStop = True
        frontofhouseparallel.UseVisualStyleBackColor = True
        ' 
        ' frontofhousedescription
        ' 
        frontofhousedescription.Location = New Point(4, 132)
        frontofhousedescription.Name = "frontofhousedescription"
        frontofhousedescription.Size = New Size(84, 20)
        frontofhousedescription.TabIndex = 3
        ' 
        ' frontofhouseelevation
        ' 
        frontofhouseelevation.Location = New Point(4, 107)
        frontofhouseelevation.Name = "frontofhouseelevation"
        frontofhouseelevation.Size = New Size(84, 20)
        frontofhouseelevation.TabIndex = 2
        ' 
        ' frontofhouseoffset
        ' 
        frontofhouseoffset.Location = New Point(4, 38)
        frontofhouseoffset.Name = "frontofhouseoffset"
        frontofhouseoffset.Size = New Size(84, 20)
        frontofhouseoffset.TabIndex = 1
        ' 
        ' frontofhouseinsert
        ' 
        frontofhouseinsert.AutoSize = True
        frontofhouseinsert.Checked = True
        frontofhouseinsert.CheckState = CheckState.Checked
        frontofhouseinsert.Location = New Point(32, 19)
        frontofhouseinsert.Name = "frontofhouseinsert"
        frontofhouseinsert.Size = New Size(15, 14)
        frontofhouseinsert.TabIndex = 0
        frontofhouseinsert.UseVisualStyleBackColor = True
        ' 
        ' GroupBox4
        ' 
        GroupBox4.Controls.Add(frontpropertyabsolute)
        GroupBox4.Controls.Add(frontpropertyoffset)
        GroupBox4.Controls.Add(frontpropertyelevation)
        GroupBox4.Location = New Point(414, 9)
        GroupBox4.Name = "GroupBox4"
        GroupBox4.Size = New Size(94, 213)
        GroupBox4.TabIndex = 12
        GroupBox4.TabStop = False
        GroupBox4.Text = "Front Property"
        ' 
        ' frontpropertyabsolute
        ' 
        frontpropertyabsolute.BorderStyle = BorderStyle.FixedSingle
        frontpropertyabsolute.Location = New Point(4, 188)
        frontpropertyabsolute.Name = "frontpropertyabsolute"
        frontpropertyabsolute.Size = New Size(84, 20)
        frontpropertyabsolute.TabIndex = 13
        ' 
        ' frontpropertyoffset
        ' 
        frontpropertyoffset.BorderStyle = BorderStyle.Fixed3D
        frontpropertyoffset.Location = New Point(6, 38)
        frontpropertyoffset.Name = "frontpropertyoffset"
        frontpropertyoffset.Size = New Size(80, 19)
        frontpropertyoffset.TabIndex = 7
        ' 
        ' frontpropertyelevation
        ' 
        frontpropertyelevation.Location = New Point(4, 107)
        frontpropertyelevation.Name = "frontpropertyelevation"
        frontpropertyelevation.Size = New Size(84, 20)
        frontpropertyelevation.TabIndex = 2
        ' 
        ' GroupBox3
        ' 
        GroupBox3.Controls.Add(topofcurbabsolute)
        GroupBox3.Controls.Add(topofcurbperpendicular)
        GroupBox3.Controls.Add(topofcurbparallel)
        GroupBox3.Controls.Add(topofcurbdescription)
        GroupBox3.Controls.Add(topofcurbelevation)
        GroupBox3.Controls.Add(topofcurboffset)
        GroupBox3.Controls.Add(topofcurbinsert)
        GroupBox3.Location = New Point(319, 9)
        GroupBox3.Name = "GroupBox3"
        GroupBox3.Size = New Size(94, 213)
        GroupBox3.TabIndex = 11
        GroupBox3.TabStop = False
        GroupBox3.Text = "Top of Curb"
        ' 
        ' topofcurbabsolute
        ' 
        topofcurbabsolute.BorderStyle = BorderStyle.FixedSingle
        topofcurbabsolute.Location = New Point(4, 188)
        topofcurbabsolute.Name = "topofcurbabsolute"
        topofcurbabsolute.Size = New Size(84, 20)
        topofcurbabsolute.TabIndex = 12
        ' 
        ' topofcurbperpendicular
        ' 
        topofcurbperpendicular.AutoSize = True
        topofcurbperpendicular.Location = New Point(35, 171)
        topofcurbperpendicular.Name = "topofcurbperpendicular"
        topofcurbperpendicular.Size = New Size(14, 13)
        topofcurbperpendicular.TabIndex = 5
        topofcurbperpendicular.UseVisualStyleBackColor = True
        ' 
        ' topofcurbparallel
        ' 
        topofcurbparallel.AutoSize = True
        topofcurbparallel.Checked = True
        topofcurbparallel.Location = New Point(35, 156)
        topofcurbparallel.Name = "topofcurbparallel"
        topofcurbparallel.Size = New Size(14, 13)
        topofcurbparallel.TabIndex = 4
        topofcurbparallel.TabStop = True
        topofcurbparallel.UseVisualStyleBackColor = True
        ' 
        ' topofcurbdescription
        ' 
        topofcurbdescription.Location = New Point(4, 132)
        topofcurbdescription.Name = "topofcurbdescription"
        topofcurbdescription.Size = New Size(84, 20)
        topofcurbdescription.TabIndex = 3
        ' 
        ' topofcurbelevation
        ' 
        topofcurbelevation.Location = New Point(4, 107)
        topofcurbelevation.Name = "topofcurbelevation"
        topofcurbelevation.Size = New Size(84, 20)
        topofcurbelevation.TabIndex = 2
        ' 
        ' topofcurboffset
        ' 
        topofcurboffset.Location = New Point(4, 38)
        topofcurboffset.Name = "topofcurboffset"
        topofcurboffset.Size = New Size(84, 20)
        topofcurboffset.TabIndex = 1
        ' 
        ' topofcurbinsert
        ' 
        topofcurbinsert.AutoSize = True
        topofcurbinsert.Checked = True
        topofcurbinsert.CheckState = CheckState.Checked
        topofcurbinsert.Location = New Point(32, 19)
        topofcurbinsert.Name = "topofcurbinsert"
        topofcurbinsert.Size = New Size(15, 14)
        topofcurbinsert.TabIndex = 0
        topofcurbinsert.UseVisualStyleBackColor = True
        ' 
        ' GroupBox2
        ' 
        GroupBox2.Controls.Add(gutterabsolute)
        GroupBox2.Controls.Add(gutterperpendicular)
        GroupBox2.Controls.Add(gutterparallel)
        GroupBox2.Controls.Add(gutterdescription)
        GroupBox2.Controls.Add(gutterelevation)
        GroupBox2.Controls.Add(gutteroffset)
        GroupBox2.Controls.Add(gutterinsert)
        GroupBox2.Location = New Point(224, 9)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New Size(94, 213)
        GroupBox2.TabIndex = 10
        GroupBox2.TabStop = False
        GroupBox2.Text = "Gutter"
        ' 
        ' gutterabsolute
        ' 
        gutterabsolute.BorderStyle = BorderStyle.FixedSingle
        gutterabsolute.Location = New Point(4, 188)
        gutterabsolute.Name = "gutterabsolute"
        gutterabsolute.Size = New Size(84, 20)
        gutterabsolute.TabIndex = 11
        ' 
        ' gutterperpendicular
        ' 
        gutterperpendicular.AutoSize = True
        gutterperpendicular.Location = New Point(35, 171)
        gutterperpendicular.Name = "gutterperpendicular"
        gutterperpendicular.Size = New Size(14, 13)
        gutterperpendicular.TabIndex = 5
        gutterperpendicular.UseVisualStyleBackColor = True
        ' 
        ' gutterparallel
        ' 
        gutterparallel.AutoSize = True
        gutterparallel.Checked = True
        gutterparallel.Location = New Point(35, 156)
        gutterparallel.Name = "gutterparallel"
        gutterparallel.Size = New Size(14, 13)
        gutterparallel.TabIndex = 4
        gutterparallel.TabStop = True
        gutterparallel.UseVisualStyleBackColor = True
        ' 
        ' gutterdescription
        ' 
        gutterdescription.Location = New Point(4, 132)
        gutterdescription.Name = "gutterdescription"
        gutterdescription.Size = New Size(84, 20)
        gutterdescription.TabIndex = 3
        ' 
        ' gutterelevation
        ' 
        gutterelevation.Location = New Point(4, 107)
        gutterelevation.Name = "gutterelevation"
        gutterelevation.Size = New Size(84, 20)
        gutterelevation.TabIndex = 2
        ' 
        ' gutteroffset
        ' 
        gutteroffset.Location = New Point(5, 38)
        gutteroffset.Name = "gutteroffset"
        gutteroffset.Size = New Size(84, 20)
        gutteroffset.TabIndex = 1
        ' 
        ' gutterinsert
        ' 
        gutterinsert.AutoSize = True
        gutterinsert.Checked = True
        gutterinsert.CheckState = CheckState.Checked
        gutterinsert.Location = New Point(32, 19)
        gutterinsert.Name = "gutterinsert"
        gutterinsert.Size = New Size(15, 14)
        gutterinsert.TabIndex = 0
        gutterinsert.UseVisualStyleBackColor = True
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Controls.Add(clroadoffset)
        GroupBox1.Controls.Add(clroadelevation)
        GroupBox1.Controls.Add(clroadabsolute)
        GroupBox1.Controls.Add(clroadperpendicular)
        GroupBox1.Controls.Add(clroadparallel)
        GroupBox1.Controls.Add(clroaddescription)
        GroupBox1.Controls.Add(clroadinsert)
        GroupBox1.Location = New Point(129, 9)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(94, 213)
        GroupBox1.TabIndex = 9
        GroupBox1.TabStop = False
        GroupBox1.Text = "CL Road"
        ' 
        ' clroadoffset
        ' 
        clroadoffset.BorderStyle = BorderStyle.Fixed3D
        clroadoffset.Location = New Point(4, 38)
        clroadoffset.Name = "clroadoffset"
        clroadoffset.Size = New Size(58, 19)
        clroadoffset.TabIndex = 15
        ' 
        ' clroadelevation
        ' 
        clroadelevation.BorderStyle = BorderStyle.Fixed3D
        clroadelevation.Location = New Point(4, 109)
        clroadelevation.Name = "clroadelevation"
        clroadelevation.Size = New Size(84, 19)
        clroadelevation.TabIndex = 14
        ' 
        ' clroadabsolute
        ' 
        clroadabsolute.BorderStyle = BorderStyle.FixedSingle
        clroadabsolute.Location = New Point(4, 188)
        clroadabsolute.Name = "clroadabsolute"
        clroadabsolute.Size = New Size(84, 20)
        clroadabsolute.TabIndex = 10
        ' 
        ' clroadperpendicular
        ' 
        clroadperpendicular.AutoSize = True
        clroadperpendicular.Location = New Point(40, 171)
        clroadperpendicular.Name = "clroadperpendicular"
        clroadperpendicular.Size = New Size(14, 13)
        clroadperpendicular.TabIndex = 9
        clroadperpendicular.UseVisualStyleBackColor = True
        ' 
        ' clroadparallel
        ' 
        clroadparallel.AutoSize = True
        clroadparallel.Checked = True
        clroadparallel.Location = New Point(40, 156)
        clroadparallel.Name = "clroadparallel"
        clroadparallel.Size = New Size(14, 13)
        clroadparallel.TabIndex = 8
        clroadparallel.TabStop = True
        clroadparallel.UseVisualStyleBackColor = True
        ' 
        ' clroaddescription
        ' 
        clroaddescription.Location = New Point(4, 132)
        clroaddescription.Name = "clroaddescription"
        clroaddescription.Size = New Size(84, 20)
        clroaddescription.TabIndex = 4
        ' 
        ' clroadinsert
        ' 
        clroadinsert.AutoSize = True
        clroadinsert.Checked = True
        clroadinsert.CheckState = CheckState.Checked
        clroadinsert.Location = New Point(32, 19)
        clroadinsert.Name = "clroadinsert"
        clroadinsert.Size = New Size(15, 14)
        clroadinsert.TabIndex = 0
        clroadinsert.UseVisualStyleBackColor = True
        ' 
        ' Label9
        ' 
        Label9.AutoSize = True
        Label9.Location = New Point(37, 229)
        Label9.Name = "Label9"
        Label9.Size = New Size(86, 13)
        Label9.TabIndex = 8
        Label9.Text = "Point Label Style"
        ' 
        ' Label8
        ' 
        Label8.AutoSize = True
        Label8.Location = New Point(51, 180)
        Label8.Name = "Label8"
        Label8.Size = New Size(72, 13)
        Label8.TabIndex = 7
        Label8.Text = "Perpendicular"
        ' 
        ' Label7
        ' 
        Label7.AutoSize = True
        Label7.Location = New Point(82, 165)
        Label7.Name = "Label7"
        Label7.Size = New Size(41, 13)
        Label7.TabIndex = 6
        Label7.Text = "Parallel"
        ' 
        ' Label6
        ' 
        Label6.AutoSize = True
        Label6.Location = New Point(63, 144)
        Label6.Name = "Label6"
        Label6.Size = New Size(60, 13)
        Label6.TabIndex = 5
        Label6.Text = "Description"
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.Location = New Point(72, 119)
        Label5.Name = "Label5"
        Label5.Size = New Size(51, 13)
        Label5.TabIndex = 4
        Label5.Text = "Elevation"
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Location = New Point(87, 95)
        Label4.Name = "Label4"
        Label4.Size = New Size(36, 13)
        Label4.TabIndex = 3
        Label4.Text = "Grade"
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New Point(91, 73)
        Label3.Name = "Label3"
        Label3.Size = New Size(32, 13)
        Label3.TabIndex = 2
        Label3.Text = "Delta"
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Location = New Point(88, 50)
        Label2.Name = "Label2"
        Label2.Size = New Size(35, 13)
        Label2.TabIndex = 1
        Label2.Text = "Offset"
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Point(90, 28)
        Label1.Name = "Label1"
        Label1.Size = New Size(33, 13)
        Label1.TabIndex = 0
        Label1.Text = "Insert"
        ' 
        ' TabPage2
        ' 
        TabPage2.Controls.Add(cmdLoad)
        TabPage2.Controls.Add(cmdSave)
        TabPage2.Location = New Point(4, 22)
        TabPage2.Name = "TabPage2"
        TabPage2.Padding = New Padding(3)
        TabPage2.Size = New Size(921, 284)
        TabPage2.TabIndex = 1
        TabPage2.Text = "Option"
        TabPage2.UseVisualStyleBackColor = True
        ' 
        ' cmdLoad
        ' 
        cmdLoad.Location = New Point(143, 37)
        cmdLoad.Name = "cmdLoad"
        cmdLoad.Size = New Size(79, 30)
        cmdLoad.TabIndex = 1
        cmdLoad.Text = "Load"
        cmdLoad.UseVisualStyleBackColor = True
        ' 
        ' cmdSave
        ' 
        cmdSave.Location = New Point(40, 37)
        cmdSave.Name = "cmdSave"
        cmdSave.Size = New Size(79, 30)
        cmdSave.TabIndex = 0
        cmdSave.Text = "Save"
        cmdSave.UseVisualStyleBackColor = True
        ' 
        ' cmdOk
        ' 
        cmdOk.Location = New Point(14, 328)
        cmdOk.Name = "cmdOk"
        cmdOk.Size = New Size(104, 27)
        cmdOk.TabIndex = 1
        cmdOk.Text = "OK"
        cmdOk.UseVisualStyleBackColor = True
        ' 
        ' cmdSkip
        ' 
        cmdSkip.Location = New Point(124, 328)
        cmdSkip.Name = "cmdSkip"
        cmdSkip.Size = New Size(104, 27)
        cmdSkip.TabIndex = 2
        cmdSkip.Text = "Skip"
        cmdSkip.UseVisualStyleBackColor = True
        ' 
        ' cmdExit
        ' 
        cmdExit.Location = New Point(234, 328)
        cmdExit.Name = "cmdExit"
        cmdExit.Size = New Size(104, 27)
        cmdExit.TabIndex = 3
        cmdExit.Text = "Exit"
        cmdExit.UseVisualStyleBackColor = True
        ' 
        ' cmdHelp
        ' 
        cmdHelp.Location = New Point(344, 328)
        cmdHelp.Name = "cmdHelp"
        cmdHelp.Size = New Size(104, 27)
        cmdHelp.TabIndex = 4
        cmdHelp.Text = "Help"
        cmdHelp.UseVisualStyleBackColor = True
        ' 
        ' frmLotLineDesignerOld
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(954, 371)
        Controls.Add(cmdHelp)
        Controls.Add(cmdExit)
        Controls.Add(cmdSkip)
        Controls.Add(cmdOk)
        Controls.Add(TabControl1)
        Name = "frmLotLineDesignerOld"
        Text = "Lot Line Designer     Copyright www.landtools.example"
        TabControl1.ResumeLayout(False)
        TabPage1.ResumeLayout(False)
        TabPage1.PerformLayout()
        GroupBox8.ResumeLayout(False)
        GroupBox8.PerformLayout()
        GroupBox7.ResumeLayout(False)
        GroupBox7.PerformLayout()
        GroupBox6.ResumeLayout(False)
        GroupBox6.PerformLayout()
        GroupBox5.ResumeLayout(False)
        GroupBox5.PerformLayout()
        GroupBox4.ResumeLayout(False)
        GroupBox4.PerformLayout()
        GroupBox3.ResumeLayout(False)
        GroupBox3.PerformLayout()
        GroupBox2.ResumeLayout(False)
        GroupBox2.PerformLayout()
        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        TabPage2.ResumeLayout(False)
        ResumeLayout(False)
    End Sub
End Class
