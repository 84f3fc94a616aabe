<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProfileEdit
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
        Me.btn_UptadeProfile = New System.Windows.Forms.Button()
        Me.BTN_AddStation = New System.Windows.Forms.Button()
        Me.btn_Cancel = New System.Windows.Forms.Button()
        Me.btn_DeleteStation = New System.Windows.Forms.Button()
        Me.btn_MoveStations = New System.Windows.Forms.Button()
        Me.btn_InsertByGrade = New System.Windows.Forms.Button()
        Me.ProfileDataGridView = New System.Windows.Forms.DataGridView()
        Me.NO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PVI_STATION = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PVI_ELEVATION = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GRADE_IN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GRADE_OUT = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GRADE_CHANGE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PROFILE_CURVE_TYPE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PROFILE_CURVE_LENGTH = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.K_VALUE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CURVE_RADIUS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ASYMETRIC_LENGTH_1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ASYMETRIC_LENGTH_2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.ProfileDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btn_UptadeProfile
        '
        Me.btn_UptadeProfile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_UptadeProfile.Location = New System.Drawing.Point(16, 253)
        Me.btn_UptadeProfile.Margin = New System.Windows.Forms.Padding(4)
        Me.btn_UptadeProfile.Name = "btn_UptadeProfile"
        Me.btn_UptadeProfile.Size = New System.Drawing.Size(145, 27)
        Me.btn_UptadeProfile.TabIndex = 1
        Me.btn_UptadeProfile.Text = "Update Profile"
        Me.btn_UptadeProfile.UseVisualStyleBackColor = True
        '
        'BTN_AddStation
        '
        Me.BTN_AddStation.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BTN_AddStation.Location = New System.Drawing.Point(169, 253)
        Me.BTN_AddStation.Margin = New System.Windows.Forms.Padding(4)
        Me.BTN_AddStation.Name = "BTN_AddStation"
        Me.BTN_AddStation.Size = New System.Drawing.Size(145, 27)
        Me.BTN_AddStation.TabIndex = 2
        Me.BTN_AddStation.Text = "Add Station"
        Me.BTN_AddStation.UseVisualStyleBackColor = True
        '
        'btn_Cancel
        '
        Me.btn_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Cancel.Location = New System.Drawing.Point(1044, 253)
        Me.btn_Cancel.Margin = New System.Windows.Forms.Padding(4)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(145, 27)
        Me.btn_Cancel.TabIndex = 3
        Me.btn_Cancel.Text = "Close"
        Me.btn_Cancel.UseVisualStyleBackColor = True
        '
        'btn_DeleteStation
        '
        Me.btn_DeleteStation.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_DeleteStation.Location = New System.Drawing.Point(629, 253)
        Me.btn_DeleteStation.Margin = New System.Windows.Forms.Padding(4)
        Me.btn_DeleteStation.Name = "btn_DeleteStation"
        Me.btn_DeleteStation.Size = New System.Drawing.Size(145, 27)
        Me.btn_DeleteStation.TabIndex = 4
        Me.btn_DeleteStation.Text = "Delete Station"
        Me.btn_DeleteStation.UseVisualStyleBackColor = True
        '
        'btn_MoveStations
        '
        Me.btn_MoveStations.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_MoveStations.Location = New System.Drawing.Point(475, 253)
        Me.btn_MoveStations.Margin = New System.Windows.Forms.Padding(4)
        Me.btn_MoveStations.Name = "btn_MoveStations"
        Me.btn_MoveStations.Size = New System.Drawing.Size(145, 27)
        Me.btn_MoveStations.TabIndex = 5
        Me.btn_MoveStations.Text = "Move Stations"
        Me.btn_MoveStations.UseVisualStyleBackColor = True
        '
        'btn_InsertByGrade
        '
        Me.btn_InsertByGrade.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_InsertByGrade.Location = New System.Drawing.Point(322, 253)
        Me.btn_InsertByGrade.Margin = New System.Windows.Forms.Padding(4)
        Me.btn_InsertByGrade.Name = "btn_InsertByGrade"
        Me.btn_InsertByGrade.Size = New System.Drawing.Size(145, 27)
        Me.btn_InsertByGrade.TabIndex = 6
        Me.btn_InsertByGrade.Text = "Insert By Grade"
        Me.btn_InsertByGrade.UseVisualStyleBackColor = True
        '
        'ProfileDataGridView
        '
        Me.ProfileDataGridView.AllowUserToAddRows = False
        Me.ProfileDataGridView.AllowUserToDeleteRows = False
        Me.ProfileDataGridView.AllowUserToResizeRows = False
        Me.ProfileDataGridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ProfileDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.ProfileDataGridView.BackgroundColor = System.Drawing.SystemColors.Control
        Me.ProfileDataGridView.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.ProfileDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ProfileDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NO, Me.PVI_STATION, Me.PVI_ELEVATION, Me.GRADE_IN, Me.GRADE_OUT, Me.GRADE_CHANGE, Me.PROFILE_CURVE_TYPE, Me.PROFILE_CURVE_LENGTH, Me.K_VALUE, Me.CURVE_RADIUS, Me.ASYMETRIC_LENGTH_1, Me.ASYMETRIC_LENGTH_2})
        Me.ProfileDataGridView.Location = New System.Drawing.Point(16, 12)
        Me.ProfileDataGridView.Name = "ProfileDataGridView"
        Me.ProfileDataGridView.RowHeadersVisible = False
        Me.ProfileDataGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.ProfileDataGridView.RowTemplate.Height = 24
        Me.ProfileDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.ProfileDataGridView.ShowCellErrors = False
        Me.ProfileDataGridView.ShowCellToolTips = False
        Me.ProfileDataGridView.ShowEditingIcon = False
        Me.ProfileDataGridView.Size = New System.Drawing.Size(1170, 225)
        Me.ProfileDataGridView.TabIndex = 7
        '
        'NO
        '
        Me.NO.HeaderText = "No"
        Me.NO.Name = "NO"
        Me.NO.ReadOnly = True
        Me.NO.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'PVI_STATION
        '
        Me.PVI_STATION.HeaderText = "Pvi Station"
        Me.PVI_STATION.Name = "PVI_STATION"
        Me.PVI_STATION.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'PVI_ELEVATION
        '
        Me.PVI_ELEVATION.HeaderText = "Pvi Elevation"
        Me.PVI_ELEVATION.Name = "PVI_ELEVATION"
        Me.PVI_ELEVATION.ReadOnly = True
        Me.PVI_ELEVATION.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'GRADE_IN
        '
        Me.GRADE_IN.HeaderText = "Grade In"
        Me.GRADE_IN.Name = "GRADE_IN"
        Me.GRADE_IN.ReadOnly = True
        Me.GRADE_IN.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'GRADE_OUT
        '
        Me.GRADE_OUT.HeaderText = "Grade Out"
        Me.GRADE_OUT.Name = "GRADE_OUT"
        Me.GRADE_OUT.ReadOnly = True
        Me.GRADE_OUT.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GRADE_OUT.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'GRADE_CHANGE
        '
        Me.GRADE_CHANGE.HeaderText = "Grade Change"
        Me.GRADE_CHANGE.Name = "GRADE_CHANGE"
        Me.GRADE_CHANGE.ReadOnly = True
        Me.GRADE_CHANGE.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GRADE_CHANGE.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'PROFILE_CURVE_TYPE
        '
        Me.PROFILE_CURVE_TYPE.HeaderText = "Profile Curve Type"
        Me.PROFILE_CURVE_TYPE.Name = "PROFILE_CURVE_TYPE"
        Me.PROFILE_CURVE_TYPE.ReadOnly = True
        Me.PROFILE_CURVE_TYPE.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'PROFILE_CURVE_LENGTH
        '
        Me.PROFILE_CURVE_LENGTH.HeaderText = "Profile Curve Length"
        Me.PROFILE_CURVE_LENGTH.Name = "PROFILE_CURVE_LENGTH"
        Me.PROFILE_CURVE_LENGTH.ReadOnly = True
        Me.PROFILE_CURVE_LENGTH.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'K_VALUE
        '
        Me.K_VALUE.HeaderText = "K Value"
        Me.K_VALUE.Name = "K_VALUE"
        Me.K_VALUE.ReadOnly = True
        Me.K_VALUE.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'CURVE_RADIUS
        '
        Me.CURVE_RADIUS.HeaderText = "Curve Radius"
        Me.CURVE_RADIUS.Name = "CURVE_RADIUS"
        Me.CURVE_RADIUS.ReadOnly = True
        Me.CURVE_RADIUS.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ASYMETRIC_LENGTH_1
        '
        Me.ASYMETRIC_LENGTH_1.HeaderText = "Asymmetric Length 1"
        Me.ASYMETRIC_LENGTH_1.Name = "ASYMETRIC_LENGTH_1"
        Me.ASYMETRIC_LENGTH_1.ReadOnly = True
        Me.ASYMETRIC_LENGTH_1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ASYMETRIC_LENGTH_2
        '
        Me.ASYMETRIC_LENGTH_2.HeaderText = "Asymmetric Length 2"
        Me.ASYMETRIC_LENGTH_2.Name = "ASYMETRIC_LENGTH_2"
        Me.ASYMETRIC_LENGTH_2.ReadOnly = True
        Me.ASYMETRIC_LENGTH_2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'frmProfileEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1204, 293)
        Me.Controls.Add(Me.ProfileDataGridView)
        Me.Controls.Add(Me.btn_InsertByGrade)
        Me.Controls.Add(Me.btn_MoveStations)
        Me.Controls.Add(Me.btn_DeleteStation)
        Me.Controls.Add(Me.btn_Cancel)
        Me.Controls.Add(Me.BTN_AddStation)
        Me.Controls.Add(Me.btn_UptadeProfile)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(1210, 326)
        Me.Name = "frmProfileEdit"
        Me.ShowIcon = False
        Me.Text = "Profile Editor"
        CType(Me.ProfileDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btn_UptadeProfile As Button
    Friend WithEvents BTN_AddStation As Button
    Friend WithEvents btn_Cancel As Button
    Friend WithEvents btn_DeleteStation As Button
    Friend WithEvents btn_MoveStations As Button
    Friend WithEvents btn_InsertByGrade As Button
    Friend WithEvents ProfileDataGridView As DataGridView
    Friend WithEvents NO As DataGridViewTextBoxColumn
    Friend WithEvents PVI_STATION As DataGridViewTextBoxColumn
    Friend WithEvents PVI_ELEVATION As DataGridViewTextBoxColumn
    Friend WithEvents GRADE_IN As DataGridViewTextBoxColumn
    Friend WithEvents GRADE_OUT As DataGridViewTextBoxColumn
    Friend WithEvents GRADE_CHANGE As DataGridViewTextBoxColumn
    Friend WithEvents PROFILE_CURVE_TYPE As DataGridViewTextBoxColumn
    Friend WithEvents PROFILE_CURVE_LENGTH As DataGridViewTextBoxColumn
    Friend WithEvents K_VALUE As DataGridViewTextBoxColumn
    Friend WithEvents CURVE_RADIUS As DataGridViewTextBoxColumn
    Friend WithEvents ASYMETRIC_LENGTH_1 As DataGridViewTextBoxColumn
    Friend WithEvents ASYMETRIC_LENGTH_2 As DataGridViewTextBoxColumn
End Class
