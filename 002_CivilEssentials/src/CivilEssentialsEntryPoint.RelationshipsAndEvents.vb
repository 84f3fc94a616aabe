Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.EditorInput
Imports System.Xml
Imports aeccLib = Autodesk.AECC.Interop.Land
Imports aeccUiLib = Autodesk.AECC.Interop.UiLand
Imports acadLib = Autodesk.AutoCAD.Interop


Partial Public Class CivilEssentialsEntryPoint

#Region "Grid To Ground"

    ''' <summary>
    ''' Returns a positional list to LISP. The return code always comes first, and the remaining
    ''' values follow only when it is "OK".
    ''' </summary>
    <LispFunction("NET_GridToGround")>
    Public Function NET_GridToGround(ByVal args As ResultBuffer) As ResultBuffer

        'setup form and UI elements and display it modality
        Dim gg As New frmGridToGround()

        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(gg)

        Dim retvar As New ResultBuffer

        retvar.Add(New TypedValue(LispDataType.Text, gg.ReturnCode))

        ' When the form returns "OK", the surface, layer and style lists must each have a
        ' selection, and the grid size must parse as a number. Otherwise ToString or CDbl throws
        ' here.
        If gg.ReturnCode = "OK" Then
            ' The LISP caller reads these by position, so the order of the Add calls is part of
            ' the interface.
            retvar.Add(New TypedValue(LispDataType.Text, gg.lstSurface.SelectedItem.ToString()))
            retvar.Add(New TypedValue(LispDataType.Text, gg.txtSurfaceName.Text))
            retvar.Add(New TypedValue(LispDataType.Text, gg.txtOffsetAmount.Text))
            retvar.Add(New TypedValue(LispDataType.Text, gg.txtDescription.Text))
            retvar.Add(New TypedValue(LispDataType.Text, gg.cboLayer.SelectedItem.ToString))
            retvar.Add(New TypedValue(LispDataType.Text, gg.cboSurfaceStyle.SelectedItem.ToString))
            ' Each checkbox becomes T or nil rather than a string, so LISP can test it directly.
            If gg.chkTriangles.Checked Then
                retvar.Add(New TypedValue(RTT))
            Else
                retvar.Add(New TypedValue(RTNIL))
            End If
            If gg.chkContours.Checked Then
                retvar.Add(New TypedValue(RTT))
            Else
                retvar.Add(New TypedValue(RTNIL))
            End If

            If gg.chkGrid.Checked Then
                retvar.Add(New TypedValue(RTT))
            Else
                retvar.Add(New TypedValue(RTNIL))
            End If

            ' The grid size is the only numeric element and is always last. For example, the text
            ' "25" is returned as the real 25.0.
            retvar.Add(New TypedValue(LispDataType.Double, CDbl(gg.txtGridSize.Text)))

        End If

        gg.Dispose()
        gg.Close()
        gg = Nothing

        Return retvar

    End Function


#End Region

#Region "Relationship Commands"

#Region "Diagnose"

    ''' <summary>
    ''' provides a pick entitiy routine with a dialog box that will update the form with relationshiop information about the object's relationships
    ''' </summary>
    ''' <remarks></remarks>
    <CommandMethod("CEShowRelationship")>
    Public Sub CE_Show_Relationship()
        ' The loop ends when the user presses Enter or Escape at the prompt, or when the form
        ' reports that no more picks are wanted.
        Dim more As Boolean = True

        Dim dfrmDiagnose As New frmRelationshipDiagnose
        Dim AcadObject As AcadEntity

        Dim AEEditor As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim AEApp As acadLib.AcadApplication = ceApp.AcadCOMApp
        Dim AEApplication As aeccUiLib.AeccApplication = ceApp.AeccCOMApp
        Dim AEAEDoc As aeccUiLib.AeccDocument = AEApplication.ActiveDocument

        ' Any status other than None, Cancel or OK leaves more unchanged, so the user is prompted
        ' again.
        Do While more = True
            Dim peo As New PromptEntityOptions(vbCrLf & "Select a entity: ")
            ' AllowNone makes a bare Enter return PromptStatus.None, which is the normal way to
            ' leave the loop.
            peo.AllowNone = True
            Dim per As PromptEntityResult
            per = AEEditor.GetEntity(peo)

            If per.Status = PromptStatus.None Or per.Status = PromptStatus.Cancel Then
                more = False
            ElseIf per.Status = PromptStatus.OK Then

                ' The COM document looks objects up by the old integer id rather than by the
                ' managed ObjectId.
                AcadObject = AEAEDoc.ObjectIdToObject(per.ObjectId.OldIdPtr)

                ' The same form instance is reused for every pick, so FillForm must replace
                ' everything the previous pick displayed.
                dfrmDiagnose.FillForm(AcadObject)

                Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(dfrmDiagnose)
                more = dfrmDiagnose.PickMore
            End If
        Loop
        dfrmDiagnose.Dispose()
        dfrmDiagnose.Close()
        dfrmDiagnose = Nothing

    End Sub

#End Region

#Region "process relationships"
    ''' <summary>
    ''' show the relationship process form
    ''' </summary>
    ''' <remarks></remarks>
    <CommandMethod("CERelationshipProcess")>
    Public Sub CERelationshipProcess()

        myReactorQueue.ShowfrmReactorProcess()

    End Sub

#Region "Update One Object"

    ''' <summary>
    ''' update the targets one object
    ''' </summary>
    ''' <remarks></remarks>
    <CommandMethod("CEUpdateOneRelationshipObject")>
    Public Sub CEUpdateOneRelationshipObject()

        UpdateAnObject()

    End Sub

#End Region


#End Region

#End Region

#Region "Relationship Lisp Functions"

#Region "Update One Object"

    ''' <summary>
    ''' update the targets one object
    ''' </summary>
    ''' <param name="args">
    ''' args.asarray(0) = entity name -- of the target object on which to update.
    ''' </param>
    ''' <remarks></remarks>
    ''' 
    <LispFunction("NETUpdateOneRelationshipObject")>
    Public Sub NETUpdateOneRelationshipObject(ByVal args As ResultBuffer)

        Dim aid As Long
        Dim acadObj As AcadEntity

        'check arguments
        Dim tvsEntity As TypedValue = args.AsArray(0)
        If tvsEntity.Value Is Nothing Then Return
        ' Exactly one argument is accepted, and it must be an entity name. Anything else returns
        ' without doing anything.
        If tvsEntity.TypeCode = LispDataType.ObjectId And UBound(args.AsArray) = 0 Then

            'lets see if we can retrieve our object...
            Dim oid As ObjectId = tvsEntity.Value
            aid = oid.OldIdPtr.ToInt64

            ' Any failure during lookup or update is swallowed, so the LISP caller gets no sign
            ' that the update did not happen.
            Try
                acadObj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(aid)
                UpdateAnObject(acadObj)
            Catch ex As Exception

            End Try

        Else
            'error
        End If

    End Sub

#End Region


    ''' <summary>
    ''' queries the database for all relationships and returns to lisp a single line string delimitated by a breaking character 
    ''' specified as input
    ''' </summary>
    ''' <param name="args">
    ''' args.asarray(0) = string -- with the breaking character to insert between each relationship key.
    ''' args.asarray(1) = acadEntity -- only relationships with that object in it are returned
    ''' </param>
    ''' <returns>string of keys delimited by the breaking char argument.  nil if failure.</returns>
    ''' <remarks></remarks>
    <LispFunction("NETGetListOfRelationshipKeys")>
    Public Function NETGetListOfRelationshipKeys(ByVal args As ResultBuffer) As ResultBuffer

        Dim aid As Long
        Dim acadObj As AcadEntity

        'check arguments
        Dim tvsString As TypedValue = args.AsArray(0)
        If tvsString.Value Is Nothing Then Return Nothing
        ' The first argument is the delimiter placed between keys.
        If tvsString.TypeCode <> LispDataType.Text Then Return Nothing 'must be 5005 -- string
        Dim str As String = tvsString.Value

        Dim tvsEntity As TypedValue = args.AsArray(1)
        If tvsEntity.Value Is Nothing Then Return Nothing
        ' Exactly two arguments are required: the delimiter and an entity name. Any other shape
        ' returns nil.
        If tvsEntity.TypeCode = LispDataType.ObjectId And UBound(args.AsArray) = 1 Then

            'lets see if we can retrieve our object...
            Dim oid As ObjectId = tvsEntity.Value
            aid = oid.OldIdPtr.ToInt64

            acadObj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(aid)

            Return GetListOfRelationshipKeys(str, acadObj)

        Else
            'error
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' delete a relationship with the key specified
    ''' </summary>
    ''' <param name="args">
    ''' args.Asarray(0)= string -- of the key to delete
    ''' </param>
    ''' <remarks></remarks>
    ''' 
    <LispFunction("NETDeleteARelationship")>
    Public Sub NETDeleteARelationship(ByVal args As ResultBuffer)

        Dim aid As Long
        Dim acadObj As AcadEntity

        'check arguments
        Dim tvsString As TypedValue = args.AsArray(0)
        ' The argument count is not checked here, so anything after the key is ignored.
        If tvsString.Value Is Nothing Then Return
        If tvsString.TypeCode <> LispDataType.Text Then Return 'must be 5005 -- string
        Dim str As String = tvsString.Value

        DeleteARelationship(str)

    End Sub

    ''' <summary>
    ''' returns a result buffer with the relationship data in it.
    ''' </summary>
    ''' <param name="args">
    ''' args.asarray(0) = string: of the key to look up
    ''' </param>
    ''' <returns>a result buffer with  the relationship data in it.
    ''' if invalid key nil is returned</returns>
    ''' <remarks></remarks>
    ''' 
    <LispFunction("NETGetRelationshipInfo")>
    Public Function NETGetRelationshipInfo(ByVal args As ResultBuffer) As ResultBuffer

        Dim aid As Long
        Dim acadObj As AcadEntity

        'check arguments
        Dim tvsString As TypedValue = args.AsArray(0)
        If tvsString.Value Is Nothing Then Return Nothing
        If tvsString.TypeCode <> LispDataType.Text Then Return Nothing 'must be 5005 -- string
        Dim str As String = tvsString.Value

        Return GetRelationshipInfo(str)

    End Function

    ''' <summary>
    ''' change the method to the designated pair of numbers for the selected point to point DS relationship and updates the object 
    ''' </summary>
    ''' <param name="args">
    ''' args.asarray(0) = string -- of the key to look up. must be a point to point DS relationship
    ''' args.asarray(1) = real number -- that represents the new Slope
    ''' args.asarray(2) = real number -- that represents the new delta
    ''' </param>
    ''' <returns>nil</returns>
    ''' <remarks></remarks>
    ''' 
    <LispFunction("NETChangeRelationshipSlopeAndDelta")>
    Public Function NETChangeRelationshipSlopeAndDelta(ByVal args As ResultBuffer) As ResultBuffer
        ' Exactly three arguments are required: key, slope and delta.
        If UBound(args.AsArray()) <> 2 Then
            Return Nothing

        End If

        Dim tv As TypedValue = args.AsArray(0)
        If tv.Value Is Nothing Then Return Nothing 'error
        If tv.TypeCode <> LispDataType.Text Then Return Nothing 'error

        'get our argument for the key
        Dim akey As String = tv.Value

        tv = args.AsArray(1)
        ' Slope and delta are not type-checked. Assigning them to Double converts a LISP integer,
        ' so 2 becomes 2.0.
        If tv.Value Is Nothing Then Return Nothing 'error

        'get our varable for the slope
        Dim dSlope As Double = tv.Value

        tv = args.AsArray(2)
        If tv.Value Is Nothing Then Return Nothing 'error

        'get our varable for the Delta
        Dim dDelta As Double = tv.Value

        'retrieve the data buffer from the database
        Dim myDCResultBuffer As ResultBuffer = Util.Read_From_Dictionary("ceRelationship", akey)
        ' An unknown key returns nil without changing anything.
        If myDCResultBuffer = Nothing Then Return Nothing

        Dim myArrayOfTypedValues() As TypedValue = myDCResultBuffer.AsArray
        ' The stored record keeps its XML text in the first typed value.
        Dim TheSFile As String = myArrayOfTypedValues(0).Value

        Dim com As New XmlDocument()
        com.LoadXml(TheSFile)

        ' FirstChild must be the root element that holds METHOD, SLOPE and DELTA. An XML
        ' declaration before it would become n instead.
        Dim n As XmlNode = com.FirstChild

        Dim TM As XmlNode = n.SelectSingleNode("METHOD")

        Dim Method As String = TM.InnerText

        ' Only slope-and-delta records are changed. Any other method leaves the record as it was
        ' and still returns nil.
        If Method = "SLOPEANDDELTA" Then

            Dim TS As XmlNode = n.SelectSingleNode("SLOPE")
            Dim TR As XmlNode = n.SelectSingleNode("DELTA")

            ' The Double is converted to text using the current culture, so 0.02 is stored as
            ' "0,02" where a comma is the decimal separator.
            TS.InnerText = dSlope
            TR.InnerText = dDelta

            'write back..
            Util.Write_To_Dictionary("ceRelationship", akey, "string", n.OuterXml)

            Try
                ' The record is written before the relationship is built from its key. Anything it
                ' reads under that key therefore already holds the new slope and delta.
                Dim t As New ceRelationShip(akey)
                t.UpdateTarget()
            Catch ex As Exception
                Return Nothing
            End Try

        End If

        ' Always returns nil, whether the update succeeded or not.
        Return Nothing

    End Function

#End Region

#Region "Relationship Events"

    ''' <summary>
    ''' The LISP function and the command share a name and both call AddEvents, so they stay
    ''' interchangeable.
    ''' </summary>
    <LispFunction("CE_Add_Event")>
    Public Shared Function CE_Add_Event_Lisp(ByVal args As ResultBuffer) As ResultBuffer

        AddEvents()
        Return Nothing

    End Function

    <CommandMethod("CE_Add_Event")>
    Public Sub CE_Add_Event()

        AddEvents()

    End Sub

    <CommandMethod("CE_Suspend_Event")>
    Public Sub CE_Suspend_Event()

        ' SuspendEvent is the administrative override reported by CE_Event_Status. Suspending also
        ' stops both adding to the queue and clearing it.
        SuspendEvent = True
        myReactorQueue.SuspendClearQueue = True
        myReactorQueue.SuspendAddQueue = True
        Util.Print_To_Command_Line(vbCrLf & "Civil Essentials Auto Update Suspended")

    End Sub

    ''' <summary>
    ''' This is the LISP twin of the command above. The two must set the same flags, or the two ways
    ''' of suspending would behave differently.
    ''' </summary>
    <LispFunction("CE_Suspend_Event")>
    Public Shared Function CE_Suspend_Event_Lisp(ByVal args As ResultBuffer) As ResultBuffer

        SuspendEvent = True
        myReactorQueue.SuspendClearQueue = True
        myReactorQueue.SuspendAddQueue = True
        Util.Print_To_Command_Line(vbCrLf & "Civil Essentials Auto Update Suspended")
        Return Nothing

    End Function

    <CommandMethod("CE_Suspend_Process_Event")>
    Public Sub CE_Suspend_Process_Event()

        ' Only clearing is stopped. Changes keep being added to the queue, so they can be
        ' processed after a restart.
        myReactorQueue.SuspendClearQueue = True
        Util.Print_To_Command_Line(vbCrLf & "Civil Essentials Auto Update Suspended, but changes are still noted")

    End Sub

    <CommandMethod("CE_Restart_Event")>
    Public Sub CE_Restart_Event()

        ' Restarting resets all three flags, so it also lifts a suspend that came from
        ' CE_Suspend_Process_Event.
        SuspendEvent = False
        myReactorQueue.SuspendClearQueue = False
        myReactorQueue.SuspendAddQueue = False
        Util.Print_To_Command_Line(vbCrLf & "Civil Essentials Auto Update Resumed")

    End Sub

    <LispFunction("CE_Restart_Event")>
    Public Shared Function CE_Restart_Event_lisp(ByVal args As ResultBuffer) As ResultBuffer

        ' This is the LISP twin of CE_Restart_Event and must reset the same flags.
        SuspendEvent = False
        myReactorQueue.SuspendClearQueue = False
        myReactorQueue.SuspendAddQueue = False
        Util.Print_To_Command_Line(vbCrLf & "Civil Essentials Auto Update Resumed")
        Return Nothing

    End Function

    ''' <summary>
    ''' prints the state of the auto update for the active document to the command line
    ''' </summary>
    <LispFunction("CE_Event_Status")>
    Public Shared Function CE_Event_Status(ByVal args As ResultBuffer) As ResultBuffer

        ' Auto update is tracked per document by its full path, so an unsaved or renamed drawing
        ' is looked up under its current name.
        Dim docName As String = ceApp.AcadCOMApp.ActiveDocument.FullName

        If DocumentsWithEvents.Contains(docName) Then
            ' This extra line is printed in addition to the queue states below, not in place of
            ' them.
            If SuspendEvent Then Util.Print_To_Command_Line(vbCrLf & "Civil Essentials Auto Update has an FORCED ADMINISTRATIVE SUSPEND on it. This overrides everything else!")
            If myReactorQueue.SuspendAddQueue Then
                Util.Print_To_Command_Line(vbCrLf & "Civil Essentials: Tracking Changes is currently SUSPENDED")
            Else
                Util.Print_To_Command_Line(vbCrLf & "Civil Essentials: Tracking Changes is currently ACTIVE")
            End If
            If myReactorQueue.SuspendClearQueue Then
                ' No line break is printed here, so this state joins the tracking line above to
                ' form one line.
                Util.Print_To_Command_Line(", Auto Update is currently SUSPENDED")
            Else
                Util.Print_To_Command_Line(", Auto Update is currently ACTIVE")
            End If
        Else
            Util.Print_To_Command_Line(vbCrLf & "Civil Essentials Auto Update not LOADED")
        End If

        Return Nothing

    End Function

    <LispFunction("ceUpdateAllRelationships")>
    Public Shared Function ceUpdateAllRelationships(ByVal args As ResultBuffer) As ResultBuffer

        ' Each call works through a fresh handler. The work is done by Update_All, not by any
        ' state kept in this class.
        Dim handler As New ceRelationshipHandler
        handler.Update_All()
        Return Nothing

    End Function

    <LispFunction("ceDeleteAllRelationships")>
    Public Shared Function ceDeleteAllRelationships(ByVal args As ResultBuffer) As ResultBuffer

        Dim handler As New ceRelationshipHandler
        handler.Delete_All()
        Return Nothing

    End Function

    <CommandMethod("ce_Clear_Reactor_Queue")>
    Public Shared Sub ceClearReactorQueue()

        callback_UserInitiated()

    End Sub

#End Region

#Region "Add Slope And Delta Relationships"

    ''' <summary>
    ''' creates a slope and delta relationship from one point to another point and updates the target
    ''' </summary>
    ''' <param name="args">
    ''' args.asarray(0) = entity name -- of the source point
    ''' args.asarray(1) = entity name -- of the target point
    ''' args.asarray(2) = real number -- the slope
    ''' args.asarray(3) = real number -- the delta
    ''' </param>
    ''' <returns>the key of the new relationship, nil if failure</returns>
    <LispFunction("ceAddPointToPointSlopeAndDeltaRelationship")>
    Public Shared Function ceAddPointToPointSlopeAndDeltaRelationship(ByVal args As ResultBuffer) As String

        ' A missing argument list, or any count other than four, returns nil to LISP.
        If args Is Nothing Then Return Nothing
        If UBound(args.AsArray) <> 3 Then Return Nothing

        Dim acadObj As Object
        Dim aid As Long
        Dim fromPoint As aeccLib.AeccPoint
        Dim toPoint As aeccLib.AeccPoint
        Dim dSlope As Double
        Dim dDelta As Double

        Dim tv As TypedValue = args.AsArray(0)
        If tv.Value Is Nothing Then Return Nothing

        Dim oid As ObjectId = tv.Value
        aid = oid.OldIdPtr.ToInt64
        acadObj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(aid)
        ' Both entity names must resolve to survey points. Any other object makes the function
        ' return nil before anything is written.
        If Not TypeOf acadObj Is aeccLib.AeccPoint Then Return Nothing
        fromPoint = acadObj

        tv = args.AsArray(1)
        If tv.Value Is Nothing Then Return Nothing

        oid = tv.Value
        aid = oid.OldIdPtr.ToInt64
        acadObj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(aid)
        If Not TypeOf acadObj Is aeccLib.AeccPoint Then Return Nothing
        toPoint = acadObj

        tv = args.AsArray(2)
        If tv.Value Is Nothing Then Return Nothing
        dSlope = tv.Value

        tv = args.AsArray(3)
        If tv.Value Is Nothing Then Return Nothing
        dDelta = tv.Value

        ' The relationship is written before the target is updated, so it is stored even if
        ' UpdateTarget then throws.
        Dim rel As New ceRelationShip(fromPoint, toPoint, dSlope, dDelta)
        rel.WriteRelationship()
        rel.UpdateTarget()
        ' The returned key is what NETGetRelationshipInfo, NETDeleteARelationship and
        ' NETChangeRelationshipSlopeAndDelta expect.
        Return rel.Key()

    End Function

    ''' <summary>
    ''' creates a slope and delta relationship from a point to a block and updates the target
    ''' </summary>
    ''' <param name="args">
    ''' args.asarray(0) = entity name -- of the source point
    ''' args.asarray(1) = entity name -- of the target block
    ''' args.asarray(2) = string -- of the block attribute
    ''' args.asarray(3) = real number -- the slope
    ''' args.asarray(4) = real number -- the delta
    ''' </param>
    ''' <returns>the key of the new relationship, nil if failure</returns>
    <LispFunction("ceAddPointToBlockSlopeAndDeltaRelationship")>
    Public Shared Function ceAddPointToBlockSlopeAndDeltaRelationship(ByVal args As ResultBuffer) As String

        If args Is Nothing Then Return Nothing
        ' Five arguments are required, in the order point, block, attribute name, slope, delta.
        If UBound(args.AsArray) <> 4 Then Return Nothing

        Dim acadObj As Object
        Dim aid As Long
        Dim aPoint As aeccLib.AeccPoint
        Dim aBlock As AcadBlockReference
        Dim sAttribute As String
        Dim dSlope As Double
        Dim dDelta As Double

        Dim tv As TypedValue = args.AsArray(0)
        If tv.Value Is Nothing Then Return Nothing
        ' Only this function and the block-to-point one check the type codes of the entity
        ' arguments before converting them. The other creators go straight to the conversion.
        If tv.TypeCode <> LispDataType.ObjectId Then Return Nothing

        Dim oid As ObjectId = tv.Value
        aid = oid.OldIdPtr.ToInt64
        acadObj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(aid)
        If Not TypeOf acadObj Is aeccLib.AeccPoint Then Return Nothing
        aPoint = acadObj

        tv = args.AsArray(1)
        If tv.Value Is Nothing Then Return Nothing
        If tv.TypeCode <> LispDataType.ObjectId Then Return Nothing

        oid = tv.Value
        aid = oid.OldIdPtr.ToInt64
        acadObj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(aid)
        ' The target must be a block reference. The attribute name is stored without being checked
        ' against the block.
        If Not TypeOf acadObj Is AcadBlockReference Then Return Nothing
        aBlock = acadObj

        tv = args.AsArray(2)
        If tv.Value Is Nothing Then Return Nothing
        sAttribute = tv.Value

        tv = args.AsArray(3)
        If tv.Value Is Nothing Then Return Nothing
        dSlope = tv.Value

        tv = args.AsArray(4)
        If tv.Value Is Nothing Then Return Nothing
        dDelta = tv.Value

        Dim rel As New ceRelationShip(aPoint, aBlock, sAttribute, dSlope, dDelta)
        rel.WriteRelationship()
        rel.UpdateTarget()
        Return rel.Key()

    End Function

    ''' <summary>
    ''' creates a slope and delta relationship from a block to a point and updates the target
    ''' </summary>
    ''' <param name="args">
    ''' args.asarray(0) = entity name -- of the source block
    ''' args.asarray(1) = string -- of the block attribute
    ''' args.asarray(2) = entity name -- of the target point
    ''' args.asarray(3) = real number -- the slope
    ''' args.asarray(4) = real number -- the delta
    ''' </param>
    ''' <returns>the key of the new relationship, nil if failure</returns>
    <LispFunction("ceAddBlockToPointSlopeAndDeltaRelationship")>
    Public Shared Function ceAddBlockToPointSlopeAndDeltaRelationship(ByVal args As ResultBuffer) As String

        If args Is Nothing Then Return Nothing
        ' Five arguments are required, in the order block, attribute name, point, slope, delta.
        ' The attribute comes right after the block, unlike in the point-to-block function.
        If UBound(args.AsArray) <> 4 Then Return Nothing

        Dim acadObj As Object
        Dim aid As Long
        Dim aPoint As aeccLib.AeccPoint
        Dim aBlock As AcadBlockReference
        Dim sAttribute As String
        Dim dSlope As Double
        Dim dDelta As Double

        Dim tv As TypedValue = args.AsArray(0)
        If tv.Value Is Nothing Then Return Nothing

        Dim oid As ObjectId = tv.Value
        aid = oid.OldIdPtr.ToInt64
        acadObj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(aid)
        If Not TypeOf acadObj Is AcadBlockReference Then Return Nothing
        aBlock = acadObj

        tv = args.AsArray(1)
        If tv.Value Is Nothing Then Return Nothing
        sAttribute = tv.Value

        tv = args.AsArray(2)
        If tv.Value Is Nothing Then Return Nothing

        oid = tv.Value
        aid = oid.OldIdPtr.ToInt64
        acadObj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(aid)
        If Not TypeOf acadObj Is aeccLib.AeccPoint Then Return Nothing
        aPoint = acadObj

        tv = args.AsArray(3)
        If tv.Value Is Nothing Then Return Nothing
        dSlope = tv.Value

        tv = args.AsArray(4)
        If tv.Value Is Nothing Then Return Nothing
        dDelta = tv.Value

        Dim rel As New ceRelationShip(aBlock, sAttribute, aPoint, dSlope, dDelta)
        rel.WriteRelationship()
        rel.UpdateTarget()
        Return rel.Key()

    End Function

    ''' <summary>
    ''' creates a slope and delta relationship from one block to another block and updates the target
    ''' </summary>
    ''' <param name="args">
    ''' args.asarray(0) = entity name -- of the source block
    ''' args.asarray(1) = string -- of the source block attribute
    ''' args.asarray(2) = entity name -- of the target block
    ''' args.asarray(3) = string -- of the target block attribute
    ''' args.asarray(4) = real number -- the slope
    ''' args.asarray(5) = real number -- the delta
    ''' </param>
    ''' <returns>the key of the new relationship, nil if failure</returns>
    <LispFunction("ceAddBlockToBlockSlopeAndDeltaRelationship")>
    Public Shared Function ceAddBlockToBlockSlopeAndDeltaRelationship(ByVal args As ResultBuffer) As String

        If args Is Nothing Then Return Nothing
        ' Six arguments are required, with each block followed by its own attribute name.
        If UBound(args.AsArray) <> 5 Then Return Nothing

        Dim acadObj As Object
        Dim aid As Long
        Dim fromBlock As AcadBlockReference
        Dim toBlock As AcadBlockReference
        Dim sFromAttribute As String
        Dim sToAttribute As String
        Dim dSlope As Double
        Dim dDelta As Double

        Dim tv As TypedValue = args.AsArray(0)
        If tv.Value Is Nothing Then Return Nothing

        Dim oid As ObjectId = tv.Value
        aid = oid.OldIdPtr.ToInt64
        acadObj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(aid)
        If Not TypeOf acadObj Is AcadBlockReference Then Return Nothing
        fromBlock = acadObj

        tv = args.AsArray(1)
        If tv.Value Is Nothing Then Return Nothing
        sFromAttribute = tv.Value

        tv = args.AsArray(2)
        If tv.Value Is Nothing Then Return Nothing

        oid = tv.Value
        aid = oid.OldIdPtr.ToInt64
        acadObj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(aid)
        If Not TypeOf acadObj Is AcadBlockReference Then Return Nothing
        toBlock = acadObj

        tv = args.AsArray(3)
        If tv.Value Is Nothing Then Return Nothing
        sToAttribute = tv.Value

        tv = args.AsArray(4)
        If tv.Value Is Nothing Then Return Nothing
        dSlope = tv.Value

        tv = args.AsArray(5)
        If tv.Value Is Nothing Then Return Nothing
        dDelta = tv.Value

        ' Source and target are not checked to be different blocks, so both may name the same
        ' block reference.
        Dim rel As New ceRelationShip(fromBlock, sFromAttribute, toBlock, sToAttribute, dSlope, dDelta)
        rel.WriteRelationship()
        rel.UpdateTarget()
        Return rel.Key()

    End Function

#End Region

End Class
