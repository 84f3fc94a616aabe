' Exposes the relationship engine to AutoLISP and the command line. Each LISP function reads its
' arguments by position from the ResultBuffer, checks for null values and, in places, the type
' code and count, and returns nil on any mismatch. Entity names are turned into COM objects
' through OldIdPtr and ObjectIdToObject and handed to Global_Relationship or to a new
' ceRelationShip. The creation functions follow a fixed order: construct, WriteRelationship,
' UpdateTarget, then return the key. The event commands switch three shared flags, SuspendEvent,
' SuspendClearQueue and SuspendAddQueue, which CE_Event_Status reads back. Option Compare Text
' makes the = string test on the METHOD node case-insensitive.
Option Compare Text

Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AECC.Interop.Land
Imports Microsoft.Office.Interop
Imports Autodesk.AutoCAD.Runtime
Imports System.Windows.Forms

Partial Public Class CivilEssentialsEntryPoint

    ''' <summary>
    ''' Type codes that AutoLISP arguments carry for a string (5005) and an entity name (5006),
    ''' compared against TypedValue.TypeCode below.
    ''' </summary>
    Public Const RTSTR As Int32 = 5005
    Public Const RTENAME As Int32 = 5006

    ''' <summary>
    ''' Takes exactly one entity name and passes its COM object to UpdateAnObject. A bad id or a
    ''' failed update is swallowed by the empty Catch, so the LISP caller always gets nil.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("NETUpdateOneRelationshipObject")> _
    Public Sub NETUpdateOneRelationshipObject(ByVal args As ResultBuffer)

        Dim the_type As TypedValue = args.AsArray(0)
        ' UBound = 0 means exactly one argument. And is not short-circuiting, so the count check
        ' runs even when the type code fails.
        If Not (the_type.Value Is Nothing) AndAlso (the_type.TypeCode = RTENAME And UBound(args.AsArray) = 0) Then
            Dim my_object_id As ObjectId = the_type.Value
            ' The COM ObjectIdToObject call takes the old-style integer id, so the managed
            ' ObjectId is converted through OldIdPtr to Int64.
            Dim the_object_id As Int64 = CType(my_object_id.OldIdPtr, Int64)
            Try
                Global_Relationship.UpdateAnObject(ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(the_object_id))
            Catch

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Expects (type-string ename) and returns the ResultBuffer built by GetListOfRelationshipKeys.
    ''' It returns nil if the first argument is not a string, the second is not an entity name, or
    ''' the count is not exactly two.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("NETGetListOfRelationshipKeys")> _
    Public Function NETGetListOfRelationshipKeys(ByVal args As ResultBuffer) As ResultBuffer

        Dim the_type As TypedValue = args.AsArray(0)
        If Not (the_type.Value Is Nothing) AndAlso the_type.TypeCode = RTSTR Then
            Dim object_type As String = the_type.Value

            the_type = args.AsArray(1)
            ' UBound = 1 means exactly two arguments. Any extra argument makes the call return
            ' nil.
            If Not (the_type.Value Is Nothing) AndAlso (the_type.TypeCode = RTENAME And UBound(args.AsArray) = 1) Then
                Dim my_object_id As ObjectId = the_type.Value
                Dim the_object_id As Int64 = CType(my_object_id.OldIdPtr, Int64)
                Dim the_AcadObject As AcadEntity = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(the_object_id)
                Return Global_Relationship.GetListOfRelationshipKeys(object_type, the_AcadObject)
            Else
                Return Nothing
            End If

        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Removes the relationship stored under the key string given as the first argument. No count
    ''' check is made, so further arguments are ignored, and a non-string first argument does
    ''' nothing.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("NETDeleteARelationship")> _
Public Sub NETDeleteARelationship(ByVal args As ResultBuffer)

        Dim the_type As TypedValue = args.AsArray(0)
        If Not (the_type.Value Is Nothing) AndAlso the_type.TypeCode = RTSTR Then
            Global_Relationship.DeleteARelationship(the_type.Value)
        End If
    End Sub

    ''' <summary>
    ''' Returns the info buffer for a relationship key. A null or non-string first argument yields
    ''' nil before the lookup is tried.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("NETGetRelationshipInfo")> _
    Public Function NETGetRelationshipInfo(ByVal args As ResultBuffer) As ResultBuffer
        Dim rb As ResultBuffer

        Dim the_type As TypedValue = args.AsArray(0)

        If the_type.Value Is Nothing Then Return Nothing

        If Not the_type.TypeCode = RTSTR Then Return Nothing

        rb = Global_Relationship.GetRelationshipInfo(the_type.Value)
        Return rb

    End Function

    ''' <summary>
    ''' Edits a stored SLOPEANDDELTA relationship in place. Its XML is read from the
    ''' "ceRelationship" dictionary entry named by the key, the SLOPE and DELTA nodes are
    ''' overwritten, the XML is written back, and the target is then recomputed from the key.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("NETChangeRelationshipSlopeAndDelta")> _
    Public Function NETChangeRelationshipSlopeAndDelta(ByVal args As ResultBuffer) As ResultBuffer

        'Usage (NETChangeRelationshipSlopeAndDelta "relationship key" slope delta)
        If Not UBound(args.AsArray) = 2 Then Return Nothing

        Dim the_type As TypedValue = args.AsArray(0)
        If the_type.Value Is Nothing Then Return Nothing
        If Not the_type.TypeCode = RTSTR Then Return Nothing
        Dim relationship_key As String = the_type.Value

        the_type = args.AsArray(1)
        If the_type.Value Is Nothing Then Return Nothing
        ' Value is an Object, so the assignment converts it at run time. A LISP real 0.02 or
        ' integer 1 becomes 0.02 or 1.0, and a value that cannot convert throws.
        Dim new_slope As Double = the_type.Value

        the_type = args.AsArray(2)
        If the_type.Value Is Nothing Then Return Nothing
        Dim new_delta As Double = the_type.Value

        Dim rb As ResultBuffer
        rb = Util.Read_From_Dictionary("ceRelationship", relationship_key)
        If rb = Nothing Then Return Nothing

        ' The first element of the stored buffer holds the whole relationship as one XML string.
        Dim the_value As String = rb.AsArray(0).Value

        Dim the_doc As New Xml.XmlDocument
        the_doc.LoadXml(the_value)
        ' FirstChild is the root element. METHOD, SLOPE and DELTA are looked up as its direct
        ' children.
        Dim the_node As Xml.XmlNode = the_doc.FirstChild

        ' Only slope-and-delta relationships may be edited here. Under Option Compare Text,
        ' "slopeanddelta" in the XML also passes.
        If Not (the_node.SelectSingleNode("METHOD").InnerText = "SLOPEANDDELTA") Then Return Nothing

        Dim the_SLOPE_node As Xml.XmlNode = the_node.SelectSingleNode("SLOPE")
        Dim the_DELTA_node As Xml.XmlNode = the_node.SelectSingleNode("DELTA")

        ' Assigning a Double to InnerText converts it to text, for example 0.02 becomes "0.02".
        the_SLOPE_node.InnerText = new_slope
        the_DELTA_node.InnerText = new_delta

        ' The edited XML is stored before the key is used to build a ceRelationShip, so the update
        ' below works from the new slope and delta.
        Util.Write_To_Dictionary("ceRelationship", relationship_key, "string", the_node.OuterXml)

        ' If building or updating fails the caller gets nil, but the dictionary already holds the
        ' new values.
        Try
            Dim RS_rel As ceRelationShip = New ceRelationShip(relationship_key)
            RS_rel.UpdateTarget()
        Catch
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' LISP and command-line entry points for the same AddEvents call.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("CE_Add_Event")> _
    Public Shared Function CE_Add_Event_Lisp(ByVal args As ResultBuffer) As ResultBuffer
        Global_Relationship.AddEvents()
        Return Nothing
    End Function

    <CommandMethod("CE_Add_Event")> _
    Public Sub CE_Add_Event()
        Global_Relationship.AddEvents()
    End Sub

    ''' <summary>
    ''' A full suspend sets all three flags: the administrative override, processing of the queue
    ''' and adding to the queue. CE_Restart_Event clears the same three.
    ''' </summary>
    <CommandMethod("CE_Suspend_Event")> _
    Public Sub CE_Suspend_Event()
        Global_Relationship.SuspendEvent = True
        Global_Relationship.myReactorQueue.SuspendClearQueue = True
        Global_Relationship.myReactorQueue.SuspendAddQueue = True
        Util.Print_To_Command_Line(vbCrLf & "Civil Essentials Auto Update Suspended")
    End Sub

    ''' <summary>
    ''' Same three flags and message as the CE_Suspend_Event command, callable from LISP.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("CE_Suspend_Event")> _
    Public Shared Function CE_Suspend_Event_Lisp(ByVal args As ResultBuffer) As ResultBuffer
        Global_Relationship.SuspendEvent = True
        Global_Relationship.myReactorQueue.SuspendClearQueue = True
        Global_Relationship.myReactorQueue.SuspendAddQueue = True
        Util.Print_To_Command_Line(vbCrLf & "Civil Essentials Auto Update Suspended")
        Return Nothing
    End Function

    ''' <summary>
    ''' Sets only SuspendClearQueue, so changes keep being queued but are not processed until
    ''' CE_Restart_Event clears the flag.
    ''' </summary>
    <CommandMethod("CE_Suspend_Process_Event")> _
    Public Sub CE_Suspend_Process_Event()
        Global_Relationship.myReactorQueue.SuspendClearQueue = True
        Util.Print_To_Command_Line(vbCrLf & "Civil Essentials Auto Update Suspended, but changes are still noted")
    End Sub

    ''' <summary>
    ''' Clears all three flags, undoing both CE_Suspend_Event and CE_Suspend_Process_Event.
    ''' </summary>
    <CommandMethod("CE_Restart_Event")> _
    Public Sub CE_Restart_Event()
        Global_Relationship.SuspendEvent = False
        Global_Relationship.myReactorQueue.SuspendClearQueue = False
        Global_Relationship.myReactorQueue.SuspendAddQueue = False
        Util.Print_To_Command_Line(vbCrLf & "Civil Essentials Auto Update Resumed")
    End Sub

    ''' <summary>
    ''' LISP form of CE_Restart_Event with the same flags and message.
    ''' </summary>
    <LispFunction("CE_Restart_Event")> _
    Public Shared Function CE_Restart_Event_lisp(ByVal args As ResultBuffer) As ResultBuffer
        Global_Relationship.SuspendEvent = False
        Global_Relationship.myReactorQueue.SuspendClearQueue = False
        Global_Relationship.myReactorQueue.SuspendAddQueue = False
        Util.Print_To_Command_Line(vbCrLf & "Civil Essentials Auto Update Resumed")
        Return Nothing
    End Function

    ''' <summary>
    ''' Reports only for the active document, matched by its full path in DocumentsWithEvents. The
    ''' tracking message and the ", Auto Update ..." part print on one line, for example "Tracking
    ''' Changes is currently ACTIVE, Auto Update is currently SUSPENDED".
    ''' </summary>
    <LispFunction("CE_Event_Status")> _
    Public Shared Function CE_Event_Status(ByVal args As ResultBuffer) As ResultBuffer
        Dim current_DB_path As String =  ceApp.AcadCOMApp.ActiveDocument.FullName
        If Global_Relationship.DocumentsWithEvents.Contains(current_DB_path) Then
            ' Printed in addition to the per-flag lines, since SuspendEvent is set and cleared
            ' apart from the two queue flags only by the full suspend and restart.
            If Global_Relationship.SuspendEvent Then Util.Print_To_Command_Line(vbCrLf & "Civil Essentials Auto Update has an FORCED ADMINISTRATIVE SUSPEND on it. This overrides everything else!")
            If Global_Relationship.myReactorQueue.SuspendAddQueue = True Then
                Util.Print_To_Command_Line(vbCrLf & "Civil Essentials: Tracking Changes is currently SUSPENDED")
            Else
                Util.Print_To_Command_Line(vbCrLf & "Civil Essentials: Tracking Changes is currently ACTIVE")
            End If
            If Global_Relationship.myReactorQueue.SuspendClearQueue = True Then
                Util.Print_To_Command_Line(", Auto Update is currently SUSPENDED")
            Else
                Util.Print_To_Command_Line(", Auto Update is currently ACTIVE")
            End If
        Else
            Util.Print_To_Command_Line(vbCrLf & "Civil Essentials Auto Update not LOADED")
        End If

        Return Nothing
    End Function



    ''' <summary>
    ''' A fresh handler is created on each call to run Update_All over the stored relationships.
    ''' </summary>
    <LispFunction("ceUpdateAllRelationships")> _
Public Shared Function ceUpdateAllRelationships(ByVal args As ResultBuffer) As ResultBuffer
        Dim my_RO As New ceRelationshipHandler
        my_RO.Update_All()
        Return Nothing
    End Function


    ''' <summary>
    ''' Uses a fresh handler, as ceUpdateAllRelationships does, to run Delete_All.
    ''' </summary>
    <LispFunction("ceDeleteAllRelationships")> _
Public Shared Function ceDeleteAllRelationships(ByVal args As ResultBuffer) As ResultBuffer
        Dim my_RO As New ceRelationshipHandler
        my_RO.Delete_All()
        Return Nothing
    End Function

    ''' <summary>
    ''' Lets the user process the reactor queue on demand through the same callback_UserInitiated
    ''' entry point.
    ''' </summary>
    <CommandMethod("ce_Clear_Reactor_Queue")> _
Public Shared Sub ceClearReactorQueue()
        Global_Relationship.callback_UserInitiated()
    End Sub


    ''' <summary>
    ''' Links two civil points by slope and delta. Usage is
    ''' (ceAddPointToPointSlopeAndDeltaRelationship e1 e2 0.02 0.5): four arguments, so UBound must
    ''' be 3. It returns the new relationship's key, or nil if any check fails.
    ''' </summary>
    <LispFunction("ceAddPointToPointSlopeAndDeltaRelationship")> _
    Public Shared Function ceAddPointToPointSlopeAndDeltaRelationship(ByVal args As ResultBuffer) As String

        'Usage (ceAddPointToPointSlopeAndDeltaRelationship 'point EName 'point EName slope delta)
        If args Is Nothing OrElse Not UBound(args.AsArray) = 3 Then Return Nothing

        Dim the_type As TypedValue = args.AsArray(0)

        Dim the_object As Object
        Dim the_object_id As Int64

        If the_type.Value Is Nothing Then Return Nothing
        Dim my_object_id As ObjectId = the_type.Value
        the_object_id = CType(my_object_id.OldIdPtr, Int64)
        the_object = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(the_object_id)

        ' An entity that is not an AeccPoint ends the call before anything is written to the
        ' drawing.
        If Not TypeOf (the_object) Is AeccPoint Then Return Nothing
        Dim VelvetroPoint_Source As AeccPoint = the_object

        the_type = args.AsArray(1)

        If the_type.Value Is Nothing Then Return Nothing
        my_object_id = the_type.Value
        the_object_id = CType(my_object_id.OldIdPtr, Int64)
        the_object = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(the_object_id)

        If Not TypeOf (the_object) Is AeccPoint Then Return Nothing
        Dim VelvetroPoint_Target As AeccPoint = the_object

        Dim slope As Double
        the_type = args.AsArray(2)
        If the_type.Value Is Nothing Then Return Nothing
        slope = the_type.Value

        Dim delta As Double
        the_type = args.AsArray(3)
        If the_type.Value Is Nothing Then Return Nothing
        delta = the_type.Value

        ' The relationship is written first and then applied, so the stored record exists even if
        ' UpdateTarget throws out to the LISP caller.
        Dim cePoint2PointSlope As New ceRelationShip(VelvetroPoint_Source, VelvetroPoint_Target, slope, delta)
        cePoint2PointSlope.WriteRelationship()
        cePoint2PointSlope.UpdateTarget()
        Return cePoint2PointSlope.Key

    End Function


    ''' <summary>
    ''' Links a point to a named attribute of a block reference. It takes five arguments (point,
    ''' block, attribute tag, offset, delta), so UBound must be 4. Unlike the point-to-point form,
    ''' both entity arguments must also carry the RTENAME type code.
    ''' </summary>
    <LispFunction("ceAddPointToBlockSlopeAndDeltaRelationship")> _
    Public Shared Function ceAddPointToBlockSlopeAndDeltaRelationship(ByVal args As ResultBuffer) As String

        'Usage (ceAddPointToBlockSlopeAndDeltaRelationship 'Point EName 'Block Ename "Block attribute" "Offset" "Delta")

        If args Is Nothing OrElse Not UBound(args.AsArray) = 4 Then Return Nothing

        Dim the_type As TypedValue = args.AsArray(0)

        Dim the_object As Object
        Dim the_object_id As Int64

        If the_type.Value Is Nothing Then Return Nothing
        If the_type.TypeCode <> RTENAME Then Return Nothing

        Dim my_object_id As ObjectId = the_type.Value
        the_object_id = CType(my_object_id.OldIdPtr, Int64)
        the_object = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(the_object_id)

        If Not TypeOf (the_object) Is AeccPoint Then Return Nothing
        Dim VelvetroPoint_Source As AeccPoint = the_object

        the_type = args.AsArray(1)

        If the_type.Value Is Nothing Then Return Nothing

        If the_type.TypeCode <> RTENAME Then Return Nothing

        my_object_id = the_type.Value
        the_object_id = CType(my_object_id.OldIdPtr, Int64)
        the_object = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(the_object_id)

        ' The target must be a block reference. Any other entity, including another point, returns
        ' nil.
        If Not TypeOf (the_object) Is AcadBlockReference Then Return Nothing
        Dim AcadBlock_Target As AcadBlockReference = the_object

        the_type = args.AsArray(2)
        If the_type.Value Is Nothing Then Return Nothing
        Dim BlockAttribute As String = the_type.Value

        the_type = args.AsArray(3)
        If the_type.Value Is Nothing Then Return Nothing
        ' Offset and delta may come as LISP numbers or as numeric strings, as in the usage line,
        ' because the Object-to-Double conversion parses text.
        Dim offset As Double = the_type.Value

        the_type = args.AsArray(4)
        If the_type.Value Is Nothing Then Return Nothing
        Dim delta As Double = the_type.Value

        Dim cePoint2BlockAttribute As New ceRelationShip(VelvetroPoint_Source, AcadBlock_Target, BlockAttribute, offset, delta)
        cePoint2BlockAttribute.WriteRelationship()
        cePoint2BlockAttribute.UpdateTarget()
        Return cePoint2BlockAttribute.Key

    End Function

    ''' <summary>
    ''' Reverse direction: the block attribute is the source and the point the target. Argument
    ''' order is block, attribute, point, offset, delta, so UBound must again be 4.
    ''' </summary>
    <LispFunction("ceAddBlockToPointSlopeAndDeltaRelationship")> _
Public Shared Function ceAddBlockToPointSlopeAndDeltaRelationship(ByVal args As ResultBuffer) As String

        'Usage (ceAddBlockToPointSlopeAndDeltaRelationship 'Block EName "Block attribute"  'Point EName "Offset" "Delta"

        If args Is Nothing OrElse Not UBound(args.AsArray) = 4 Then Return Nothing

        Dim the_type As TypedValue = args.AsArray(0)

        Dim the_object As Object
        Dim the_object_id As Int64

        If the_type.Value Is Nothing Then Return Nothing
        Dim my_object_id As ObjectId = the_type.Value
        the_object_id = CType(my_object_id.OldIdPtr, Int64)
        the_object = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(the_object_id)

        If Not TypeOf (the_object) Is AcadBlockReference Then Return Nothing
        Dim AcadBlock_Source As AcadBlockReference = the_object

        the_type = args.AsArray(1)
        If the_type.Value Is Nothing Then Return Nothing
        Dim BlockAttribute As String = the_type.Value

        the_type = args.AsArray(2)
        If the_type.Value Is Nothing Then Return Nothing

        my_object_id = the_type.Value
        the_object_id = CType(my_object_id.OldIdPtr, Int64)
        the_object = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(the_object_id)
        If Not TypeOf (the_object) Is AeccPoint Then Return Nothing

        Dim VelvetroPoint_Target As AeccPoint = the_object

        the_type = args.AsArray(3)
        If the_type.Value Is Nothing Then Return Nothing
        Dim offset As Double = the_type.Value

        the_type = args.AsArray(4)
        If the_type.Value Is Nothing Then Return Nothing
        Dim delta As Double = the_type.Value

        ' This constructor overload is chosen by its (block, string, point, ...) signature,
        ' telling it apart from the point-to-block form with the same argument count.
        Dim cePoint2BlockAttribute As New ceRelationShip(AcadBlock_Source, BlockAttribute, VelvetroPoint_Target, offset, delta)
        cePoint2BlockAttribute.WriteRelationship()
        cePoint2BlockAttribute.UpdateTarget()
        Return cePoint2BlockAttribute.Key

    End Function

    ''' <summary>
    ''' Links an attribute on one block reference to an attribute on another. It takes six
    ''' arguments: block1, tag1, block2, tag2, offset, delta (UBound 5).
    ''' </summary>
    <LispFunction("ceAddBlockToBlockSlopeAndDeltaRelationship")> _
    Public Shared Function ceAddBlockToBlockSlopeAndDeltaRelationship(ByVal args As ResultBuffer) As String

        'Usage (ceAddBlockToBlockSlopeAndDeltaRelationship 'Block EName "Block1 attribute" 'Block2 EName "Block2 attribute" "Offset" "Delta"

        If args Is Nothing OrElse Not UBound(args.AsArray) = 5 Then Return Nothing

        Dim the_type As TypedValue = args.AsArray(0)

        Dim the_object As Object
        Dim the_object_id As Int64

        If the_type.Value Is Nothing Then Return Nothing
        Dim my_object_id As ObjectId = the_type.Value
        the_object_id = CType(my_object_id.OldIdPtr, Int64)
        the_object = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(the_object_id)

        If Not TypeOf (the_object) Is AcadBlockReference Then Return Nothing
        Dim AcadBlock_Source As AcadBlockReference = the_object

        the_type = args.AsArray(1)
        If the_type.Value Is Nothing Then Return Nothing
        Dim BlockAttribute1 As String = the_type.Value

        the_type = args.AsArray(2)
        If the_type.Value Is Nothing Then Return Nothing
        my_object_id = the_type.Value
        the_object_id = CType(my_object_id.OldIdPtr, Int64)

        the_object = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(the_object_id)

        If Not TypeOf (the_object) Is AcadBlockReference Then Return Nothing
        Dim AcadBlock_Target As AcadBlockReference = the_object

        the_type = args.AsArray(3)
        If the_type.Value Is Nothing Then Return Nothing
        Dim BlockAttribute2 As String = the_type.Value

        the_type = args.AsArray(4)
        If the_type.Value Is Nothing Then Return Nothing
        Dim offset As Double = the_type.Value

        the_type = args.AsArray(5)
        If the_type.Value Is Nothing Then Return Nothing
        Dim delta As Double = the_type.Value

        ' Both blocks and both tags are passed, so the source and target attributes are chosen
        ' apart from each other.
        Dim cePoint2BlockAttribute As New ceRelationShip(AcadBlock_Source, BlockAttribute1, AcadBlock_Target, BlockAttribute2, offset, delta)
        cePoint2BlockAttribute.WriteRelationship()
        cePoint2BlockAttribute.UpdateTarget()
        Return cePoint2BlockAttribute.Key
    End Function

    ''' <summary>
    ''' Links a profile to a point by slope and delta. The argument layout is the same as
    ''' point-to-point, but the first entity must be an AeccProfile.
    ''' </summary>
    <LispFunction("ceAddProfileToPointSlopeAndDeltaRelationship")> _
    Public Shared Function ceAddProfileToPointSlopeAndDeltaRelationship(ByVal args As ResultBuffer) As String

        'Usage (ceAddProfileToPointSlopeAndDeltaRelationship 'profile EName 'point EName slope delta)
        If args Is Nothing OrElse Not UBound(args.AsArray) = 3 Then Return Nothing

        Dim the_type As TypedValue = args.AsArray(0)

        Dim the_object As Object
        Dim the_object_id As IntPtr

        If the_type.Value Is Nothing Then Return Nothing
        Dim my_object_id As ObjectId = the_type.Value
        ' The id passes through IntPtr before the Int64 cast, which gives the same integer as the
        ' direct Int64 conversion used in the other functions.
        the_object_id = CType(my_object_id.OldIdPtr, IntPtr)
        the_object = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(CType(the_object_id, Int64))

        If Not TypeOf (the_object) Is AeccProfile Then Return Nothing
        Dim VelvetroProfile_Source As AeccProfile = the_object

        the_type = args.AsArray(1)

        If the_type.Value Is Nothing Then Return Nothing
        my_object_id = the_type.Value
        the_object_id = CType(my_object_id.OldIdPtr, IntPtr)
        the_object = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(CType(the_object_id, Int64))

        If Not TypeOf (the_object) Is AeccPoint Then Return Nothing
        Dim VelvetroPoint_Target As AeccPoint = the_object

        Dim slope As Double
        the_type = args.AsArray(2)
        If the_type.Value Is Nothing Then Return Nothing
        slope = the_type.Value

        Dim delta As Double
        the_type = args.AsArray(3)
        If the_type.Value Is Nothing Then Return Nothing
        delta = the_type.Value

        Dim cePoint2PointSlope As New ceRelationShip(VelvetroProfile_Source, VelvetroPoint_Target, slope, delta)
        cePoint2PointSlope.WriteRelationship()
        cePoint2PointSlope.UpdateTarget()
        Return cePoint2PointSlope.Key

    End Function

End Class
