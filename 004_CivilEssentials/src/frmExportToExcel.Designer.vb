<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExportToExcel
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

    Friend WithEvents cmdCancel1 As Windows.Forms.Button
    Friend WithEvents cmdTab2Next As Windows.Forms.Button
    Friend WithEvents TabControl1 As Windows.Forms.TabControl
    Friend WithEvents TabPage1 As Windows.Forms.TabPage
    Friend WithEvents cmdSelectFile As Windows.Forms.Button
    Friend WithEvents txtExcelFile As Windows.Forms.TextBox
    Friend WithEvents Label5 As Windows.Forms.Label
    Friend WithEvents Label4 As Windows.Forms.Label
    Friend WithEvents TabPage2 As Windows.Forms.TabPage
    Friend WithEvents cmdTab1Next As Windows.Forms.Button
    Friend WithEvents Label1 As Windows.Forms.Label
    Friend WithEvents OpenExcelFileDialog As Windows.Forms.OpenFileDialog
    Friend WithEvents cmdLoadSettings As Windows.Forms.Button
    Friend WithEvents cmdSaveSettings As Windows.Forms.Button
    Friend WithEvents chkDebug As Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As Windows.Forms.GroupBox
    Friend WithEvents rbtImportFromExcel As Windows.Forms.RadioButton
    Friend WithEvents rdbExport2Excel As Windows.Forms.RadioButton
    Friend WithEvents cmdCancel2 As Windows.Forms.Button
    Friend WithEvents TabPage3 As Windows.Forms.TabPage
    Friend WithEvents cmdLoad As Windows.Forms.Button
    Friend WithEvents cmdSaveSelection As Windows.Forms.Button
    Friend WithEvents cmdRename As Windows.Forms.Button
    Friend WithEvents Label49 As Windows.Forms.Label
    Friend WithEvents cmdExport As Windows.Forms.Button
    Friend WithEvents cmdCancel3 As Windows.Forms.Button
    Friend WithEvents FontDialog1 As Windows.Forms.FontDialog
    Friend WithEvents Label51 As Windows.Forms.Label
    Friend WithEvents TabControl2 As Windows.Forms.TabControl
    Friend WithEvents TabPageMapDataToExcel As Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As Windows.Forms.GroupBox
    Friend WithEvents dgPipeEndInvert As Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn10 As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgPipeStartInvert As Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn7 As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgPipeData As Windows.Forms.DataGridView
    Friend WithEvents Label56 As Windows.Forms.Label
    Friend WithEvents dgStartManhole As Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn1 As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label55 As Windows.Forms.Label
    Friend WithEvents dgEndManhole As Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn4 As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label39 As Windows.Forms.Label
    Friend WithEvents Label8 As Windows.Forms.Label
    Friend WithEvents Label9 As Windows.Forms.Label
    Friend WithEvents txtStartRow As Windows.Forms.TextBox
    Friend WithEvents cboWorksheetName As Windows.Forms.ComboBox
    Friend WithEvents Label3 As Windows.Forms.Label
    Friend WithEvents Label6 As Windows.Forms.Label
    Friend WithEvents TabPageAdditionalSettings As System.Windows.Forms.TabPage
    Friend WithEvents lblExportHintCopyTemplate As System.Windows.Forms.Label
    Friend WithEvents lblExportHintInsertBlank As System.Windows.Forms.Label
    Friend WithEvents lblExportHintOverwrite As System.Windows.Forms.Label
    Friend WithEvents lblExportProcess As System.Windows.Forms.Label
    Friend WithEvents cboExportProcess As System.Windows.Forms.ComboBox
    Friend WithEvents chkUpdateDescription As System.Windows.Forms.CheckBox
    Friend WithEvents lblUpdateDescription As System.Windows.Forms.Label
    Friend WithEvents txtTemplateRow As System.Windows.Forms.TextBox
    Friend WithEvents lblTemplateRow As System.Windows.Forms.Label
    Friend WithEvents txtFamiliesColumn As System.Windows.Forms.TextBox
    Friend WithEvents txtFamiliesStartRow As System.Windows.Forms.TextBox
    Friend WithEvents lblFamily4 As System.Windows.Forms.Label
    Friend WithEvents lblFamily3 As System.Windows.Forms.Label
    Friend WithEvents lblFamily2 As System.Windows.Forms.Label
    Friend WithEvents lblFamly1 As System.Windows.Forms.Label
    Friend WithEvents cboWorkSheetNameFamilies As System.Windows.Forms.ComboBox
    Friend WithEvents chkExportListOfFamilies As System.Windows.Forms.CheckBox
    Friend WithEvents lblExportHintUpdateNoInsert As System.Windows.Forms.Label
    Friend WithEvents lblExportHintUpdateInsert As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents chkSkipFormulas As System.Windows.Forms.CheckBox
    Friend WithEvents cmdHelp1 As System.Windows.Forms.Button
    Friend WithEvents cmdHelp2 As System.Windows.Forms.Button
    Friend WithEvents cmdHelp3 As System.Windows.Forms.Button
    Friend WithEvents ColumnName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnLetter As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Note As System.Windows.Forms.DataGridViewTextBoxColumn

    Friend WithEvents TabPage4 As TabPage
    Friend WithEvents ButtonImportToCivil3D As Button
    Friend WithEvents ButtonExportToExcel As Button
    Friend WithEvents lblStatus As Label
    Friend WithEvents CheckBoxIgnoreNullStructures As CheckBox
    Friend WithEvents CheckBoxInsertEmptyLineBetweenRuns As CheckBox
    Friend WithEvents lstPipe As ListView
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents Panel1 As Panel
    Friend WithEvents lblProxy As Label
End Class
