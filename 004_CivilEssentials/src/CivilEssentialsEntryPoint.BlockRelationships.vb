' Exposes AutoLISP functions and commands that link Civil 3D points, blocks and feature lines
' through relationship objects, and that drive the catch-basin dialog and the creation of catch
' basins. Each relationship function unpacks a fixed-length ResultBuffer and turns each entity
' name into its COM object through the old id pointer. It checks each object's type, then builds a
' ceRelationShip or ceRelationshipElev, writes it, updates its target and returns its key string
' to LISP. A missing or mistyped required argument makes the function return nil instead of
' throwing. The catch-basin functions wrap the dialog or creation call in a transaction that is
' committed only on success, and they report exceptions to LISP as a buffer holding a single nil.
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.Civil.Land
Imports Autodesk.Civil.Settings

Partial Public Class CivilEssentialsEntryPoint

    ''' <summary>
    ''' These are AutoLISP result type codes; ceDeleteRelationShip compares the first argument's
    ''' TypeCode against RTENAME to tell an entity name from a key string.
    ''' </summary>
    Public Const RTREAL As Integer = 5001
    Public Const RTENAME As Integer = 5006
    Public Const RTNIL As Integer = 5019

    ''' <summary>
    ''' Expects exactly eight arguments: start point, end point, four flags, a slope value and an
    ''' optional target entity.
    ''' </summary>
    <LispFunction("ceAddPointToPointSlopeBlock")>
    Public Shared Function ceAddPointToPointSlopeBlock(args As ResultBuffer) As String
        If args Is Nothing Then Return Nothing
        ' UBound gives the last index, so 7 means eight items; any other count returns nil.
        If UBound(args.AsArray) <> 7 Then Return Nothing

        Dim obj As Object
        Dim oldId As Long
        Dim StartPoint As AeccPoint
        Dim EndPoint As AeccPoint
        Dim tv As TypedValue = args.AsArray(0)
        If tv.Value Is Nothing Then Return Nothing

        Dim id As ObjectId
        Dim Option1 As Boolean
        Dim Option2 As Boolean
        Dim Option3 As Boolean
        Dim Option4 As Boolean
        Dim SlopeValue As Double
        Dim Target As AcadEntity
        Dim Relationship As ceRelationShip

        id = CType(tv.Value, ObjectId)
        ' The COM ObjectIdToObject lookup takes the 64-bit old id pointer, so the managed ObjectId
        ' is converted before the AeccPoint wrapper can be fetched.
        oldId = id.OldIdPtr.ToInt64
        obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(oldId)
        If Not TypeOf obj Is AeccPoint Then Return Nothing
        StartPoint = CType(obj, AeccPoint)

        tv = args.AsArray(1)
        If tv.Value Is Nothing Then Return Nothing
        id = CType(tv.Value, ObjectId)
        oldId = id.OldIdPtr.ToInt64
        obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(oldId)
        If Not TypeOf obj Is AeccPoint Then Return Nothing
        EndPoint = CType(obj, AeccPoint)

        tv = args.AsArray(2)
        ' A nil flag is read as False instead of being rejected; any other value goes through
        ' CBool, which throws if it cannot convert.
        If tv.Value Is Nothing Then Option1 = False Else Option1 = CBool(tv.Value)
        tv = args.AsArray(3)
        If tv.Value Is Nothing Then Option2 = False Else Option2 = CBool(tv.Value)
        tv = args.AsArray(4)
        If tv.Value Is Nothing Then Option3 = False Else Option3 = CBool(tv.Value)
        tv = args.AsArray(5)
        If tv.Value Is Nothing Then Option4 = False Else Option4 = CBool(tv.Value)

        tv = args.AsArray(6)
        ' The slope is required, so nil here aborts the whole call.
        If tv.Value Is Nothing Then Return Nothing
        SlopeValue = CDbl(tv.Value)

        tv = args.AsArray(7)
        ' The target is optional: nil, or an entity outside the accepted types, leaves Target as
        ' Nothing, and the relationship is still created.
        If tv.Value Is Nothing Then
            obj = Nothing
            Target = Nothing
        Else
            id = CType(tv.Value, ObjectId)
            oldId = id.OldIdPtr.ToInt64
            obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(oldId)
            ' This point variant also accepts arcs and alignments as targets, which the
            ' block-to-block variant does not.
            If TypeOf obj Is Acad3DPolyline Or TypeOf obj Is AcadLine Or TypeOf obj Is AcadLWPolyline Or TypeOf obj Is AcadPolyline Or TypeOf obj Is AcadArc Or TypeOf obj Is AeccLandFeatureLine Or TypeOf obj Is AeccAlignment Then
                Target = CType(obj, AcadEntity)
            Else
                Target = Nothing
                obj = Nothing
            End If
        End If

        Relationship = New ceRelationShip(StartPoint, EndPoint, Option1, Option2, Option3, Option4, SlopeValue, Target)
        ' Only this variant checks IsBroken and recreates deleted entities before writing; the
        ' relationship is then written, its target updated, and its key handed back as the LISP
        ' result.
        If Relationship.IsBroken Then Relationship.RecreateDeletedEntities()
        Relationship.WriteRelationship()
        Relationship.UpdateTarget()
        Return Relationship.Key()

    End Function

    ''' <summary>
    ''' Expects ten arguments: start block, start attribute name, end block, end attribute name,
    ''' four flags, a slope value and an optional target entity.
    ''' </summary>
    <LispFunction("ceAddBlockToBlockSlopeBlock")>
    Public Shared Function ceAddBlockToBlockSlopeBlock(args As ResultBuffer) As String
        If args Is Nothing Then Return Nothing
        If UBound(args.AsArray) <> 9 Then Return Nothing

        Dim obj As Object
        Dim oldId As Long
        Dim StartBlock As AcadBlockReference
        Dim StartAttribute As String
        Dim EndBlock As AcadBlockReference
        Dim EndAttribute As String
        Dim tv As TypedValue = args.AsArray(0)
        If tv.Value Is Nothing Then Return Nothing

        Dim id As ObjectId
        Dim Option1 As Boolean
        Dim Option2 As Boolean
        Dim Option3 As Boolean
        Dim Option4 As Boolean
        Dim SlopeValue As Double
        Dim Target As AcadEntity

        id = CType(tv.Value, ObjectId)
        oldId = id.OldIdPtr.ToInt64
        obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(oldId)
        If Not TypeOf obj Is AcadBlockReference Then Return Nothing
        StartBlock = CType(obj, AcadBlockReference)

        tv = args.AsArray(1)
        ' Attribute names must arrive as LISP strings; a nil or any other type returns nil.
        If tv.Value Is Nothing Or Not tv.TypeCode = RTSTR Then Return Nothing
        StartAttribute = CStr(tv.Value)

        tv = args.AsArray(2)
        If tv.Value Is Nothing Then Return Nothing
        id = CType(tv.Value, ObjectId)
        oldId = id.OldIdPtr.ToInt64
        obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(oldId)
        If Not TypeOf obj Is AcadBlockReference Then Return Nothing
        EndBlock = CType(obj, AcadBlockReference)

        tv = args.AsArray(3)
        If tv.Value Is Nothing Or Not tv.TypeCode = RTSTR Then Return Nothing
        EndAttribute = CStr(tv.Value)

        tv = args.AsArray(4)
        If tv.Value Is Nothing Then Option1 = False Else Option1 = CBool(tv.Value)
        tv = args.AsArray(5)
        If tv.Value Is Nothing Then Option2 = False Else Option2 = CBool(tv.Value)
        tv = args.AsArray(6)
        If tv.Value Is Nothing Then Option3 = False Else Option3 = CBool(tv.Value)
        tv = args.AsArray(7)
        If tv.Value Is Nothing Then Option4 = False Else Option4 = CBool(tv.Value)

        tv = args.AsArray(8)
        If tv.Value Is Nothing Then Return Nothing
        SlopeValue = CDbl(tv.Value)

        tv = args.AsArray(9)
        If tv.Value Is Nothing Then
            obj = Nothing
            Target = Nothing
        Else
            id = CType(tv.Value, ObjectId)
            oldId = id.OldIdPtr.ToInt64
            obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(oldId)
            ' The target list here is narrower than in the point variant, so an arc or alignment
            ' becomes Nothing and the relationship is created without a target.
            If TypeOf obj Is Acad3DPolyline Or TypeOf obj Is AcadLine Or TypeOf obj Is AcadLWPolyline Or TypeOf obj Is AcadPolyline Or TypeOf obj Is AeccLandFeatureLine Then
                Target = CType(obj, AcadEntity)
            Else
                obj = Nothing
                Target = Nothing
            End If
        End If

        Dim Relationship As New ceRelationShip(StartBlock, StartAttribute, EndBlock, EndAttribute, Option1, Option2, Option3, Option4, SlopeValue, Target)
        Relationship.WriteRelationship()
        Relationship.UpdateTarget()
        Return Relationship.Key()

    End Function

    ''' <summary>
    ''' Expects five required arguments in this order: a feature line, a number, a point and two
    ''' numbers.
    ''' </summary>
    <LispFunction("ceAddBlockToFeatureLineRelationship")>
    Public Shared Function ceAddBlockToFeatureLineRelationship(args As ResultBuffer) As String
        If args Is Nothing Then Return Nothing
        If UBound(args.AsArray) <> 4 Then Return Nothing

        Dim obj As Object
        Dim oldId As Long
        Dim FeatureLine As AeccLandFeatureLine
        Dim Value1 As Double
        Dim Point As AeccPoint
        Dim Value2 As Double
        Dim Value3 As Double
        Dim tv As TypedValue = args.AsArray(0)
        If tv.Value Is Nothing Then Return Nothing

        Dim id As ObjectId
        id = CType(tv.Value, ObjectId)
        oldId = id.OldIdPtr.ToInt64
        obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(oldId)
        If Not TypeOf obj Is AeccLandFeatureLine Then Return Nothing
        FeatureLine = CType(obj, AeccLandFeatureLine)

        tv = args.AsArray(1)
        If tv.Value Is Nothing Then Return Nothing
        tv = args.AsArray(1)
        ' CDbl also accepts integer LISP values, so a value given as 5 is read as 5.0.
        Value1 = CDbl(tv.Value)

        tv = args.AsArray(2)
        If tv.Value Is Nothing Then Return Nothing
        id = CType(tv.Value, ObjectId)
        oldId = id.OldIdPtr.ToInt64
        obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(oldId)
        If Not TypeOf obj Is AeccPoint Then Return Nothing
        Point = CType(obj, AeccPoint)

        tv = args.AsArray(3)
        If tv.Value Is Nothing Then Return Nothing
        Value2 = CDbl(tv.Value)

        tv = args.AsArray(4)
        If tv.Value Is Nothing Then Return Nothing
        Value3 = CDbl(tv.Value)

        ' The point is passed first and the feature line second, which selects a different
        ' ceRelationshipElev constructor from the one used by ceAddFeatureLineRelationshipToBlock.
        Dim Relationship As New ceRelationshipElev(Point, FeatureLine, Value1, Value2, Value3)
        Relationship.WriteRelationShip()
        Relationship.UpdateTarget()
        Return Relationship.Key

    End Function

    ''' <summary>
    ''' Takes the same kinds of input as ceAddBlockToFeatureLineRelationship, but the point comes
    ''' first in the argument list here.
    ''' </summary>
    <LispFunction("ceAddFeatureLineRelationshipToBlock")>
    Public Shared Function ceAddFeatureLineRelationshipToBlock(args As ResultBuffer) As String
        If args Is Nothing Then Return Nothing
        If UBound(args.AsArray) <> 4 Then Return Nothing

        Dim obj As Object
        Dim oldId As Long
        Dim FeatureLine As AeccLandFeatureLine
        Dim Value1 As Double
        Dim Point As AeccPoint
        Dim Value2 As Double
        Dim Value3 As Double
        Dim tv As TypedValue = args.AsArray(0)
        If tv.Value Is Nothing Then Return Nothing

        Dim id As ObjectId
        id = CType(tv.Value, ObjectId)
        oldId = id.OldIdPtr.ToInt64
        obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(oldId)
        If Not TypeOf obj Is AeccPoint Then Return Nothing
        Point = CType(obj, AeccPoint)

        tv = args.AsArray(1)
        If tv.Value Is Nothing Then Return Nothing
        id = CType(tv.Value, ObjectId)
        oldId = id.OldIdPtr.ToInt64
        obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(oldId)
        If Not TypeOf obj Is AeccLandFeatureLine Then Return Nothing
        FeatureLine = CType(obj, AeccLandFeatureLine)

        tv = args.AsArray(2)
        If tv.Value Is Nothing Then Return Nothing
        Value1 = CDbl(tv.Value)

        tv = args.AsArray(3)
        If tv.Value Is Nothing Then Return Nothing
        Value2 = CDbl(tv.Value)

        tv = args.AsArray(4)
        If tv.Value Is Nothing Then Return Nothing
        Value3 = CDbl(tv.Value)

        ' Uses the constructor ordered feature line, Value1, point, the reverse of the overload
        ' called in ceAddBlockToFeatureLineRelationship.
        Dim Relationship As New ceRelationshipElev(FeatureLine, Value1, Point, Value2, Value3)
        Relationship.WriteRelationShip()
        Relationship.UpdateTarget()
        Return Relationship.Key

    End Function

    ''' <summary>
    ''' Accepts three forms: an entity name alone, a relationship key string alone, or an entity
    ''' name followed by a name string.
    ''' </summary>
    <LispFunction("ceDeleteRelationShip")>
    Public Shared Function ceDeleteRelationShip(args As ResultBuffer) As Boolean
        If args Is Nothing Then Return False
        ' Zero arguments or more than two arguments return False.
        If UBound(args.AsArray) < 0 Or UBound(args.AsArray) > 1 Then Return False

        Dim oldId As Long
        Dim tv As TypedValue = args.AsArray(0)
        If tv.Value Is Nothing Then Return False

        Dim tvName As TypedValue
        If tv.TypeCode = RTENAME And UBound(args.AsArray) = 0 Then
            Dim id As ObjectId = CType(tv.Value, ObjectId)
            oldId = id.OldIdPtr.ToInt64
            Dim ent As AcadEntity = CType(ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(oldId), AcadEntity)
            Return True

        ElseIf tv.TypeCode = RTSTR And UBound(args.AsArray) = 0 Then
            Try
                ' The key string is used to look up the relationship; any exception during the
                ' lookup or the delete is turned into False.
                Dim Relationship As New ceRelationShip(CStr(tv.Value))
                Relationship.Delete()
                Return True
            Catch ex As Exception
                Return False
            End Try

        ElseIf tv.TypeCode = RTENAME And UBound(args.AsArray) = 1 Then
            tvName = args.AsArray(1)
            ' The second argument must be a string, because it forms the suffix of the key.
            If tvName.TypeCode <> RTSTR Then Return False

            Dim id As ObjectId = CType(tv.Value, ObjectId)
            oldId = id.OldIdPtr.ToInt64
            ' The key is the entity handle, a hyphen and the uppercased name, so handle 2A3 with
            ' the name slope gives 2A3-SLOPE.
            Dim RelationshipKey As String = CType(ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(oldId), AcadEntity).Handle & "-" & tvName.Value.ToString.ToUpper
            Try
                Dim Relationship As New ceRelationShip(RelationshipKey)
                Relationship.Delete()
                Return True
            Catch ex As Exception
                Return False
            End Try

        Else
            Return False
        End If

    End Function

    <CommandMethod("ce_RelationshipManager")>
    Public Sub ce_RelationshipManager()
        ' The command does nothing unless IsRegisteredNo30Day returns 2 for the given feature
        ' name.
        If IsRegisteredNo30Day("Point Groups") <> 2 Then Exit Sub

        Dim frmRelationship As New frmRelationship
        ' ShowModalDialog blocks until the user closes the form, so Close and Dispose run only
        ' after the dialog has been dismissed.
        Application.ShowModalDialog(frmRelationship)
        frmRelationship.Close()
        frmRelationship.Dispose()

    End Sub

    <CommandMethod("ce_pipepartexplorer")>
    Public Sub PipePartExplorer()

        ' Follows the same modal show-then-dispose pattern, with no registration check.
        Dim frmPipeExplorer As New frmPipePartExplorer
        Application.ShowModalDialog(frmPipeExplorer)
        frmPipeExplorer.Dispose()

    End Sub

    ''' <summary>
    ''' Shows the catch-basin form filled with the document's parts lists and returns the form's own
    ''' result buffer to LISP.
    ''' </summary>
    <LispFunction("NET_PromptForCatchBasinInfo")>
    Public Shared Function NET_PromptForCatchBasinInfo(args As ResultBuffer) As ResultBuffer

        Dim civdoc = CivilApplication.ActiveDocument

        Dim partslist As List(Of PartsListItem)

        ' The transaction covers both reading the parts lists and the dialog. It is committed only
        ' on OK; on every other path, leaving the Using block disposes it without a commit.
        Using currentTransaction = Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction

            partslist = civdoc.GetPartsLists

            Dim Catchbasin As String = ""
            ' Only the first argument is read, as the initial catch-basin name; when no arguments
            ' are passed, the name stays empty.
            If Not args Is Nothing Then Catchbasin = args.AsArray(0).Value

            Dim FRM As New frmCatchBasin(partslist, Catchbasin)

            Dim result As Windows.Forms.DialogResult
            Try
                result = Application.ShowModalDialog(Core.Application.MainWindow.Handle, FRM, False)
                If result = Windows.Forms.DialogResult.OK Then
                    currentTransaction.Commit()
                    ' Cancel or any other result besides OK returns Nothing, which LISP receives
                    ' as nil.
                    Return FRM.ReturnResult
                Else
                    Return Nothing
                End If

            Catch ex As Exception

                ' An exception yields a buffer containing one nil, which is different from the
                ' plain Nothing returned on cancel.
                Return New ResultBuffer(New TypedValue() {New TypedValue(LispDataType.Nil)})

            Finally
                ' The Finally block disposes the form on all three exits: OK, cancel and
                ' exception.
                FRM.Dispose()
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Expects a structure point, a pipe end point, a parts list id and an optional catch-basin
    ''' name in the fourth position.
    ''' </summary>
    <LispFunction("NET_SeldadorCatchBasinPipeAndStructure")>
    Public Shared Function CET_ImportCatchBasinPipeAndStructure(args As ResultBuffer) As ResultBuffer
        Try
            Dim parameters = args.AsArray.ToList
            Dim doc = Core.Application.DocumentManager.MdiActiveDocument
            Dim StructPt = CType(parameters(0).Value, Point3d)
            Dim PipeEnd = CType(parameters(1).Value, Point3d)
            Dim PartsListID = CType(parameters(2).Value, ObjectId)
            Dim CatchName As String = ""
            If parameters.Count > 3 Then CatchName = parameters(3).Value

            Dim ReturnIDs As New List(Of ObjectId)
            Using currentTransaction = doc.Database.TransactionManager.StartTransaction
                ' The returned list is read by index below, so it must hold at least two ids; a
                ' shorter list throws and is caught as the single-nil result.
                ReturnIDs = CatchBasin.CreateCatchBasinAndStructure(StructPt, PipeEnd, PartsListID, CatchName)
                currentTransaction.Commit()
            End Using

            Dim rb As New ResultBuffer 'rb for ResultBuffer
            ' A null first id is returned to LISP as nil, while the second id is always returned
            ' as an object id.
            If ReturnIDs(0) = ObjectId.Null Then rb.Add(New TypedValue(LispDataType.Nil)) Else rb.Add(New TypedValue(LispDataType.ObjectId, ReturnIDs(0)))
            rb.Add(New TypedValue(LispDataType.ObjectId, ReturnIDs(1))) 'always return pipe ID

            Return rb

        Catch ex As Exception

            ' Any failure, including a Nothing args buffer or a wrong argument type in the casts
            ' above, is reported as one nil.
            Return New ResultBuffer(New TypedValue() {New TypedValue(LispDataType.Nil)})

        End Try

    End Function

    ''' <summary>
    ''' Expects a structure point, the id of an existing pipe and an optional catch-basin name in
    ''' the third position.
    ''' </summary>
    <LispFunction("NET_SeldadorCatchBasinPipeAndStructureExtend")>
    Public Shared Function CET_ImportCatchBasinPipeAndStructureExtend(args As ResultBuffer) As ResultBuffer
        Try
            Dim parameters = args.AsArray.ToList
            Dim StructPt = CType(parameters(0).Value, Point3d)
            Dim ExistingPipeID = CType(parameters(1).Value, ObjectId)
            Dim CatchName As String = ""
            If parameters.Count > 2 Then CatchName = parameters(2).Value

            Dim ReturnIDs As New List(Of ObjectId)
            Dim db As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
            Dim blah As Double = 0
            Using currentTransaction = db.TransactionManager.StartTransaction
                ' SplitExistingPipe runs inside the transaction, and its changes are committed
                ' only if it returns without throwing.
                ReturnIDs = CatchBasin.SplitExistingPipe(StructPt, ExistingPipeID, CatchName)
                currentTransaction.Commit()
            End Using

            Dim rb As New ResultBuffer 'rb for ResultBuffer
            'if creation was unsuccessful, throw back nil
            If ReturnIDs(0) = ObjectId.Null Then rb.Add(New TypedValue(LispDataType.Nil)) Else rb.Add(New TypedValue(LispDataType.ObjectId, ReturnIDs(0)))
            'always return uptream pipe ID
            rb.Add(New TypedValue(LispDataType.ObjectId, ReturnIDs(1)))
            ' The third element is always 0.0, because the local value is never changed after it
            ' is declared.
            rb.Add(New TypedValue(LispDataType.Double, blah))

            Return rb

        Catch ex As Exception

            ' Errors, including a short result list from SplitExistingPipe, return a buffer
            ' holding a single nil.
            Return New ResultBuffer(New TypedValue() {New TypedValue(LispDataType.Nil)})

        End Try

    End Function

End Class
