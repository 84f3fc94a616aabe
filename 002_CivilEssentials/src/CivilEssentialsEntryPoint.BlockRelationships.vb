' Exposes AutoLISP functions and AutoCAD commands that create and delete relationships between
' drawing objects, such as block references, Civil 3D COGO points and feature lines, with an
' optional slope target. It also opens several modal dialogs. Each Lisp function reads a
' fixed-length ResultBuffer by position and turns each entity argument into a COM object through
' the active COM document's ObjectIdToObject. A wrong type or a missing required value makes the
' function return Nothing, which Lisp receives as nil. Otherwise it builds a ceRelationShip or
' ceRelationshipElev, calls WriteRelationship and then UpdateTarget on it, and returns the
' object's Key string. The catch-basin prompt reads the parts lists inside a transaction and
' returns the dialog's own result buffer.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Runtime
Imports System
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports CA = Autodesk.AutoCAD.Internal.Utils


Partial Public Class CivilEssentialsEntryPoint

    ''' <summary>
    ''' Expects exactly fourteen arguments, in this order: block A, A's type string, block B, B's
    ''' type string, six optional boolean flags, three required doubles (labelMid, labelMidX,
    ''' labelMidY) and an optional slope-target entity. Any rejected argument returns Nothing before
    ''' a relationship object is built.
    ''' </summary>
    <LispFunction("ceAddBlockToBlockSlopeLabel")>
    Public Shared Function ceAddBlockToBlockSlopeLabel(args As ResultBuffer) As String
        If args Is Nothing Then
            Return Nothing
        End If

        Dim largs() As TypedValue = args.AsArray
        ' A fourteen-element array has UBound 13. Any other count, shorter or longer, returns
        ' Nothing before indexing, so the fixed indexes below cannot run past the array.
        If Not UBound(largs) = 13 Then
            Return Nothing
        End If

        Dim tv As TypedValue = largs(0)
        If tv.Value Is Nothing Then
            Return Nothing
        End If

        Dim obj As Object
        Dim eName As Long
        ' The COM ObjectIdToObject call takes the id as an integer, so the managed ObjectId is
        ' converted through the integer value of its OldIdPtr pointer.
        eName = CType(tv.Value, ObjectId).OldIdPtr.ToInt64
        obj = CeApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(eName)
        ' Only a block reference is accepted as the first entity. Anything else, including an
        ' entity of another kind, ends the call with Nothing.
        If Not TypeOf obj Is Autodesk.AutoCAD.Interop.Common.AcadBlockReference Then
            Return Nothing
        Else
            Dim ba As Autodesk.AutoCAD.Interop.Common.AcadBlockReference
            ba = obj

            tv = largs(1)
            ' VB's Or evaluates both sides, and the call is rejected if the value is nil or its
            ' type code is not RTSTR. A number passed where the type name belongs therefore
            ' returns Nothing.
            If tv.Value Is Nothing Or Not tv.TypeCode = RTSTR Then
                Return Nothing
            End If
            Dim baType As String
            baType = tv.Value

            tv = largs(2)
            If tv.Value Is Nothing Then
                Return Nothing
            End If
            eName = CType(tv.Value, ObjectId).OldIdPtr.ToInt64
            obj = CeApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(eName)
            If Not TypeOf obj Is Autodesk.AutoCAD.Interop.Common.AcadBlockReference Then
                Return Nothing
            Else
                Dim bb As Autodesk.AutoCAD.Interop.Common.AcadBlockReference
                bb = obj

                tv = largs(3)
                If tv.Value Is Nothing Or Not tv.TypeCode = RTSTR Then
                    Return Nothing
                End If
                Dim bbType As String
                bbType = tv.Value

                tv = largs(4)
                ' Each of the boolean flags is optional. A nil value maps to False, and any other
                ' value goes through CType to Boolean.
                Dim getTarget As Boolean
                If tv.Value Is Nothing Then
                    getTarget = False
                Else
                    getTarget = CType(tv.Value, Boolean)
                End If

                tv = largs(5)
                Dim showLabelOnBAslopes As Boolean
                If tv.Value Is Nothing Then
                    showLabelOnBAslopes = False
                Else
                    showLabelOnBAslopes = CType(tv.Value, Boolean)
                End If

                tv = largs(6)
                Dim showLabelOnBBslopes As Boolean
                If tv.Value Is Nothing Then
                    showLabelOnBBslopes = False
                Else
                    showLabelOnBBslopes = CType(tv.Value, Boolean)
                End If

                tv = largs(7)
                Dim showPipesLength As Boolean
                If tv.Value Is Nothing Then
                    showPipesLength = False
                Else
                    showPipesLength = CType(tv.Value, Boolean)
                End If

                tv = largs(8)
                Dim showLineMidCurve As Boolean
                If tv.Value Is Nothing Then
                    showLineMidCurve = False
                Else
                    showLineMidCurve = CType(tv.Value, Boolean)
                End If

                tv = largs(9)
                Dim highlightTarget As Boolean
                If tv.Value Is Nothing Then
                    highlightTarget = False
                Else
                    highlightTarget = CType(tv.Value, Boolean)
                End If

                tv = largs(10)
                ' Unlike the flags, the three label-position doubles are required, and a nil in
                ' any of them aborts the whole call.
                Dim labelMid As Double
                If tv.Value Is Nothing Then
                    Return Nothing
                Else
                    labelMid = CType(tv.Value, Double)
                End If

                tv = largs(11)
                Dim labelMidX As Double
                If tv.Value Is Nothing Then
                    Return Nothing
                Else
                    labelMidX = CType(tv.Value, Double)
                End If

                tv = largs(12)
                Dim labelMidY As Double
                If tv.Value Is Nothing Then
                    Return Nothing
                Else
                    labelMidY = CType(tv.Value, Double)
                End If

                tv = largs(13)
                ' The slope target is optional. A nil, or an entity outside the listed types,
                ' leaves slopeTarget as Nothing, and the relationship is still created without a
                ' target.
                Dim slopeTarget As Autodesk.AutoCAD.Interop.Common.AcadEntity
                If tv.Value Is Nothing Then
                    obj = Nothing
                    slopeTarget = Nothing
                Else
                    eName = CType(tv.Value, ObjectId).OldIdPtr.ToInt64
                    obj = CeApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(eName)
                    ' This variant accepts 3D polylines, lines, lightweight polylines, old-style
                    ' polylines and feature lines. Arcs and alignments are accepted only by the
                    ' point-to-point function below.
                    If TypeOf obj Is Autodesk.AutoCAD.Interop.Common.Acad3DPolyline Or
                   TypeOf obj Is Autodesk.AutoCAD.Interop.Common.AcadLine Or
                   TypeOf obj Is Autodesk.AutoCAD.Interop.Common.AcadLWPolyline Or
                   TypeOf obj Is Autodesk.AutoCAD.Interop.Common.AcadPolyline Or
                   TypeOf obj Is Autodesk.AECC.Interop.Land.AeccLandFeatureLine Then
                        slopeTarget = obj
                    Else
                        obj = Nothing
                        slopeTarget = Nothing
                    End If
                End If

                ' The fourteen-argument constructor is the only overload here that receives
                ' showLineMidCurve, highlightTarget and the X/Y label offsets.
                Dim bbs As New ceRelationShip(ba,
                                            baType,
                                            bb,
                                            bbType,
                                            getTarget,
                                            showLabelOnBAslopes,
                                            showLabelOnBBslopes,
                                            showPipesLength,
                                            showLineMidCurve,
                                            highlightTarget,
                                            labelMid,
                                            labelMidX,
                                            labelMidY,
                                            slopeTarget)
                ' The relationship is written first and its target updated second. The key is read
                ' only after both calls.
                bbs.WriteRelationship()
                bbs.UpdateTarget()
                Dim sKey As String
                sKey = bbs.Key
                Return sKey
            End If
        End If

    End Function

    ''' <summary>
    ''' Expects exactly eight arguments: two COGO points, four optional boolean flags, a required
    ''' labelMid double and an optional slope target. The relationship it returns, by Key, links the
    ''' two points.
    ''' </summary>
    <LispFunction("ceAddPointToPointSlopeBlock")>
    Public Shared Function ceAddPointToPointSlopeBlock(args As ResultBuffer) As String
        If args Is Nothing Then
            Return Nothing
        End If

        Dim largs() As TypedValue = args.AsArray
        If Not UBound(largs) = 7 Then
            Return Nothing
        End If

        Dim tv As TypedValue = largs(0)
        If tv.Value Is Nothing Then
            Return Nothing
        End If

        Dim obj As Object
        Dim eName As Long
        eName = CType(tv.Value, ObjectId).OldIdPtr.ToInt64
        obj = CeApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(eName)
        ' Both ends must be Civil 3D COGO points. A block reference or any other object returns
        ' Nothing.
        If Not TypeOf obj Is Autodesk.AECC.Interop.Land.AeccPoint Then
            Return Nothing
        Else
            Dim a As Autodesk.AECC.Interop.Land.AeccPoint
            a = obj

            tv = largs(1)
            If tv.Value Is Nothing Then
                Return Nothing
            End If
            eName = CType(tv.Value, ObjectId).OldIdPtr.ToInt64
            obj = CeApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(eName)
            If Not TypeOf obj Is Autodesk.AECC.Interop.Land.AeccPoint Then
                Return Nothing
            Else
                Dim b As Autodesk.AECC.Interop.Land.AeccPoint
                b = obj

                tv = largs(2)
                Dim getTarget As Boolean
                If tv.Value Is Nothing Then
                    getTarget = False
                Else
                    getTarget = CType(tv.Value, Boolean)
                End If

                tv = largs(3)
                ' The slope-label flags here apply to single points A and B, whereas the block
                ' variants use flags for slopes on blocks A and B. A nil value becomes False.
                Dim showLabelOnASlope As Boolean
                If tv.Value Is Nothing Then
                    showLabelOnASlope = False
                Else
                    showLabelOnASlope = CType(tv.Value, Boolean)
                End If

                tv = largs(4)
                Dim showLabelOnBSlope As Boolean
                If tv.Value Is Nothing Then
                    showLabelOnBSlope = False
                Else
                    showLabelOnBSlope = CType(tv.Value, Boolean)
                End If

                tv = largs(5)
                Dim showPipesLength As Boolean
                If tv.Value Is Nothing Then
                    showPipesLength = False
                Else
                    showPipesLength = CType(tv.Value, Boolean)
                End If

                tv = largs(6)
                Dim labelMid As Double
                If tv.Value Is Nothing Then
                    Return Nothing
                Else
                    labelMid = CType(tv.Value, Double)
                End If

                tv = largs(7)
                Dim slopeTarget As Autodesk.AutoCAD.Interop.Common.AcadEntity
                If tv.Value Is Nothing Then
                    obj = Nothing
                    slopeTarget = Nothing
                Else
                    eName = CType(tv.Value, ObjectId).OldIdPtr.ToInt64
                    obj = CeApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(eName)
                    ' The list of accepted target types is wider than in the block variants and
                    ' also takes arcs and alignments.
                    If TypeOf obj Is Autodesk.AutoCAD.Interop.Common.Acad3DPolyline Or
                   TypeOf obj Is Autodesk.AutoCAD.Interop.Common.AcadLine Or
                   TypeOf obj Is Autodesk.AutoCAD.Interop.Common.AcadLWPolyline Or
                   TypeOf obj Is Autodesk.AutoCAD.Interop.Common.AcadPolyline Or
                   TypeOf obj Is Autodesk.AutoCAD.Interop.Common.AcadArc Or
                   TypeOf obj Is Autodesk.AECC.Interop.Land.AeccLandFeatureLine Or
                   TypeOf obj Is Autodesk.AECC.Interop.Land.AeccAlignment Then
                        slopeTarget = obj
                    Else
                        slopeTarget = Nothing
                        obj = Nothing
                    End If
                End If

                ' This constructor overload takes the points directly, with no type strings and no
                ' X/Y label offsets.
                Dim ab As New ceRelationShip(a,
                                          b,
                                          getTarget,
                                          showLabelOnASlope,
                                          showLabelOnBSlope,
                                          showPipesLength,
                                          labelMid,
                                          slopeTarget)
                ' Of the three creation functions that take two endpoints, only this one checks
                ' IsBroken and calls RecreateDeletedEntities before writing. In that case the
                ' write and update run after the repair.
                If ab.IsBroken Then
                    ab.RecreateDeletedEntities()
                End If
                ab.WriteRelationship()
                ab.UpdateTarget()
                Dim sKey As String
                sKey = ab.Key
                Return sKey

            End If
        End If

    End Function

    ''' <summary>
    ''' Expects exactly ten arguments, laid out like ceAddBlockToBlockSlopeLabel but without
    ''' showLineMidCurve, highlightTarget, labelMidX and labelMidY. Indexes 8 and 9 are therefore
    ''' labelMid and the slope target.
    ''' </summary>
    <LispFunction("ceAddBlockToBlockSlopeBlock")>
    Public Shared Function ceAddBlockToBlockSlopeBlock(args As ResultBuffer) As String
        If args Is Nothing Then
            Return Nothing
        End If

        Dim largs() As TypedValue = args.AsArray
        ' Ten elements give UBound 9. A caller that passes the fourteen-argument label layout is
        ' rejected here rather than misread.
        If Not UBound(largs) = 9 Then
            Return Nothing
        End If

        Dim tv As TypedValue = largs(0)
        If tv.Value Is Nothing Then
            Return Nothing
        End If
        Dim obj As Object
        Dim eName As Long
        eName = CType(tv.Value, ObjectId).OldIdPtr.ToInt64
        obj = CeApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(eName)
        If Not TypeOf obj Is Autodesk.AutoCAD.Interop.Common.AcadBlockReference Then
            Return Nothing
        Else
            Dim ba As Autodesk.AutoCAD.Interop.Common.AcadBlockReference
            ba = obj

            tv = largs(1)
            If tv.Value Is Nothing Or Not tv.TypeCode = RTSTR Then
                Return Nothing
            End If
            Dim baType As String
            baType = tv.Value

            tv = largs(2)
            If tv.Value Is Nothing Then
                Return Nothing
            End If
            eName = CType(tv.Value, ObjectId).OldIdPtr.ToInt64
            obj = CeApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(eName)
            If Not TypeOf obj Is Autodesk.AutoCAD.Interop.Common.AcadBlockReference Then
                Return Nothing
            Else
                Dim bb As Autodesk.AutoCAD.Interop.Common.AcadBlockReference
                bb = obj

                tv = largs(3)
                If tv.Value Is Nothing Or Not tv.TypeCode = RTSTR Then
                    Return Nothing
                End If
                Dim bbType As String
                bbType = tv.Value

                tv = largs(4)
                Dim getTarget As Boolean
                If tv.Value Is Nothing Then
                    getTarget = False
                Else
                    getTarget = CType(tv.Value, Boolean)
                End If

                tv = largs(5)
                Dim showLabelOnBAslopes As Boolean
                If tv.Value Is Nothing Then
                    showLabelOnBAslopes = False
                Else
                    showLabelOnBAslopes = CType(tv.Value, Boolean)
                End If

                tv = largs(6)
                Dim showLabelOnBBslopes As Boolean
                If tv.Value Is Nothing Then
                    showLabelOnBBslopes = False
                Else
                    showLabelOnBBslopes = CType(tv.Value, Boolean)
                End If

                tv = largs(7)
                Dim showPipesLength As Boolean
                If tv.Value Is Nothing Then
                    showPipesLength = False
                Else
                    showPipesLength = CType(tv.Value, Boolean)
                End If

                tv = largs(8)
                Dim labelMid As Double
                If tv.Value Is Nothing Then
                    Return Nothing
                Else
                    labelMid = CType(tv.Value, Double)
                End If

                tv = largs(9)
                Dim slopeTarget As Autodesk.AutoCAD.Interop.Common.AcadEntity
                If tv.Value Is Nothing Then
                    obj = Nothing
                    slopeTarget = Nothing
                Else
                    eName = CType(tv.Value, ObjectId).OldIdPtr.ToInt64
                    obj = CeApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(eName)
                    If TypeOf obj Is Autodesk.AutoCAD.Interop.Common.Acad3DPolyline Or
                   TypeOf obj Is Autodesk.AutoCAD.Interop.Common.AcadLine Or
                   TypeOf obj Is Autodesk.AutoCAD.Interop.Common.AcadLWPolyline Or
                   TypeOf obj Is Autodesk.AutoCAD.Interop.Common.AcadPolyline Or
                   TypeOf obj Is Autodesk.AECC.Interop.Land.AeccLandFeatureLine Then
                        slopeTarget = obj
                    Else
                        obj = Nothing
                        slopeTarget = Nothing
                    End If
                End If

                ' The ten-argument overload of ceRelationShip is used, so the X/Y offsets and the
                ' two display flags that the label variant supplies are not passed.
                Dim bbs As New ceRelationShip(ba,
                                            baType,
                                            bb,
                                            bbType,
                                            getTarget,
                                            showLabelOnBAslopes,
                                            showLabelOnBBslopes,
                                            showPipesLength,
                                            labelMid,
                                            slopeTarget)
                bbs.WriteRelationship()
                bbs.UpdateTarget()
                Dim sKey As String
                sKey = bbs.Key
                Return sKey
            End If
        End If

    End Function

    ''' <summary>
    ''' Expects exactly five arguments: a feature line, a station double, a COGO point, an offset
    ''' double and a slope double, all required. For example, (featureLine 100.0 point 3.0 -0.02)
    ''' builds a ceRelationshipElev with station 100, offset 3 and slope -0.02.
    ''' </summary>
    <LispFunction("ceAddBlockToFeatureLineRelationship")>
    Public Shared Function ceAddBlockToFeatureLineRelationship(args As ResultBuffer) As String
        If args Is Nothing Then
            Return Nothing
        End If
        Dim largs() As TypedValue = args.AsArray
        If Not UBound(largs) = 4 Then
            Return Nothing
        End If
        Dim tv As TypedValue = largs(0)
        If tv.Value Is Nothing Then
            Return Nothing
        End If
        Dim obj As Object
        Dim eName As Long
        eName = CType(tv.Value, ObjectId).OldIdPtr.ToInt64
        obj = CeApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(eName)
        If Not TypeOf obj Is Autodesk.AECC.Interop.Land.AeccLandFeatureLine Then
            Return Nothing
        End If
        Dim fl As Autodesk.AECC.Interop.Land.AeccLandFeatureLine
        fl = obj

        ' A nil station returns Nothing.
        tv = largs(1)
        If tv.Value Is Nothing Then
            Return Nothing
        End If
        tv = largs(1)
        Dim station As Double
        ' CType to Double raises an exception for a non-numeric value, and that exception is not
        ' caught in this function.
        station = CType(tv.Value, Double)

        tv = largs(2)
        If tv.Value Is Nothing Then
            Return Nothing
        End If

        eName = CType(tv.Value, ObjectId).OldIdPtr.ToInt64
        obj = CeApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(eName)
        If Not TypeOf obj Is Autodesk.AECC.Interop.Land.AeccPoint Then
            Return Nothing
        End If

        Dim point As Autodesk.AECC.Interop.Land.AeccPoint
        point = obj

        tv = largs(3)
        If tv.Value Is Nothing Then
            Return Nothing
        End If
        Dim offset As Double
        offset = CType(tv.Value, Double)

        tv = largs(4)
        If tv.Value Is Nothing Then
            Return Nothing
        End If
        Dim slope As Double
        slope = CType(tv.Value, Double)

        ' The point is passed before the feature line here, which selects a different constructor
        ' overload from ceAddFeatureLineRelationshipToBlock.
        Dim rs As New ceRelationshipElev(point,
                                   fl,
                                  station,
                                  offset,
                                  slope)
        ' The ceRelationshipElev object is written, then its target is updated, then its key is
        ' returned, the same order as in the slope functions.
        rs.WriteRelationShip()
        rs.UpdateTarget()
        Return rs.Key

    End Function

    ''' <summary>
    ''' Takes the same five kinds of value as ceAddBlockToFeatureLineRelationship, but in a
    ''' different order: point, feature line, station, offset, slope. All five are required.
    ''' </summary>
    <LispFunction("ceAddFeatureLineRelationshipToBlock")>
    Public Shared Function ceAddFeatureLineRelationshipToBlock(args As ResultBuffer) As String
        If args Is Nothing Then
            Return Nothing
        End If

        Dim largs() As TypedValue = args.AsArray
        If Not UBound(largs) = 4 Then
            Return Nothing
        End If

        Dim tv As TypedValue = largs(0)
        If tv.Value Is Nothing Then
            Return Nothing
        End If
        Dim obj As Object
        Dim eName As Long
        eName = CType(tv.Value, ObjectId).OldIdPtr.ToInt64
        obj = CeApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(eName)
        ' The first entity must be a COGO point and the second a feature line, the reverse of the
        ' checks in the function above.
        If Not TypeOf obj Is Autodesk.AECC.Interop.Land.AeccPoint Then
            Return Nothing
        End If
        Dim point As Autodesk.AECC.Interop.Land.AeccPoint
        point = obj

        tv = largs(1)
        If tv.Value Is Nothing Then
            Return Nothing
        End If
        eName = CType(tv.Value, ObjectId).OldIdPtr.ToInt64
        obj = CeApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(eName)
        If Not TypeOf obj Is Autodesk.AECC.Interop.Land.AeccLandFeatureLine Then
            Return Nothing
        End If
        Dim fl As Autodesk.AECC.Interop.Land.AeccLandFeatureLine
        fl = obj

        tv = largs(2)
        If tv.Value Is Nothing Then
            Return Nothing
        End If
        Dim station As Double
        station = CType(tv.Value, Double)

        tv = largs(3)
        If tv.Value Is Nothing Then
            Return Nothing
        End If
        Dim offset As Double
        offset = CType(tv.Value, Double)

        tv = largs(4)
        If tv.Value Is Nothing Then
            Return Nothing
        End If
        Dim slope As Double
        slope = CType(tv.Value, Double)

        ' The constructor receives the feature line and station before the point. This argument
        ' order is the other ceRelationshipElev overload, so the two functions do not produce the
        ' same relationship from the same inputs.
        Dim rs As New ceRelationshipElev(fl,
                                   station,
                                  point,
                                  offset,
                                  slope)
        rs.WriteRelationShip()
        rs.UpdateTarget()
        Return rs.Key

    End Function

    ''' <summary>
    ''' Accepts one or two arguments and returns True or False rather than a key. The forms are an
    ''' entity name alone, a relationship key string alone, or an entity name followed by a type
    ''' string.
    ''' </summary>
    <LispFunction("ceDeleteRelationShip")>
    Public Shared Function ceDeleteRelationShip(args As ResultBuffer) As Boolean
        If args Is Nothing Then
            Return False
        End If
        Dim largs() As TypedValue = args.AsArray
        ' UBound below zero means an empty buffer, and above one means more than two arguments.
        ' Both return False before largs(0) is read.
        If UBound(largs) < 0 Or UBound(largs) > 1 Then
            Return False
        End If

        Dim tv As TypedValue = largs(0)
        Dim obj As Autodesk.AutoCAD.Interop.Common.AcadEntity
        Dim eName As Long

        If tv.Value Is Nothing Then
            Return False
        ElseIf tv.TypeCode = RTENAME And UBound(largs) = 0 Then
            'the remaining argument is entity name only
            eName = CType(tv.Value, ObjectId).OldIdPtr.ToInt64
            obj = CeApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(eName)
            Return True
        ElseIf tv.TypeCode = RTSTR And UBound(largs) = 0 Then
            'the remaining argument is the relationship string
            Try
                ' A single string is treated as the relationship key itself. If constructing from
                ' that key or deleting throws, the exception is swallowed and False is returned.
                Dim r As New ceRelationShip(CType(tv.Value, String))
                r.Delete()
                Return True
            Catch ex As System.Exception
                Return False
            End Try
        ElseIf tv.TypeCode = RTENAME And UBound(largs) = 1 Then
            'the remaining argument is the entity name and account type
            Dim tv2 As TypedValue = largs(1)
            ' In the two-argument form the second value must be a string. A non-string returns
            ' False without touching the entity.
            If Not tv2.TypeCode = RTSTR Then
                Return False
            Else
                eName = CType(tv.Value, ObjectId).OldIdPtr.ToInt64
                obj = CeApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(eName)
                ' The key is rebuilt from the entity's handle and the uppercased type. For
                ' example, handle "2A3F" with type "pipe" gives "2A3F-PIPE", so the type string is
                ' matched regardless of the case the caller used.
                Dim h As String = obj.Handle
                Dim targetKey As String = String.Format("{0}-{1}", h, tv2.Value.ToString.ToUpper)
                Try
                    ' The rebuilt key goes through the same string constructor and Delete path as
                    ' the single-string form, and any exception again yields False.
                    Dim r As New ceRelationShip(targetKey)
                    r.Delete()
                    Return True
                Catch ex As System.Exception
                    Return False
                End Try
            End If
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' An instance command, unlike the shared Lisp functions. It shows the relationship dialog only
    ''' when IsRegisteredNo30Day("Point Groups") returns exactly 2. Any other value exits silently.
    ''' </summary>
    <CommandMethod("ce_RelationshipManager")>
    Public Sub ce_RelationshipManager()

        If Me.IsRegisteredNo30Day("Point Groups") <> 2 Then Exit Sub

        ' The form is shown modally, so the code after ShowModalDialog runs only once the user has
        ' dismissed it. The form is then closed and disposed.
        Dim f As New frmRelationship
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(f)
        f.Close()
        f.Dispose()
        f = Nothing

    End Sub

    <CommandMethod("ce_pipepartexplorer")>
    Public Sub PipePartExplorer()

        ' This command has no registration check and simply shows the pipe-part dialog modally. It
        ' disposes the form once the dialog returns.
        Dim f As New frmPipePartExplorer
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(f)
        f.Dispose()

    End Sub

    ''' <summary>
    ''' Shows the catch-basin dialog over the Civil 3D parts lists and returns the dialog's
    ''' ReturnResult on OK. On cancel it returns Nothing, and when the dialog throws it returns a
    ''' buffer holding a single RTNIL value.
    ''' </summary>
    <LispFunction("NET_PromptForCatchBasinInfo")>
    Public Shared Function NET_PromptForCatchBasinInfo(ByVal args As ResultBuffer) As ResultBuffer

        Dim civDoc As CivilDocument = CivilApplication.ActiveDocument

        Dim pLists As List(Of PartsListItem)
        Dim activeDB As Database = Application.DocumentManager.MdiActiveDocument.Database
        ' The parts lists are read inside a transaction opened on the active database. It is
        ' committed only when the dialog returns OK. On cancel or exception, the Using block
        ' disposes it uncommitted.
        Using tr As Transaction = activeDB.TransactionManager.StartTransaction
            pLists = civDoc.GetPartsLists()
            Dim defaultPL As String = ""
            ' The optional first argument names the parts list the dialog preselects. With no
            ' arguments the empty string is passed.
            If Not args Is Nothing Then defaultPL = args.AsArray(0).Value
            Dim cbForm As New frmCatchBasin(pLists, defaultPL)
            Try
                ' The overload with the main-window handle and False as its last argument parents
                ' the dialog to the AutoCAD window. The commit happens before ReturnResult is
                ' handed back.
                If Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(Application.MainWindow.Handle, cbForm, False) = Windows.Forms.DialogResult.OK Then
                    tr.Commit()
                    Return cbForm.ReturnResult
                Else
                    Return Nothing
                End If
            Catch ex As System.Exception
                ' The exception message is written to the command line on a new line, and a buffer
                ' holding one RTNIL value is returned instead of propagating the error.
                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & ex.Message)
                Return New ResultBuffer({New TypedValue(RTNIL)})
            Finally
                ' Finally disposes the form on every path, including the early Return statements
                ' inside the Try, after ReturnResult has already been read.
                cbForm.Dispose()
            End Try
        End Using

    End Function

End Class
