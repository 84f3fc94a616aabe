Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices.Application

Partial Module Global_Relationship
    ''' <summary>
    ''' Holds handles of changed objects waiting for their stored relationships to be re-applied,
    ''' plus a separate queue of erased handles whose relationships are removed. Each queue holds a
    ''' handle at most once.
    ''' </summary>
    Public Class ReactorQueue

        ''' <summary>
        ''' Pending handles as strings, first in first out. Add skips a handle already queued, so an
        ''' object changed many times before a pass is processed once.
        ''' </summary>
        Private HandleCollection As New System.Collections.Queue
        ''' <summary>
        ''' True from the start of the circular check until a ProcessQueue pass ends. Updating
        ''' targets fires modify and close events that call back into this queue, and this flag
        ''' turns those calls away.
        ''' </summary>
        Private _CurrentlyClearingQueue As Boolean
        ''' <summary>
        ''' Handle being processed now. Add records it as the reference side of any handle queued
        ''' during the pass.
        ''' </summary>
        Private _CurrentlyClearingQueueHandle As String
        ''' <summary>
        ''' Returns true if the queue is currently being processed via a callback
        ''' </summary>
        Public ReadOnly Property CurrentlyClearingQueue() As Boolean
            Get
                Return _CurrentlyClearingQueue
            End Get
        End Property

        ''' <summary>
        ''' Erased handles. Each auto or manual run drains this queue before HandleCollection.
        ''' </summary>
        Private DeleteHandleCollection As New System.Collections.Queue
        Private _CurrentlyClearingDeleteQueue As Boolean
        Private _CurrentlyClearingDeleteQueueHandle As String


        ''' <summary>
        ''' Progress-window nodes for the current top-level handle and its current relationship.
        ''' Both are reset to Nothing after every pass, so later child entries are never hung under
        ''' a finished one.
        ''' </summary>
        Private myfrmReactorProcessTreeNode As System.Windows.Forms.TreeNode
        Private myfrmReactorRelationshipTreeNode As System.Windows.Forms.TreeNode

        ''' <summary>
        ''' Objects added to HandleCollection while processing the HandleCollection
        ''' </summary>        
        Private ItemsAddedWhileClearingQueue As New ArrayList

        ''' <summary>
        ''' When set, AutoProcessQueue returns at once and queued handles wait. ManualProcessQueue
        ''' does not look at this flag.
        ''' </summary>
        Public SuspendClearQueue As Boolean
        ''' <summary>
        ''' When set, Add and AddDeleted drop handles outright rather than holding them for later.
        ''' </summary>
        Public SuspendAddQueue As Boolean
        ''' <summary>
        ''' Object Handle in Relationship- in DB is backwards - uses handle as index-contains connector relationships
        ''' </summary>
        Public Structure RelationshipConnection
            ''' <summary>
            ''' Handle that was being processed when Update was queued.
            ''' </summary>
            Public Reference As String
            Public Update As String
        End Structure
        ''' <summary>
        ''' Keyed by "reference-update", for example "1F4-20A". The Contains check keeps one entry
        ''' per pair.
        ''' </summary>
        Private RelationshipConnections As New Microsoft.VisualBasic.Collection

        ''' <summary>
        ''' Gets how many items are in the queue
        ''' </summary>        
        Public ReadOnly Property Count() As Integer
            Get
                Return HandleCollection.Count
            End Get
        End Property

        ''' <summary>
        ''' Tests if the string is already in the queue
        ''' </summary>
        ''' <param name="DbObjectHandle">a handle</param>        
        Public Function Contains(ByVal DbObjectHandle As String) As Boolean
            ' Queue.Contains compares strings exactly, so a handle only matches when formatted the
            ' same way, as Handle.ToString gives it.
            Return HandleCollection.Contains(DbObjectHandle)
        End Function

        ''' <summary>
        ''' Adds a handle -as a string  to the queue
        ''' </summary>
        ''' <param name="DbObjectHandle">a handle</param>        
        Public Sub Add(ByVal DbObjectHandle As String)
            ' A handle dropped here is not remembered anywhere; its relationships are not
            ' re-applied unless it is queued again.
            If SuspendAddQueue Then
                ddebug(11, String.Format("ReactorQueue.add - NOT Added - adding is suspended: {0}", HandleCollection.Count.ToString))
                Exit Sub
            End If

            ' Put an object on the queue
            If Not HandleCollection.Contains(DbObjectHandle) Then
                HandleCollection.Enqueue(DbObjectHandle)
                ddebug(11, String.Format("ReactorQueue.add - added item to list. List Length : {0} : {1}", HandleCollection.Count.ToString, DbObjectHandle))
                ' A handle queued during a pass is a dependent changed by the relationship being
                ' run. It is shown under that relationship and kept in
                ' ItemsAddedWhileClearingQueue, which decides later whether its ceUpdate entries
                ' run.
                If _CurrentlyClearingQueue Then
                    ddebug(11, String.Format("ReactorQueue.add - added to 'in queue' list "))
                    AddChildLevelInfoOnReactorWindow(DbObjectHandle)
                    ItemsAddedWhileClearingQueue.Add(DbObjectHandle)

                    Dim myrelationshipConnectionkey As String
                    myrelationshipConnectionkey = _CurrentlyClearingQueueHandle & "-" & DbObjectHandle
                    If Not RelationshipConnections.Contains(myrelationshipConnectionkey) Then
                        Dim myRelationshipConnection As New RelationshipConnection
                        myRelationshipConnection.Reference = _CurrentlyClearingQueueHandle
                        myRelationshipConnection.Update = DbObjectHandle
                        RelationshipConnections.Add(myRelationshipConnection, myrelationshipConnectionkey)
                    Else
                    End If
                End If

                ' The window calls pump messages with DoEvents, so this can run inside a database
                ' event while other UI input is handled.
                AddUnprocessedToReactorWindow(DbObjectHandle)
            Else
                ddebug(11, String.Format("ReactorQueue.add  - object already in list List Length : {0} : {1}", HandleCollection.Count.ToString, DbObjectHandle))
                'do nothing- the element is already in the queue- can't add it twice
            End If

        End Sub

        ''' <summary>
        ''' The closing object's handle is passed through, so that one handle is processed in closed
        ''' mode. Erased handles go first, so relationships of deleted objects are removed before
        ''' updates run.
        ''' </summary>
        Public Sub AutoProcessQueue(ClosedObjectHandle As String)

            If SuspendClearQueue Then
                ddebug(11, "ReactorQueue.AutoProcessQueue auto process suspended - exiting")

                Exit Sub
            End If

            ' Returns without opening the database, since this runs on every command end and idle
            ' event.
            If HandleCollection.Count = 0 And DeleteHandleCollection.Count = 0 Then
                ddebug(11, "ReactorQueue.AutoProcessQueue reactor queue(s) count 0 - exiting")
                Exit Sub
            End If

            ProcessDeleteQueue(ClosedObjectHandle)
            ProcessQueue(ClosedObjectHandle)
        End Sub

        ''' <summary>
        ''' Passes "" so no queued handle counts as the closed object.
        ''' </summary>
        Public Sub ManualProcessQueue()
            If HandleCollection.Count = 0 And DeleteHandleCollection.Count = 0 Then
                ddebug(11, "ReactorQueue.ManualProcessQueue reactor queue count 0 - exiting")
                Exit Sub
            End If

            ProcessDeleteQueue("")
            ProcessQueue("")
        End Sub

        ''' <summary>
        ''' Removes all items from the queue and then updates all relationship connectors to those items
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub ProcessQueue(ClosedObjectHandle As String)

            ' Handles whose update returned False. They are put back only after the loop, so the
            ' While cannot spin on a handle that keeps failing.
            Dim errqueue As New System.Collections.Queue ' we collect errors in a temporary error

            ' UpdateTarget changes objects whose events call AutoProcessQueue again. Those calls
            ' return here, and the handles they queued are drained by the loop already running.
            If _CurrentlyClearingQueue Then
                ddebug(11, "ReactorQueue.ProcessQueue was started- but leaving because _CurrentlyClearingQueue ")
                Exit Sub
            End If
            ddebug(11, "B--------------------------------------------------------------------------------------------")
            ddebug(11, "B--------------------------------------------------------------------------------------------")
            ddebug(11, "ReactorQueue.ProcessQueue clear of queue started")
            _CurrentlyClearingQueue = True
            Try

            ' On a circular result the whole pass is abandoned and the queued handles are dropped
            ' without being updated, so the next event does not meet the same loop again.
            If CheckForCircular() Then
                ddebug(11, "ReactorQueue.ProcessQueue circular reference found - aborting")
                HandleCollection.Clear()
                Exit Sub
            End If

            ItemsAddedWhileClearingQueue.Clear()

            ' Count is read again on every iteration. Handles that Add enqueues during the pass
            ' are drained too, so a chain A to B to C finishes in one pass.
            While HandleCollection.Count > 0
                ' there is something in the queue

                Dim strHand As String
                strHand = HandleCollection.Dequeue
                _CurrentlyClearingQueueHandle = strHand
                AddTopLevelOnReactorWindow(strHand)

                ddebug(11, String.Format("ReactorQueue.ProcessQueue - Processing an item ({0} items) (Handle {1})", HandleCollection.Count, strHand))
                ' The object whose close started this run gets bIsObjectClosed True. If it has
                ' ceUpdate entries and was not queued during this pass, the update returns False,
                ' and the handle is retried on a later event.
                If strHand = ClosedObjectHandle Then
                    If UpdateRelationshipsForAnEntity(strHand, True) Then
                        ddebug(11, String.Format("ReactorQueue.ProcessQueue - Removed Item from queue ({0} items) (Handle {1})", HandleCollection.Count, strHand))
                    Else
                        ddebug(11, String.Format("ReactorQueue.ProcessQueue - Skipping this Item from queue ({0} items) (Handle {1})", HandleCollection.Count, strHand))
                        errqueue.Enqueue(strHand)
                    End If

                Else
                    If UpdateRelationshipsForAnEntity(strHand, False) Then
                        ddebug(11, String.Format("ReactorQueue.ProcessQueue - Removed Item from queue ({0} items) (Handle {1})", HandleCollection.Count, strHand))
                    Else
                        ddebug(11, String.Format("ReactorQueue.ProcessQueue - Skipping this Item from queue ({0} items) (Handle {1})", HandleCollection.Count, strHand))
                        errqueue.Enqueue(strHand)
                    End If

                End If


            End While
            Finally
            ' Failed handles go back to the end of the queue and are shown as waiting again.
            While errqueue.Count > 0
                Dim mystr As String
                mystr = errqueue.Dequeue
                HandleCollection.Enqueue(mystr)
                AddUnprocessedToReactorWindow(mystr)
            End While

            ddebug(11, "ReactorQueue.ProcessQueue exiting")
            ddebug(11, "E--------------------------------------------------------------------------------------------")
            ddebug(11, "E--------------------------------------------------------------------------------------------")
            _CurrentlyClearingQueue = False
            ItemsAddedWhileClearingQueue.Clear()

            ' Cleared so tree entries of the next pass start fresh.
            myfrmReactorProcessTreeNode = Nothing
            myfrmReactorRelationshipTreeNode = Nothing
            End Try

            Exit Sub

        End Sub

        ''' <summary>
        ''' Returns True when the links form a loop. Starting from the queued handles, it follows
        ''' UpdateItems of each handle's ceReference relationships breadth-first, visiting each
        ''' handle once, and returns True at the first updated handle that leads back, through the
        ''' links read so far, to the handle updating it. With queue [A], A updating B and B
        ''' updating A, the result is True. Two queued handles updating the same C return False.
        ''' </summary>
        Private Function CheckForCircular() As Boolean
            'checks for circular reference
            'returns true if a circular reference is found/ in otherwords, true means there is an error, false means a circular reference was not found

            ' FIRST BUILD a list of all of the items that will be checked for updates- that way we can check for circular references before we update
            Dim myFullCheckList As New ArrayList
            ' The list grows inside the loop and the While re-reads Count, so appended handles are
            ' visited too. It ends because each handle is appended once and the drawing has
            ' finitely many handles.
            myFullCheckList.AddRange(HandleCollection.ToArray)
            Dim Edges As New ArrayList

            Dim myRelationship As ceRelationShip
            Dim myRelationshipListBuffer As ResultBuffer
            Dim i As Integer = 0
            Dim myArrayIndex As Integer = 0
            While Not i > myFullCheckList.Count - 1
                'first lets read in any references to this object
                Dim strHand As String

                strHand = myFullCheckList(i)
                Dim myRelationshipStringToAdd As String

                Dim oLocalDb As Database = HostApplicationServices.WorkingDatabase
                ' Each handle reads inside its own read-only transaction.
                Dim Trans As Transaction = oLocalDb.TransactionManager.StartTransaction

                Dim NOD As DBDictionary = Nothing
                Dim DICT As DBDictionary
                Dim oXr As Xrecord
                myRelationshipListBuffer = Nothing
                Try
                    NOD = DirectCast(Trans.GetObject(oLocalDb.NamedObjectsDictionaryId, OpenMode.ForRead), DBDictionary)
                    ddebug(13, "    CheckForCircular  - reading references")
                    ' A missing ceReference dictionary or a missing entry for this handle makes
                    ' GetAt throw. The exception is swallowed, the buffer stays Nothing, and the
                    ' handle adds no dependents.
                    DICT = DirectCast(Trans.GetObject(NOD.GetAt("ceReference"), OpenMode.ForRead), DBDictionary)
                    oXr = DirectCast(Trans.GetObject(DICT.GetAt(strHand), OpenMode.ForRead), Xrecord)
                    myRelationshipListBuffer = oXr.Data
                    ddebug(13, "    CheckForCircular  - Done reading references")
                    Trans.Commit()
                    ddebug(13, "    CheckForCircular  - commit completed")

                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Finally
                    ddebug(13, "    CheckForCircular  - begin dispose")

                    Trans.Dispose()
                    NOD.Dispose()
                    ddebug(11, "    CheckForCircular  - end dispose")

                End Try

                If Not myRelationshipListBuffer Is Nothing Then


                    Dim AllItemsToBeUpdated() As String
                    ' Upper bound plus one is the number of relationship keys; for example, 3 keys
                    ' give an upper bound of 2.
                    ddebug(11, String.Format("    CheckForCircular  - found {0} relationships on ce_reference ({1} handle) )", ((myRelationshipListBuffer.AsArray.GetUpperBound(0) + 1).ToString), strHand))

                    For myArrayIndex = 0 To myRelationshipListBuffer.AsArray.GetUpperBound(0)
                        myRelationshipStringToAdd = myRelationshipListBuffer.AsArray(myArrayIndex).Value
                        Try

                            ddebug(13, String.Format("    CheckForCircular  - creating relationship"))

                            ' Only AutoCAD runtime exceptions from parsing or reading a
                            ' relationship are caught here.
                            myRelationship = New ceRelationShip(myRelationshipStringToAdd)
                            ddebug(13, String.Format("    CheckForCircular  - adding items for relationship ({0} handle) (key {1})", strHand, myRelationshipStringToAdd))
                            AllItemsToBeUpdated = myRelationship.UpdateItems

                            If Not AllItemsToBeUpdated Is Nothing Then
                                'add only handles that are NOT in the list

                                For jj = 0 To UBound(AllItemsToBeUpdated)
                                    If PathExists(Edges, AllItemsToBeUpdated(jj), strHand) Then
                                        ' the item leads back to this handle
                                        'circular reference- Cancelling
                                        Return True '  CIRCULAR REFERENCE FOUND
                                    Else
                                        'add latest item
                                        Edges.Add(New String() {strHand, AllItemsToBeUpdated(jj)})
                                        If myFullCheckList.IndexOf(AllItemsToBeUpdated(jj)) < 0 Then myFullCheckList.Add(AllItemsToBeUpdated(jj))

                                    End If
                                Next
                            End If

                        Catch ex As Autodesk.AutoCAD.Runtime.Exception

                            ddebug(1, "UpdateRelationshipsForAnEntity - ref 1 exception ", ex)
                        End Try
                    Next
                End If
                i = i + 1

            End While
            Return False ' no circular reference found
        End Function

        Private Function PathExists(ByVal Edges As ArrayList, ByVal FromHandle As String, ByVal ToHandle As String) As Boolean
            Dim Visited As New ArrayList
            Dim Pending As New System.Collections.Queue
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
        ''' For one object it reads all relationships. Determines the source and destination of the relationship. Calls the .Update method for that relationship
        ''' </summary>
        ''' <param name="strHand">strHand - an autocad handle as a string</param>
        ''' <param name="bIsObjectClosed">bIsObjectClosed - A boolean which denotes whether you can open the object for write or not</param>
        ''' <returns>it returns true if the the update is successfully, false if it was not able to update. Returning true means the CAD object should be updated and the relationship cleared.</returns>
        ''' <remarks></remarks>
        Private Function UpdateRelationshipsForAnEntity(ByVal strHand As String, ByVal bIsObjectClosed As Boolean) As Boolean
            'update all   "reference" objects changed (such as a parcel changed- update all point labels in the parcel
            '  (particular point updated- update point label for just that point).
            Dim myRelationshipListBufferUpdate As ResultBuffer
            Dim myRelationshipListBufferReference As ResultBuffer
            ddebug(11, "")
            ddebug(11, "")
            ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - Start ({0} strHand) ", strHand))
            ' With events suspended the handle counts as done. It leaves the queue without any
            ' relationship being run.
            If SuspendEvent Then
                ddebug(11, "    UpdateRelationshipsForAnEntity  - Exiting - suspended  ")

                Return True
            End If

            Dim myRelationshipStringToAdd As String
            Dim myRelationship As ceRelationShip
            Dim i As Integer
            Dim myBooleanIsObjectModified As Boolean
            Dim myBooleanWasObjectAddedAfterQueue As Boolean
            Dim myBooleanIsSuccessful As Boolean = True
            ' True when strHand was not queued during this pass, that is, it came from an outside
            ' change. Only then are its ceUpdate relationships run. Dependents queued mid-pass run
            ' just their ceReference entries.
            If Not ItemsAddedWhileClearingQueue.Contains(strHand) Then
                myBooleanWasObjectAddedAfterQueue = True
            Else
                myBooleanWasObjectAddedAfterQueue = False
            End If
            Dim oLocalDb As Database = HostApplicationServices.WorkingDatabase
            Dim Trans As Transaction = oLocalDb.TransactionManager.StartTransaction

            Dim NOD As DBDictionary = Nothing
            Dim DICT As DBDictionary
            Dim oXr As Xrecord
            ' A missing ceUpdate dictionary or entry throws and is swallowed, leaving the update
            ' buffer Nothing.
            Try
                NOD = DirectCast(Trans.GetObject(oLocalDb.NamedObjectsDictionaryId, OpenMode.ForRead), DBDictionary)
                If myBooleanWasObjectAddedAfterQueue Then
                    ddebug(11, "    UpdateRelationshipsForAnEntity  - reading updates")
                    DICT = DirectCast(Trans.GetObject(NOD.GetAt("ceUpdate"), OpenMode.ForRead), DBDictionary)
                    oXr = DirectCast(Trans.GetObject(DICT.GetAt(strHand), OpenMode.ForRead), Xrecord)
                    myRelationshipListBufferUpdate = oXr.Data
                    ddebug(11, "    UpdateRelationshipsForAnEntity  - finished reading updates")

                End If
            Catch

            End Try


            ' Both lookups share one read-only transaction. Nothing was opened for write, so
            ' whether it is committed or disposed the drawing is unchanged.
            Try
                ddebug(11, "    UpdateRelationshipsForAnEntity  - reading references")
                DICT = DirectCast(Trans.GetObject(NOD.GetAt("ceReference"), OpenMode.ForRead), DBDictionary)
                oXr = DirectCast(Trans.GetObject(DICT.GetAt(strHand), OpenMode.ForRead), Xrecord)
                myRelationshipListBufferReference = oXr.Data
                ddebug(11, "    UpdateRelationshipsForAnEntity  - Done reading references")
                Trans.Commit()
                ddebug(11, "    UpdateRelationshipsForAnEntity  - commit completed")

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Finally
                ddebug(11, "    UpdateRelationshipsForAnEntity  - begin dispose")

                Trans.Dispose()
                NOD.Dispose()
                ddebug(11, "    UpdateRelationshipsForAnEntity  - end dispose")

            End Try

            If myBooleanWasObjectAddedAfterQueue Then
                ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - reading ceUpdate ({0} handle) ", strHand))
                If Not myRelationshipListBufferUpdate Is Nothing Then

                    ' The object that just closed does not get its ceUpdate targets run now.
                    ' Returning False re-queues it, yet its ceReference entries below still run in
                    ' this call.
                    If bIsObjectClosed Then
                        ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - object has just been  closed, exiting ({0} handle) )", strHand))

                        myBooleanIsSuccessful = False
                    Else
                        ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - found {0} relationships on ce_update ({1} handle) )", ((myRelationshipListBufferUpdate.AsArray.GetUpperBound(0) + 1).ToString), strHand))
                        Dim myOldSuspendEventValue As Boolean
                        myOldSuspendEventValue = SuspendEvent
                        ' Raised so the changes UpdateTarget makes to ceUpdate targets are ignored
                        ' by the callbacks instead of queued. The bare Catch in the loop keeps the
                        ' restore below reachable.
                        SuspendEvent = True
                        For i = 0 To myRelationshipListBufferUpdate.AsArray.GetUpperBound(0)
                            myRelationshipStringToAdd = myRelationshipListBufferUpdate.AsArray(i).Value
                            Try
                                myRelationship = New ceRelationShip(myRelationshipStringToAdd)
                                AddReactorInfoOnReactorWindow("Update-" & myRelationshipStringToAdd, myRelationship.ToString)
                                ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - upd 1 updating a relationship ({0} handle) (key {1})", strHand, myRelationshipStringToAdd))
                                myRelationship.UpdateTarget()
                            Catch ex As System.Exception
                                ddebug(1, String.Format("UpdateRelationshipsForAnEntity - upd 1 exception ({0} handle) (key {1})", strHand, myRelationshipStringToAdd), ex)
                            End Try
                        Next
                        SuspendEvent = myOldSuspendEventValue
                    End If

                End If


            End If ' was object added earlier in a loop

            ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - reading ceReference  ({0} handle) )", strHand))
            ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - done reading  ({0} handle) )", strHand))


            ' Events are not suspended here. Every target changed by UpdateTarget is queued
            ' through callback_ObjectModified and processed later in this same pass, which is how
            ' a change spreads along a chain.
            If Not myRelationshipListBufferReference Is Nothing Then
                ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - found {0} relationships on ce_reference ({1} handle) )", ((myRelationshipListBufferReference.AsArray.GetUpperBound(0) + 1).ToString), strHand))
                For i = 0 To myRelationshipListBufferReference.AsArray.GetUpperBound(0)
                    myRelationshipStringToAdd = myRelationshipListBufferReference.AsArray(i).Value

                    ' Two loops: keys containing "slope" run only after every other key of this
                    ' handle. Keys [K1 with "slope", K2] run as K2 then K1. The match is
                    ' case-sensitive.
                    If Not myRelationshipStringToAdd.Contains("slope") Then
                        Try
                            myRelationship = New ceRelationShip(myRelationshipStringToAdd)
                            AddReactorInfoOnReactorWindow("Reference-" & myRelationshipStringToAdd, myRelationship.ToString)
                            ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - ref 1 updating a relationship ({0} handle) (key {1})", strHand, myRelationshipStringToAdd))
                            myRelationship.UpdateTarget()

                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            ddebug(1, "UpdateRelationshipsForAnEntity - ref 1 exception ", ex)
                        End Try
                    End If

                Next
                For i = 0 To myRelationshipListBufferReference.AsArray.GetUpperBound(0)
                    myRelationshipStringToAdd = myRelationshipListBufferReference.AsArray(i).Value

                    If myRelationshipStringToAdd.Contains("slope") Then
                        Try
                            myRelationship = New ceRelationShip(myRelationshipStringToAdd)
                            AddReactorInfoOnReactorWindow("Reference-" & myRelationshipStringToAdd, myRelationship.ToString)

                            ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - ref 2 updating a relationship ({0} handle) (key {1})", strHand, myRelationshipStringToAdd))
                            myRelationship.UpdateTarget()

                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            ddebug(1, "UpdateRelationshipsForAnEntity - ref 2 exception ", ex)

                        End Try
                    End If
                Next

            End If
            ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - Done Working ({0} handle) )", strHand))
            ddebug(11, "")
            ddebug(11, "")
            ' False only in the closed-object case above; every other path returns True even when
            ' single relationships threw.
            Return myBooleanIsSuccessful ' true is returned (success if the object can be updated)- false is returned if the object cannot be updated and the update should try again
        End Function

#Region "Delete Reactors"
        ''' <summary>
        ''' Adds a handle -as a string  to the delete queue
        ''' </summary>
        ''' <param name="DbObjectHandle">a handle</param>
        Public Sub AddDeleted(ByVal DbObjectHandle As String)
            If SuspendAddQueue Then
                ddebug(11, String.Format("ReactorQueue.AddDeleted - NOT Added - adding is suspended: {0}", DeleteHandleCollection.Count.ToString))
                Exit Sub
            End If
            ' Erasures reported while the delete queue is draining are dropped, not queued.
            If _CurrentlyClearingDeleteQueue Then
                ddebug(11, String.Format("ReactorQueue.AddDeleted - NOT Added - we are updating reactors: {0}", DeleteHandleCollection.Count.ToString))
                Exit Sub
            End If

            If Not DeleteHandleCollection.Contains(DbObjectHandle) Then
                DeleteHandleCollection.Enqueue(DbObjectHandle)
                ddebug(11, String.Format("ReactorQueue.AddDeleted - added item to list. List Length : {0} : {1}", DeleteHandleCollection.Count.ToString, DbObjectHandle))

                AddUnprocessedToReactorWindow(DbObjectHandle)
            Else
                ddebug(11, String.Format("ReactorQueue.AddDeleted  - object already in list List Length : {0} : {1}", DeleteHandleCollection.Count.ToString, DbObjectHandle))
                'do nothing- the element is already in the queue- can't add it twice
            End If

        End Sub

        ''' <summary>
        ''' Removes all items from the delete queue and then deletes all relationship connectors to those items
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub ProcessDeleteQueue(ClosedObjectHandle As String)
            Dim errqueue As New System.Collections.Queue ' we collect errors in a temporary error

            ' A delete pass also refuses to start while an update pass is running. The handles
            ' wait for the next event.
            If _CurrentlyClearingQueue Then
                ddebug(11, "ReactorQueue.ProcessDeleteQueue was started- but leaving because _CurrentlyClearingQueue ")
                Exit Sub
            End If
            If _CurrentlyClearingDeleteQueue Then
                ddebug(11, "ReactorQueue.ProcessDeleteQueue was started- but leaving because _CurrentlyClearingDeleteQueue ")
                Exit Sub
            End If

            ddebug(11, "......................................................")
            ddebug(11, "ReactorQueue.ProcessDeleteQueue clear of queue started")
            _CurrentlyClearingDeleteQueue = True


            While DeleteHandleCollection.Count > 0
                ' there is something in the queue

                Dim strHand As String
                strHand = DeleteHandleCollection.Dequeue
                _CurrentlyClearingDeleteQueueHandle = strHand
                AddTopLevelOnReactorWindow(strHand)

                ddebug(11, String.Format("ReactorQueue.ProcessDeleteQueue - Processing an item ({0} items) (Handle {1})", DeleteHandleCollection.Count, strHand))
                ' Both branches make the same call; DeleteAllRelationshipsForAnEntity takes no
                ' closed flag.
                If strHand = ClosedObjectHandle Then
                    If DeleteAllRelationshipsForAnEntity(strHand) Then
                        ddebug(11, String.Format("ReactorQueue.ProcessDeleteQueue - Removed Item from queue ({0} items) (Handle {1})", DeleteHandleCollection.Count, strHand))
                    Else
                        ddebug(11, String.Format("ReactorQueue.ProcessDeleteQueue - Skipping this Item from queue ({0} items) (Handle {1})", DeleteHandleCollection.Count, strHand))
                        errqueue.Enqueue(strHand)
                    End If

                Else
                    If DeleteAllRelationshipsForAnEntity(strHand) Then
                        ddebug(11, String.Format("ReactorQueue.ProcessDeleteQueue - Removed Item from queue ({0} items) (Handle {1})", HandleCollection.Count, strHand))
                    Else
                        ddebug(11, String.Format("ReactorQueue.ProcessDeleteQueue - Skipping this Item from queue ({0} items) (Handle {1})", HandleCollection.Count, strHand))
                        errqueue.Enqueue(strHand)
                    End If

                End If


            End While

            ' DeleteAllRelationshipsForAnEntity always returns True, so nothing reaches errqueue
            ' from the calls above.
            While errqueue.Count > 0
                Dim mystr As String
                mystr = errqueue.Dequeue
                DeleteHandleCollection.Enqueue(mystr)
                AddUnprocessedToReactorWindow(mystr)
            End While

            ddebug(11, "ReactorQueue.ProcessDeleteQueue exiting")
            ddebug(11, "......................................................")
            _CurrentlyClearingDeleteQueue = False
            ' This list is shared with ProcessQueue and is cleared after a delete pass as well.
            ItemsAddedWhileClearingQueue.Clear()

            myfrmReactorProcessTreeNode = Nothing
            myfrmReactorRelationshipTreeNode = Nothing

            Exit Sub

        End Sub

        ''' <summary>
        ''' Deletes all relationships of an item that has been erased
        ''' </summary>
        ''' <param name="strHand">a string containing a handle to an item to be deleted</param>
        ''' <returns>it returns true if the item was processed and can be removed from the queue. Always returns true.</returns>
        ''' <remarks></remarks>
        Private Function DeleteAllRelationshipsForAnEntity(ByVal strHand As String) As Boolean
            Dim myRelationshipListBufferUpdate As ResultBuffer
            Dim myRelationshipListBufferReference As ResultBuffer

            ddebug(11, String.Format("    DeleteAllRelationshipsForAnEntity  - Start ({0} strHand) ", strHand))

            ' With events suspended the handle leaves the queue and its relationships stay in the
            ' drawing.
            If SuspendEvent Then
                ddebug(11, "    DeleteAllRelationshipsForAnEntity  - Exiting - suspended  ")

                Return True
            End If

            Dim myRelationshipStringToAdd As String
            Dim myRelationship As ceRelationShip
            Dim i As Integer


            Dim oLocalDb As Database = HostApplicationServices.WorkingDatabase
            Dim Trans As Transaction = oLocalDb.TransactionManager.StartTransaction

            Dim NOD As DBDictionary = Nothing
            Dim DICT As DBDictionary
            Dim oXr As Xrecord
            ' Unlike the update path, ceUpdate is always read, so relationships on both sides of
            ' the erased handle are deleted.
            Try
                NOD = DirectCast(Trans.GetObject(oLocalDb.NamedObjectsDictionaryId, OpenMode.ForRead), DBDictionary)
                ddebug(11, "    DeleteAllRelationshipsForAnEntity  - reading updates")
                DICT = DirectCast(Trans.GetObject(NOD.GetAt("ceUpdate"), OpenMode.ForRead), DBDictionary)
                oXr = DirectCast(Trans.GetObject(DICT.GetAt(strHand), OpenMode.ForRead), Xrecord)
                myRelationshipListBufferUpdate = oXr.Data
                ddebug(11, "    DeleteAllRelationshipsForAnEntity  - finished reading updates")
            Catch

            End Try

            Try
                ddebug(11, "    DeleteAllRelationshipsForAnEntity  - reading references")
                DICT = DirectCast(Trans.GetObject(NOD.GetAt("ceReference"), OpenMode.ForRead), DBDictionary)
                oXr = DirectCast(Trans.GetObject(DICT.GetAt(strHand), OpenMode.ForRead), Xrecord)
                myRelationshipListBufferReference = oXr.Data
                ddebug(11, "    DeleteAllRelationshipsForAnEntity  - Done reading references")
                Trans.Commit()
                ddebug(11, "    DeleteAllRelationshipsForAnEntity  - commit completed")

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Finally
                ddebug(11, "    DeleteAllRelationshipsForAnEntity  - begin dispose")

                Trans.Dispose()
                NOD.Dispose()
                ddebug(11, "    DeleteAllRelationshipsForAnEntity  - end dispose")

            End Try

            ddebug(11, String.Format("    DeleteAllRelationshipsForAnEntity  - reading ceUpdate ({0} handle) ", strHand))
            If Not myRelationshipListBufferUpdate Is Nothing Then

                ddebug(11, String.Format("    DeleteAllRelationshipsForAnEntity  - found {0} relationships on ce_update ({1} handle) )", ((myRelationshipListBufferUpdate.AsArray.GetUpperBound(0) + 1).ToString), strHand))
                For i = 0 To myRelationshipListBufferUpdate.AsArray.GetUpperBound(0)
                    myRelationshipStringToAdd = myRelationshipListBufferUpdate.AsArray(i).Value
                    ' Any exception from one relationship is swallowed so the remaining ones are
                    ' still deleted.
                    Try

                        myRelationship = New ceRelationShip(myRelationshipStringToAdd)
                        AddReactorInfoOnReactorWindow("Delete-" & myRelationshipStringToAdd, myRelationship.ToString)

                        ddebug(11, String.Format("    DeleteAllRelationshipsForAnEntity  - deleting upd relationship ({0} handle) (key {1})", strHand, myRelationshipStringToAdd))
                        myRelationship.Delete()
                    Catch

                    End Try
                Next
            End If

            ddebug(11, String.Format("    DeleteAllRelationshipsForAnEntity  - reading ceReference  ({0} handle) )", strHand))
            ddebug(11, String.Format("    DeleteAllRelationshipsForAnEntity  - done reading  ({0} handle) )", strHand))
            If Not myRelationshipListBufferReference Is Nothing Then

                ddebug(11, String.Format("    DeleteAllRelationshipsForAnEntity  - found {0} relationships on ce_reference ({1} handle) )", ((myRelationshipListBufferReference.AsArray.GetUpperBound(0) + 1).ToString), strHand))
                For i = 0 To myRelationshipListBufferReference.AsArray.GetUpperBound(0)
                    myRelationshipStringToAdd = myRelationshipListBufferReference.AsArray(i).Value
                    Try
                        myRelationship = New ceRelationShip(myRelationshipStringToAdd)
                        AddReactorInfoOnReactorWindow("Delete-" & myRelationshipStringToAdd, myRelationship.ToString)
                        ddebug(11, String.Format("    DeleteAllRelationshipsForAnEntity  - deleting ref relationship ({0} handle) (key {1})", strHand, myRelationshipStringToAdd))
                        myRelationship.Delete()

                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        ddebug(1, "DeleteAllRelationshipsForAnEntity - ref 1 exception ", ex)
                    End Try

                Next

            End If
            ddebug(11, String.Format("    DeleteAllRelationshipsForAnEntity  - Done Working ({0} handle) )", strHand))

            ' Always True, so an erased handle is never retried.
            Return True ' true is returned (success if the object can be updated)- false is returned if the object cannot be updated and the update should try again
        End Function
#End Region

#Region " ReactorQueue - Reactor Window"

        ''' <summary>
        ''' Shows a form that displays the progress of the update of relationships
        ''' </summary>
        ''' <remarks>
        ''' The window is shown modeless and it asynchrounsly updates every time a key is added
        '''          to the queue or something else happens on this class
        ''' </remarks>
        Public Sub ShowfrmReactorProcess()
            ' Each call creates a new form and replaces the previous reference.
            myfrmReactorProcess = New frmReactorProcess
            myfrmReactorProcessOpen = True
            ShowModelessDialog(myfrmReactorProcess)

        End Sub

        ''' <summary>
        ''' Adds a handle/relationship key to the Unprocessed items listbox- does not check for errors- checking is rough, AS IS
        ''' </summary>
        ''' <param name="HandleToAdd">a string that contains a handle of an item to add</param>
        ''' <remarks></remarks>
        Public Sub AddUnprocessedToReactorWindow(ByVal HandleToAdd As String)
            ' Stored as "handle-description", for example "2A3-CogoPoint :12".
            ' AddTopLevelOnReactorWindow builds the same text so its Contains and Remove can match
            ' this entry.
            HandleToAdd = HandleToAdd & "-" & HandleToReadableDescription(HandleToAdd)
            If myfrmReactorProcessOpen Then
                myfrmReactorProcess.lstWaiting.Items.Add(HandleToAdd)
                myfrmReactorProcess.lblCount.Text = HandleCollection.Count.ToString
                myfrmReactorProcess.Refresh()
                ' Pumps the message queue so the modeless window repaints during a pass; other
                ' pending UI messages are handled here too.
                System.Windows.Forms.Application.DoEvents()
                If Not myfrmReactorProcess.lstWaiting.Items.Count = HandleCollection.Count Then
                    Dim myerror As String = "f"
                End If
            End If
        End Sub

        ''' <summary>
        ''' Adds a handle/relationship key to the Top Level item list box- does not check for errors- checking is rough, AS IS
        ''' </summary>
        ''' <param name="HandleToProcess">a string that contains a handle of an item to add</param>
        ''' <remarks></remarks>
        Public Sub AddTopLevelOnReactorWindow(ByVal HandleToProcess As String)
            HandleToProcess = HandleToProcess & "-" & HandleToReadableDescription(HandleToProcess)
            ' Only during an update pass. During a delete pass nothing is drawn and the handle
            ' stays in the waiting list.
            If myfrmReactorProcessOpen And _CurrentlyClearingQueue Then

                If myfrmReactorProcess.lstWaiting.Items.Contains(HandleToProcess) Then
                    myfrmReactorProcess.lstWaiting.Items.Remove(HandleToProcess)

                End If

                ' Becomes the parent for relationship entries added by
                ' AddReactorInfoOnReactorWindow.
                myfrmReactorProcessTreeNode = myfrmReactorProcess.treeProcessed.Nodes.Add(HandleToProcess)
                myfrmReactorProcess.lblCount.Text = HandleCollection.Count.ToString
                myfrmReactorProcess.Refresh()
                System.Windows.Forms.Application.DoEvents()
                If Not myfrmReactorProcess.lstWaiting.Items.Count = HandleCollection.Count Then
                    Dim myerror As String = "f"
                End If
            End If
        End Sub

        ''' <summary>
        ''' Adds a handle/relationship key to the Processed Item list box- Adds relationship data within that handle/relationship key to a subnode of the Handle/Relationship Top Level for the current handle- does not check for errors- checking is rough, AS IS
        ''' </summary>
        ''' <param name="RelationshipKey">relationship key</param>
        ''' <param name="Description">a description of the relationship</param>
        ''' <remarks></remarks>
        Public Sub AddReactorInfoOnReactorWindow(ByVal RelationshipKey As String, ByVal Description As String)
            ' Needs a top-level node. After a pass resets the nodes, nothing is shown until the
            ' next top-level handle.
            If myfrmReactorProcessOpen And _CurrentlyClearingQueue And Not myfrmReactorProcessTreeNode Is Nothing Then
                myfrmReactorRelationshipTreeNode = myfrmReactorProcessTreeNode.Nodes.Add(RelationshipKey)
                myfrmReactorRelationshipTreeNode.Nodes.Add(Description)
                myfrmReactorProcess.lblCount.Text = HandleCollection.Count.ToString
                myfrmReactorProcess.Refresh()
                System.Windows.Forms.Application.DoEvents()
                If Not myfrmReactorProcess.lstWaiting.Items.Count = HandleCollection.Count Then
                    Dim myerror As String = "f"
                End If
            End If
        End Sub

        ''' <summary>
        ''' Adds a subnode of the handle/relationship key to the Processed Item list box- under the relationship subnode. Does not check for errors- checking is rough, AS IS
        ''' </summary>
        ''' <param name="NodeInfo">Content of the node being added. This occurs a level below the reactor info. this handle does not need to have any special information</param>
        ''' <remarks></remarks>
        Public Sub AddChildLevelInfoOnReactorWindow(ByVal NodeInfo As String)

            ' Hangs under the latest relationship node, which is the relationship whose
            ' UpdateTarget caused the Add.
            If myfrmReactorProcessOpen And _CurrentlyClearingQueue And Not myfrmReactorRelationshipTreeNode Is Nothing Then
                NodeInfo = NodeInfo & "-" & HandleToReadableDescription(NodeInfo)
                Dim myLevel2Node As System.Windows.Forms.TreeNode
                myLevel2Node = myfrmReactorRelationshipTreeNode.Nodes.Add(NodeInfo)
                myfrmReactorProcess.lblCount.Text = HandleCollection.Count.ToString
                myfrmReactorProcess.Refresh()
                System.Windows.Forms.Application.DoEvents()
                If Not myfrmReactorProcess.lstWaiting.Items.Count = HandleCollection.Count Then
                    Dim myerror As String = "f"
                End If
            End If
        End Sub

        Private Sub CheckForCircularReference(StartHandle As String, EndHandle As String)
            ' at this moment this function is too ambiguous
        End Sub
#End Region
    End Class
End Module
