<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectionSet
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
        Me.components = New System.ComponentModel.Container()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.CheckBoxPickDescription = New System.Windows.Forms.CheckBox()
        Me.CheckBoxPickNumber = New System.Windows.Forms.CheckBox()
        Me.CheckBoxPickRawDescription = New System.Windows.Forms.CheckBox()
        Me.CheckBoxPickName = New System.Windows.Forms.CheckBox()
        Me.CheckBoxPickElevation = New System.Windows.Forms.CheckBox()
        Me.CheckBoxPickLinetype = New System.Windows.Forms.CheckBox()
        Me.CheckBoxPickDimensionStyle = New System.Windows.Forms.CheckBox()
        Me.CheckBoxPickColor = New System.Windows.Forms.CheckBox()
        Me.CheckBoxPickTextStyle = New System.Windows.Forms.CheckBox()
        Me.CheckBoxPickBlock = New System.Windows.Forms.CheckBox()
        Me.CheckBoxPickLayer = New System.Windows.Forms.CheckBox()
        Me.CheckBoxPickObject = New System.Windows.Forms.CheckBox()
        Me.ButtonPickObjects = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ButtonListNames = New System.Windows.Forms.Button()
        Me.ButtonListLinetypes = New System.Windows.Forms.Button()
        Me.ButtonListColors = New System.Windows.Forms.Button()
        Me.ButtonListDimensionStyles = New System.Windows.Forms.Button()
        Me.ButtonListTextStyles = New System.Windows.Forms.Button()
        Me.ButtonListBlocks = New System.Windows.Forms.Button()
        Me.ButtonListLayers = New System.Windows.Forms.Button()
        Me.ButtonListObject = New System.Windows.Forms.Button()
        Me.TextBoxSearchElevations = New System.Windows.Forms.TextBox()
        Me.TextBoxSearchDescriptions = New System.Windows.Forms.TextBox()
        Me.TextBoxSearchRawDescriptions = New System.Windows.Forms.TextBox()
        Me.TextBoxSearchNames = New System.Windows.Forms.TextBox()
        Me.TextBoxSearchNumbers = New System.Windows.Forms.TextBox()
        Me.TextBoxSearchLinetypes = New System.Windows.Forms.TextBox()
        Me.TextBoxSearchColors = New System.Windows.Forms.TextBox()
        Me.TextBoxSearchDimensionStyles = New System.Windows.Forms.TextBox()
        Me.TextBoxSearchTextStyles = New System.Windows.Forms.TextBox()
        Me.TextBoxSearchBlocks = New System.Windows.Forms.TextBox()
        Me.TextBoxSearchLayers = New System.Windows.Forms.TextBox()
        Me.TextBoxSearchObjects = New System.Windows.Forms.TextBox()
        Me.ButtonAnalyze = New System.Windows.Forms.Button()
        Me.LabelResults = New System.Windows.Forms.Label()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.GroupBox4)
        Me.GroupBox1.Controls.Add(Me.CheckBoxPickName)
        Me.GroupBox1.Controls.Add(Me.CheckBoxPickElevation)
        Me.GroupBox1.Controls.Add(Me.CheckBoxPickLinetype)
        Me.GroupBox1.Controls.Add(Me.CheckBoxPickDimensionStyle)
        Me.GroupBox1.Controls.Add(Me.CheckBoxPickColor)
        Me.GroupBox1.Controls.Add(Me.CheckBoxPickTextStyle)
        Me.GroupBox1.Controls.Add(Me.CheckBoxPickBlock)
        Me.GroupBox1.Controls.Add(Me.CheckBoxPickLayer)
        Me.GroupBox1.Controls.Add(Me.CheckBoxPickObject)
        Me.GroupBox1.Location = New System.Drawing.Point(18, 21)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(126, 416)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Which Properties?"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.CheckBoxPickDescription)
        Me.GroupBox4.Controls.Add(Me.CheckBoxPickNumber)
        Me.GroupBox4.Controls.Add(Me.CheckBoxPickRawDescription)
        Me.GroupBox4.Location = New System.Drawing.Point(6, 295)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(114, 109)
        Me.GroupBox4.TabIndex = 11
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "COGO Points"
        '
        'CheckBoxPickDescription
        '
        Me.CheckBoxPickDescription.AutoSize = True
        Me.CheckBoxPickDescription.Location = New System.Drawing.Point(6, 20)
        Me.CheckBoxPickDescription.Name = "CheckBoxPickDescription"
        Me.CheckBoxPickDescription.Size = New System.Drawing.Size(79, 17)
        Me.CheckBoxPickDescription.TabIndex = 8
        Me.CheckBoxPickDescription.Text = "Description"
        Me.CheckBoxPickDescription.UseVisualStyleBackColor = True
        '
        'CheckBoxPickNumber
        '
        Me.CheckBoxPickNumber.AutoSize = True
        Me.CheckBoxPickNumber.Location = New System.Drawing.Point(6, 80)
        Me.CheckBoxPickNumber.Name = "CheckBoxPickNumber"
        Me.CheckBoxPickNumber.Size = New System.Drawing.Size(63, 17)
        Me.CheckBoxPickNumber.TabIndex = 11
        Me.CheckBoxPickNumber.Text = "Number"
        Me.CheckBoxPickNumber.UseVisualStyleBackColor = True
        '
        'CheckBoxPickRawDescription
        '
        Me.CheckBoxPickRawDescription.AutoSize = True
        Me.CheckBoxPickRawDescription.Location = New System.Drawing.Point(6, 50)
        Me.CheckBoxPickRawDescription.Name = "CheckBoxPickRawDescription"
        Me.CheckBoxPickRawDescription.Size = New System.Drawing.Size(104, 17)
        Me.CheckBoxPickRawDescription.TabIndex = 9
        Me.CheckBoxPickRawDescription.Text = "Raw Description"
        Me.CheckBoxPickRawDescription.UseVisualStyleBackColor = True
        '
        'CheckBoxPickName
        '
        Me.CheckBoxPickName.AutoSize = True
        Me.CheckBoxPickName.Location = New System.Drawing.Point(11, 240)
        Me.CheckBoxPickName.Name = "CheckBoxPickName"
        Me.CheckBoxPickName.Size = New System.Drawing.Size(54, 17)
        Me.CheckBoxPickName.TabIndex = 10
        Me.CheckBoxPickName.Text = "Name"
        Me.CheckBoxPickName.UseVisualStyleBackColor = True
        '
        'CheckBoxPickElevation
        '
        Me.CheckBoxPickElevation.AutoSize = True
        Me.CheckBoxPickElevation.Location = New System.Drawing.Point(11, 270)
        Me.CheckBoxPickElevation.Name = "CheckBoxPickElevation"
        Me.CheckBoxPickElevation.Size = New System.Drawing.Size(70, 17)
        Me.CheckBoxPickElevation.TabIndex = 7
        Me.CheckBoxPickElevation.Text = "Elevation"
        Me.CheckBoxPickElevation.UseVisualStyleBackColor = True
        '
        'CheckBoxPickLinetype
        '
        Me.CheckBoxPickLinetype.AutoSize = True
        Me.CheckBoxPickLinetype.Location = New System.Drawing.Point(11, 210)
        Me.CheckBoxPickLinetype.Name = "CheckBoxPickLinetype"
        Me.CheckBoxPickLinetype.Size = New System.Drawing.Size(66, 17)
        Me.CheckBoxPickLinetype.TabIndex = 6
        Me.CheckBoxPickLinetype.Text = "Linetype"
        Me.CheckBoxPickLinetype.UseVisualStyleBackColor = True
        '
        'CheckBoxPickDimensionStyle
        '
        Me.CheckBoxPickDimensionStyle.AutoSize = True
        Me.CheckBoxPickDimensionStyle.Location = New System.Drawing.Point(11, 150)
        Me.CheckBoxPickDimensionStyle.Name = "CheckBoxPickDimensionStyle"
        Me.CheckBoxPickDimensionStyle.Size = New System.Drawing.Size(101, 17)
        Me.CheckBoxPickDimensionStyle.TabIndex = 5
        Me.CheckBoxPickDimensionStyle.Text = "Dimension Style"
        Me.CheckBoxPickDimensionStyle.UseVisualStyleBackColor = True
        '
        'CheckBoxPickColor
        '
        Me.CheckBoxPickColor.AutoSize = True
        Me.CheckBoxPickColor.Location = New System.Drawing.Point(10, 180)
        Me.CheckBoxPickColor.Name = "CheckBoxPickColor"
        Me.CheckBoxPickColor.Size = New System.Drawing.Size(50, 17)
        Me.CheckBoxPickColor.TabIndex = 4
        Me.CheckBoxPickColor.Text = "Color"
        Me.CheckBoxPickColor.UseVisualStyleBackColor = True
        '
        'CheckBoxPickTextStyle
        '
        Me.CheckBoxPickTextStyle.AutoSize = True
        Me.CheckBoxPickTextStyle.Location = New System.Drawing.Point(11, 120)
        Me.CheckBoxPickTextStyle.Name = "CheckBoxPickTextStyle"
        Me.CheckBoxPickTextStyle.Size = New System.Drawing.Size(73, 17)
        Me.CheckBoxPickTextStyle.TabIndex = 3
        Me.CheckBoxPickTextStyle.Text = "Text Style"
        Me.CheckBoxPickTextStyle.UseVisualStyleBackColor = True
        '
        'CheckBoxPickBlock
        '
        Me.CheckBoxPickBlock.AutoSize = True
        Me.CheckBoxPickBlock.Location = New System.Drawing.Point(11, 90)
        Me.CheckBoxPickBlock.Name = "CheckBoxPickBlock"
        Me.CheckBoxPickBlock.Size = New System.Drawing.Size(53, 17)
        Me.CheckBoxPickBlock.TabIndex = 2
        Me.CheckBoxPickBlock.Text = "Block"
        Me.CheckBoxPickBlock.UseVisualStyleBackColor = True
        '
        'CheckBoxPickLayer
        '
        Me.CheckBoxPickLayer.AutoSize = True
        Me.CheckBoxPickLayer.Location = New System.Drawing.Point(11, 60)
        Me.CheckBoxPickLayer.Name = "CheckBoxPickLayer"
        Me.CheckBoxPickLayer.Size = New System.Drawing.Size(52, 17)
        Me.CheckBoxPickLayer.TabIndex = 1
        Me.CheckBoxPickLayer.Text = "Layer"
        Me.CheckBoxPickLayer.UseVisualStyleBackColor = True
        '
        'CheckBoxPickObject
        '
        Me.CheckBoxPickObject.AutoSize = True
        Me.CheckBoxPickObject.Location = New System.Drawing.Point(11, 30)
        Me.CheckBoxPickObject.Name = "CheckBoxPickObject"
        Me.CheckBoxPickObject.Size = New System.Drawing.Size(78, 17)
        Me.CheckBoxPickObject.TabIndex = 0
        Me.CheckBoxPickObject.Text = "DXF Name"
        Me.CheckBoxPickObject.UseVisualStyleBackColor = True
        '
        'ButtonPickObjects
        '
        Me.ButtonPickObjects.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonPickObjects.Enabled = False
        Me.ButtonPickObjects.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonPickObjects.ImageKey = "Select.ico"
        Me.ButtonPickObjects.Location = New System.Drawing.Point(451, 40)
        Me.ButtonPickObjects.Name = "ButtonPickObjects"
        Me.ButtonPickObjects.Size = New System.Drawing.Size(63, 37)
        Me.ButtonPickObjects.TabIndex = 12
        Me.ButtonPickObjects.TabStop = False
        Me.ButtonPickObjects.Text = "Pick"
        Me.ToolTip1.SetToolTip(Me.ButtonPickObjects, "Set the criteria based on an object that you select.")
        Me.ButtonPickObjects.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.ButtonListNames)
        Me.GroupBox2.Controls.Add(Me.ButtonListLinetypes)
        Me.GroupBox2.Controls.Add(Me.ButtonListColors)
        Me.GroupBox2.Controls.Add(Me.ButtonListDimensionStyles)
        Me.GroupBox2.Controls.Add(Me.ButtonListTextStyles)
        Me.GroupBox2.Controls.Add(Me.ButtonListBlocks)
        Me.GroupBox2.Controls.Add(Me.ButtonListLayers)
        Me.GroupBox2.Controls.Add(Me.ButtonListObject)
        Me.GroupBox2.Controls.Add(Me.TextBoxSearchElevations)
        Me.GroupBox2.Controls.Add(Me.TextBoxSearchDescriptions)
        Me.GroupBox2.Controls.Add(Me.TextBoxSearchRawDescriptions)
        Me.GroupBox2.Controls.Add(Me.TextBoxSearchNames)
        Me.GroupBox2.Controls.Add(Me.TextBoxSearchNumbers)
        Me.GroupBox2.Controls.Add(Me.TextBoxSearchLinetypes)
        Me.GroupBox2.Controls.Add(Me.TextBoxSearchColors)
        Me.GroupBox2.Controls.Add(Me.TextBoxSearchDimensionStyles)
        Me.GroupBox2.Controls.Add(Me.TextBoxSearchTextStyles)
        Me.GroupBox2.Controls.Add(Me.TextBoxSearchBlocks)
        Me.GroupBox2.Controls.Add(Me.TextBoxSearchLayers)
        Me.GroupBox2.Controls.Add(Me.TextBoxSearchObjects)
        Me.GroupBox2.Location = New System.Drawing.Point(142, 21)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(302, 416)
        Me.GroupBox2.TabIndex = 11
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Current Criteria"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(91, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(31, 13)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "(and)"
        '
        'ButtonListNames
        '
        Me.ButtonListNames.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonListNames.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonListNames.Location = New System.Drawing.Point(265, 237)
        Me.ButtonListNames.Name = "ButtonListNames"
        Me.ButtonListNames.Size = New System.Drawing.Size(26, 23)
        Me.ButtonListNames.TabIndex = 19
        Me.ButtonListNames.Text = "..."
        Me.ButtonListNames.UseVisualStyleBackColor = True
        '
        'ButtonListLinetypes
        '
        Me.ButtonListLinetypes.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonListLinetypes.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonListLinetypes.Location = New System.Drawing.Point(265, 207)
        Me.ButtonListLinetypes.Name = "ButtonListLinetypes"
        Me.ButtonListLinetypes.Size = New System.Drawing.Size(26, 23)
        Me.ButtonListLinetypes.TabIndex = 18
        Me.ButtonListLinetypes.Text = "..."
        Me.ButtonListLinetypes.UseVisualStyleBackColor = True
        '
        'ButtonListColors
        '
        Me.ButtonListColors.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonListColors.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonListColors.Location = New System.Drawing.Point(265, 177)
        Me.ButtonListColors.Name = "ButtonListColors"
        Me.ButtonListColors.Size = New System.Drawing.Size(26, 23)
        Me.ButtonListColors.TabIndex = 17
        Me.ButtonListColors.Text = "..."
        Me.ButtonListColors.UseVisualStyleBackColor = True
        '
        'ButtonListDimensionStyles
        '
        Me.ButtonListDimensionStyles.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonListDimensionStyles.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonListDimensionStyles.Location = New System.Drawing.Point(265, 147)
        Me.ButtonListDimensionStyles.Name = "ButtonListDimensionStyles"
        Me.ButtonListDimensionStyles.Size = New System.Drawing.Size(26, 23)
        Me.ButtonListDimensionStyles.TabIndex = 16
        Me.ButtonListDimensionStyles.Text = "..."
        Me.ButtonListDimensionStyles.UseVisualStyleBackColor = True
        '
        'ButtonListTextStyles
        '
        Me.ButtonListTextStyles.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonListTextStyles.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonListTextStyles.Location = New System.Drawing.Point(265, 117)
        Me.ButtonListTextStyles.Name = "ButtonListTextStyles"
        Me.ButtonListTextStyles.Size = New System.Drawing.Size(26, 23)
        Me.ButtonListTextStyles.TabIndex = 15
        Me.ButtonListTextStyles.Text = "..."
        Me.ButtonListTextStyles.UseVisualStyleBackColor = True
        '
        'ButtonListBlocks
        '
        Me.ButtonListBlocks.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonListBlocks.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonListBlocks.Location = New System.Drawing.Point(265, 87)
        Me.ButtonListBlocks.Name = "ButtonListBlocks"
        Me.ButtonListBlocks.Size = New System.Drawing.Size(26, 23)
        Me.ButtonListBlocks.TabIndex = 14
        Me.ButtonListBlocks.Text = "..."
        Me.ButtonListBlocks.UseVisualStyleBackColor = True
        '
        'ButtonListLayers
        '
        Me.ButtonListLayers.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonListLayers.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonListLayers.Location = New System.Drawing.Point(265, 57)
        Me.ButtonListLayers.Name = "ButtonListLayers"
        Me.ButtonListLayers.Size = New System.Drawing.Size(26, 23)
        Me.ButtonListLayers.TabIndex = 13
        Me.ButtonListLayers.Text = "..."
        Me.ButtonListLayers.UseVisualStyleBackColor = True
        '
        'ButtonListObject
        '
        Me.ButtonListObject.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonListObject.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonListObject.Location = New System.Drawing.Point(265, 27)
        Me.ButtonListObject.Name = "ButtonListObject"
        Me.ButtonListObject.Size = New System.Drawing.Size(26, 23)
        Me.ButtonListObject.TabIndex = 12
        Me.ButtonListObject.Text = "..."
        Me.ButtonListObject.UseVisualStyleBackColor = True
        '
        'TextBoxSearchElevations
        '
        Me.TextBoxSearchElevations.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxSearchElevations.Enabled = False
        Me.TextBoxSearchElevations.Location = New System.Drawing.Point(10, 268)
        Me.TextBoxSearchElevations.Name = "TextBoxSearchElevations"
        Me.TextBoxSearchElevations.Size = New System.Drawing.Size(244, 20)
        Me.TextBoxSearchElevations.TabIndex = 11
        '
        'TextBoxSearchDescriptions
        '
        Me.TextBoxSearchDescriptions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxSearchDescriptions.Enabled = False
        Me.TextBoxSearchDescriptions.Location = New System.Drawing.Point(10, 312)
        Me.TextBoxSearchDescriptions.Name = "TextBoxSearchDescriptions"
        Me.TextBoxSearchDescriptions.Size = New System.Drawing.Size(244, 20)
        Me.TextBoxSearchDescriptions.TabIndex = 10
        '
        'TextBoxSearchRawDescriptions
        '
        Me.TextBoxSearchRawDescriptions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxSearchRawDescriptions.Enabled = False
        Me.TextBoxSearchRawDescriptions.Location = New System.Drawing.Point(10, 342)
        Me.TextBoxSearchRawDescriptions.Name = "TextBoxSearchRawDescriptions"
        Me.TextBoxSearchRawDescriptions.Size = New System.Drawing.Size(244, 20)
        Me.TextBoxSearchRawDescriptions.TabIndex = 9
        '
        'TextBoxSearchNames
        '
        Me.TextBoxSearchNames.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxSearchNames.Enabled = False
        Me.TextBoxSearchNames.Location = New System.Drawing.Point(10, 238)
        Me.TextBoxSearchNames.Name = "TextBoxSearchNames"
        Me.TextBoxSearchNames.Size = New System.Drawing.Size(244, 20)
        Me.TextBoxSearchNames.TabIndex = 8
        '
        'TextBoxSearchNumbers
        '
        Me.TextBoxSearchNumbers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxSearchNumbers.Enabled = False
        Me.TextBoxSearchNumbers.Location = New System.Drawing.Point(10, 372)
        Me.TextBoxSearchNumbers.Name = "TextBoxSearchNumbers"
        Me.TextBoxSearchNumbers.Size = New System.Drawing.Size(244, 20)
        Me.TextBoxSearchNumbers.TabIndex = 7
        '
        'TextBoxSearchLinetypes
        '
        Me.TextBoxSearchLinetypes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxSearchLinetypes.Enabled = False
        Me.TextBoxSearchLinetypes.Location = New System.Drawing.Point(10, 208)
        Me.TextBoxSearchLinetypes.Name = "TextBoxSearchLinetypes"
        Me.TextBoxSearchLinetypes.Size = New System.Drawing.Size(244, 20)
        Me.TextBoxSearchLinetypes.TabIndex = 6
        '
        'TextBoxSearchColors
        '
        Me.TextBoxSearchColors.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxSearchColors.Enabled = False
        Me.TextBoxSearchColors.Location = New System.Drawing.Point(10, 178)
        Me.TextBoxSearchColors.Name = "TextBoxSearchColors"
        Me.TextBoxSearchColors.Size = New System.Drawing.Size(244, 20)
        Me.TextBoxSearchColors.TabIndex = 5
        '
        'TextBoxSearchDimensionStyles
        '
        Me.TextBoxSearchDimensionStyles.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxSearchDimensionStyles.Enabled = False
        Me.TextBoxSearchDimensionStyles.Location = New System.Drawing.Point(10, 148)
        Me.TextBoxSearchDimensionStyles.Name = "TextBoxSearchDimensionStyles"
        Me.TextBoxSearchDimensionStyles.Size = New System.Drawing.Size(244, 20)
        Me.TextBoxSearchDimensionStyles.TabIndex = 4
        '
        'TextBoxSearchTextStyles
        '
        Me.TextBoxSearchTextStyles.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxSearchTextStyles.Enabled = False
        Me.TextBoxSearchTextStyles.Location = New System.Drawing.Point(10, 118)
        Me.TextBoxSearchTextStyles.Name = "TextBoxSearchTextStyles"
        Me.TextBoxSearchTextStyles.Size = New System.Drawing.Size(244, 20)
        Me.TextBoxSearchTextStyles.TabIndex = 3
        '
        'TextBoxSearchBlocks
        '
        Me.TextBoxSearchBlocks.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxSearchBlocks.Enabled = False
        Me.TextBoxSearchBlocks.Location = New System.Drawing.Point(10, 88)
        Me.TextBoxSearchBlocks.Name = "TextBoxSearchBlocks"
        Me.TextBoxSearchBlocks.Size = New System.Drawing.Size(244, 20)
        Me.TextBoxSearchBlocks.TabIndex = 2
        '
        'TextBoxSearchLayers
        '
        Me.TextBoxSearchLayers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxSearchLayers.Enabled = False
        Me.TextBoxSearchLayers.Location = New System.Drawing.Point(10, 58)
        Me.TextBoxSearchLayers.Name = "TextBoxSearchLayers"
        Me.TextBoxSearchLayers.Size = New System.Drawing.Size(244, 20)
        Me.TextBoxSearchLayers.TabIndex = 1
        '
        'TextBoxSearchObjects
        '
        Me.TextBoxSearchObjects.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxSearchObjects.Enabled = False
        Me.TextBoxSearchObjects.Location = New System.Drawing.Point(10, 28)
        Me.TextBoxSearchObjects.Name = "TextBoxSearchObjects"
        Me.TextBoxSearchObjects.Size = New System.Drawing.Size(244, 20)
        Me.TextBoxSearchObjects.TabIndex = 0
        '
        'ButtonAnalyze
        '
        Me.ButtonAnalyze.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonAnalyze.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonAnalyze.ImageKey = "Select.ico"
        Me.ButtonAnalyze.Location = New System.Drawing.Point(24, 444)
        Me.ButtonAnalyze.Name = "ButtonAnalyze"
        Me.ButtonAnalyze.Size = New System.Drawing.Size(95, 37)
        Me.ButtonAnalyze.TabIndex = 13
        Me.ButtonAnalyze.TabStop = False
        Me.ButtonAnalyze.Text = "Analyze"
        Me.ToolTip1.SetToolTip(Me.ButtonAnalyze, "Evaluate how many objects would be selected using the current criteria")
        Me.ButtonAnalyze.UseVisualStyleBackColor = True
        '
        'LabelResults
        '
        Me.LabelResults.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelResults.AutoSize = True
        Me.LabelResults.Location = New System.Drawing.Point(119, 450)
        Me.LabelResults.Name = "LabelResults"
        Me.LabelResults.Size = New System.Drawing.Size(42, 13)
        Me.LabelResults.TabIndex = 13
        Me.LabelResults.Text = "Results"
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.Location = New System.Drawing.Point(420, 446)
        Me.cmdHelp.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(60, 37)
        Me.cmdHelp.TabIndex = 16
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(336, 446)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(60, 37)
        Me.cmdCancel.TabIndex = 15
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(272, 446)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(60, 37)
        Me.cmdOK.TabIndex = 14
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'frmSelectionSet
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(520, 498)
        Me.Controls.Add(Me.ButtonPickObjects)
        Me.Controls.Add(Me.ButtonAnalyze)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.LabelResults)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(600000, 569)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(500, 500)
        Me.Name = "frmSelectionSet"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "www.cadtools.example  Selection Set"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBoxPickName As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxPickRawDescription As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxPickDescription As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxPickElevation As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxPickLinetype As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxPickDimensionStyle As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxPickColor As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxPickTextStyle As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxPickBlock As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxPickLayer As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxPickObject As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxPickNumber As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonPickObjects As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBoxSearchElevations As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSearchDescriptions As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSearchRawDescriptions As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSearchNames As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSearchNumbers As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSearchLinetypes As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSearchColors As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSearchDimensionStyles As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSearchTextStyles As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSearchBlocks As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSearchLayers As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSearchObjects As System.Windows.Forms.TextBox
    Friend WithEvents ButtonAnalyze As System.Windows.Forms.Button
    Friend WithEvents LabelResults As System.Windows.Forms.Label
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonListNames As System.Windows.Forms.Button
    Friend WithEvents ButtonListLinetypes As System.Windows.Forms.Button
    Friend WithEvents ButtonListColors As System.Windows.Forms.Button
    Friend WithEvents ButtonListDimensionStyles As System.Windows.Forms.Button
    Friend WithEvents ButtonListTextStyles As System.Windows.Forms.Button
    Friend WithEvents ButtonListBlocks As System.Windows.Forms.Button
    Friend WithEvents ButtonListLayers As System.Windows.Forms.Button
    Friend WithEvents ButtonListObject As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
