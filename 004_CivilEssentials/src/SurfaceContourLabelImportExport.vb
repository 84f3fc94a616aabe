' Holds the field prefixes and slot positions of a line-based text record for a surface label, all
' as private constants, so only code inside this class can use them. Each prefix pairs with the
' index of the slot its value occupies. The slots are not in the order the prefixes are declared:
' the layer attributes take slots 15 to 19, after the drag offsets at 10 to 14.
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices
Imports CivilEssentials.Classes
Imports CivilEssentials.CustomExtensions
Imports OSGeo.MapGuide


Public Class SurfaceContourLabelImportExport
    '
    Private Const LabelTypeLabel As String = "LabelType:"
    Private Const SurfaceNameLabel As String = "SurfaceName:"
    Private Const SurfaceFileLabel As String = "SurfaceFileName:"
    Private Const NorthingLabel As String = "Northing:"
    Private Const EastingLabel As String = "Easting:"
    Private Const IsPinnedLabel As String = "IsPinned:"
    Private Const StyleNameLabel As String = "StyleName:"
    Private Const RotationAngleLabel As String = "RotationAngle:"
    Private Const IsReversedLabel As String = "IsReversed:"
    Private Const LayerLabel As String = "Layer:"
    Private Const LayerColorLabel As String = "LayerColor:"
    Private Const LayerLineTypeLabel As String = "LayerLineType:"
    Private Const LayerIsFrozenLabel As String = "IsLayerFrozen:"
    Private Const LayerIsOffLabel As String = "IsLayerOff:"
    Private Const LayerIsLockedLabel As String = "IsLayerLocked:"
    Private Const IsDraggedLabel As String = "IsDragged:"
    Private Const DraggedOffsetXLabel As String = "DraggedOffsetX:"
    Private Const DraggedOffsetYLabel As String = "DraggedOffsetY:"
    Private Const DraggedOffsetZLabel As String = "DraggedOffsetZ:"
    Private Const DraggedOffsetLengthLabel As String = "DraggedOffsetLength:"
    '
    Private Const LabelTypeIndex As Integer = 0
    Private Const SurfaceNameIndex As Integer = 1
    Private Const SurfaceFileIndex As Integer = 2
    Private Const NorthingIndex As Integer = 3
    Private Const EastingIndex As Integer = 4
    Private Const IsPinnedIndex As Integer = 5
    Private Const StyleNameIndex As Integer = 6
    Private Const RotationAngleIndex As Integer = 7
    Private Const IsReversedIndex As Integer = 8
    Private Const LayerIndex As Integer = 9
    ''' <summary>
    ''' The layer attributes come after the four drag-offset slots, so slot 15 is the first one
    ''' after DraggedOffsetLength at 14.
    ''' </summary>
    Private Const LayerColorIndex As Integer = 15
    Private Const LayerLineTypeIndex As Integer = 16
    Private Const LayerIsFrozenIndex As Integer = 17
    Private Const LayerIsOffIndex As Integer = 18
    Private Const LayerIsLockedIndex As Integer = 19
    ''' <summary>
    ''' Slots 10 to 14 sit between Layer at 9 and LayerColor at 15, out of the order in which their
    ''' prefixes are declared.
    ''' </summary>
    Private Const IsDraggedIndex As Integer = 10
    Private Const DraggedOffsetXIndex As Integer = 11
    Private Const DraggedOffsetYIndex As Integer = 12
    Private Const DraggedOffsetZIndex As Integer = 13
    Private Const DraggedOffsetLengthIndex As Integer = 14
    ''' <summary>
    ''' This is the highest slot index, so slots 0 through 19 give twenty fixed entries.
    ''' </summary>
    Private Const LastIndexNumber As Integer = 19
    '

End Class
