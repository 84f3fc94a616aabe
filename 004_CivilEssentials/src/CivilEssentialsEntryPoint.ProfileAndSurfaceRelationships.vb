' Seven AutoCAD LISP functions each check a ResultBuffer of entity ids and values, build a
' ceRelationShip from them and return its Key to LISP. Each one turns ObjectId items into Civil 3D
' COM objects through the active document's ObjectIdToObject and checks their types. A wrong
' argument count, a nil item, a wrong object type or an unlisted keyword returns Nothing, which
' LISP sees as nil. All but the feature line label function call WriteRelationship and then
' UpdateTarget on the new relationship. Option Compare Text makes every string comparison here
' case-insensitive, so "elev" passes the same checks as "ELEV".
Option Compare Text
Imports System.Windows.Forms
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.DatabaseServices

Partial Public Class CivilEssentialsEntryPoint

    '/////////////////////////////////////////////////////////
    '//////////////ADDING RELATIONSHIPS IN LISP///////////////
    '/////////////////////////////////////////////////////////

    <Autodesk.AutoCAD.Runtime.LispFunction("ceAddFeatureLineToPointSlopeAndDeltaRelationship")>
    Public Shared Function ceAddFeatureLineToPointSlopeAndDeltaRelationship(ByVal args As ResultBuffer) As String

        ' A nil argument list returns nil before AsArray is touched; UBound gives the highest
        ' index, so comparing it with 3 requires exactly four items: feature line, point, slope
        ' and delta.
        If args Is Nothing Then
            Return Nothing
        ElseIf UBound(args.AsArray()) <> 3 Then
            Return Nothing
        End If

        'Test Feature Line
        Dim objectID As IntPtr
        Dim obj As Object

        Dim tempTypedValue As TypedValue

        ' Every id argument is handled the same way: a nil item returns nil, and a non-ObjectId
        ' item makes the CType below throw InvalidCastException instead of returning nil.
        tempTypedValue = args.AsArray(0)
        If tempTypedValue.Value Is Nothing Then
            Return Nothing
        End If
        ' OldIdPtr is the id's raw pointer form, widened with ToInt64 because the COM
        ' ObjectIdToObject takes the id as an integer.
        objectID = CType(tempTypedValue.Value, ObjectId).OldIdPtr.ToInt64
        obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(objectID)
        ' TypeOf is False for Nothing as well, so an id that resolves to no object also returns
        ' nil.
        If Not TypeOf obj Is AeccLandFeatureLine Then
            Return Nothing
        End If
        Dim testFeatureLine As AeccLandFeatureLine = obj

        tempTypedValue = args.AsArray(1)
        If tempTypedValue.Value Is Nothing Then
            Return Nothing
        End If
        objectID = CType(tempTypedValue.Value, ObjectId).OldIdPtr.ToInt64
        obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(objectID)
        If Not TypeOf obj Is AeccPoint Then
            Return Nothing
        End If
        Dim depointPoint As AeccPoint = obj

        tempTypedValue = args.AsArray(2)
        If tempTypedValue.Value Is Nothing Then
            Return Nothing
        End If
        ' The Object-to-Double conversion widens integer LISP values, so 2 arrives as 2.0; a value
        ' that cannot be converted throws rather than returning nil.
        Dim slopeHere As Double = tempTypedValue.Value

        tempTypedValue = args.AsArray(3)
        If tempTypedValue.Value Is Nothing Then
            Return Nothing
        End If
        Dim deltaHere As Double = tempTypedValue.Value

        ' The constructor overload is chosen by argument types, here feature line, point, Double
        ' and Double.
        Dim tempRelationShip As New ceRelationShip(testFeatureLine, depointPoint, slopeHere, deltaHere)
        ' The relationship is written first and its target updated second, the same order used by
        ' the other writing functions in this class.
        tempRelationShip.WriteRelationship()
        tempRelationShip.UpdateTarget()

        Return tempRelationShip.Key

    End Function

    <Autodesk.AutoCAD.Runtime.LispFunction("ceAddProfileToProfileSlopeAndDeltaRelationship")>
    Public Shared Function ceAddProfileToProfileSlopeAndDeltaRelationship(ByVal args As ResultBuffer) As String

        ' Six items are required, in this order: first profile, a number, second profile, slope,
        ' delta and a second number.
        If args Is Nothing Then
            Return Nothing
        ElseIf UBound(args.AsArray()) <> 5 Then
            Return Nothing
        End If

        Dim objectID As Long
        Dim obj As Object

        Dim tempTypedValue As TypedValue

        tempTypedValue = args.AsArray(0)
        If tempTypedValue.Value Is Nothing Then
            Return Nothing
        End If
        objectID = CType(tempTypedValue.Value, ObjectId).OldIdPtr.ToInt64
        obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(objectID)
        If Not TypeOf obj Is AeccProfile Then
            Return Nothing
        End If
        Dim ProfileOne As AeccProfile = obj

        tempTypedValue = args.AsArray(1)
        If tempTypedValue.Value Is Nothing Then
            Return Nothing
        End If
        ' The number at index 1 goes to the second constructor parameter and the one at index 5
        ' goes to the last, so swapping them in the LISP call changes the relationship.
        Dim percentHere As Double = tempTypedValue.Value

        tempTypedValue = args.AsArray(2)
        If tempTypedValue.Value Is Nothing Then
            Return Nothing
        End If
        ' The second profile is checked like the first, but nothing stops the same profile id from
        ' being given for both.
        objectID = CType(tempTypedValue.Value, ObjectId).OldIdPtr.ToInt64
        obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(objectID)
        If Not TypeOf obj Is AeccProfile Then
            Return Nothing
        End If
        Dim ProfileTwo As AeccProfile = obj

        tempTypedValue = args.AsArray(3)
        If tempTypedValue.Value Is Nothing Then
            Return Nothing
        End If
        Dim slope As Double = tempTypedValue.Value

        tempTypedValue = args.AsArray(4)
        If tempTypedValue.Value Is Nothing Then
            Return Nothing
        End If
        Dim delta As Double = tempTypedValue.Value

        tempTypedValue = args.AsArray(5)
        If tempTypedValue.Value Is Nothing Then
            Return Nothing
        End If
        Dim percent As Double = tempTypedValue.Value


        ' Overload chosen by the types profile, Double, profile, Double, Double, Double.
        Dim tempRelationShip As New ceRelationShip(ProfileOne, percentHere, ProfileTwo, slope, delta, percent)
        tempRelationShip.WriteRelationship()
        tempRelationShip.UpdateTarget()

        Return tempRelationShip.Key

    End Function

    <Autodesk.AutoCAD.Runtime.LispFunction("ceAddSurfaceToPointRelationship")>
    Public Shared Function ceAddSurfaceToPointRelationship(ByVal args As ResultBuffer) As String

        'Check arguments to make sure this relationship is ok to write
        If args Is Nothing Then
            ' Three items are needed: surface, point and the name of the point property to drive.
            Return Nothing
        ElseIf UBound(args.AsArray()) <> 2 Then
            Return Nothing
        End If

        Dim objectID As Long
        Dim obj As Object

        Dim tempTypedValue As TypedValue

        tempTypedValue = args.AsArray(0)
        If tempTypedValue.Value Is Nothing Then
            Return Nothing
        End If
        objectID = CType(tempTypedValue.Value, ObjectId).OldIdPtr.ToInt64
        obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(objectID)
        ' TypeOf matches the surface interface, so any object the COM layer exposes as AeccSurface
        ' passes this check.
        If Not TypeOf obj Is AeccSurface Then
            Return Nothing
        End If
        Dim testSurface As AeccSurface = obj

        tempTypedValue = args.AsArray(1)
        If tempTypedValue.Value Is Nothing Then
            Return Nothing
        End If
        objectID = CType(tempTypedValue.Value, ObjectId).OldIdPtr.ToInt64
        obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(objectID)
        If Not TypeOf obj Is AeccPoint Then
            Return Nothing
        End If
        Dim testpoint As AeccPoint = obj

        'Test Property Queried
        tempTypedValue = args.AsArray(2)
        If tempTypedValue.Value Is Nothing Then
            Return Nothing
        End If

        ' Assigning to String converts a non-string item, so a number such as 5 becomes "5" and is
        ' then rejected by the keyword check.
        Dim testProperty As String = tempTypedValue.Value


        ' Only ELEV, RAW_DESC or Z are accepted, in any letter case because of Option Compare
        ' Text; any other text returns nil before a relationship is built.
        If testProperty <> "ELEV" And testProperty <> "RAW_DESC" And testProperty <> "Z" Then
            Return Nothing
        End If

        ' Overload chosen by the types surface, point and String.
        Dim tempRelationShip As New ceRelationShip(testSurface, testpoint, testProperty)

        tempRelationShip.WriteRelationship()
        tempRelationShip.UpdateTarget()

        Return tempRelationShip.Key

    End Function

    <Autodesk.AutoCAD.Runtime.LispFunction("ceAddSurfaceToFeatureLineRelationship")>
    Public Shared Function ceAddSurfaceToFeatureLineRelationship(ByVal args As ResultBuffer) As String

        'Check arguments to make sure this relationship is ok to write
        If args Is Nothing Then
            ' Exactly three items are needed: surface, feature line and an index.
            Return Nothing
        ElseIf UBound(args.AsArray()) <> 2 Then
            Return Nothing
        End If

        Dim objectID As Long
        Dim obj As Object

        Dim tempTypedValue As TypedValue

        'Test Surface
        tempTypedValue = args.AsArray(0)
        If tempTypedValue.Value Is Nothing Then
            Return Nothing
        End If

        objectID = CType(tempTypedValue.Value, ObjectId).OldIdPtr.ToInt64

        obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(objectID)
        If Not TypeOf obj Is AeccSurface Then
            Return Nothing
        End If

        Dim testSurface As AeccSurface = obj


        'Test Feature Line
        tempTypedValue = args.AsArray(1)
        If tempTypedValue.Value Is Nothing Then
            Return Nothing
        End If

        objectID = CType(tempTypedValue.Value, ObjectId).OldIdPtr.ToInt64

        obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(objectID)
        ' The index below is not checked against the feature line's point count here, so its range
        ' is left to ceRelationShip.
        If Not TypeOf obj Is AeccLandFeatureLine Then
            Return Nothing
        End If

        Dim currentFeatureline As AeccLandFeatureLine = obj

        'Test INDEX
        tempTypedValue = args.AsArray(2)
        If tempTypedValue.Value Is Nothing Then
            Return Nothing
        End If
        ' The index is read as a Double, so an integer 3 from LISP arrives as 3.0, and a
        ' fractional value is passed through unchanged.
        Dim Index As Double = tempTypedValue.Value


        ' Overload chosen by the types surface, feature line and Double.
        Dim tempRelationShip As New ceRelationShip(testSurface, currentFeatureline, Index)

        tempRelationShip.WriteRelationship()
        tempRelationShip.UpdateTarget()

        Return tempRelationShip.Key

    End Function

    <Autodesk.AutoCAD.Runtime.LispFunctionAttribute("ceAddFeatureLineLabelRelationship")>
    Public Shared Function ceAddFeatureLineLabelRelationship(ByVal args As ResultBuffer) As String

        ' Six items are needed: feature line, label style name, numbering key, text key, label
        ' type and label value.
        If args Is Nothing Then
            Return Nothing
        ElseIf UBound(args.AsArray()) <> 5 Then
            Return Nothing
        End If

        Dim tempTypedValue As TypedValue

        tempTypedValue = args.AsArray(0)
        If tempTypedValue.Value Is Nothing Then
            Return Nothing
        End If

        Dim objectID As Long

        Dim obj As Object


        objectID = CType(tempTypedValue.Value, ObjectId).OldIdPtr.ToInt64
        obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(objectID)
        If Not TypeOf obj Is AeccLandFeatureLine Then
            Return Nothing
        End If

        Dim testFeatureLine As AeccLandFeatureLine = obj

        'Test Label Style Name
        tempTypedValue = args.AsArray(1)
        If tempTypedValue.Value Is Nothing Then
            Return Nothing
        ElseIf tempTypedValue.TypeCode <> RTSTR Then
            Return Nothing
        End If
        Dim TempLabelStyleName As String = tempTypedValue.Value

        'Test Numbering key
        tempTypedValue = args.AsArray(2)
        If tempTypedValue.Value Is Nothing Then
            Return Nothing
        ElseIf tempTypedValue.TypeCode <> RTSTR Then
            Return Nothing
        End If
        Dim TempLabelNumberingKey As String = tempTypedValue.Value

        'Test Text Key
        tempTypedValue = args.AsArray(3)
        If tempTypedValue.Value Is Nothing Then
            Return Nothing
        ElseIf tempTypedValue.TypeCode <> RTSTR Then
            Return Nothing
        End If
        Dim TempLabelTextKey As String = tempTypedValue.Value

        'Test Label Type
        tempTypedValue = args.AsArray(4)
        If tempTypedValue.Value Is Nothing Then
            Return Nothing
        ElseIf tempTypedValue.TypeCode <> RTSTR Then
            Return Nothing
        End If
        Dim TempLabelType As String = tempTypedValue.Value
        ' Only four label types pass, compared case-insensitively, so "interval" is accepted as
        ' INTERVAL.
        If TempLabelType <> "INTERVAL" And TempLabelType <> "PIPOINT" And
TempLabelType <> "ELEVATIONPOINT" And TempLabelType <> "ALLPOINT" Then
            Return Nothing
        End If

        'Test Label Value
        tempTypedValue = args.AsArray(5)
        If tempTypedValue.Value Is Nothing Then
            Return Nothing
        ElseIf tempTypedValue.TypeCode <> RTREAL And tempTypedValue.TypeCode <> RTSHORT And tempTypedValue.TypeCode <> RTLONG Then
            Return Nothing
        End If

        Dim TempLabelValue As Double = tempTypedValue.Value

        ' Overload chosen by the types feature line, four Strings and Double.
        Dim tempLabelRule As New ceRelationShip(testFeatureLine, TempLabelStyleName, TempLabelNumberingKey, TempLabelTextKey, TempLabelType, TempLabelValue)

        ' Only UpdateTarget runs here; unlike the other six functions, WriteRelationship is not
        ' called.
        tempLabelRule.UpdateTarget()

        Return tempLabelRule.Key

    End Function

    <Autodesk.AutoCAD.Runtime.LispFunction("ceAddPointToPointSlopeLabel")>
    Public Shared Function ceAddPointToPointSlopeLabel(ByVal args As ResultBuffer) As String


        ' Twelve items are needed: two points, six flags, three weights and an optional guide
        ' entity.
        If args Is Nothing Then
            Return Nothing
        ElseIf UBound(args.AsArray()) <> 11 Then
            Return Nothing
        End If

        Dim tempTypedValue As TypedValue

        Dim objectID As Long

        Dim obj As Object

        'Test first point
        tempTypedValue = args.AsArray(0)
        If tempTypedValue.Value Is Nothing Then
            Return Nothing
        End If
        objectID = CType(tempTypedValue.Value, ObjectId).OldIdPtr.ToInt64
        obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(objectID)
        If Not TypeOf obj Is AeccPoint Then
            Return Nothing
        End If

        ' Nothing stops the second point from being the same object as the first.
        Dim firstPoint As AeccPoint = obj

        'Test second point
        tempTypedValue = args.AsArray(1)
        If tempTypedValue.Value Is Nothing Then
            Return Nothing
        End If
        objectID = CType(tempTypedValue.Value, ObjectId).OldIdPtr.ToInt64
        obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(objectID)
        If Not TypeOf obj Is AeccPoint Then
            Return Nothing
        End If

        Dim secondPoint As AeccPoint = obj

        'Test point 1 to define start vector
        tempTypedValue = args.AsArray(2)
        ' The six flags are optional: a nil item leaves the flag False, and a non-nil item goes
        ' through Boolean conversion, where a non-zero number gives True and 0 gives False.
        Dim IncludeStartVectorDependentOnPoint1 As Boolean = False
        If tempTypedValue.Value IsNot Nothing Then
            IncludeStartVectorDependentOnPoint1 = tempTypedValue.Value
        End If

        'Test point 2 to define start vector
        tempTypedValue = args.AsArray(3)
        Dim IncludeStartVectorDependentOnSecondPoint As Boolean = False
        If tempTypedValue.Value IsNot Nothing Then
            IncludeStartVectorDependentOnSecondPoint = tempTypedValue.Value
        End If

        'Test point 3 to define start vector
        tempTypedValue = args.AsArray(4)
        Dim IncludeStartVectorDependentOnThirdPoint As Boolean = False
        If tempTypedValue.Value IsNot Nothing Then
            IncludeStartVectorDependentOnThirdPoint = tempTypedValue.Value
        End If

        'Test point 1 to define end vector
        tempTypedValue = args.AsArray(5)
        Dim IncludeEndVectorDependentOnFirstPoint As Boolean = False
        If tempTypedValue.Value IsNot Nothing Then
            IncludeEndVectorDependentOnFirstPoint = tempTypedValue.Value
        End If

        'Test point 2 to define end vector
        tempTypedValue = args.AsArray(6)
        Dim IncludeEndVectorDependentOnSecondPoint As Boolean = False
        If tempTypedValue.Value IsNot Nothing Then
            IncludeEndVectorDependentOnSecondPoint = tempTypedValue.Value
        End If

        'Test point 3 to define end vector
        tempTypedValue = args.AsArray(7)
        Dim IncludeEndVectorDependentOnThirdPoint As Boolean = False
        If tempTypedValue.Value IsNot Nothing Then
            IncludeEndVectorDependentOnThirdPoint = tempTypedValue.Value
        End If

        'Test Weighting of start vector
        tempTypedValue = args.AsArray(8)
        ' Unlike the flags, the three weights are required, and a nil weight returns nil.
        If tempTypedValue.Value Is Nothing Then
            Return Nothing
        End If
        Dim StartWeight As Double = tempTypedValue.Value

        'Test Weighting of mid vector
        tempTypedValue = args.AsArray(9)
        If tempTypedValue.Value Is Nothing Then
            Return Nothing
        End If
        Dim MidWeight As Double = tempTypedValue.Value

        'Test Weighting of slope at point
        tempTypedValue = args.AsArray(10)
        If tempTypedValue.Value Is Nothing Then
            Return Nothing
        End If
        ' Each weight is converted to Double like the values above, so integer weights such as 1
        ' become 1.0.
        Dim EndWeight As Double = tempTypedValue.Value

        'Test Polyline
        tempTypedValue = args.AsArray(11)

        ' The guide entity is optional: a nil item and an object of a type not listed below both
        ' leave it Nothing, and the relationship is still created.
        Dim testPolyline As Autodesk.AutoCAD.Interop.Common.AcadEntity = Nothing

        If tempTypedValue.Value Is Nothing Then

            obj = Nothing
            testPolyline = Nothing

        Else

            objectID = CType(tempTypedValue.Value, ObjectId).OldIdPtr.ToInt64
            obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(objectID)
            ' Accepted guide types are a 3D polyline, line, lightweight polyline, old-style
            ' polyline or Civil 3D feature line. Or evaluates every TypeOf test, and any single
            ' match is enough.
            If TypeOf obj Is Autodesk.AutoCAD.Interop.Common.Acad3DPolyline Or
            TypeOf obj Is Autodesk.AutoCAD.Interop.Common.AcadLine Or
            TypeOf obj Is Autodesk.AutoCAD.Interop.Common.AcadLWPolyline Or
            TypeOf obj Is Autodesk.AutoCAD.Interop.Common.AcadPolyline Or
            TypeOf obj Is AeccLandFeatureLine Then

                testPolyline = obj

            Else

                testPolyline = Nothing
                obj = Nothing

            End If

        End If


        ' Overload chosen by the types point, point, six Booleans, three Doubles and AcadEntity; a
        ' Nothing guide reaches the constructor unchanged.
        Dim tempRelationShip As New ceRelationShip(firstPoint, secondPoint,
                                                   IncludeStartVectorDependentOnPoint1,
                                                   IncludeStartVectorDependentOnSecondPoint,
                                                   IncludeStartVectorDependentOnThirdPoint,
                                                   IncludeEndVectorDependentOnFirstPoint,
                                                   IncludeEndVectorDependentOnSecondPoint,
                                                   IncludeEndVectorDependentOnThirdPoint,
                                                   StartWeight, MidWeight, EndWeight, testPolyline)

        tempRelationShip.WriteRelationship()
        tempRelationShip.UpdateTarget()

        Return tempRelationShip.Key

    End Function

    <Autodesk.AutoCAD.Runtime.LispFunction("ceAddBlockToBlockSlopeLabel")>
    Public Shared Function ceAddBlockToBlockSlopeLabel(ByVal args As ResultBuffer) As String


        ' Fourteen items are needed: block, its string, block, its string, six flags, three
        ' weights and an optional guide entity.
        If args Is Nothing Then
            Return Nothing
        ElseIf UBound(args.AsArray()) <> 13 Then
            Return Nothing
        End If

        Dim tempTypedValue As TypedValue

        Dim objectID As Long

        Dim obj As Object

        'Test first block
        tempTypedValue = args.AsArray(0)
        If tempTypedValue.Value Is Nothing Then
            Return Nothing
        End If
        objectID = CType(tempTypedValue.Value, ObjectId).OldIdPtr.ToInt64
        obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(objectID)
        If Not TypeOf obj Is Autodesk.AutoCAD.Interop.Common.AcadBlockReference Then
            Return Nothing
        End If

        ' Only block references pass the check above, so plain entities or Civil 3D points are
        ' refused here.
        Dim firstBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference = obj


        'Test XDATA of first block

        tempTypedValue = args.AsArray(1)

        ' The item must be a string: Or evaluates both tests, so a nil item and any non-string
        ' TypeCode both return nil.
        If tempTypedValue.Value Is Nothing Or tempTypedValue.TypeCode <> RTSTR Then
            Return Nothing
        End If

        Dim firstBlockXDATA As String = tempTypedValue.Value

        'Test second block
        tempTypedValue = args.AsArray(2)
        If tempTypedValue.Value Is Nothing Then
            Return Nothing
        End If
        objectID = CType(tempTypedValue.Value, ObjectId).OldIdPtr.ToInt64
        obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(objectID)
        If Not TypeOf obj Is Autodesk.AutoCAD.Interop.Common.AcadBlockReference Then
            Return Nothing
        End If
        Dim secondBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference = obj


        'Test XDATA of second block

        tempTypedValue = args.AsArray(3)
        If tempTypedValue.Value Is Nothing Or tempTypedValue.TypeCode <> RTSTR Then
            Return Nothing
        End If

        ' The same string check is applied to the second block's item.
        Dim secondBlockXDATA As String = tempTypedValue.Value

        'Test point 1 to define start vector
        tempTypedValue = args.AsArray(4)
        ' The flags follow the same optional rule as the point version: nil gives False, and a
        ' non-zero number gives True.
        Dim IncludeStartVectorDependentOnPoint1 As Boolean = False
        If tempTypedValue.Value IsNot Nothing Then
            IncludeStartVectorDependentOnPoint1 = tempTypedValue.Value
        End If

        'Test point 2 to define start vector
        tempTypedValue = args.AsArray(5)
        Dim IncludeStartVectorDependentOnSecondPoint As Boolean = False
        If tempTypedValue.Value IsNot Nothing Then
            IncludeStartVectorDependentOnSecondPoint = tempTypedValue.Value
        End If

        'Test point 3 to define start vector
        tempTypedValue = args.AsArray(6)
        Dim IncludeStartVectorDependentOnThirdPoint As Boolean = False
        If tempTypedValue.Value IsNot Nothing Then
            IncludeStartVectorDependentOnThirdPoint = tempTypedValue.Value
        End If

        'Test point 1 to define end vector
        tempTypedValue = args.AsArray(7)
        Dim IncludeEndVectorDependentOnFirstPoint As Boolean = False
        If tempTypedValue.Value IsNot Nothing Then
            IncludeEndVectorDependentOnFirstPoint = tempTypedValue.Value
        End If

        'Test point 2 to define end vector
        tempTypedValue = args.AsArray(8)
        Dim IncludeEndVectorDependentOnSecondPoint As Boolean = False
        If tempTypedValue.Value IsNot Nothing Then
            IncludeEndVectorDependentOnSecondPoint = tempTypedValue.Value
        End If

        'Test point 3 to define end vector
        tempTypedValue = args.AsArray(9)
        Dim IncludeEndVectorDependentOnThirdPoint As Boolean = False
        If tempTypedValue.Value IsNot Nothing Then
            IncludeEndVectorDependentOnThirdPoint = tempTypedValue.Value
        End If

        'Test Weighting of start vector
        tempTypedValue = args.AsArray(10)
        ' The three weights are required, and a nil weight stops the call with nil.
        If tempTypedValue.Value Is Nothing Then
            Return Nothing
        End If
        Dim StartWeight As Double = tempTypedValue.Value

        'Test Weighting of mid vector
        tempTypedValue = args.AsArray(11)
        If tempTypedValue.Value Is Nothing Then
            Return Nothing
        End If
        Dim MidWeight As Double = tempTypedValue.Value

        'Test Weighting of slope at point
        tempTypedValue = args.AsArray(12)
        If tempTypedValue.Value Is Nothing Then
            Return Nothing
        End If
        Dim EndWeight As Double = tempTypedValue.Value

        'Test Polyline
        tempTypedValue = args.AsArray(13)

        ' Same guide handling as the point version: a missing or unsupported entity becomes
        ' Nothing instead of refusing the call.
        Dim testPolyline As Autodesk.AutoCAD.Interop.Common.AcadEntity = Nothing

        If tempTypedValue.Value Is Nothing Then
            obj = Nothing
            testPolyline = Nothing
        Else
            objectID = CType(tempTypedValue.Value, ObjectId).OldIdPtr.ToInt64
            obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(objectID)
            If TypeOf obj Is Autodesk.AutoCAD.Interop.Common.Acad3DPolyline Or
            TypeOf obj Is Autodesk.AutoCAD.Interop.Common.AcadLine Or
            TypeOf obj Is Autodesk.AutoCAD.Interop.Common.AcadLWPolyline Or
            TypeOf obj Is Autodesk.AutoCAD.Interop.Common.AcadPolyline Or
            TypeOf obj Is AeccLandFeatureLine Then

                testPolyline = obj

            Else

                obj = Nothing
                testPolyline = Nothing

            End If

        End If

        ' Overload chosen by the types block, String, block, String, six Booleans, three Doubles
        ' and AcadEntity.
        Dim tempRelationShip As New ceRelationShip(firstBlock, firstBlockXDATA, secondBlock, secondBlockXDATA,
                                                   IncludeStartVectorDependentOnPoint1,
                                                   IncludeStartVectorDependentOnSecondPoint,
                                                   IncludeStartVectorDependentOnThirdPoint,
                                                   IncludeEndVectorDependentOnFirstPoint,
                                                   IncludeEndVectorDependentOnSecondPoint,
                                                   IncludeEndVectorDependentOnThirdPoint,
                                                   StartWeight, MidWeight, EndWeight, testPolyline)

        tempRelationShip.WriteRelationship()
        ' After UpdateTarget, Key is returned as the LISP result, just as in the point version.
        tempRelationShip.UpdateTarget()

        Return tempRelationShip.Key

    End Function


End Class
