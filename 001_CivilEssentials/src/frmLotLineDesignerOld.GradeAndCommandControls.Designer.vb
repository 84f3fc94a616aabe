Partial Class frmLotLineDesignerOld
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents cmdOk As Button
    Friend WithEvents cmdSkip As Button
    Friend WithEvents cmdExit As Button
    Friend WithEvents cmdHelp As Button
    Friend WithEvents rearpropertyabsolute As Label
    Friend WithEvents swaleabsolute As Label
    Friend WithEvents backofhouseabsolute As Label
    Friend WithEvents frontofhouseabsolute As Label
    Friend WithEvents frontpropertyabsolute As Label
    Friend WithEvents topofcurbabsolute As Label
    Friend WithEvents gutterabsolute As Label
    Friend WithEvents clroadabsolute As Label
    Friend WithEvents clroadelevation As Label
    Friend WithEvents clroadoffset As Label
    Friend WithEvents rearpropertyoffset As Label
    Friend WithEvents rearpropertyelevationedit As CheckBox
    Friend WithEvents rearpropertygrade As TextBox
    Friend WithEvents rearpropertydelta As TextBox
    Friend WithEvents swalegrade As TextBox
    Friend WithEvents swaledelta As TextBox
    Friend WithEvents backofhousegrade As TextBox
    Friend WithEvents backofhousedelta As TextBox
    Friend WithEvents frontofhousegrade As TextBox
    Friend WithEvents frontofhousedelta As TextBox
    Friend WithEvents frontpropertygrade As TextBox
    Friend WithEvents frontpropertydelta As TextBox
    Friend WithEvents topofcurbgrade As TextBox
    Friend WithEvents topofcurbdelta As TextBox
    Friend WithEvents guttergrade As TextBox
    Friend WithEvents gutterdelta As TextBox
    Friend WithEvents cmdSave As Button
    Friend WithEvents cmdLoad As Button
    Friend WithEvents clPointStyle As ComboBox
    Friend WithEvents Label10 As Label
End Class
