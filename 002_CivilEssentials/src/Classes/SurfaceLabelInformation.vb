' Holds the data for one surface label as plain settable fields: the surface object and its names,
' label and slope type text, two northing/easting pairs, a style name and style ObjectId,
' rotation, reversal and pinned flags, layer name and state, drag offsets, text overrides and an
' add flag. None of the setters validate or derive anything, so each value is exactly what a
' caller last stored. The one method, CheckForSubstitution, reads StyleName at call time and maps
' it through a caller-supplied conversion list, so StyleName must be set before the call for any
' mapping to match.
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Classes
Public Class SurfaceLabelInformation
    ''' <summary>
    ''' Scans the conversions in list order and returns the DestinationName of the first entry whose
    ''' ConversionType equals labelTypeToSwap and whose SourceName equals the stored style name, so
    ''' later duplicates are never reached. For example, with StyleName "A" and two "Spot" entries
    ''' from "A" to "B" and then from "A" to "C", a call with "Spot" returns "B". The list is only
    ''' read, never changed, and StyleName itself is not updated.
    ''' </summary>
    Public Function CheckForSubstitution(labelTypeToSwap As String, ByRef conversions As List(Of SurfaceLabels.ConversionValue)) As String
        For Each cvt As SurfaceLabels.ConversionValue In conversions
            ' Both comparisons use VB's = on strings, which follows the project's Option Compare
            ' setting, and And evaluates both sides even when the first is False.
            If cvt.ConversionType = labelTypeToSwap And cvt.SourceName = _styleName Then
                Return cvt.DestinationName
            End If
        Next
        ' With an empty list or no match, the current style name comes back unchanged, including
        ' Nothing if StyleName was never set.
        Return _styleName
    End Function


    ''' <summary>
    ''' Holds the reference to the surface object as given; no surface data is read from it or
    ''' copied into the other fields here.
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
    ''' Northing and Easting form one point and Northing1 and Easting1 a second; the class stores
    ''' them independently and keeps no relation between the two pairs.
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
    ''' StyleName is the value CheckForSubstitution matches against SourceName and returns when
    ''' nothing matches.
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
    ''' StyleObjId is kept separately from StyleName, so substituting a name through
    ''' CheckForSubstitution leaves this Id unchanged.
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

    Private _layer As String
    Public Property Layer() As String
        Get
            Return _layer
        End Get
        Set(ByVal value As String)
            _layer = value
        End Set
    End Property

    ''' <summary>
    ''' Layer color and linetype are kept as strings, not as color or linetype objects, alongside
    ''' the layer name and LayerId.
    ''' </summary>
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

    ''' <summary>
    ''' The three layer state flags read False until a caller sets them.
    ''' </summary>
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

    ''' <summary>
    ''' DraggedOffsetLength is stored on its own, not computed from the X, Y and Z offsets, so it
    ''' agrees with them only if the caller sets it that way.
    ''' </summary>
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
    ''' The setter stores the caller's list reference, so later changes made to that list show here;
    ''' the field is Nothing until set.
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
    ''' Defaults to False, like every Boolean field here, until a caller sets it.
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
