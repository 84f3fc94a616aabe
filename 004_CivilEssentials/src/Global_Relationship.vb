' Keeps relationship data between drawing objects current by listening to AutoCAD database and
' document events. AddEvents attaches the handlers and hooks ObjectClosed on the objects named in
' the ceUpdate and ceReference dictionaries. Modify and erase events then queue object handles,
' filtered by type, in the shared myReactorQueue. Idle, LISP-end, command-end and object-close
' events drain that queue: erased handles first delete their relationships, then modified handles
' run the relationships stored under them, after a circularity check. SuspendEvent and the queue's
' clearing flags stop the work from re-queueing itself or starting a nested pass.
Option Compare Text

Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Imports System.Runtime.InteropServices
Imports Autodesk.AECC.Interop.UiLand
Imports System.Collections
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application


Module Global_Relationship

    ''' <summary>
    ''' Module-wide switch checked by the callback_ handlers other than callback_UserInitiated, and
    ''' by the queue's update and delete methods. While True, events are ignored and queued handles
    ''' count as handled without any work. UpdateRelationshipsForAnEntity raises it around ceUpdate
    ''' links and restores the saved value afterwards.
    ''' </summary>
    Public SuspendEvent As Boolean
    ''' <summary>
    ''' Set to True by AddEvents once the handlers are attached; nothing in this module sets it
    ''' back.
    ''' </summary>
    Public AreReactorsLoaded As Boolean = False

    ''' <summary>
    ''' One queue instance for the whole module, so every hooked callback and callback_UserInitiated
    ''' feed and drain the same queues.
    ''' </summary>
    Public myReactorQueue As New ReactorQueue
    Public frmDisplayReactors
    ''' <summary>
    ''' Debug window created by ReactorQueue.ShowfrmReactorProcess. The nested class reads it and
    ''' myfrmReactorProcessOpen directly, and its window methods touch the form only while that flag
    ''' is True.
    ''' </summary>
    Private myfrmReactorProcess As frmReactorProcess
    Public myfrmReactorProcessOpen As Boolean

    Public dbClosedEvent As New ArrayList
    ''' <summary>
    ''' Full names of the documents AddEvents has run for; each call appends, so a document handled
    ''' twice appears twice.
    ''' </summary>
    Public DocumentsWithEvents As New ArrayList

    ''' <summary>
    ''' Hooks the event handlers to the current working database and active document, then hooks
    ''' ObjectClosed on each object that has relationship entries. Each handler is removed before it
    ''' is added, so running this again on the same document leaves one copy of each. RemoveHandler
    ''' for a handler that is not attached does nothing, and the Try blocks absorb failures reaching
    ''' the document.
    ''' </summary>
    Sub AddEvents()

        Dim db As Database = HostApplicationServices.WorkingDatabase
        DebugProc.ddebug(1, "ceAddEvents: Entering Add Events")

        Try
            RemoveHandler db.ObjectModified, AddressOf callback_ObjectModified
        Catch
            'don't care if fails
        End Try
        Try
            ' MdiActiveDocument is read again on each line; when it is Nothing the removals fail
            ' quietly inside these Try blocks, but the AddHandler lines below have no Try and
            ' would throw.
            RemoveHandler Application.DocumentManager.MdiActiveDocument.Editor.EnteringQuiescentState, AddressOf callback_EnteringQuiescentState
        Catch
            'don't care if fails
        End Try
        Try
            RemoveHandler db.ObjectErased, AddressOf callback_ObjectErased
        Catch
            'don't care if fails
        End Try
        Try
            RemoveHandler Application.DocumentManager.MdiActiveDocument.LispEnded, AddressOf callback_General
        Catch
            'don't care if fails
        End Try
        Try
            RemoveHandler Application.DocumentManager.MdiActiveDocument.LispCancelled, AddressOf callback_General
        Catch
            'don't care if fails
        End Try
        Try
            RemoveHandler Application.DocumentManager.MdiActiveDocument.CommandEnded, AddressOf callback_CommandEnded
        Catch
            'don't care if fails
        End Try
        Try
            RemoveHandler Application.DocumentManager.MdiActiveDocument.CommandCancelled, AddressOf callback_CommandEnded
        Catch
            'don't care if fails
        End Try
        Try
            RemoveHandler Application.DocumentManager.MdiActiveDocument.CommandFailed, AddressOf callback_CommandEnded
        Catch
            'don't care if fails
        End Try


        ' From here on, changes to objects of the listed types queue handles, and idle, LISP-end
        ' and command-end events drain the queue. CommandCancelled and CommandFailed share the
        ' CommandEnded handler, and LispCancelled shares the LispEnded one.
        AddHandler db.ObjectModified, AddressOf callback_ObjectModified
        AddHandler db.ObjectErased, AddressOf callback_ObjectErased

        AddHandler Application.DocumentManager.MdiActiveDocument.Editor.EnteringQuiescentState, AddressOf callback_EnteringQuiescentState
        AddHandler Application.DocumentManager.MdiActiveDocument.LispEnded, AddressOf callback_General
        AddHandler Application.DocumentManager.MdiActiveDocument.LispCancelled, AddressOf callback_General
        AddHandler Application.DocumentManager.MdiActiveDocument.CommandEnded, AddressOf callback_CommandEnded
        AddHandler Application.DocumentManager.MdiActiveDocument.CommandCancelled, AddressOf callback_CommandEnded
        AddHandler Application.DocumentManager.MdiActiveDocument.CommandFailed, AddressOf callback_CommandEnded

        AreReactorsLoaded = True

        DebugProc.ddebug(1, "ceAddEvents:  Added Reactors")


        ' Gathers the keys of both dictionaries without duplicates, so a handle that is a key in
        ' both ceUpdate and ceReference is hooked only once.
        Dim IDColl As New ArrayList

        ' The dictionaries are opened ForWrite although only read. A missing ceUpdate entry makes
        ' GetAt throw; that AutoCAD exception is logged, the Finally still commits, and the
        ' ceReference pass below runs anyway.
        Dim myTransaction As Transaction = db.TransactionManager.StartTransaction()
        Try
            Dim myNOD As DBDictionary = CType(myTransaction.GetObject(db.NamedObjectsDictionaryId, _
                                                                      OpenMode.ForWrite, False), _
                                                                      DBDictionary)
            Dim myDict As DBDictionary = CType(myTransaction.GetObject(myNOD.GetAt("ceUpdate"), _
                                                                      OpenMode.ForWrite, False), _
                                                                      DBDictionary)

            ' Each key is treated below as a hexadecimal handle string.
            For Each de As DictionaryEntry In myDict
                Dim StrHand As String = de.Key.ToString
                If Not IDColl.Contains(StrHand) Then
                    IDColl.Add(StrHand)
                End If
            Next
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            DebugProc.ddebug(1, "Util.Read_From_Dictionary", ex)
        Finally
            myTransaction.Commit()
            myTransaction.Dispose()
        End Try

        myTransaction = db.TransactionManager.StartTransaction()

        Try
            Dim myNOD As DBDictionary = CType(myTransaction.GetObject(db.NamedObjectsDictionaryId, _
                                                                      OpenMode.ForWrite, False), _
                                                                      DBDictionary)
            Dim myDict As DBDictionary = CType(myTransaction.GetObject(myNOD.GetAt("ceReference"), _
                                                                      OpenMode.ForWrite, False), _
                                                                      DBDictionary)

            For Each de As DictionaryEntry In myDict
                Dim StrHand As String = de.Key.ToString
                If Not IDColl.Contains(StrHand) Then
                    IDColl.Add(StrHand)
                End If
            Next
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            DebugProc.ddebug(1, "Util.Read_From_Dictionary", ex)
        Finally
            myTransaction.Commit()
            myTransaction.Dispose()
        End Try

        Dim ObjDB As Autodesk.AutoCAD.DatabaseServices.Database
        Dim dbdoc As Autodesk.AutoCAD.ApplicationServices.Document


        Dim strKey As String
        Dim oID As Autodesk.AutoCAD.DatabaseServices.ObjectId

        ObjDB = Application.DocumentManager.MdiActiveDocument.Database

        myTransaction = db.TransactionManager.StartTransaction()

        dbdoc = Application.DocumentManager.MdiActiveDocument

        ' A key whose object cannot be opened is skipped, and handlers are still attached for the
        ' keys after it.
        Try
            For Each strKey In IDColl
                Dim dbobj As DBObject = Nothing
                Dim nLongVal As Long

                ' The key is parsed as base 16, so a key of "2A3" gives 675 and the Handle with
                ' that value. This call sits outside the inner Try, so a key that is not
                ' hexadecimal throws to the outer Catch, which ends the loop and leaves the keys
                ' after it unhooked.
                nLongVal = Convert.ToInt64(strKey, 16)
                Try
                    ' GetObjectId with createIfNotFound False throws for a handle with no object,
                    ' and the inner Catch then skips that key.
                    oID = ObjDB.GetObjectId(False, New Handle(nLongVal), 1)
                    dbobj = myTransaction.GetObject(oID, OpenMode.ForRead)
                Catch
                    Continue For
                End Try

                Try
                    ' Removing first keeps one ObjectClosed handler per object when AddEvents runs
                    ' more than once.
                    RemoveHandler dbobj.ObjectClosed, AddressOf callback_ObjectClosed
                Catch
                    'don't care if fails
                End Try

                AddHandler dbobj.ObjectClosed, AddressOf callback_ObjectClosed

            Next

            ' Commit happens only after the loop. The Catch and Finally both dispose the
            ' transaction if a failure left it open, and disposing it uncommitted discards what it
            ' opened.
            myTransaction.Commit()
            myTransaction.Dispose()

        Catch
            If Not myTransaction.IsDisposed Then
                myTransaction.Dispose()
            End If
        Finally
            If Not myTransaction.IsDisposed Then
                myTransaction.Dispose()
            End If
        End Try

        ' The name comes from the COM ActiveDocument, while the hooks above went on the working
        ' database and MdiActiveDocument.
        Dim dbname As String = ceApp.AcadCOMApp.ActiveDocument.FullName
        DocumentsWithEvents.Add(dbname)

    End Sub
    ''' <summary>
    ''' True when TypeName, the ToString of a modified or erased object, is one of the type
    ''' names whose objects callback_ObjectModified and callback_ObjectErased queue. Select
    ''' Case compares like =, so under Option Compare Text the match ignores case.
    ''' </summary>
    Private Function IsQueuedTypeName(ByVal TypeName As String) As Boolean
        Select Case TypeName
            Case "Autodesk.AutoCAD.DatabaseServices.ImpEntity", _
                 "Autodesk.AutoCAD.DatabaseServices.BlockReference", _
                 "Autodesk.AutoCAD.DatabaseServices.ImpCurve", _
                 "Autodesk.AutoCAD.DatabaseServices.Polyline", _
                 "Autodesk.AutoCAD.DatabaseServices.Polyline2d", _
                 "Autodesk.AutoCAD.DatabaseServices.Polyline3d", _
                 "Autodesk.Civil.Land.DatabaseServices.Alignment", _
                 "Autodesk.Civil.Land.DatabaseServices.Profile", _
                 "Autodesk.Civil.Land.DatabaseServices.TinSurface", _
                 "Autodesk.Civil.Land.DatabaseServices.DBObject", _
                 "Autodesk.Civil.Land.DatabaseServices.PointEntity", _
                 "Autodesk.Civil.Land.DatabaseServices.FeatureLine", _
                 "Autodesk.Civil.Land.DatabaseServices.CogoPoint", _
                 "Autodesk.Civil.Land.DatabaseServices.Parcel", _
                 "Autodesk.Civil.DatabaseServices.Alignment", _
                 "Autodesk.Civil.DatabaseServices.Profile", _
                 "Autodesk.Civil.DatabaseServices.TinSurface", _
                 "Autodesk.Civil.DatabaseServices.DBObject", _
                 "Autodesk.Civil.DatabaseServices.PointEntity", _
                 "Autodesk.Civil.DatabaseServices.FeatureLine", _
                 "Autodesk.Civil.DatabaseServices.CogoPoint", _
                 "Autodesk.Civil.DatabaseServices.Parcel", _
                 "AeccDbAlignment", _
                 "AeccDbSurfaceTin"
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Runs for each modification in the working database. After the suspend check and two type
    ''' filters, it passes the modified object's handle string to myReactorQueue.Add, which ignores
    ''' handles already waiting. No relationship is updated here; the work waits for the next idle,
    ''' LISP-end, command-end or ObjectClosed event.
    ''' </summary>
    Public Sub callback_ObjectModified(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.DatabaseServices.ObjectEventArgs)
        DebugProc.ddebug(14, String.Format("callback_ObjectModified - starting - {0} {1}", e.DBObject.ToString, e.DBObject.Handle.ToString))

        If SuspendEvent Then
            DebugProc.ddebug(14, "callback_ObjectModified Events Suspended - exiting")
            Exit Sub
        End If

        'limit file objects
        If TypeOf (e.DBObject) Is Autodesk.AutoCAD.DatabaseServices.LinetypeTableRecord _
            Or TypeOf (e.DBObject) Is Autodesk.AutoCAD.DatabaseServices.RegAppTableRecord _
            Or TypeOf (e.DBObject) Is Autodesk.AutoCAD.DatabaseServices.TextStyleTableRecord _
            Or TypeOf (e.DBObject) Is Autodesk.AutoCAD.DatabaseServices.BlockTableRecord _
            Or TypeOf (e.DBObject) Is Autodesk.AutoCAD.DatabaseServices.DimStyleTableRecord Then

            DebugProc.ddebug(14, "callback_ObjectModified first filter detected - exiting")
            Exit Sub
        End If

        ' Only the type names listed in IsQueuedTypeName are queued; callback_ObjectErased uses
        ' the same list. Under Option Compare Text the match ignores case.
        DebugProc.ddebug(14, "callback_ObjectModified - past first filter")

        'limit response level
        If Not IsQueuedTypeName(e.DBObject.ToString) Then

            DebugProc.ddebug(14, "callback_ObjectModified second filter detected - exiting")
            Exit Sub
        End If

        DebugProc.ddebug(10, String.Format("callback_ObjectModified - Trying to add - {0} {1}", e.DBObject.ToString, e.DBObject.Handle.ToString))

        ' If a pass is clearing the queue at this moment, Add also links this handle to the one
        ' being processed and marks it so its ceUpdate links are skipped in that pass.
        myReactorQueue.Add(e.DBObject.Handle.ToString)

    End Sub

    ''' <summary>
    ''' Same suspend check and type filters as callback_ObjectModified, but the handle goes to the
    ''' delete queue through AddDeleted. That queue is drained before the modified queue on every
    ''' trigger, and AddDeleted drops handles while a delete pass is running.
    ''' </summary>
    Public Sub callback_ObjectErased(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.DatabaseServices.ObjectErasedEventArgs)
        DebugProc.ddebug(14, String.Format("callback_ObjectErased - starting - {0} {1}", e.DBObject.ToString, e.DBObject.Handle.ToString))

        If SuspendEvent Then
            DebugProc.ddebug(14, "callback_ObjectErased Events Suspended - exiting")
            Exit Sub
        End If

        'limit file objects
        If TypeOf (e.DBObject) Is Autodesk.AutoCAD.DatabaseServices.LinetypeTableRecord _
            Or TypeOf (e.DBObject) Is Autodesk.AutoCAD.DatabaseServices.RegAppTableRecord _
            Or TypeOf (e.DBObject) Is Autodesk.AutoCAD.DatabaseServices.TextStyleTableRecord _
            Or TypeOf (e.DBObject) Is Autodesk.AutoCAD.DatabaseServices.BlockTableRecord _
            Or TypeOf (e.DBObject) Is Autodesk.AutoCAD.DatabaseServices.DimStyleTableRecord Then

            DebugProc.ddebug(14, "callback_ObjectErased first filter detected - exiting")
            Exit Sub
        End If

        ' The erase filter uses the same type names as callback_ObjectModified, from
        ' IsQueuedTypeName.
        DebugProc.ddebug(14, "callback_ObjectErased - past first filter")

        'limit response level
        If Not IsQueuedTypeName(e.DBObject.ToString) Then

            DebugProc.ddebug(14, "callback_ObjectErased second filter detected - exiting")

            Exit Sub
        End If

        DebugProc.ddebug(10, String.Format("callback_ObjectErased - Trying to add - {0} {1}", e.DBObject.ToString, e.DBObject.Handle.ToString))


        myReactorQueue.AddDeleted(e.DBObject.Handle.ToString)


    End Sub
    ''' <summary>
    ''' AddEvents hooks this on each object that has relationship entries, so closing such an object
    ''' drains the queues at once. Its handle is passed on so ProcessQueue can defer that same
    ''' object's ceUpdate links: if the closed object is itself queued and has ceUpdate links, they
    ''' are not run now and the handle is queued again for a later pass.
    ''' </summary>
    Public Sub callback_ObjectClosed(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.DatabaseServices.ObjectClosedEventArgs)
        DebugProc.ddebug(10, String.Format("callback_ObjectClosed - starting ({0} items) (Clearing={1}) )", myReactorQueue.Count, myReactorQueue.CurrentlyClearingQueue.ToString))

        If SuspendEvent Then
            DebugProc.ddebug(10, "callback_ObjectClosed Events Suspended - exiting")
            Return
        End If

        myReactorQueue.AutoProcessQueue(e.Id.Handle.ToString)

        DebugProc.ddebug(10, String.Format("callback_ObjectClosed - End Processing an item ({0} items) (Clearing={1}) )", myReactorQueue.Count, myReactorQueue.CurrentlyClearingQueue.ToString))
    End Sub
    ''' <summary>
    ''' AddEvents does not attach this handler. When attached, it drains the queues only on the
    ''' change where the document becomes unlocked, this handler's own current mode is Write and its
    ''' previous mode was AutoWrite; And evaluates all three tests.
    ''' </summary>
    Public Sub callback_DocumentLockModeChanged(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentLockModeChangedEventArgs)
        DebugProc.ddebug(10, String.Format("callback_DocumentLockModeChanged - Start with {0} items. Curr = {1}. MyCurr= {2}. Prev = {3} ", myReactorQueue.Count, e.CurrentMode, e.MyCurrentMode, e.MyPreviousMode))

        If SuspendEvent Then
            DebugProc.ddebug(10, "callback_DocumentLockModeChanged  - Exiting - suspended  ")
            Return
        End If

        If e.CurrentMode = Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.NotLocked _
            And e.MyCurrentMode = Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.Write _
            And e.MyPreviousMode = Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.AutoWrite Then
            myReactorQueue.AutoProcessQueue("")
        End If

        DebugProc.ddebug(10, "callback_DocumentLockModeChanged - exiting")

    End Sub

    ''' <summary>
    ''' Fires when the editor becomes idle; forwards to callback_General so the queue drains with no
    ''' closed handle.
    ''' </summary>
    Public Sub callback_EnteringQuiescentState(ByVal sender As Object, ByVal e As System.EventArgs)
        DebugProc.ddebug(10, "callback_EnteringQuiescentState ")
        callback_General(sender, e)
    End Sub

    ''' <summary>
    ''' Shared by the quiescent-state and LISP events. The empty handle matches no queued item, so
    ''' each modified handle runs its ceUpdate and ceReference links in full, except handles queued
    ''' during the same pass, whose ceUpdate links are skipped.
    ''' </summary>
    Public Sub callback_General(ByVal sender As Object, ByVal e As System.EventArgs)
        DebugProc.ddebug(10, String.Format("callback_General - Start with {0} items (Clearing={1}) )", myReactorQueue.Count, myReactorQueue.CurrentlyClearingQueue.ToString))

        If SuspendEvent Then
            DebugProc.ddebug(10, "callback_General  - Exiting - suspended  ")
            Return
        End If

        myReactorQueue.AutoProcessQueue("")

        DebugProc.ddebug(10, "callback_General - exiting")
    End Sub

    ''' <summary>
    ''' Also attached to CommandCancelled and CommandFailed, so a cancelled or failed command drains
    ''' the queue the same way as a finished one.
    ''' </summary>
    Public Sub callback_CommandEnded(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.CommandEventArgs)

        DebugProc.ddebug(10, String.Format("callback_CommandEnded - Start with {0} items (Clearing={1}) )", myReactorQueue.Count, myReactorQueue.CurrentlyClearingQueue.ToString))

        If SuspendEvent Then
            DebugProc.ddebug(10, "callback_CommandEnded  - Exiting - suspended  ")
            Return
        End If

        myReactorQueue.AutoProcessQueue("")

        DebugProc.ddebug(10, "callback_CommandEnded - exiting")
    End Sub


    ''' <summary>
    ''' Manual trigger. It skips the SuspendEvent check and the queue's SuspendClearQueue switch.
    ''' While SuspendEvent is True, UpdateRelationshipsForAnEntity and
    ''' DeleteAllRelationshipsForAnEntity still return True at once, so the pass drops each handle
    ''' without work.
    ''' </summary>
    Public Sub callback_UserInitiated()
        DebugProc.ddebug(10, String.Format("callback_UserInitiated - Start with {0} items (Clearing={1}) )", myReactorQueue.Count, myReactorQueue.CurrentlyClearingQueue.ToString))

        myReactorQueue.ManualProcessQueue()

        DebugProc.ddebug(10, "callback_UserInitiated - exiting")
    End Sub


    ''' <summary>
    ''' Asks the user to pick one entity and runs the overload below on its COM wrapper, got from
    ''' the Civil COM document through the entity's OldIdPtr. AllowNone lets the user press Enter;
    ''' that, like a cancel, gives a status other than OK, and nothing runs.
    ''' </summary>
    Public Sub UpdateAnObject()

        Dim objEditor As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim acadApp As Autodesk.AutoCAD.Interop.AcadApplication = ceApp.AcadCOMApp

        Dim aecApp As Autodesk.AECC.Interop.UiLand.AeccApplication = ceApp.AeccCOMApp
        Dim aecdoc As Autodesk.AECC.Interop.UiLand.AeccDocument = aecApp.ActiveDocument


        'Prompt for the object to update
        Dim options As PromptEntityOptions
        options = New PromptEntityOptions(vbCrLf & "Select a entity: ")
        options.AllowNone = True

        Dim entity As PromptEntityResult = objEditor.GetEntity(options)
        If entity.Status = PromptStatus.OK Then
            UpdateAnObject(aecdoc.ObjectIdToObject(entity.ObjectId.OldIdPtr))
        End If


    End Sub
    ''' <summary>
    ''' Runs the relationships stored under the object's handle straight away, bypassing the queue:
    ''' ceUpdate links first, then ceReference links without "slope" in their key, then those with
    ''' it. SuspendEvent is not raised, so objects modified during these updates can raise
    ''' ObjectModified and be queued for a later pass. Only AutoCAD runtime exceptions are caught
    ''' per key; any other exception ends the method.
    ''' </summary>
    Public Sub UpdateAnObject(ByVal myacadobj As AcadEntity)

        Dim myresultbuffer As ResultBuffer
        Dim onekey As String
        Dim index As Integer
        Dim strHand As String = myacadobj.Handle

        'look for children/targets
        myresultbuffer = Util.Read_From_Dictionary("ceUpdate", strHand)
        ' A Nothing buffer skips this dictionary; otherwise each value in the buffer is taken as
        ' one relationship key, read with CStr.
        If Not (myresultbuffer Is Nothing) Then
            For index = 0 To myresultbuffer.AsArray().GetUpperBound(0)
                onekey = CStr(myresultbuffer.AsArray(index).Value)
                Try
                    Dim myrs As New ceRelationShip(onekey)
                    myrs.UpdateTarget()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    DebugProc.ddebug(1, "UpdateanObject 1", ex)
                End Try
            Next
        End If

        'look for children/targets
        myresultbuffer = Util.Read_From_Dictionary("ceReference", strHand)
        If Not (myresultbuffer Is Nothing) Then
            'put in reference
            For index = 0 To myresultbuffer.AsArray().GetUpperBound(0)
                onekey = CStr(myresultbuffer.AsArray(index).Value)

                ' String.Contains is an ordinal, case-sensitive test even under Option Compare
                ' Text, so only keys containing lower-case "slope" wait for the second loop.
                If Not (onekey.Contains("slope")) Then
                    Try
                        Dim myrs As New ceRelationShip(onekey)
                        myrs.UpdateTarget()
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        DebugProc.ddebug(1, "UpdateAnObject 2", ex)
                    End Try
                End If


            Next
            'put in slope last so others are created before they are used
            For index = 0 To myresultbuffer.AsArray().GetUpperBound(0)
                onekey = CStr(myresultbuffer.AsArray(index).Value)

                If (onekey.Contains("slope")) Then
                    Try
                        Dim myrs As New ceRelationShip(onekey)
                        myrs.UpdateTarget()
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        DebugProc.ddebug(1, "updateAnObject 3", ex)
                    End Try
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Builds a LISP list of the relationship keys stored under the object's handle. KeyType
    ''' "update" reads ceUpdate, "reference" reads ceReference, and "both" reads the two in that
    ''' order; Option Compare Text makes these tests ignore case. Any other KeyType, or finding no
    ''' keys, returns Nothing rather than an empty list.
    ''' </summary>
    Public Function GetListOfRelationshipKeys(ByVal KeyType As String, ByVal myacadobj As AcadEntity) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim myresultbuffer As ResultBuffer
        Dim ReturnResultbuffer As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim intCounter As Integer = 0
        Dim index As Integer
        Dim onekey As String
        Dim strHand As String = myacadobj.Handle


        ' ListBegin goes in first, and ListEnd only when a key was found. Two ceUpdate keys and
        ' one ceReference key with "both" give five values: ListBegin, three Text values, then
        ' ListEnd.
        ReturnResultbuffer.Add(New TypedValue(LispDataType.ListBegin, -1))

        If KeyType = "update" Or KeyType = "both" Then
            'look for children/targets
            myresultbuffer = Util.Read_From_Dictionary("ceUpdate", strHand)
            If Not (myresultbuffer Is Nothing) Then
                For index = 0 To myresultbuffer.AsArray().GetUpperBound(0)
                    onekey = CStr(myresultbuffer.AsArray(index).Value)
                    ReturnResultbuffer.Add(New TypedValue(LispDataType.Text, onekey))
                    intCounter = intCounter + 1
                Next
            End If
        End If
        If KeyType = "reference" Or KeyType = "both" Then

            'look for children/targets
            myresultbuffer = Util.Read_From_Dictionary("ceReference", strHand)
            If Not (myresultbuffer Is Nothing) Then
                For index = 0 To myresultbuffer.AsArray().GetUpperBound(0)
                    onekey = CStr(myresultbuffer.AsArray(index).Value)
                    ReturnResultbuffer.Add(New TypedValue(LispDataType.Text, onekey))
                    intCounter = intCounter + 1
                Next

            End If
        End If

        ' intCounter decides between closing the list and returning Nothing, so a buffer holding
        ' only ListBegin never reaches the caller.
        If intCounter > 0 Then
            ReturnResultbuffer.Add(New TypedValue(LispDataType.ListEnd, -1))
        Else
            ReturnResultbuffer = Nothing
        End If

        GetListOfRelationshipKeys = ReturnResultbuffer

    End Function

    ''' <summary>
    ''' Builds the relationship from its key and calls its Delete. An AutoCAD runtime exception from
    ''' either step is swallowed, so the caller gets no sign of failure; other exception types still
    ''' pass to the caller.
    ''' </summary>
    Public Sub DeleteARelationship(ByVal RelationshipKey As String)


        Try
            Dim myRs As New ceRelationShip(RelationshipKey)
            myRs.Delete()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns the relationship's ToList buffer, or Nothing when building the relationship or
    ''' ToList raises an AutoCAD runtime exception; other exception types pass to the caller.
    ''' </summary>
    Public Function GetRelationshipInfo(ByVal RelationshipKey As String) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim myrb As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = Nothing

        Try
            Dim myrs As New ceRelationShip(RelationshipKey)
            myrb = myrs.ToList()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

        GetRelationshipInfo = myrb

    End Function

    ''' <summary>
    ''' Turns a handle string into a short label for the debug window, resolving it through the
    ''' Civil COM active document. The default label is the object's ObjectName, and the listed
    ''' Civil and AutoCAD types get their own text. Any failure, such as an unknown handle or a
    ''' failed cast, returns "n/a".
    ''' </summary>
    Public Function HandleToReadableDescription(ByVal key As String) As String


        Dim acadobj As AcadEntity
        Try

            acadobj = CType(ceApp.AeccCOMApp.ActiveDocument.HandleToObject(key), AcadEntity)
            HandleToReadableDescription = acadobj.ObjectName
            ' Under Option Compare Text this = test already ignores case; the other branches
            ' compare upper-cased names, which has the same effect.
            If (acadobj.ObjectName = "AeccDbCogoPoint") Then
                ' A COGO point numbered 12 gives "CogoPoint :12", with no space after the colon,
                ' unlike the surface and profile labels.
                Dim cp As Autodesk.AECC.Interop.Land.AeccPoint = acadobj
                HandleToReadableDescription = "CogoPoint :" & cp.Number.ToString
            ElseIf acadobj.ObjectName.ToUpper = "AECCDBSURFACETIN" Or acadobj.ObjectName.ToUpper = "AECCDBSURFACETINVOLUME" Or acadobj.ObjectName.ToUpper = "AECCDBSURFACEGRID" Then
                Dim Surf As Autodesk.AECC.Interop.Land.AeccSurface = acadobj
                HandleToReadableDescription = "Surface : " & Surf.Name
            ElseIf acadobj.ObjectName.ToUpper = "AECCDBVALIGNMENT" Then
                Dim prof As Autodesk.AECC.Interop.Land.AeccProfile = acadobj
                HandleToReadableDescription = "Profile : " & prof.Alignment.Name & "-" & prof.DisplayName
            ElseIf acadobj.ObjectName.ToUpper = "AECCDBFEATURELINE" Then
                Dim fl As Autodesk.AECC.Interop.Land.AeccLandFeatureLine = acadobj
                HandleToReadableDescription = "Featureline"
            ElseIf acadobj.ObjectName = "AcDbBlockReference" Then
                Dim block As Autodesk.AutoCAD.Interop.Common.AcadBlockReference = acadobj
                HandleToReadableDescription = "Insert Block"
            ElseIf acadobj.ObjectName = "AcDbText" Then
                Dim text As Autodesk.AutoCAD.Interop.Common.AcadText = acadobj
                HandleToReadableDescription = "Text"
            End If

        Catch
            HandleToReadableDescription = "n/a"
        End Try

    End Function
    ''' <summary>
    ''' Holds two first-in first-out queues of handle strings, one for modified objects and one for
    ''' erased ones, each kept free of duplicates. Callbacks fill them through Add and AddDeleted,
    ''' and AutoProcessQueue and ManualProcessQueue drain them, the delete queue first. Flags mark a
    ''' pass in progress, so events raised by the work cannot start a nested pass. Modified handles
    ''' queued during a pass are appended to the queue being drained and processed in that same
    ''' pass. While the debug window is open, each step is shown there.
    ''' </summary>
    Public Class ReactorQueue
        ''' <summary>
        ''' Modified handles waiting for update. Count reports only this queue, not the delete
        ''' queue.
        ''' </summary>
        Private HandleCollection As New Collections.Queue
        ''' <summary>
        ''' True from the start to the end of ProcessQueue. It also switches on most debug-window
        ''' updates and the linking of new handles in Add.
        ''' </summary>
        Private _CurrentlyClearingQueue As Boolean
        ''' <summary>
        ''' The handle most recently dequeued by ProcessQueue. Add uses it as the Reference side of
        ''' a RelationshipConnection.
        ''' </summary>
        Private _CurrentlyClearingQueueHandle As String

        Private DeleteHandleCollection As New Collections.Queue
        ''' <summary>
        ''' True while ProcessDeleteQueue runs; AddDeleted refuses handles during that time.
        ''' </summary>
        Private _CurrentlyClearingDeleteQueue As Boolean
        Private _CurrentlyClearingDeleteQueueHandle As String

        'for the form for debugging
        Private myfrmReactorProcessTreeNode As TreeNode
        ''' <summary>
        ''' Relationship node under myfrmReactorProcessTreeNode. AddChildLevelInfoOnReactorWindow
        ''' nests handles queued during that relationship's update beneath it. Both nodes are reset
        ''' to Nothing at the end of each pass.
        ''' </summary>
        Private myfrmReactorRelationshipTreeNode As TreeNode

        ''' <summary>
        ''' Handles that Add queued during the current ProcessQueue pass.
        ''' UpdateRelationshipsForAnEntity skips ceUpdate links for these. The list is cleared at
        ''' the start and end of ProcessQueue and at the end of ProcessDeleteQueue.
        ''' </summary>
        Private ItemsAddedWhileClearingQueue As New ArrayList

        ''' <summary>
        ''' Neither switch is set within this class. SuspendClearQueue stops AutoProcessQueue but
        ''' not ManualProcessQueue, and SuspendAddQueue makes both Add and AddDeleted drop handles.
        ''' </summary>
        Public SuspendClearQueue As Boolean
        Public SuspendAddQueue As Boolean

        Public ReadOnly Property Count() As Integer
            Get
                Return HandleCollection.Count
            End Get
        End Property
        Public ReadOnly Property CurrentlyClearingQueue() As Boolean
            Get
                Return _CurrentlyClearingQueue
            End Get
        End Property

        ''' <summary>
        ''' Tests only the modified queue. Queue.Contains uses Equals, so this match is ordinal and
        ''' case-sensitive, unlike = elsewhere in this module.
        ''' </summary>
        Public Function Contains(ByVal DbObjectHandle As String) As Boolean
            Return HandleCollection.Contains(DbObjectHandle)
        End Function
        ''' <summary>
        ''' A handle is queued once at a time; after ProcessQueue dequeues it, it can be queued
        ''' again, even within the same pass. Example: while "2A" is being processed, adding "3F"
        ''' queues it, marks it as added during the pass, and records the connection under the key
        ''' "2A-3F". Adding "3F" again before it is dequeued only logs.
        ''' </summary>
        Public Sub Add(ByVal DbObjectHandle As String)

            If SuspendAddQueue Then
                DebugProc.ddebug(11, String.Format("ReactorQueue.add - NOT Added - adding is suspended: {0}", HandleCollection.Count.ToString))
            Else
                If Not HandleCollection.Contains(DbObjectHandle) Then
                    HandleCollection.Enqueue(DbObjectHandle)
                    DebugProc.ddebug(11, String.Format("ReactorQueue.add - added item to list. List Length : {0} : {1}", HandleCollection.Count.ToString, DbObjectHandle))


                    If _CurrentlyClearingQueue Then
                        DebugProc.ddebug(11, String.Format("ReactorQueue.add - added to 'in queue' list "))
                        Me.AddChildLevelInfoOnReactorWindow(DbObjectHandle)
                        ItemsAddedWhileClearingQueue.Add(DbObjectHandle)

                        Dim str As String = _CurrentlyClearingQueueHandle & "-" & DbObjectHandle

                        ' VB Collection keys compare without regard to case, and this Contains
                        ' check keeps Add from throwing on a key that is already present. Within
                        ' this class the collection is only added to and checked.
                        If Not (RelationshipConnections.Contains(str)) Then
                            Dim RC As New RelationshipConnection
                            RC.Reference = _CurrentlyClearingQueueHandle
                            RC.Update = DbObjectHandle
                            RelationshipConnections.Add(RC, str)
                        End If

                    End If

                    ' Runs for each newly queued handle, so a handle queued during a pass shows
                    ' both as a child in the tree and in the waiting list.
                    Me.AddUnprocessedToReactorWindow(DbObjectHandle)

                Else
                    DebugProc.ddebug(11, String.Format("ReactorQueue.add  - object already in list List Length : {0} : {1}", HandleCollection.Count.ToString, DbObjectHandle))
                End If
            End If


        End Sub

        ''' <summary>
        ''' Entry point for the event callbacks; deletions are processed before updates in each
        ''' call. ClosedObjectHandle is empty except when the call comes from callback_ObjectClosed.
        ''' </summary>
        Public Sub AutoProcessQueue(ByVal ClosedObjectHandle As String)

            If SuspendClearQueue Then
                DebugProc.ddebug(11, "ReactorQueue.AutoProcessQueue auto process suspended - exiting")
                Exit Sub
            End If
            If HandleCollection.Count = 0 And DeleteHandleCollection.Count = 0 Then
                DebugProc.ddebug(11, "ReactorQueue.AutoProcessQueue reactor queue(s) count 0 - exiting")
                Exit Sub
            End If

            Me.ProcessDeleteQueue(ClosedObjectHandle)
            Me.ProcessQueue(ClosedObjectHandle)
        End Sub

        ''' <summary>
        ''' Same as AutoProcessQueue, but it ignores SuspendClearQueue and passes no closed handle.
        ''' </summary>
        Public Sub ManualProcessQueue()
            If HandleCollection.Count = 0 And DeleteHandleCollection.Count = 0 Then
                DebugProc.ddebug(11, "ReactorQueue.ManualProcessQueue reactor queue count 0 - exiting")
                Exit Sub
            End If


            Me.ProcessDeleteQueue("")
            Me.ProcessQueue("")
        End Sub


        ''' <summary>
        ''' Drains the modified queue once. Each handle runs UpdateRelationshipsForAnEntity; a False
        ''' result, which only the closed-object case can give, puts the handle in FailedCheckQueue.
        ''' After the loop, the Finally moves those handles back to the queue, so they wait for the
        ''' next trigger instead of looping now. The Finally also resets the flag and per-pass state
        ''' when the circular exit or an exception leaves early.
        ''' </summary>
        Private Sub ProcessQueue(ByVal ClosedObjectHandle As String)
            Dim StrHand As String
            Dim FailedCheckQueue As New Collections.Queue

            ' Blocks nested passes. DoEvents in the window methods, and events raised during
            ' reference updates, can reach this method while a pass is running.
            If _CurrentlyClearingQueue Then
                DebugProc.ddebug(11, "ReactorQueue.ProcessQueue was started- but leaving because _CurrentlyClearingQueue ")
                Exit Sub
            End If

            DebugProc.ddebug(11, "B--------------------------------------------------------------------------------------------")
            DebugProc.ddebug(11, "B--------------------------------------------------------------------------------------------")

            DebugProc.ddebug(11, "ReactorQueue.ProcessQueue clear of queue started")

            ' Set just before the Try; the Finally resets it on every exit. Until then, Add links
            ' and marks each handle it queues.
            _CurrentlyClearingQueue = True
            Try

            ' On a circular result the queued handles are dropped without being updated, so later
            ' triggers do not meet the same loop again.
            If Me.CheckForCircular Then
                DebugProc.ddebug(11, "ReactorQueue.ProcessQueue circular reference found - aborting")
                HandleCollection.Clear()
                Exit Sub
            End If

            ' Cleared here as well as in the Finally; CheckForCircular does not use this list.
            ItemsAddedWhileClearingQueue.Clear()

            ' The condition rereads Count on each round, so handles that Add appends during the
            ' pass are processed before the pass ends.
            While HandleCollection.Count > 0
                StrHand = CStr(HandleCollection.Dequeue)
                _CurrentlyClearingQueueHandle = StrHand
                Me.AddTopLevelOnReactorWindow(StrHand)
                DebugProc.ddebug(11, String.Format("ReactorQueue.ProcessQueue - Processing an item ({0} items) (Handle {1})", HandleCollection.Count, StrHand))

                ' Only a pass started by callback_ObjectClosed can match here, and the =
                ' comparison ignores case under Option Compare Text.
                If StrHand = ClosedObjectHandle Then
                    'will be true when the multiple test items are being changed and the module is
                    'run with current auto reactor.
                    'this code is used to deal with a couple of anomalies caused by this
                    If UpdateRelationshipsForAnEntity(StrHand, True) Then
                        DebugProc.ddebug(11, String.Format("ReactorQueue.ProcessQueue - Removed Item from queue ({0} items) (Handle {1})", HandleCollection.Count, StrHand))
                    Else
                        DebugProc.ddebug(11, String.Format("ReactorQueue.ProcessQueue - Skipping this Item from queue ({0} items) (Handle {1})", HandleCollection.Count, StrHand))
                        FailedCheckQueue.Enqueue(StrHand)
                    End If
                Else
                    If UpdateRelationshipsForAnEntity(StrHand, False) Then
                        DebugProc.ddebug(11, String.Format("ReactorQueue.ProcessQueue - Removed Item from queue ({0} items) (Handle {1})", HandleCollection.Count, StrHand))
                    Else
                        DebugProc.ddebug(11, String.Format("ReactorQueue.ProcessQueue - Skipping this Item from queue ({0} items) (Handle {1})", HandleCollection.Count, StrHand))
                        FailedCheckQueue.Enqueue(StrHand)
                    End If
                End If
            End While
            Finally

            ' Runs on every exit, including the circular-check exit, where FailedCheckQueue is
            ' still empty. Requeued handles go to the tail of the queue.
            While FailedCheckQueue.Count > 0
                StrHand = CStr(FailedCheckQueue.Dequeue)
                HandleCollection.Enqueue(StrHand)
                Me.AddUnprocessedToReactorWindow(StrHand)
            End While

            DebugProc.ddebug(11, "ReactorQueue.ProcessQueue exiting")
            DebugProc.ddebug(11, "E--------------------------------------------------------------------------------------------")
            DebugProc.ddebug(11, "E--------------------------------------------------------------------------------------------")

            _CurrentlyClearingQueue = False

            ItemsAddedWhileClearingQueue.Clear()

            myfrmReactorProcessTreeNode = Nothing
            myfrmReactorRelationshipTreeNode = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' One observed cascade: Reference is the handle being processed, and Update is a handle
        ''' that Add queued while it was being processed.
        ''' </summary>
        Public Structure RelationshipConnection
            Public Reference As String
            Public Update As String
        End Structure
        Private RelationshipConnections As New Collection

        ''' <summary>
        ''' Reads only the ceReference entries of the queued handles and of the targets they lead
        ''' to; ceUpdate links play no part in the test. Returns True at the first link that closes
        ''' a loop and False when none does.
        ''' </summary>
        Private Function CheckForCircular() As Boolean


            ' Starts from a copy of the queued handles in queue order; the queue itself is not
            ' changed by this check.
            Dim IDColl As New ArrayList
            IDColl.AddRange(HandleCollection.ToArray())
            Dim Edges As New ArrayList
            Dim rb As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
            Dim index As Integer = 0
            Dim index2 As Integer = 0


            ' The queued handles and the targets appended below are expanded in turn; the links read
            ' from them are kept in Edges, and a link that closes a loop among them counts as circular.
            Do While index < IDColl.Count

                Dim StrHand As String = CStr(IDColl(index))

                ' Each handle opens its own read transaction. When the ceReference dictionary or
                ' this handle's entry is missing, GetAt throws, the Catch leaves rb as Nothing,
                ' and the handle adds no edges.
                Dim myDB As Autodesk.AutoCAD.DatabaseServices.Database = HostApplicationServices.WorkingDatabase
                Dim myTransaction As Transaction = myDB.TransactionManager.StartTransaction()
                Dim myNOD As DBDictionary = Nothing
                Dim myDict As Autodesk.AutoCAD.DatabaseServices.DBDictionary
                rb = Nothing

                Try
                    myNOD = CType(myTransaction.GetObject(myDB.NamedObjectsDictionaryId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, False), Autodesk.AutoCAD.DatabaseServices.DBDictionary)

                    DebugProc.ddebug(13, "    CheckForCircular  - reading references")
                    myDict = CType(myTransaction.GetObject(myNOD.GetAt("ceReference"), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, False), Autodesk.AutoCAD.DatabaseServices.DBDictionary)
                    rb = CType(myTransaction.GetObject(myDict.GetAt(StrHand), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, False), Autodesk.AutoCAD.DatabaseServices.Xrecord).Data

                    DebugProc.ddebug(13, "    CheckForCircular  - Done reading references")
                    myTransaction.Commit()
                    DebugProc.ddebug(13, "    CheckForCircular  - commit completed")
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Finally
                    DebugProc.ddebug(13, "    CheckForCircular  - begin dispose")
                    myTransaction.Dispose()
                    myNOD.Dispose()
                    DebugProc.ddebug(11, "    CheckForCircular  - end dispose")
                End Try

                If Not (rb Is Nothing) Then
                    DebugProc.ddebug(11, String.Format("    CheckForCircular  - found {0} relationships on ce_reference ({1} handle) )", (rb.AsArray().GetUpperBound(0) + 1).ToString, StrHand))
                    For index2 = 0 To rb.AsArray().GetUpperBound(0)
                        Dim strKey As String = rb.AsArray(index2).Value

                        Try
                            DebugProc.ddebug(13, String.Format("    CheckForCircular  - creating relationship"))
                            Dim myrs As New ceRelationShip(strKey)
                            DebugProc.ddebug(13, String.Format("    CheckForCircular  - adding items for relationship ({0} handle) (key {1})", StrHand, strKey))
                            ' UpdateItems is taken as the target handles of the relationship.
                            ' Example: with "A" queued, A's ceReference key yields target B, so
                            ' edge A-B is stored and B appended. Reading B then yields target A;
                            ' PathExists follows A to B, which is the handle being read, so the
                            ' method returns True. A target equal to its own source returns True
                            ' at once.
                            Dim strItems() As String = myrs.UpdateItems
                            If Not (strItems Is Nothing) Then
                                For index3 = 0 To UBound(strItems)
                                    ' A hit means this target already leads back to the handle
                                    ' being read. That counts as circular and abandons the whole
                                    ' update pass.
                                    If PathExists(Edges, strItems(index3), StrHand) Then
                                        Return True
                                    Else
                                        Edges.Add(New String() {StrHand, strItems(index3)})
                                        ' IndexOf matches with Equals, so each distinct handle is
                                        ' expanded at most once per call, which bounds the outer
                                        ' loop by the number of handles reached.
                                        If IDColl.IndexOf(strItems(index3)) < 0 Then IDColl.Add(strItems(index3))
                                    End If

                                Next index3
                            End If
                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            DebugProc.ddebug(1, "UpdateRelationshipsForAnEntity - ref 1 exception ", ex)
                        End Try

                    Next index2
                End If

                index += 1
            Loop

            Return False

        End Function

        ''' <summary>
        ''' Breadth-first search over the recorded edges from FromHandle. Visited stops cycles
        ''' already present in Edges from looping forever. The = tests ignore case under Option
        ''' Compare Text. Each handle taken from Pending scans the whole edge list, so the cost
        ''' grows with handles times edges.
        ''' </summary>
        Private Function PathExists(ByVal Edges As ArrayList, ByVal FromHandle As String, ByVal ToHandle As String) As Boolean
            Dim Visited As New ArrayList
            Dim Pending As New Collections.Queue
            Pending.Enqueue(FromHandle)
            While Pending.Count > 0
                Dim Current As String = CStr(Pending.Dequeue)
                If Current = ToHandle Then Return True
                If Not Visited.Contains(Current) Then
                    Visited.Add(Current)
                    For Each Edge As String() In Edges
                        If Edge(0) = Current Then Pending.Enqueue(Edge(1))
                    Next
                End If
            End While
            Return False
        End Function
        ''' <summary>
        ''' Runs the relationships stored under one handle and tells ProcessQueue whether the handle
        ''' is done. ceUpdate links run only for handles not queued during this pass, with
        ''' SuspendEvent raised so their changes queue nothing. ceReference links always run,
        ''' non-slope keys before slope keys, with events live, so their changes are queued and
        ''' processed later in the same pass.
        ''' </summary>
        Private Function UpdateRelationshipsForAnEntity(ByVal strHand As String, bIsObjectClosed As Boolean) As Boolean

            DebugProc.ddebug(11, "")
            DebugProc.ddebug(11, "")

            DebugProc.ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - Start ({0} strHand) ", strHand))

            Dim index2 As Integer
            Dim rb, Rb_Ref As Autodesk.AutoCAD.DatabaseServices.ResultBuffer

            ' While events are suspended the handle counts as done, so ProcessQueue drops it
            ' without any update.
            If SuspendEvent Then
                DebugProc.ddebug(11, "    UpdateRelationshipsForAnEntity  - Exiting - suspended  ")
                Return True
            End If


            Dim strKeyString As String
            Dim myrs As ceRelationShip
            Dim CheckElements As Boolean = True
            Dim bCheckForUpdates As Boolean

            If (ItemsAddedWhileClearingQueue.Contains(strHand) = False) Then
                bCheckForUpdates = True
            Else
                bCheckForUpdates = False
            End If

            Dim myDB As Autodesk.AutoCAD.DatabaseServices.Database = HostApplicationServices.WorkingDatabase
            ' One transaction covers both reads: the first Try leaves it open, and the second Try
            ' commits it and disposes it in its Finally.
            Dim myTransaction As Transaction = myDB.TransactionManager.StartTransaction()
            Dim myNOD As DBDictionary = Nothing
            Dim myDict As Autodesk.AutoCAD.DatabaseServices.DBDictionary



            Try
                myNOD = CType(myTransaction.GetObject(myDB.NamedObjectsDictionaryId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, False), Autodesk.AutoCAD.DatabaseServices.DBDictionary)
                If bCheckForUpdates = True Then
                    'ONLY check for updates when User is manually updating or a change has been detected and is not a change made WHILE a Reactor"s Execution occurs.
                    DebugProc.ddebug(11, "    UpdateRelationshipsForAnEntity  - reading updates")
                    myDict = CType(myTransaction.GetObject(myNOD.GetAt("ceUpdate"), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, False), Autodesk.AutoCAD.DatabaseServices.DBDictionary)
                    rb = CType(myTransaction.GetObject(myDict.GetAt(strHand), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, False), Autodesk.AutoCAD.DatabaseServices.Xrecord).Data
                    DebugProc.ddebug(11, "    UpdateRelationshipsForAnEntity  - finished reading updates")
                End If

            Catch
                'If Profile or whatever UpDate doesn't exist, this errors.  Just bypass and check the reference.  If that errors, we'll handle it the Catch statement farther down below.
            End Try

            ' A missing ceReference dictionary or entry throws here and leaves Rb_Ref as Nothing.
            ' The transaction is then disposed uncommitted, which only discards the reads.
            Try
                DebugProc.ddebug(11, "    UpdateRelationshipsForAnEntity  - reading references")
                myDict = CType(myTransaction.GetObject(myNOD.GetAt("ceReference"), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, False), Autodesk.AutoCAD.DatabaseServices.DBDictionary)
                Rb_Ref = CType(myTransaction.GetObject(myDict.GetAt(strHand), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, False), Autodesk.AutoCAD.DatabaseServices.Xrecord).Data

                DebugProc.ddebug(11, "    UpdateRelationshipsForAnEntity  - Done reading references")
                myTransaction.Commit()
                DebugProc.ddebug(11, "    UpdateRelationshipsForAnEntity  - commit completed")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Finally
                DebugProc.ddebug(11, "    UpdateRelationshipsForAnEntity  - begin dispose")
                myTransaction.Dispose()
                myNOD.Dispose()
                DebugProc.ddebug(11, "    UpdateRelationshipsForAnEntity  - end dispose")
            End Try


            If bCheckForUpdates = True Then
                'ONLY check for updates when User is manually updating or a change has been detected and is not a change made WHILE a Reactor"s Execution occurs.
                DebugProc.ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - reading ceUpdate ({0} handle) ", strHand))
                If Not (rb Is Nothing) Then
                    ' When ceUpdate links exist for an object that has just closed, none of them
                    ' run now and CheckElements becomes False, so the handle is requeued; the
                    ' ceReference links below still run.
                    If bIsObjectClosed Then
                        DebugProc.ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - object has just been  closed, exiting ({0} handle) )", strHand))
                        CheckElements = False
                    Else

                        DebugProc.ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - found {0} relationships on ce_update ({1} handle) )", (rb.AsArray().GetUpperBound(0) + 1).ToString, strHand))

                        ' The value is saved and restored after the loop. While it is True, modify
                        ' and erase events from UpdateTarget are not queued, and ObjectClosed does
                        ' not start processing.
                        Dim eventstate = SuspendEvent
                        SuspendEvent = True

                        For index2 = 0 To rb.AsArray().GetUpperBound(0)
                            strKeyString = CStr(rb.AsArray(index2).Value)
                            ' The bare Catch takes every exception type, so a failure while
                            ' building or running one relationship cannot skip the restore of
                            ' SuspendEvent below.
                            Try
                                myrs = New ceRelationShip(strKeyString)
                                Me.AddReactorInfoOnReactorWindow("Update-" & strKeyString, myrs.ToString)
                                DebugProc.ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - upd 1 updating a relationship ({0} handle) (key {1})", strHand, strKeyString))
                                myrs.UpdateTarget()
                            Catch
                                DebugProc.ddebug(1, String.Format("UpdateRelationshipsForAnEntity - upd 1 exception ({0} handle) (key {1})", strHand, strKeyString))
                            End Try
                        Next index2

                        SuspendEvent = eventstate

                    End If
                End If
            End If

            DebugProc.ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - reading ceReference  ({0} handle) )", strHand))
            'this processes all of the references and then the slopes last.  This guarantees that everything needed for the slope has already been computed


            Dim myrb As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = Rb_Ref

            DebugProc.ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - done reading  ({0} handle) )", strHand))
            If Not (myrb Is Nothing) Then
                DebugProc.ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - found {0} relationships on ce_reference ({1} handle) )", (myrb.AsArray().GetUpperBound(0) + 1).ToString, strHand))
                For index2 = 0 To myrb.AsArray().GetUpperBound(0)
                    strKeyString = CStr(myrb.AsArray(index2).Value)
                    If Not (strKeyString.Contains("slope")) Then
                        Try
                            myrs = New ceRelationShip(strKeyString)
                            Me.AddReactorInfoOnReactorWindow("Reference-" & strKeyString, myrs.ToString)
                            DebugProc.ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - ref 1 updating a relationship ({0} handle) (key {1})", strHand, strKeyString))
                            ' With SuspendEvent False, objects changed by this call raise
                            ' ObjectModified, and Add appends their handles to the queue being
                            ' drained, linked to strHand in RelationshipConnections.
                            myrs.UpdateTarget()
                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            DebugProc.ddebug(1, "UpdateRelationshipsForAnEntity - ref 1 exception ", ex)
                        End Try
                    End If
                Next index2

                For index2 = 0 To myrb.AsArray().GetUpperBound(0)
                    strKeyString = CStr(myrb.AsArray(index2).Value)
                    'do this last so everything else calculates first
                    If (strKeyString.Contains("slope")) Then
                        Try
                            myrs = New ceRelationShip(strKeyString)
                            Me.AddReactorInfoOnReactorWindow("Reference-" & strKeyString, myrs.ToString)
                            DebugProc.ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - ref 2 updating a relationship ({0} handle) (key {1})", strHand, strKeyString))
                            myrs.UpdateTarget()
                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            DebugProc.ddebug(1, "UpdateRelationshipsForAnEntity - ref 2 exception ", ex)
                        End Try
                    End If
                Next index2
            End If

            DebugProc.ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - Done Working ({0} handle) )", strHand))

            DebugProc.ddebug(11, "")
            DebugProc.ddebug(11, "")


            ' True unless the closed-object case above set CheckElements to False.
            Return CheckElements

        End Function
        ''' <summary>
        ''' Queues an erased object's handle at most once. Unlike Add, it refuses handles while the
        ''' delete queue is being cleared, so erasures raised during a delete pass are dropped, not
        ''' deferred, and it records no connections.
        ''' </summary>
        Public Sub AddDeleted(ByVal DbObjectHandle As String)


            If SuspendAddQueue Then
                DebugProc.ddebug(11, String.Format("ReactorQueue.AddDeleted - NOT Added - adding is suspended: {0}", DeleteHandleCollection.Count.ToString))
                Exit Sub
            End If
            If _CurrentlyClearingDeleteQueue Then
                DebugProc.ddebug(11, String.Format("ReactorQueue.AddDeleted - NOT Added - we are updating reactors: {0}", DeleteHandleCollection.Count.ToString))
                Exit Sub
            End If

            If Not DeleteHandleCollection.Contains(DbObjectHandle) Then
                DeleteHandleCollection.Enqueue(DbObjectHandle)
                DebugProc.ddebug(11, String.Format("ReactorQueue.AddDeleted - added item to list. List Length : {0} : {1}", DeleteHandleCollection.Count.ToString, DbObjectHandle))
                Me.AddUnprocessedToReactorWindow(DbObjectHandle)
            Else
                DebugProc.ddebug(11, String.Format("ReactorQueue.AddDeleted  - object already in list List Length : {0} : {1}", DeleteHandleCollection.Count.ToString, DbObjectHandle))
            End If


        End Sub

        ''' <summary>
        ''' Drains the erased-handle queue once, calling DeleteAllRelationshipsForAnEntity for each
        ''' handle. It returns at once while either queue is being cleared. _CurrentlyClearingQueue
        ''' is False during this pass, so the window tree methods do nothing and deleted handles
        ''' stay listed as waiting in the window.
        ''' </summary>
        Private Sub ProcessDeleteQueue(ByVal ClosedObjectHandle As String)
            Dim StrHand As String
            Dim FailedCheckQueue As New Collections.Queue

            If _CurrentlyClearingQueue Then
                DebugProc.ddebug(11, "ReactorQueue.ProcessDeleteQueue was started- but leaving because _CurrentlyClearingQueue ")
                Exit Sub
            End If
            If _CurrentlyClearingDeleteQueue Then
                DebugProc.ddebug(11, "ReactorQueue.ProcessDeleteQueue was started- but leaving because _CurrentlyClearingDeleteQueue ")
                Exit Sub
            End If

            DebugProc.ddebug(11, "......................................................")

            DebugProc.ddebug(11, "ReactorQueue.ProcessDeleteQueue clear of queue started")

            _CurrentlyClearingDeleteQueue = True

            While DeleteHandleCollection.Count > 0
                StrHand = CStr(DeleteHandleCollection.Dequeue)

                _CurrentlyClearingDeleteQueueHandle = StrHand

                Me.AddTopLevelOnReactorWindow(StrHand)

                DebugProc.ddebug(11, String.Format("ReactorQueue.ProcessDeleteQueue - Processing an item ({0} items) (Handle {1})", DeleteHandleCollection.Count, StrHand))

                If StrHand = ClosedObjectHandle Then
                    'will be true when the multiple test items are being changed and the module is
                    'run with current auto reactor.
                    'this code is used to deal with a couple of anomalies caused by this
                    If DeleteAllRelationshipsForAnEntity(StrHand) Then
                        DebugProc.ddebug(11, String.Format("ReactorQueue.ProcessDeleteQueue - Removed Item from queue ({0} items) (Handle {1})", DeleteHandleCollection.Count, StrHand))
                    Else
                        DebugProc.ddebug(11, String.Format("ReactorQueue.ProcessDeleteQueue - Skipping this Item from queue ({0} items) (Handle {1})", DeleteHandleCollection.Count, StrHand))
                        FailedCheckQueue.Enqueue(StrHand)
                    End If
                Else
                    If DeleteAllRelationshipsForAnEntity(StrHand) Then
                        DebugProc.ddebug(11, String.Format("ReactorQueue.ProcessDeleteQueue - Removed Item from queue ({0} items) (Handle {1})", HandleCollection.Count, StrHand))
                    Else
                        DebugProc.ddebug(11, String.Format("ReactorQueue.ProcessDeleteQueue - Skipping this Item from queue ({0} items) (Handle {1})", HandleCollection.Count, StrHand))
                        FailedCheckQueue.Enqueue(StrHand)
                    End If
                End If
            End While

            While FailedCheckQueue.Count > 0
                StrHand = CStr(FailedCheckQueue.Dequeue)
                DeleteHandleCollection.Enqueue(StrHand)
                Me.AddUnprocessedToReactorWindow(StrHand)
            End While

            DebugProc.ddebug(11, "ReactorQueue.ProcessDeleteQueue exiting")
            DebugProc.ddebug(11, "......................................................")

            _CurrentlyClearingDeleteQueue = False

            ' Shares the per-pass list with ProcessQueue; since this pass cannot run inside an
            ' update pass, clearing the list here does not disturb one.
            ItemsAddedWhileClearingQueue.Clear()

            myfrmReactorProcessTreeNode = Nothing
            myfrmReactorRelationshipTreeNode = Nothing


        End Sub

        ''' <summary>
        ''' Reads the ceUpdate and ceReference entries stored under the erased handle and calls
        ''' Delete on each relationship they list, ceUpdate first. A missing dictionary or entry
        ''' leaves the matching buffer Nothing, and that part is skipped. Both return paths give
        ''' True, so the caller drops the handle either way. SuspendEvent is not raised: modify
        ''' events during Delete queue handles for the update pass that follows, and AddDeleted
        ''' refuses erase events.
        ''' </summary>
        Private Function DeleteAllRelationshipsForAnEntity(ByVal strHand As String) As Boolean

            DebugProc.ddebug(11, String.Format("    DeleteAllRelationshipsForAnEntity  - Start ({0} strHand) ", strHand))

            If SuspendEvent Then
                DebugProc.ddebug(11, "    DeleteAllRelationshipsForAnEntity  - Exiting - suspended  ")
                Return True
            End If


            Dim strKeyString As String
            Dim myrs As ceRelationShip

            Dim myDB As Autodesk.AutoCAD.DatabaseServices.Database = HostApplicationServices.WorkingDatabase
            Dim myTransaction As Transaction = myDB.TransactionManager.StartTransaction()
            Dim myNOD As DBDictionary = Nothing
            Dim myDict As Autodesk.AutoCAD.DatabaseServices.DBDictionary
            Dim rb, rb_Ref As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
            Dim index2 As Integer

            Try
                myNOD = CType(myTransaction.GetObject(myDB.NamedObjectsDictionaryId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, False), Autodesk.AutoCAD.DatabaseServices.DBDictionary)
                DebugProc.ddebug(11, "    DeleteAllRelationshipsForAnEntity  - reading updates")
                myDict = CType(myTransaction.GetObject(myNOD.GetAt("ceUpdate"), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, False), Autodesk.AutoCAD.DatabaseServices.DBDictionary)
                ' The ceUpdate read has a bare Catch, so any failure here, including a missing
                ' dictionary, is silent and the ceReference read still runs.
                rb = CType(myTransaction.GetObject(myDict.GetAt(strHand), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, False), Autodesk.AutoCAD.DatabaseServices.Xrecord).Data
                DebugProc.ddebug(11, "    DeleteAllRelationshipsForAnEntity  - finished reading updates")
            Catch
            End Try

            Try
                DebugProc.ddebug(11, "    DeleteAllRelationshipsForAnEntity  - reading references")
                myDict = CType(myTransaction.GetObject(myNOD.GetAt("ceReference"), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, False), Autodesk.AutoCAD.DatabaseServices.DBDictionary)
                rb_Ref = CType(myTransaction.GetObject(myDict.GetAt(strHand), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, False), Autodesk.AutoCAD.DatabaseServices.Xrecord).Data
                DebugProc.ddebug(11, "    DeleteAllRelationshipsForAnEntity  - Done reading references")
                myTransaction.Commit()
                DebugProc.ddebug(11, "    DeleteAllRelationshipsForAnEntity  - commit completed")
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Finally
                DebugProc.ddebug(11, "    DeleteAllRelationshipsForAnEntity  - begin dispose")
                myTransaction.Dispose()
                myNOD.Dispose()
                DebugProc.ddebug(11, "    DeleteAllRelationshipsForAnEntity  - end dispose")
            End Try

            DebugProc.ddebug(11, String.Format("    DeleteAllRelationshipsForAnEntity  - reading ceUpdate ({0} handle) ", strHand))
            If Not (rb Is Nothing) Then
                DebugProc.ddebug(11, String.Format("    DeleteAllRelationshipsForAnEntity  - found {0} relationships on ce_update ({1} handle) )", (rb.AsArray().GetUpperBound(0) + 1).ToString, strHand))

                For index2 = 0 To rb.AsArray().GetUpperBound(0)
                    strKeyString = CStr(rb.AsArray(index2).Value)
                    Try
                        myrs = New ceRelationShip(strKeyString)


                        AddReactorInfoOnReactorWindow("Delete-" & strKeyString, myrs.ToString)

                        DebugProc.ddebug(11, String.Format("    DeleteAllRelationshipsForAnEntity  - deleting upd relationship ({0} handle) (key {1})", strHand, strKeyString))
                        ' An exception of any type from one ceUpdate relationship is swallowed
                        ' without logging, and the next key is tried.
                        myrs.Delete()
                    Catch
                    End Try


                Next index2

            End If

            DebugProc.ddebug(11, String.Format("    DeleteAllRelationshipsForAnEntity  - reading ceReference  ({0} handle) )", strHand))

            Dim myrb As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = rb_Ref
            DebugProc.ddebug(11, String.Format("    DeleteAllRelationshipsForAnEntity  - done reading  ({0} handle) )", strHand))
            If Not (myrb Is Nothing) Then
                DebugProc.ddebug(11, String.Format("    DeleteAllRelationshipsForAnEntity  - found {0} relationships on ce_reference ({1} handle) )", (myrb.AsArray().GetUpperBound(0) + 1).ToString, strHand))

                For index2 = 0 To myrb.AsArray().GetUpperBound(0)
                    strKeyString = CStr(myrb.AsArray(index2).Value)
                    Try
                        myrs = New ceRelationShip(strKeyString)

                        AddReactorInfoOnReactorWindow("Delete-" & strKeyString, myrs.ToString)

                        DebugProc.ddebug(11, String.Format("    DeleteAllRelationshipsForAnEntity  - deleting ref relationship ({0} handle) (key {1})", strHand, strKeyString))
                        myrs.Delete()
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        DebugProc.ddebug(1, "DeleteAllRelationshipsForAnEntity - ref 1 exception ", ex)
                    End Try

                Next index2

            End If

            DebugProc.ddebug(11, String.Format("    DeleteAllRelationshipsForAnEntity  - Done Working ({0} handle) )", strHand))

            Return True

        End Function

        ''' <summary>
        ''' Creates a new modeless debug window on each call and turns on window updates; the queue
        ''' methods write to whichever window was assigned last.
        ''' </summary>
        Sub ShowfrmReactorProcess()
            myfrmReactorProcess = New frmReactorProcess
            myfrmReactorProcessOpen = True
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(myfrmReactorProcess)
        End Sub

        ''' <summary>
        ''' Adds "handle-description" to the waiting list. The description lookup runs before the
        ''' open check, so each queued handle costs a COM lookup even while the window is closed.
        ''' DoEvents repaints the window but also handles pending messages; if those lead back into
        ''' a pass, the guards in ProcessQueue and ProcessDeleteQueue return at once.
        ''' </summary>
        Sub AddUnprocessedToReactorWindow(ByVal HandleToAdd As String)
            HandleToAdd = HandleToAdd & "-" & Global_Relationship.HandleToReadableDescription(HandleToAdd)
            If myfrmReactorProcessOpen Then
                myfrmReactorProcess.lstWaiting.Items.Add(HandleToAdd)
                myfrmReactorProcess.lblCount.Text = HandleCollection.Count.ToString
                myfrmReactorProcess.Refresh()
                System.Windows.Forms.Application.DoEvents()

                Dim x As Integer = myfrmReactorProcess.lstWaiting.Items.Count
                Dim mycount As Integer = HandleCollection.Count

            End If
        End Sub
        ''' <summary>
        ''' Moves a handle from the waiting list to a new top-level tree node and makes that node
        ''' current for AddReactorInfoOnReactorWindow; it acts only during an update pass. The
        ''' removal matches the whole "handle-description" text, so if the description has changed
        ''' since the handle was queued, for example to "n/a" after an erase, the waiting entry
        ''' stays.
        ''' </summary>
        Sub AddTopLevelOnReactorWindow(ByVal HandleToProcess As String)
            HandleToProcess = HandleToProcess & "-" & Global_Relationship.HandleToReadableDescription(HandleToProcess)
            If myfrmReactorProcessOpen And _CurrentlyClearingQueue Then
                'now that we are processing, we can remove this from the to process list
                If myfrmReactorProcess.lstWaiting.Items.Contains(HandleToProcess) Then
                    myfrmReactorProcess.lstWaiting.Items.Remove(HandleToProcess)
                End If
                'Add a tree node to the Updated Item List Box
                myfrmReactorProcessTreeNode = myfrmReactorProcess.treeProcessed.Nodes.Add(HandleToProcess)
                myfrmReactorProcess.lblCount.Text = HandleCollection.Count.ToString
                myfrmReactorProcess.Refresh()
                System.Windows.Forms.Application.DoEvents()

                Dim x As Integer = myfrmReactorProcess.lstWaiting.Items.Count
                Dim mycount As Integer = HandleCollection.Count

            End If

        End Sub

        ''' <summary>
        ''' Adds the relationship key under the current top-level node, with its description as a
        ''' child. It then makes the key node current, so handles queued by that relationship's
        ''' update nest beneath it.
        ''' </summary>
        Sub AddReactorInfoOnReactorWindow(ByVal RelationshipKey As String, ByVal Description As String)
            If myfrmReactorProcessOpen And _CurrentlyClearingQueue And Not (myfrmReactorProcessTreeNode Is Nothing) Then

                myfrmReactorRelationshipTreeNode = myfrmReactorProcessTreeNode.Nodes.Add(RelationshipKey)
                myfrmReactorRelationshipTreeNode.Nodes.Add(Description)
                myfrmReactorProcess.lblCount.Text = HandleCollection.Count.ToString
                myfrmReactorProcess.Refresh()
                System.Windows.Forms.Application.DoEvents()

                Dim x As Integer = myfrmReactorProcess.lstWaiting.Items.Count
                Dim mycount As Integer = HandleCollection.Count

            End If
        End Sub

        ''' <summary>
        ''' Called from Add during a pass, so the handle appears under the relationship being run at
        ''' that moment; the description is looked up only when it will be shown.
        ''' </summary>
        Sub AddChildLevelInfoOnReactorWindow(ByVal NodeInfo As String)
            If myfrmReactorProcessOpen And _CurrentlyClearingQueue And Not (myfrmReactorRelationshipTreeNode Is Nothing) Then
                NodeInfo = NodeInfo & "-" & Global_Relationship.HandleToReadableDescription(NodeInfo)
                myfrmReactorRelationshipTreeNode.Nodes.Add(NodeInfo)
                myfrmReactorProcess.lblCount.Text = HandleCollection.Count.ToString
                myfrmReactorProcess.Refresh()
                System.Windows.Forms.Application.DoEvents()

                Dim x As Integer = myfrmReactorProcess.lstWaiting.Items.Count
                Dim mycount As Integer = HandleCollection.Count

            End If
        End Sub

        Private Sub CheckForCircularReference(ByVal StartHandle As String, ByVal EndHandle As String)

        End Sub
    End Class

End Module
