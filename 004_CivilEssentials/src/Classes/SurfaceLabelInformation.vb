' Holds one surface label's captured state as plain properties: its surface, label type and slope
' type, two coordinate pairs, pin, rotation and reversal flags, style name and id, layer name and
' state, drag offsets, text overrides and an add flag. It also offers one lookup that swaps the
' style name through a conversion list. Option Compare Text makes the String = comparisons in
' CheckForSubstitution case-insensitive. No property validates or derives anything, so callers
' fill fields in any order and must keep related values such as a style's name and id consistent
' themselves.
Option Compare Text
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices

Namespace Classes
Public Class SurfaceLabelInformation
    ''' <summary>
    ''' Returns the replacement style name for this label. It scans conversions in list order and
    ''' stops at the first entry whose ConversionType equals labelTypeToSwap and whose SourceName
    ''' equals the current StyleName, returning that entry's DestinationName. With no match or an
    ''' empty list, the current StyleName comes back unchanged, and among duplicates only the first
    ''' counts. conversions must not be Nothing or the For Each throws. Example: StyleName
    ''' "Standard", labelTypeToSwap "Spot", conversions [("Slope","Standard","A"),
    ''' ("spot","STANDARD","B")] returns "B", because the first type differs and case is ignored.
    ''' </summary>
    Public Function CheckForSubstitution(labelTypeToSwap As String, ByRef conversions As List(Of CivilEssentials.SurfaceLabels.ConversionValue)) As String
        For Each con As CivilEssentials.SurfaceLabels.ConversionValue In conversions
            ' And evaluates both tests every time; both must hold for a match, and each compares
            ' case-insensitively under Option Compare Text.
            If con.ConversionType = labelTypeToSwap And con.SourceName = _styleName Then Return con.DestinationName
        Next
        Return _styleName
    End Function

    ''' <summary>
    ''' Kept as the surface object rather than an ObjectId; SurfaceName and SurfaceFileName are
    ''' separate strings not read from it, so they can disagree with it if only one is set.
    ''' </summary>
    Private _surface As Autodesk.Civil.DatabaseServices.Surface
    Public Property Surface() As Autodesk.Civil.DatabaseServices.Surface
        Get
            Return _surface
        End Get
        Set(ByVal value As Autodesk.Civil.DatabaseServices.Surface)
            _surface = value
        End Set
    End Property

    Private _labelType As String
    Public Property LabelType() As String
        Get
            Return _labelType
        End Get
        Set(ByVal value As String)
            _labelType = value
        End Set
    End Property

    Private _labelSlopeType As String
    Public Property LabelSlopeType() As String
        Get
            Return _labelSlopeType
        End Get
        Set(ByVal value As String)
            _labelSlopeType = value
        End Set
    End Property

    Private _surfaceFileName As String
    Public Property SurfaceFileName() As String
        Get
            Return _surfaceFileName
        End Get
        Set(ByVal value As String)
            _surfaceFileName = value
        End Set
    End Property

    Private _surfaceName As String
    Public Property SurfaceName() As String
        Get
            Return _surfaceName
        End Get
        Set(ByVal value As String)
            _surfaceName = value
        End Set
    End Property

    ''' <summary>
    ''' Northing/Easting and Northing1/Easting1 are two independent coordinate pairs; nothing here
    ''' ties them to each other or to Surface, and unset values stay 0.
    ''' </summary>
    Private _northing As Double
    Public Property Northing() As Double
        Get
            Return _northing
        End Get
        Set(ByVal value As Double)
            _northing = value
        End Set
    End Property

    Private _easting As Double
    Public Property Easting() As Double
        Get
            Return _easting
        End Get
        Set(ByVal value As Double)
            _easting = value
        End Set
    End Property

    Private _northing1 As Double
    Public Property Northing1() As Double
        Get
            Return _northing1
        End Get
        Set(ByVal value As Double)
            _northing1 = value
        End Set
    End Property

    Private _easting1 As Double
    Public Property Easting1() As Double
        Get
            Return _easting1
        End Get
        Set(ByVal value As Double)
            _easting1 = value
        End Set
    End Property

    Private _isPinned As Boolean
    Public Property IsPinned() As Boolean
        Get
            Return _isPinned
        End Get
        Set(ByVal value As Boolean)
            _isPinned = value
        End Set
    End Property

    ''' <summary>
    ''' Read by CheckForSubstitution as the source name to match; StyleObjId is a separate field and
    ''' is not changed when a substitute name is returned.
    ''' </summary>
    Private _styleName As String
    Public Property StyleName() As String
        Get
            Return _styleName
        End Get
        Set(ByVal value As String)
            _styleName = value
        End Set
    End Property
    ''' <summary>
    ''' An ObjectId left unset holds the structure's default value, the same as for LayerId.
    ''' </summary>
    Private _styleObjId As ObjectId
    Public Property StyleObjId() As ObjectId
        Get
            Return _styleObjId
        End Get
        Set(ByVal value As ObjectId)
            _styleObjId = value
        End Set
    End Property

    Private _rotationAngle As Double
    Public Property RotationAngle() As Double
        Get
            Return _rotationAngle
        End Get
        Set(ByVal value As Double)
            _rotationAngle = value
        End Set
    End Property

    Private _IsReversed As Boolean
    Public Property IsReversed() As Boolean
        Get
            Return _IsReversed
        End Get
        Set(ByVal value As Boolean)
            _IsReversed = value
        End Set
    End Property
    ''' <summary>
    ''' Layer name plus a snapshot of its color (kept as text), line type, frozen/off/locked flags
    ''' and id; each setter only stores its value and touches no layer in the drawing.
    ''' </summary>
    Private _layer As String
    Public Property Layer() As String
        Get
            Return _layer
        End Get
        Set(ByVal value As String)
            _layer = value
        End Set
    End Property

    Private _layerColor As String
    Public Property LayerColor() As String
        Get
            Return _layerColor
        End Get
        Set(ByVal value As String)
            _layerColor = value
        End Set
    End Property

    Private _layerLineType As String
    Public Property LayerLineType() As String
        Get
            Return _layerLineType
        End Get
        Set(ByVal value As String)
            _layerLineType = value
        End Set
    End Property
    Private _isLayerFrozen As Boolean
    Public Property IsLayerFrozen() As Boolean
        Get
            Return _isLayerFrozen
        End Get
        Set(ByVal value As Boolean)
            _isLayerFrozen = value
        End Set
    End Property
    Private _isLayerOff As Boolean
    Public Property IsLayerOff() As Boolean
        Get
            Return _isLayerOff
        End Get
        Set(ByVal value As Boolean)
            _isLayerOff = value
        End Set
    End Property
    Private _isLayerLocked As Boolean
    Public Property IsLayerLocked() As Boolean
        Get
            Return _isLayerLocked
        End Get
        Set(ByVal value As Boolean)
            _isLayerLocked = value
        End Set
    End Property
    Private _layerId As ObjectId
    Public Property LayerId() As ObjectId
        Get
            Return _layerId
        End Get
        Set(ByVal value As ObjectId)
            _layerId = value
        End Set
    End Property

    ''' <summary>
    ''' IsDragged, the X, Y and Z offsets and DraggedOffsetLength are stored independently; the
    ''' length is not computed from the three offsets, so a caller changing one must keep the others
    ''' consistent.
    ''' </summary>
    Private _isDragged As Boolean
    Public Property IsDragged() As Boolean
        Get
            Return _isDragged
        End Get
        Set(ByVal value As Boolean)
            _isDragged = value
        End Set
    End Property

    Private _draggedOffsetX As Double
    Public Property DraggedOffsetX() As Double
        Get
            Return _draggedOffsetX
        End Get
        Set(ByVal value As Double)
            _draggedOffsetX = value
        End Set
    End Property
    Private _draggedOffsetY As Double
    Public Property DraggedOffsetY() As Double
        Get
            Return _draggedOffsetY
        End Get
        Set(ByVal value As Double)
            _draggedOffsetY = value
        End Set
    End Property
    Private _draggedOffsetZ As Double
    Public Property DraggedOffsetZ() As Double
        Get
            Return _draggedOffsetZ
        End Get
        Set(ByVal value As Double)
            _draggedOffsetZ = value
        End Set
    End Property
    Private _draggedOffsetLength As Double
    Public Property DraggedOffsetLength() As Double
        Get
            Return _draggedOffsetLength
        End Get
        Set(ByVal value As Double)
            _draggedOffsetLength = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing until assigned; the setter keeps the caller's list reference, so later changes to
    ''' that list show through this property.
    ''' </summary>
    Private _textOverrides As List(Of String)
    Public Property TextOverrides() As List(Of String)
        Get
            Return _textOverrides
        End Get
        Set(ByVal value As List(Of String))
            _textOverrides = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False, like every Boolean here, until a caller sets it.
    ''' </summary>
    Private _shouldAddLabel As Boolean
    Public Property ShouldAddLabel() As Boolean
        Get
            Return _shouldAddLabel
        End Get
        Set(ByVal value As Boolean)
            _shouldAddLabel = value
        End Set
    End Property
End Class
End Namespace
