' These AutoLISP-callable functions take entity names and settings from a LISP call and build
' links between Civil 3D objects: profiles, feature lines, COGO points, surfaces and
' point-to-point slope labels. Each function follows the same path. It checks the ResultBuffer for
' an exact argument count, then resolves each entity through
' ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject and checks its COM type. Next it converts the
' remaining values and passes them to the matching ceRelationShip constructor overload. Finally it
' calls WriteRelationship (skipped by the label function) and then UpdateTarget, and returns the
' relationship's Key. Any failed check returns Nothing, which LISP receives as nil.
Imports Autodesk.AECC.Interop
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports System.Windows.Forms
Imports Newtonsoft.Json
Imports Autodesk.AutoCAD.Colors


Partial Public Class CivilEssentialsEntryPoint


    ''' <summary>
    ''' Expects exactly four LISP arguments: a profile entity, a point entity, a coefficient and a
    ''' delta. Returns the new relationship's Key, or nil if any argument is missing, null or of the
    ''' wrong entity type.
    ''' </summary>
    <LispFunction("ceAddProfileToPointSlopeAndDeltaRelationship")>
    Public Shared Function ceAddProfileToPointSlopeAndDeltaRelationship(ByVal args As ResultBuffer) As String
        If args IsNot Nothing Then
            ' UBound gives the last index, so 3 means exactly four elements. Calls with three or
            ' five arguments fall through to the final Return Nothing.
            If UBound(args.AsArray(), 1) = 3 Then
                Dim obj As Object
                Dim idptr As IntPtr
                Dim p As Autodesk.AECC.Interop.Land.AeccProfile
                Dim pnt As Autodesk.AECC.Interop.Land.AeccPoint
                Dim coef, delta As Double
                Dim tv As TypedValue = args.AsArray(0)
                ' A nil argument stops the function at once, before any COM lookup happens.
                If tv.Value Is Nothing Then Return Nothing
                ' The COM object model addresses entities by the old-style id pointer, so the
                ' ObjectId's OldIdPtr is widened to Int64 and wrapped in an IntPtr for
                ' ObjectIdToObject.
                idptr = New IntPtr(CType(tv.Value, ObjectId).OldIdPtr.ToInt64)
                obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(idptr)
                ' ObjectIdToObject returns whatever entity the id names. The type test rejects
                ' anything that is not a profile instead of letting a later cast fail.
                If TypeOf (obj) Is Autodesk.AECC.Interop.Land.AeccProfile Then
                    p = CType(obj, Autodesk.AECC.Interop.Land.AeccProfile)
                Else
                    Return Nothing
                End If
                tv = args.AsArray(1)
                If tv.Value Is Nothing Then Return Nothing
                idptr = New IntPtr(CType(tv.Value, ObjectId).OldIdPtr.ToInt64)
                obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(idptr)
                ' The second argument must resolve to a COGO point. A profile or any other entity
                ' here returns nil.
                If TypeOf (obj) Is Autodesk.AECC.Interop.Land.AeccPoint Then
                    pnt = CType(obj, Autodesk.AECC.Interop.Land.AeccPoint)
                Else
                    Return Nothing
                End If
                tv = args.AsArray(2)
                If tv.Value Is Nothing Then Return Nothing
                ' CDbl lets LISP pass either an integer or a real. For example, 2 becomes 2.0.
                coef = CDbl(tv.Value)
                tv = args.AsArray(3)
                If tv.Value Is Nothing Then Return Nothing
                delta = CDbl(tv.Value)
                ' The argument types (profile, point, double, double) select the constructor
                ' overload. Argument order matters because coef and delta are both Double.
                Dim relation As New ceRelationShip(p, pnt, coef, delta)
                ' WriteRelationship runs before UpdateTarget here and in every other function
                ' below that calls both.
                relation.WriteRelationship()
                relation.UpdateTarget()
                Return relation.Key
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Same contract as the profile version, but the first argument must be a feature line. The
    ''' AeccLandFeatureLine type then picks a different ceRelationShip overload with the same
    ''' four-value shape.
    ''' </summary>
    <LispFunction("ceAddFeatureLineToPointSlopeAndDeltaRelationship")>
    Public Shared Function ceAddFeatureLineToPointSlopeAndDeltaRelationship(ByVal args As ResultBuffer) As String
        If args IsNot Nothing Then
            If UBound(args.AsArray(), 1) = 3 Then
                Dim obj As Object
                Dim idptr As IntPtr
                Dim p As Autodesk.AECC.Interop.Land.AeccLandFeatureLine
                Dim pnt As Autodesk.AECC.Interop.Land.AeccPoint
                Dim coef, delta As Double
                Dim tv As TypedValue = args.AsArray(0)
                If tv.Value Is Nothing Then Return Nothing
                idptr = New IntPtr(CType(tv.Value, ObjectId).OldIdPtr.ToInt64)
                obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(idptr)
                ' A profile passed where a feature line is expected is rejected here, so each LISP
                ' name accepts only its own source type.
                If TypeOf (obj) Is Autodesk.AECC.Interop.Land.AeccLandFeatureLine Then
                    p = CType(obj, Autodesk.AECC.Interop.Land.AeccLandFeatureLine)
                Else
                    Return Nothing
                End If
                tv = args.AsArray(1)
                If tv.Value Is Nothing Then Return Nothing
                idptr = New IntPtr(CType(tv.Value, ObjectId).OldIdPtr.ToInt64)
                obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(idptr)
                If TypeOf (obj) Is Autodesk.AECC.Interop.Land.AeccPoint Then
                    pnt = CType(obj, Autodesk.AECC.Interop.Land.AeccPoint)
                Else
                    Return Nothing
                End If
                tv = args.AsArray(2)
                If tv.Value Is Nothing Then Return Nothing
                coef = CDbl(tv.Value)
                tv = args.AsArray(3)
                If tv.Value Is Nothing Then Return Nothing
                delta = CDbl(tv.Value)
                Dim relation As New ceRelationShip(p, pnt, coef, delta)
                relation.WriteRelationship()
                relation.UpdateTarget()
                Return relation.Key
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Expects six arguments in interleaved order: profile 1, its coefficient, profile 2, its
    ''' coefficient, then bs1 and bs2. UBound = 5 enforces that count.
    ''' </summary>
    <LispFunction("ceAddProfileToProfileSlopeAndDeltaRelationship")>
    Public Shared Function ceAddProfileToProfileSlopeAndDeltaRelationship(ByVal args As ResultBuffer) As String
        If args IsNot Nothing Then
            If UBound(args.AsArray(), 1) = 5 Then
                Dim obj As Object
                Dim idptr As Long
                Dim p1 As Autodesk.AECC.Interop.Land.AeccProfile
                Dim coef1 As Double
                Dim p2 As Autodesk.AECC.Interop.Land.AeccProfile
                Dim coef2, bs1, bs2 As Double
                Dim tv As TypedValue = args.AsArray(0)
                If tv.Value Is Nothing Then Return Nothing
                ' Unlike the first two functions, the id pointer is kept as a Long and passed
                ' straight to ObjectIdToObject without an IntPtr wrapper.
                idptr = CType(tv.Value, ObjectId).OldIdPtr.ToInt64
                obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(idptr)
                If TypeOf (obj) Is Autodesk.AECC.Interop.Land.AeccProfile Then
                    p1 = CType(obj, Autodesk.AECC.Interop.Land.AeccProfile)
                Else
                    Return Nothing
                End If
                tv = args.AsArray(1)
                If tv.Value Is Nothing Then Return Nothing
                coef1 = CDbl(tv.Value)
                tv = args.AsArray(2)
                If tv.Value Is Nothing Then Return Nothing
                idptr = CType(tv.Value, ObjectId).OldIdPtr.ToInt64
                obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(idptr)
                ' Both profile arguments go through the same type check, so either one being a
                ' non-profile aborts with nil.
                If TypeOf (obj) Is Autodesk.AECC.Interop.Land.AeccProfile Then
                    p2 = CType(obj, Autodesk.AECC.Interop.Land.AeccProfile)
                Else
                    Return Nothing
                End If
                tv = args.AsArray(3)
                If tv.Value Is Nothing Then Return Nothing
                coef2 = CDbl(tv.Value)
                tv = args.AsArray(4)
                If tv.Value Is Nothing Then Return Nothing
                bs1 = CDbl(tv.Value)
                tv = args.AsArray(5)
                If tv.Value Is Nothing Then Return Nothing
                bs2 = CDbl(tv.Value)

                ' Values reach the constructor in the same order as the LISP arguments. Swapping
                ' positions in a LISP call would silently pair each coefficient with the other
                ' profile.
                Dim relation As New ceRelationShip(p1, coef1, p2, coef2, bs1, bs2)
                relation.WriteRelationship()
                relation.UpdateTarget()
                Return relation.Key
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Expects three arguments: a surface entity, a point entity and a property name string.
    ''' </summary>
    <LispFunction("ceAddSurfaceToPointRelationship")>
    Public Shared Function ceAddSurfaceToPointRelationship(ByVal args As ResultBuffer) As String
        If args IsNot Nothing Then
            If UBound(args.AsArray(), 1) = 2 Then
                Dim obj As Object
                Dim idptr As Long
                Dim p As Autodesk.AECC.Interop.Land.AeccSurface
                Dim pnt As Autodesk.AECC.Interop.Land.AeccPoint
                Dim PropName As String
                Dim tv As TypedValue = args.AsArray(0)
                If tv.Value Is Nothing Then Return Nothing
                idptr = CType(tv.Value, ObjectId).OldIdPtr.ToInt64
                obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(idptr)
                ' The AeccSurface type test accepts any object that the interop exposes as a
                ' surface.
                If TypeOf (obj) Is Autodesk.AECC.Interop.Land.AeccSurface Then
                    p = CType(obj, Autodesk.AECC.Interop.Land.AeccSurface)
                Else
                    Return Nothing
                End If
                tv = args.AsArray(1)
                If tv.Value Is Nothing Then Return Nothing
                idptr = CType(tv.Value, ObjectId).OldIdPtr.ToInt64
                obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(idptr)
                If TypeOf (obj) Is Autodesk.AECC.Interop.Land.AeccPoint Then
                    pnt = CType(obj, Autodesk.AECC.Interop.Land.AeccPoint)
                Else
                    Return Nothing
                End If
                tv = args.AsArray(2)
                If tv.Value Is Nothing Then Return Nothing
                ' CStr converts the third argument to text before it is checked against the
                ' accepted property names.
                PropName = CStr(tv.Value)
                ' Only ELEV, RAW_DESC and Z are accepted. Any other name returns nil before a
                ' relationship is built or written.
                If Not (PropName = "ELEV" Or
                        PropName = "RAW_DESC" Or
                        PropName = "Z") Then Return Nothing
                Dim relation As New ceRelationShip(p, pnt, PropName)
                relation.WriteRelationship()
                relation.UpdateTarget()
                Return relation.Key
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Expects three arguments: the surface first, the feature line second and a numeric offset
    ''' third.
    ''' </summary>
    <LispFunction("ceAddSurfaceToFeatureLineRelationship")>
    Public Shared Function ceAddSurfaceToFeatureLineRelationship(ByVal args As ResultBuffer) As String
        If args IsNot Nothing Then
            If UBound(args.AsArray(), 1) = 2 Then
                Dim obj As Object
                Dim idptr As Long
                Dim FL As Autodesk.AECC.Interop.Land.AeccLandFeatureLine
                Dim offset As Double
                Dim s As Autodesk.AECC.Interop.Land.AeccSurface
                Dim tv As TypedValue = args.AsArray(0)
                If tv.Value Is Nothing Then Return Nothing
                idptr = CType(tv.Value, ObjectId).OldIdPtr.ToInt64
                obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(idptr)
                If TypeOf (obj) Is Autodesk.AECC.Interop.Land.AeccSurface Then
                    s = CType(obj, Autodesk.AECC.Interop.Land.AeccSurface)
                Else
                    Return Nothing
                End If
                tv = args.AsArray(1)
                If tv.Value Is Nothing Then Return Nothing
                idptr = CType(tv.Value, ObjectId).OldIdPtr.ToInt64
                obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(idptr)
                If TypeOf (obj) Is Autodesk.AECC.Interop.Land.AeccLandFeatureLine Then
                    FL = CType(obj, Autodesk.AECC.Interop.Land.AeccLandFeatureLine)
                Else
                    Return Nothing
                End If
                tv = args.AsArray(2)
                If tv.Value Is Nothing Then Return Nothing
                offset = CDbl(tv.Value)
                ' The constructor takes the surface before the feature line, matching the LISP
                ' argument order. The (surface, feature line, double) signature selects this
                ' overload.
                Dim relation As New ceRelationShip(s, FL, offset)
                relation.WriteRelationship()
                relation.UpdateTarget()
                Return relation.Key
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Expects six arguments: a feature line, then surface name, offset label name and offset style
    ''' name as strings, an insert point mode string, and a numeric offset value.
    ''' </summary>
    <LispFunction("ceAddFeatureLineLabelRelationship")>
    Public Shared Function ceAddFeatureLineLabelRelationship(ByVal args As ResultBuffer) As String
        If args IsNot Nothing Then
            If UBound(args.AsArray(), 1) = 5 Then
                Dim obj As Object
                Dim idptr As Long
                Dim fl As Autodesk.AECC.Interop.Land.AeccLandFeatureLine
                Dim surfaceName, offsetLabelName, offsetStyleName, insertPointType As String
                Dim offsetValue As Double

                Dim tv As TypedValue = args.AsArray(0)
                If tv.Value Is Nothing Then Return Nothing
                idptr = CType(tv.Value, ObjectId).OldIdPtr.ToInt64
                obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(idptr)
                If TypeOf (obj) Is Autodesk.AECC.Interop.Land.AeccLandFeatureLine Then
                    fl = CType(obj, Autodesk.AECC.Interop.Land.AeccLandFeatureLine)
                Else
                    Return Nothing
                End If
                'surfaceName
                tv = args.AsArray(1)
                If tv.Value Is Nothing Then Return Nothing
                ' Unlike the other functions, each text argument must arrive with the string type
                ' code. A number in a name slot is rejected rather than converted by CStr.
                If Not tv.TypeCode = RTSTR Then Return Nothing
                surfaceName = CStr(tv.Value)
                'offsetLabelName
                tv = args.AsArray(2)
                If tv.Value Is Nothing Then Return Nothing
                If Not tv.TypeCode = RTSTR Then Return Nothing
                offsetLabelName = CStr(tv.Value)
                'offsetStyleName
                tv = args.AsArray(3)
                If tv.Value Is Nothing Then Return Nothing
                If Not tv.TypeCode = RTSTR Then Return Nothing
                offsetStyleName = CStr(tv.Value)
                'insertPoint
                tv = args.AsArray(4)
                If tv.Value Is Nothing Then Return Nothing
                If Not tv.TypeCode = RTSTR Then Return Nothing
                insertPointType = CStr(tv.Value)
                ' The insert mode must be one of four exact keywords: INTERVAL, PIPOINT,
                ' ELEVATIONPOINT or ALLPOINT. Anything else returns nil.
                If Not (insertPointType = "INTERVAL" _
                        Or insertPointType = "PIPOINT" _
                            Or insertPointType = "ELEVATIONPOINT" _
                                Or insertPointType = "ALLPOINT") Then Return Nothing
                'offsetValue
                tv = args.AsArray(5)
                If tv.Value Is Nothing Then Return Nothing
                ' The offset may be a real, short or long LISP number, and CDbl then converts it.
                ' For example, a short 5 becomes 5.0. A string here is refused.
                If Not (tv.TypeCode = RTREAL Or
                        tv.TypeCode = RTSHORT Or
                        tv.TypeCode = RTLONG) Then Return Nothing
                offsetValue = CDbl(tv.Value)
                Dim relation As New ceRelationShip(fl, surfaceName, offsetLabelName, offsetStyleName, insertPointType, offsetValue)
                ' Only UpdateTarget is called for this relationship. WriteRelationship is not
                ' called here, unlike in the other functions.
                relation.UpdateTarget()
                Return relation.Key
            End If
        End If
        Return Nothing
    End Function


    ''' <summary>
    ''' Expects twelve arguments: source point, target point, six display flags, UA, UB, maximum
    ''' length, and an optional entity to attach the label to.
    ''' </summary>
    <LispFunction("ceAddPointToPointSlopeLabel")>
    Public Shared Function ceAddPointToPointSlopeLabel(ByVal args As ResultBuffer) As String
        If args IsNot Nothing Then
            If UBound(args.AsArray(), 1) = 11 Then
                Dim obj As Object
                Dim idptr As Long
                Dim sourcept, targetPt As Autodesk.AECC.Interop.Land.AeccPoint
                Dim showx, showy, showslope, showleader, leaderatsource, IsSlopeReversed As Boolean
                Dim ua, ub, maxlength As Double
                Dim attachedObject As Autodesk.AutoCAD.Interop.Common.AcadEntity = Nothing

                'source point
                Dim tv As TypedValue = args.AsArray(0)
                If tv.Value Is Nothing Then Return Nothing
                idptr = CType(tv.Value, ObjectId).OldIdPtr.ToInt64
                obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(idptr)
                If TypeOf (obj) Is Autodesk.AECC.Interop.Land.AeccPoint Then
                    ' Both the source and the target must be COGO points. Either one failing its
                    ' type test returns nil.
                    sourcept = CType(obj, Autodesk.AECC.Interop.Land.AeccPoint)
                Else
                    Return Nothing
                End If
                'targetpoint
                tv = args.AsArray(1)
                If tv.Value Is Nothing Then Return Nothing
                idptr = CType(tv.Value, ObjectId).OldIdPtr.ToInt64
                obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(idptr)
                If TypeOf (obj) Is Autodesk.AECC.Interop.Land.AeccPoint Then
                    targetPt = CType(obj, Autodesk.AECC.Interop.Land.AeccPoint)
                Else
                    Return Nothing
                End If
                'show x
                tv = args.AsArray(2)
                ' A nil flag means False. Otherwise CBool converts the value, so a numeric 0 gives
                ' False and any other number gives True.
                If tv.Value Is Nothing Then
                    showx = False
                Else
                    showx = CBool(tv.Value)
                End If
                'show y
                tv = args.AsArray(3)
                If tv.Value Is Nothing Then
                    showy = False
                Else
                    showy = CBool(tv.Value)
                End If
                'show slope
                tv = args.AsArray(4)
                If tv.Value Is Nothing Then
                    showslope = False
                Else
                    showslope = CBool(tv.Value)
                End If
                'show leader
                tv = args.AsArray(5)
                If tv.Value Is Nothing Then
                    showleader = False
                Else
                    showleader = CBool(tv.Value)
                End If
                'leader at source?
                tv = args.AsArray(6)
                If tv.Value Is Nothing Then
                    leaderatsource = False
                Else
                    leaderatsource = CBool(tv.Value)
                End If
                'is slope reversed?
                tv = args.AsArray(7)
                If tv.Value Is Nothing Then
                    IsSlopeReversed = False
                Else
                    IsSlopeReversed = CBool(tv.Value)
                End If
                'UA
                tv = args.AsArray(8)
                ' UA, UB and maximum length have no default, so a nil in any of these three
                ' positions returns nil before the label is built.
                If tv.Value Is Nothing Then Return Nothing
                ua = CDbl(tv.Value)
                'UB
                tv = args.AsArray(9)
                If tv.Value Is Nothing Then Return Nothing
                ub = CDbl(tv.Value)
                'Max length
                tv = args.AsArray(10)
                If tv.Value Is Nothing Then Return Nothing
                maxlength = CDbl(tv.Value)
                'attached object
                tv = args.AsArray(11)
                ' The attached object is optional. A nil argument leaves attachedObject as
                ' Nothing, and the label is still built.
                If tv.Value Is Nothing Then
                    obj = Nothing
                    attachedObject = Nothing
                Else
                    idptr = CType(tv.Value, ObjectId).OldIdPtr.ToInt64
                    obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(idptr)
                    ' Only 3D polylines, lines, lightweight polylines, polylines and feature lines
                    ' are accepted as the attachment. They are cast to AcadEntity for the
                    ' constructor.
                    If TypeOf (obj) Is Autodesk.AutoCAD.Interop.Common.Acad3DPolyline _
                            Or TypeOf (obj) Is Autodesk.AutoCAD.Interop.Common.AcadLine _
                                Or TypeOf (obj) Is Autodesk.AutoCAD.Interop.Common.AcadLWPolyline _
                                    Or TypeOf (obj) Is Autodesk.AutoCAD.Interop.Common.AcadPolyline _
                                        Or TypeOf (obj) Is Autodesk.AECC.Interop.Land.AeccLandFeatureLine Then
                        attachedObject = CType(obj, Autodesk.AutoCAD.Interop.Common.AcadEntity)
                    Else
                        ' Any other entity type is dropped quietly instead of aborting, so the
                        ' label is created without an attachment.
                        attachedObject = Nothing
                        obj = Nothing
                    End If
                End If
                ' All twelve values reach the constructor in LISP argument order. The six Boolean
                ' flags share one type, so their positions must match the constructor exactly.
                Dim relation As New ceRelationShip(sourcept, targetPt, showx, showy, showslope, showleader, leaderatsource, IsSlopeReversed, ua, ub, maxlength, attachedObject)
                relation.WriteRelationship()
                relation.UpdateTarget()
                Dim k As String
                k = relation.Key
                Return k
            End If
        End If
        ' Reached when the argument buffer is Nothing or the argument count is not twelve. LISP
        ' then receives nil.
        Return Nothing
    End Function


End Class
