' Holds the options for labelling one profile, identified by profileObjId, at six points named
' BVC, 14VC, MVC, 34VC, EVC and GB. For each point it keeps a Boolean flag, a label style name and
' a marker style name, and an ObjectId for each of those two styles, all behind plain get/set
' properties. Nothing here resolves a name to an ObjectId or checks that the two agree, so a
' caller that fills in names must look up and set the matching Ids itself, or the other way round.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class SuperimposedLabelsSettings
    ''' <summary>
    ''' Reads as ObjectId.Null until set, since ObjectId is a structure whose default value is the
    ''' null Id.
    ''' </summary>
    Dim _profileObjId As ObjectId
    ''' <summary>
    ''' The six flags default to False, so in a new instance every point's flag reads False until
    ''' set.
    ''' </summary>
    Dim _shouldLabelBVC As Boolean
    Dim _shouldLabel14VC As Boolean
    Dim _shouldLabelMVC As Boolean
    Dim _shouldLabel34VC As Boolean
    Dim _shouldLabelEVC As Boolean
    Dim _shouldLabelGB As Boolean

    ''' <summary>
    ''' Style names come in pairs per point, label style first and marker style second; each is
    ''' Nothing until assigned.
    ''' </summary>
    Dim _labelBVCStyleName As String
    Dim _labelBVCMarkerStyleName As String
    Dim _label14VCStyleName As String
    Dim _label14VCMarkerStyleName As String
    Dim _labelMVCStyleName As String
    Dim _labelMVCMarkerStyleName As String
    Dim _label34VCStyleName As String
    Dim _label34VCMarkerStyleName As String
    Dim _labelEVCStyleName As String
    Dim _labelEVCMarkerStyleName As String
    Dim _labelGBStyleName As String
    Dim _labelGBMarkerStyleName As String

    ''' <summary>
    ''' Label style Ids, one per point, each start as ObjectId.Null and are stored apart from the
    ''' names above.
    ''' </summary>
    Dim _labelBVCStyleObjId As ObjectId
    Dim _label14VCStyleObjId As ObjectId
    Dim _labelMVCStyleObjId As ObjectId
    Dim _label34VCStyleObjId As ObjectId
    Dim _labelEVCStyleObjId As ObjectId
    Dim _labelGBStyleObjId As ObjectId

    ''' <summary>
    ''' Marker style Ids follow the same six-point order as the label style Ids and also start as
    ''' ObjectId.Null.
    ''' </summary>
    Dim _labelBVCMarkerStyleObjId As ObjectId
    Dim _label14VCMarkerStyleObjId As ObjectId
    Dim _labelMVCMarkerStyleObjId As ObjectId
    Dim _label34VCMarkerStyleObjId As ObjectId
    Dim _labelEVCMarkerStyleObjId As ObjectId
    Dim _labelGBMarkerStyleObjId As ObjectId

    ''' <summary>
    ''' The properties expose the fields directly, with no validation, events or side effects; each
    ''' lowercase property name maps to the underscore-prefixed field of the same name.
    ''' </summary>
    Public Property profileObjId() As ObjectId
        Get
            Return _profileObjId
        End Get
        Set(ByVal value As ObjectId)
            _profileObjId = value
        End Set
    End Property
    ''' <summary>
    ''' Each flag property reads and writes only its own field; setting one point's flag has no
    ''' effect on that point's style names or Ids.
    ''' </summary>
    Public Property shouldLabelBVC() As Boolean
        Get
            Return _shouldLabelBVC
        End Get
        Set(ByVal value As Boolean)
            _shouldLabelBVC = value
        End Set
    End Property
    Public Property shouldLabel14VC() As Boolean
        Get
            Return _shouldLabel14VC
        End Get
        Set(ByVal value As Boolean)
            _shouldLabel14VC = value
        End Set
    End Property
    Public Property shouldLabelMVC() As Boolean
        Get
            Return _shouldLabelMVC
        End Get
        Set(ByVal value As Boolean)
            _shouldLabelMVC = value
        End Set
    End Property
    Public Property shouldLabel34VC() As Boolean
        Get
            Return _shouldLabel34VC
        End Get
        Set(ByVal value As Boolean)
            _shouldLabel34VC = value
        End Set
    End Property
    Public Property shouldLabelEVC() As Boolean
        Get
            Return _shouldLabelEVC
        End Get
        Set(ByVal value As Boolean)
            _shouldLabelEVC = value
        End Set
    End Property
    Public Property shouldLabelGB() As Boolean
        Get
            Return _shouldLabelGB
        End Get
        Set(ByVal value As Boolean)
            _shouldLabelGB = value
        End Set
    End Property
    ''' <summary>
    ''' Name properties accept any string, including Nothing or an empty string, without checking
    ''' that a style of that name exists.
    ''' </summary>
    Public Property labelBVCStyleName() As String
        Get
            Return _labelBVCStyleName
        End Get
        Set(ByVal value As String)
            _labelBVCStyleName = value
        End Set
    End Property
    ''' <summary>
    ''' The marker style name sits beside each label style name, so each half of a point's pair can
    ''' be set or read on its own.
    ''' </summary>
    Public Property labelBVCMarkerStyleName() As String
        Get
            Return _labelBVCMarkerStyleName
        End Get
        Set(ByVal value As String)
            _labelBVCMarkerStyleName = value
        End Set
    End Property
    Public Property label14VCStyleName() As String
        Get
            Return _label14VCStyleName
        End Get
        Set(ByVal value As String)
            _label14VCStyleName = value
        End Set
    End Property
    Public Property label14VCMarkerStyleName() As String
        Get
            Return _label14VCMarkerStyleName
        End Get
        Set(ByVal value As String)
            _label14VCMarkerStyleName = value
        End Set
    End Property
    Public Property labelMVCStyleName() As String
        Get
            Return _labelMVCStyleName
        End Get
        Set(ByVal value As String)
            _labelMVCStyleName = value
        End Set
    End Property
    Public Property labelMVCMarkerStyleName() As String
        Get
            Return _labelMVCMarkerStyleName
        End Get
        Set(ByVal value As String)
            _labelMVCMarkerStyleName = value
        End Set
    End Property
    Public Property label34VCStyleName() As String
        Get
            Return _label34VCStyleName
        End Get
        Set(ByVal value As String)
            _label34VCStyleName = value
        End Set
    End Property
    Public Property label34VCMarkerStyleName() As String
        Get
            Return _label34VCMarkerStyleName
        End Get
        Set(ByVal value As String)
            _label34VCMarkerStyleName = value
        End Set
    End Property
    Public Property labelEVCStyleName() As String
        Get
            Return _labelEVCStyleName
        End Get
        Set(ByVal value As String)
            _labelEVCStyleName = value
        End Set
    End Property
    Public Property labelEVCMarkerStyleName() As String
        Get
            Return _labelEVCMarkerStyleName
        End Get
        Set(ByVal value As String)
            _labelEVCMarkerStyleName = value
        End Set
    End Property
    ''' <summary>
    ''' labelGBStyleName and labelGBMarkerStyleName close the name properties; the same six-point
    ''' order repeats in both Id groups below.
    ''' </summary>
    Public Property labelGBStyleName() As String
        Get
            Return _labelGBStyleName
        End Get
        Set(ByVal value As String)
            _labelGBStyleName = value
        End Set
    End Property
    Public Property labelGBMarkerStyleName() As String
        Get
            Return _labelGBMarkerStyleName
        End Get
        Set(ByVal value As String)
            _labelGBMarkerStyleName = value
        End Set
    End Property

    ''' <summary>
    ''' Id properties store whatever ObjectId is assigned; a null, erased or wrong-class Id is kept
    ''' as given.
    ''' </summary>
    Public Property labelBVCStyleObjId() As ObjectId
        Get
            Return _labelBVCStyleObjId
        End Get
        Set(ByVal value As ObjectId)
            _labelBVCStyleObjId = value
        End Set
    End Property
    Public Property label14VCStyleObjId() As ObjectId
        Get
            Return _label14VCStyleObjId
        End Get
        Set(ByVal value As ObjectId)
            _label14VCStyleObjId = value
        End Set
    End Property
    Public Property labelMVCStyleObjId() As ObjectId
        Get
            Return _labelMVCStyleObjId
        End Get
        Set(ByVal value As ObjectId)
            _labelMVCStyleObjId = value
        End Set
    End Property
    Public Property label34VCStyleObjId() As ObjectId
        Get
            Return _label34VCStyleObjId
        End Get
        Set(ByVal value As ObjectId)
            _label34VCStyleObjId = value
        End Set
    End Property
    Public Property labelEVCStyleObjId() As ObjectId
        Get
            Return _labelEVCStyleObjId
        End Get
        Set(ByVal value As ObjectId)
            _labelEVCStyleObjId = value
        End Set
    End Property
    ''' <summary>
    ''' labelGBStyleObjId is the last of the six label style Ids; its marker counterpart comes at
    ''' the end of the next group.
    ''' </summary>
    Public Property labelGBStyleObjId() As ObjectId
        Get
            Return _labelGBStyleObjId
        End Get
        Set(ByVal value As ObjectId)
            _labelGBStyleObjId = value
        End Set
    End Property

    ''' <summary>
    ''' Marker Id properties mirror the label Id properties one to one, in the same point order.
    ''' </summary>
    Public Property labelBVCMarkerStyleObjId() As ObjectId
        Get
            Return _labelBVCMarkerStyleObjId
        End Get
        Set(ByVal value As ObjectId)
            _labelBVCMarkerStyleObjId = value
        End Set
    End Property
    Public Property label14VCMarkerStyleObjId() As ObjectId
        Get
            Return _label14VCMarkerStyleObjId
        End Get
        Set(ByVal value As ObjectId)
            _label14VCMarkerStyleObjId = value
        End Set
    End Property
    Public Property labelMVCMarkerStyleObjId() As ObjectId
        Get
            Return _labelMVCMarkerStyleObjId
        End Get
        Set(ByVal value As ObjectId)
            _labelMVCMarkerStyleObjId = value
        End Set
    End Property
    Public Property label34VCMarkerStyleObjId() As ObjectId
        Get
            Return _label34VCMarkerStyleObjId
        End Get
        Set(ByVal value As ObjectId)
            _label34VCMarkerStyleObjId = value
        End Set
    End Property
    Public Property labelEVCMarkerStyleObjId() As ObjectId
        Get
            Return _labelEVCMarkerStyleObjId
        End Get
        Set(ByVal value As ObjectId)
            _labelEVCMarkerStyleObjId = value
        End Set
    End Property
    ''' <summary>
    ''' Like every Id here, labelGBMarkerStyleObjId has no link to labelGBMarkerStyleName, so
    ''' updating one leaves the other as it was.
    ''' </summary>
    Public Property labelGBMarkerStyleObjId() As ObjectId
        Get
            Return _labelGBMarkerStyleObjId
        End Get
        Set(ByVal value As ObjectId)
            _labelGBMarkerStyleObjId = value
        End Set
    End Property
End Class
