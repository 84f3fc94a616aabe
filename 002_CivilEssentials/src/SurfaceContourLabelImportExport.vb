' Defines the text prefixes and fixed list positions for one contour label record. Each field is
' written as a prefix such as "Northing:" followed by its value. Each field is stored at the list
' slot named by its matching index constant, so a reader can pick a field by position and strip
' the prefix to get the value.
Imports CivilEssentials.Classes

Public Class SurfaceContourLabelImportExport

#Region "Constants"
    Const LabelTypeLabel As String = "LabelType:"
    Const SurfaceNameLabel As String = "SurfaceName:"
    Const SurfaceFileLabel As String = "SurfaceFileName:"
    Const NorthingLabel As String = "Northing:"
    Const EastingLabel As String = "Easting:"
    Const IsPinnedLabel As String = "IsPinned:"
    Const StyleNameLabel As String = "StyleName:"
    Const RotationAngleLabel As String = "RotationAngle:"
    Const IsReversedLabel As String = "IsReversed:"
    Const LayerLabel As String = "Layer:"
    Const LayerColorLabel As String = "LayerColor:"
    Const LayerLineTypeLabel As String = "LayerLineType:"
    Const LayerIsFrozenLabel As String = "IsLayerFrozen:"
    Const LayerIsOffLabel As String = "IsLayerOff:"
    Const LayerIsLockedLabel As String = "IsLayerLocked:"
    Const IsDraggedLabel As String = "IsDragged:"
    Const DraggedOffsetXLabel As String = "DraggedOffsetX:"
    Const DraggedOffsetYLabel As String = "DraggedOffsetY:"
    Const DraggedOffsetZLabel As String = "DraggedOffsetZ:"
    Const DraggedOffsetLengthLabel As String = "DraggedOffsetLength:"

    ''' <summary>
    ''' Positions do not follow declaration order: the dragged fields take slots 10–14 and the layer
    ''' properties take 15–19, so a record laid out by these indexes puts the dragged fields before
    ''' the layer colour.
    ''' </summary>
    Const LabelTypeIndex As Integer = 0
    Const SurfaceNameIndex As Integer = 1
    Const SurfaceFileIndex As Integer = 2
    Const NorthingIndex As Integer = 3
    Const EastingIndex As Integer = 4
    Const IsPinnedIndex As Integer = 5
    Const StyleNameIndex As Integer = 6
    Const RotationAngleIndex As Integer = 7
    Const IsReversedIndex As Integer = 8
    Const LayerIndex As Integer = 9
    Const LayerColorIndex As Integer = 15
    Const LayerLineTypeIndex As Integer = 16
    Const LayerIsFrozenIndex As Integer = 17
    Const LayerIsOffIndex As Integer = 18
    Const LayerIsLockedIndex As Integer = 19
    Const IsDraggedIndex As Integer = 10
    Const DraggedOffsetXIndex As Integer = 11
    Const DraggedOffsetYIndex As Integer = 12
    Const DraggedOffsetZIndex As Integer = 13
    Const DraggedOffsetLengthIndex As Integer = 14
    ''' <summary>
    ''' 19 is the highest fixed slot, equal to LayerIsLockedIndex, so slots 0–19 make up the fixed
    ''' part of a record.
    ''' </summary>
    Const LastIndexNumber As Integer = 19
#End Region

End Class
