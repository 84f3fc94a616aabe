Partial Class frmPipeEdit6
    Inherits System.Windows.Forms.Form

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents DataGridViewPipes As System.Windows.Forms.DataGridView
    Friend WithEvents PipeEditTableBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents PipeEdit As CivilEssentials.PipeEdit
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents DataGridViewStructures As System.Windows.Forms.DataGridView
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents rbShowCenter As System.Windows.Forms.RadioButton
    Friend WithEvents rbShowProjected As System.Windows.Forms.RadioButton
    Friend WithEvents chkShowDrop As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents cboSumpSettings As System.Windows.Forms.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents cmdBulkAdjust As System.Windows.Forms.Button
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents rbEnforceMinimum As System.Windows.Forms.RadioButton
    Friend WithEvents rbHoldDifferences As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents rbSlopeAjustEnd As System.Windows.Forms.RadioButton
    Friend WithEvents rbSlopeAdjustStart As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cboSizeChangeCausesInvertOrObvert As System.Windows.Forms.ComboBox
    Friend WithEvents cboResizePropogation As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents rbHoldGradeDownstream As System.Windows.Forms.RadioButton
    Friend WithEvents rbHoldGradeUpstream As System.Windows.Forms.RadioButton
    Friend WithEvents rbNoHoldGrade As System.Windows.Forms.RadioButton
    Friend WithEvents cmdLoad As System.Windows.Forms.Button
    Friend WithEvents cmdHere As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents lblError As System.Windows.Forms.Label
    Friend WithEvents DropDownData As CivilEssentials.DropDownData
    Friend WithEvents dgAttachedPipes As System.Windows.Forms.DataGridView
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblNoPipes As System.Windows.Forms.Label
    Friend WithEvents lblSaving As System.Windows.Forms.Label
    Friend WithEvents lblMessageToUser As System.Windows.Forms.Label

End Class
