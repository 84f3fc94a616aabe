' Holds superimposed-label settings for a profile: the profile id plus six parallel groups named
' BVC, 14VC, MVC, 34VC, EVC and GB. Each group is made of an on/off flag, a label style name, a
' marker style name and an ObjectId for each of those two styles. Every member is a plain backing
' field with no logic, so nothing keeps a style name and its ObjectId in step or checks that an
' enabled group has a style. Unset Booleans read False, unset names Nothing and unset ids the
' ObjectId default, so a group left untouched stays off.
Imports Autodesk.AutoCAD.DatabaseServices
Public Class SuperimposedLabelsSettings
    ''' <summary>
    ''' Only an id is stored; a reader opens the object itself, and nothing here checks that the id
    ''' refers to a profile or is still valid.
    ''' </summary>
    Private _profileObjId As ObjectId
    Public Property profileObjId() As ObjectId
        Get
            Return _profileObjId
        End Get
        Set(ByVal value As ObjectId)
            _profileObjId = value
        End Set
    End Property
    ''' <summary>
    ''' The six shouldLabel flags are independent; any mix, including all False, is accepted, and
    ''' setting one True fills none of its group's style names or ids.
    ''' </summary>
    Private _shouldLabelBVC As Boolean
    Public Property shouldLabelBVC() As Boolean
        Get
            Return _shouldLabelBVC
        End Get
        Set(ByVal value As Boolean)
            _shouldLabelBVC = value
        End Set
    End Property
    Private _shouldLabel14VC As Boolean
    Public Property shouldLabel14VC() As Boolean
        Get
            Return _shouldLabel14VC
        End Get
        Set(ByVal value As Boolean)
            _shouldLabel14VC = value
        End Set
    End Property
    Private _shouldLabelMVC As Boolean
    Public Property shouldLabelMVC() As Boolean
        Get
            Return _shouldLabelMVC
        End Get
        Set(ByVal value As Boolean)
            _shouldLabelMVC = value
        End Set
    End Property
    Private _shouldLabel34VC As Boolean
    Public Property shouldLabel34VC() As Boolean
        Get
            Return _shouldLabel34VC
        End Get
        Set(ByVal value As Boolean)
            _shouldLabel34VC = value
        End Set
    End Property
    Private _shouldLabelEVC As Boolean
    Public Property shouldLabelEVC() As Boolean
        Get
            Return _shouldLabelEVC
        End Get
        Set(ByVal value As Boolean)
            _shouldLabelEVC = value
        End Set
    End Property
    ''' <summary>
    ''' GB is the last flag group and follows the same rules as the five before it.
    ''' </summary>
    Private _shouldLabelGB As Boolean
    Public Property shouldLabelGB() As Boolean
        Get
            Return _shouldLabelGB
        End Get
        Set(ByVal value As Boolean)
            _shouldLabelGB = value
        End Set
    End Property

    ''' <summary>
    ''' Each group has a label style name and a marker style name stored as text; any string,
    ''' including Nothing, is accepted and none is resolved to an id here.
    ''' </summary>
    Private _labelBVCStyleName As String
    Public Property labelBVCStyleName() As String
        Get
            Return _labelBVCStyleName
        End Get
        Set(ByVal value As String)
            _labelBVCStyleName = value
        End Set
    End Property
    ''' <summary>
    ''' The marker name is separate from the label name of the same group, so the two may name
    ''' different styles or be left unset independently.
    ''' </summary>
    Private _labelBVCMarkerStyleName As String
    Public Property labelBVCMarkerStyleName() As String
        Get
            Return _labelBVCMarkerStyleName
        End Get
        Set(ByVal value As String)
            _labelBVCMarkerStyleName = value
        End Set
    End Property

    Private _label14VCStyleName As String
    Public Property label14VCStyleName() As String
        Get
            Return _label14VCStyleName
        End Get
        Set(ByVal value As String)
            _label14VCStyleName = value
        End Set
    End Property
    Private _label14VCMarkerStyleName As String
    Public Property label14VCMarkerStyleName() As String
        Get
            Return _label14VCMarkerStyleName
        End Get
        Set(ByVal value As String)
            _label14VCMarkerStyleName = value
        End Set
    End Property

    Private _labelMVCStyleName As String
    Public Property labelMVCStyleName() As String
        Get
            Return _labelMVCStyleName
        End Get
        Set(ByVal value As String)
            _labelMVCStyleName = value
        End Set
    End Property
    Private _labelMVCMarkerStyleName As String
    Public Property labelMVCMarkerStyleName() As String
        Get
            Return _labelMVCMarkerStyleName
        End Get
        Set(ByVal value As String)
            _labelMVCMarkerStyleName = value
        End Set
    End Property

    Private _label34VCStyleName As String
    Public Property label34VCStyleName() As String
        Get
            Return _label34VCStyleName
        End Get
        Set(ByVal value As String)
            _label34VCStyleName = value
        End Set
    End Property
    Private _label34VCMarkerStyleName As String
    Public Property label34VCMarkerStyleName() As String
        Get
            Return _label34VCMarkerStyleName
        End Get
        Set(ByVal value As String)
            _label34VCMarkerStyleName = value
        End Set
    End Property

    Private _labelEVCStyleName As String
    Public Property labelEVCStyleName() As String
        Get
            Return _labelEVCStyleName
        End Get
        Set(ByVal value As String)
            _labelEVCStyleName = value
        End Set
    End Property
    Private _labelEVCMarkerStyleName As String
    Public Property labelEVCMarkerStyleName() As String
        Get
            Return _labelEVCMarkerStyleName
        End Get
        Set(ByVal value As String)
            _labelEVCMarkerStyleName = value
        End Set
    End Property

    Private _labelGBStyleName As String
    Public Property labelGBStyleName() As String
        Get
            Return _labelGBStyleName
        End Get
        Set(ByVal value As String)
            _labelGBStyleName = value
        End Set
    End Property
    Private _labelGBMarkerStyleName As String
    Public Property labelGBMarkerStyleName() As String
        Get
            Return _labelGBMarkerStyleName
        End Get
        Set(ByVal value As String)
            _labelGBMarkerStyleName = value
        End Set
    End Property
    ''' <summary>
    ''' Label style ObjectIds mirror the name properties above, one per group in the order BVC,
    ''' 14VC, MVC, 34VC, EVC, GB; setting a name does not set its id, nor the reverse.
    ''' </summary>
    Private _labelBVCStyleObjId As ObjectId
    Public Property labelBVCStyleObjId() As ObjectId
        Get
            Return _labelBVCStyleObjId
        End Get
        Set(ByVal value As ObjectId)
            _labelBVCStyleObjId = value
        End Set
    End Property
    Private _label14VCStyleObjId As ObjectId
    Public Property label14VCStyleObjId() As ObjectId
        Get
            Return _label14VCStyleObjId
        End Get
        Set(ByVal value As ObjectId)
            _label14VCStyleObjId = value
        End Set
    End Property

    Private _labelMVCStyleObjId As ObjectId
    Public Property labelMVCStyleObjId() As ObjectId
        Get
            Return _labelMVCStyleObjId
        End Get
        Set(ByVal value As ObjectId)
            _labelMVCStyleObjId = value
        End Set
    End Property
    Private _label34VCStyleObjId As ObjectId
    Public Property label34VCStyleObjId() As ObjectId
        Get
            Return _label34VCStyleObjId
        End Get
        Set(ByVal value As ObjectId)
            _label34VCStyleObjId = value
        End Set
    End Property
    Private _labelEVCStyleObjId As ObjectId
    Public Property labelEVCStyleObjId() As ObjectId
        Get
            Return _labelEVCStyleObjId
        End Get
        Set(ByVal value As ObjectId)
            _labelEVCStyleObjId = value
        End Set
    End Property
    Private _labelGBStyleObjId As ObjectId
    Public Property labelGBStyleObjId() As ObjectId
        Get
            Return _labelGBStyleObjId
        End Get
        Set(ByVal value As ObjectId)
            _labelGBStyleObjId = value
        End Set
    End Property
    ''' <summary>
    ''' Marker style ObjectIds, again one per group; each is independent of the group's marker style
    ''' name and of its label style id.
    ''' </summary>
    Private _labelBVCMarkerStyleObjId As ObjectId
    Public Property labelBVCMarkerStyleObjId() As ObjectId
        Get
            Return _labelBVCMarkerStyleObjId
        End Get
        Set(ByVal value As ObjectId)
            _labelBVCMarkerStyleObjId = value
        End Set
    End Property
    Private _label14VCMarkerStyleObjId As ObjectId
    Public Property label14VCMarkerStyleObjId() As ObjectId
        Get
            Return _label14VCMarkerStyleObjId
        End Get
        Set(ByVal value As ObjectId)
            _label14VCMarkerStyleObjId = value
        End Set
    End Property
    Private _labelMVCMarkerStyleObjId As ObjectId
    Public Property labelMVCMarkerStyleObjId() As ObjectId
        Get
            Return _labelMVCMarkerStyleObjId
        End Get
        Set(ByVal value As ObjectId)
            _labelMVCMarkerStyleObjId = value
        End Set
    End Property
    Private _label34VCMarkerStyleObjId As ObjectId
    Public Property label34VCMarkerStyleObjId() As ObjectId
        Get
            Return _label34VCMarkerStyleObjId
        End Get
        Set(ByVal value As ObjectId)
            _label34VCMarkerStyleObjId = value
        End Set
    End Property
    Private _labelEVCMarkerStyleObjId As ObjectId
    Public Property labelEVCMarkerStyleObjId() As ObjectId
        Get
            Return _labelEVCMarkerStyleObjId
        End Get
        Set(ByVal value As ObjectId)
            _labelEVCMarkerStyleObjId = value
        End Set
    End Property
    ''' <summary>
    ''' The last of twelve style ids; with it, each of the six groups has one flag, two style names
    ''' and two style ids.
    ''' </summary>
    Private _labelGBMarkerStyleObjId As ObjectId
    Public Property labelGBMarkerStyleObjId() As ObjectId
        Get
            Return _labelGBMarkerStyleObjId
        End Get
        Set(ByVal value As ObjectId)
            _labelGBMarkerStyleObjId = value
        End Set
    End Property

End Class
