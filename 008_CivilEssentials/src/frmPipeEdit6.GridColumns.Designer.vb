Partial Class frmPipeEdit6
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblSaving As System.Windows.Forms.Label
    Friend WithEvents lblMessageToUser As System.Windows.Forms.Label


    Friend WithEvents PipediameterDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents ContextMenuStripDGV1 As ContextMenuStrip
    Friend WithEvents ToolStripMenuItemEditValue As ToolStripMenuItem
    Friend WithEvents cmdHelp As Button
    Friend WithEvents StructureEditPipeName As DataGridViewTextBoxColumn
    Friend WithEvents StructureEditFromStructure As DataGridViewTextBoxColumn
    Friend WithEvents StructureEditEndStructure As DataGridViewTextBoxColumn
    Friend WithEvents StructureEditFromInvertAtCenter As DataGridViewTextBoxColumn
    Friend WithEvents StructureEditToInvertAtCenter As DataGridViewTextBoxColumn
    Friend WithEvents StructureEditFromInvert As DataGridViewTextBoxColumn
    Friend WithEvents StructureEditToInvert As DataGridViewTextBoxColumn
    Friend WithEvents StructureEditPipeLength As DataGridViewTextBoxColumn
    Friend WithEvents StructureEditDiameter As DataGridViewTextBoxColumn
    Friend WithEvents StructureEditHeight As DataGridViewTextBoxColumn
    Friend WithEvents StructureEditWidth As DataGridViewTextBoxColumn
    Friend WithEvents StructureEditPipeType As DataGridViewTextBoxColumn
    Friend WithEvents pipeEditPipeName As DataGridViewTextBoxColumn
    Friend WithEvents pipeEditStartStructNameDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents pipeEditStartInvertDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents pipeEditEndInvertDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents pipeEditStartInvertProjectedDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents EndinvertprojectedDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents pipeEditSlopeDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents pipeEditEndStructDropDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents pipeEditStartStructDrop As DataGridViewTextBoxColumn
    Friend WithEvents pipeEditEndStructDrop As DataGridViewTextBoxColumn
    Friend WithEvents pipeEditStartStructDropCenter As DataGridViewTextBoxColumn
    Friend WithEvents pipeEditEndStructDropCenter As DataGridViewTextBoxColumn
    Friend WithEvents pipeEditEndstructdropcenterDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents pipeEditPipeLengthDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents pipeEditPipePartFamilyDropDown As DataGridViewComboBoxColumn
    Friend WithEvents pipeEditPipeDiameterValue As DataGridViewTextBoxColumn
    Friend WithEvents pipeEditPipeWidthValue As DataGridViewTextBoxColumn
    Friend WithEvents pipeEditPipeHeightValue As DataGridViewTextBoxColumn
    Friend WithEvents pipeEditPipeDiameterDropDown As DataGridViewComboBoxColumn
    Friend WithEvents structureEditStartStructnameDGVTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents structureEditStartStructRimDGVTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents structureEditStartStructSumpDGVTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents structureEditStartStructSumpElevDGVTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents structureEditStartStructDiameterDGVTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents structureEditStartStructDropDGVTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents structureEditStartStructDropCenterDGVTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents structureEditStartStructAngleDGVTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditNetworkNameDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditStartStructnameDataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditStartStructRimDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditStartStructSumpDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditStartStructSumpelevDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditStartStructDiameterDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditStartStructDropDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditStartStructDropCenterDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditStartStructAngleDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditEndStructNameDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditEndStructRimDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents PipeEditEndStructSumpDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
End Class
