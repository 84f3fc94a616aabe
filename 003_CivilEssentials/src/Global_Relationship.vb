' Replays relationships stored as Xrecords under the "ceUpdate" and "ceReference" dictionaries of
' the named objects dictionary, for drawing objects that are modified or erased. Database events
' (ObjectModified, ObjectErased) push object handle strings into one shared ReactorQueue through
' Add or AddDeleted. Later events (ObjectClosed, command end, Lisp end, quiescent state) or a user
' call drain it, and AutoProcessQueue and ManualProcessQueue both run the delete queue before the
' update queue. Draining the update queue first checks the queued handles for a circular chain of
' reference relationships. It then builds a ceRelationShip from each stored key and calls
' UpdateTarget or Delete on it. The module-wide SuspendEvent flag silences every callback and is
' raised around the ceUpdate updates. An optional modeless form lists waiting handles and a tree
' of processed ones.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices


Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common


Module Global_Relationship

    ''' <summary>
    ''' When True, every callback returns at once, and UpdateRelationshipsForAnEntity and
    ''' DeleteAllRelationshipsForAnEntity return True without doing work, so a drained handle is
    ''' dropped rather than kept. UpdateRelationshipsForAnEntity raises it around its ceUpdate loop
    ''' and then restores the value it found.
    ''' </summary>
    Public SuspendEvent As Boolean
    Public frmDisplayReactors As Object
    ''' <summary>
    ''' Set by ShowfrmReactorProcess. The form is only touched while myfrmReactorProcessOpen is
    ''' True, so the two must be kept in step.
    ''' </summary>
    Private myfrmReactorProcess As frmReactorProcess
    Public myfrmReactorProcessOpen As Boolean
    ''' <summary>
    ''' Set to True by AddEvents once its handlers are attached.
    ''' </summary>
    Public AreReactorsLoaded As Boolean = False

    ''' <summary>
    ''' Holds two FIFO queues of handle strings, one for modified objects and one for erased
    ''' objects. Each queue has its own "currently clearing" flag, and these flags guard against
    ''' nested drains started from callbacks that fire while a drain is running.
    ''' </summary>
    Public Class ReactorQueue
        ''' <summary>
        ''' Records that handling the Reference handle led to the Update handle being queued during
        ''' the same drain.
        ''' </summary>
        Structure RelationshipConnection
            Dim Reference As String
            Dim Update As String
        End Structure
        ''' <summary>
        ''' Keyed by "reference-update", so each pair is stored once. For example, while "2A3" is
        ''' being processed, Add("4F1") stores the key "2A3-4F1".
        ''' </summary>
        Private RelationshipConnections As New Collection
#Region "Refernce And Update Update Handling"
        ''' <summary>
        ''' Pending handles for the update drain. Add keeps out duplicates, and ProcessQueue
        ''' dequeues in arrival order.
        ''' </summary>
        Private HandleCollection As Queue
        ''' <summary>
        ''' True for the whole of ProcessQueue and reset in its Finally. It also makes
        ''' ProcessDeleteQueue return early, and it gates the tree updates in the reactor window.
        ''' </summary>
        Private _CurrentlyClearingQueue As Boolean
        Public ReadOnly Property CurrentlyClearingQueue As Boolean
            Get
                Return _CurrentlyClearingQueue
            End Get
        End Property
        ''' <summary>
        ''' The handle ProcessQueue is working on. Add uses it as the Reference side of a
        ''' RelationshipConnection.
        ''' </summary>
        Private _CurrentlyClearingQueueHandle As String
        Public Sub New()
            HandleCollection = New Queue
        End Sub

        ''' <summary>
        ''' Counts only the update queue; erased handles in DeleteHandleCollection are not included.
        ''' </summary>
        Public ReadOnly Property Count As Integer
            Get
                Return HandleCollection.Count
            End Get
        End Property

        Public Function Contains(ByVal DbObjectHandle As String) As Boolean
            Return HandleCollection.Contains(DbObjectHandle)
        End Function

        ''' <summary>
        ''' Queue.Contains compares with Equals, so handle strings match by value and case. A handle
        ''' already waiting is ignored rather than moved to the back.
        ''' </summary>
        Public Sub Add(ByVal DbObjectHandle As String)
            ' A handle offered while adding is suspended is discarded, not deferred, so it is
            ' never processed unless it is added again later.
            If SuspendAddQueue Then
                ddebug(11, String.Format("ReactorQueue.add - NOT Added - adding is suspended: {0}", HandleCollection.Count.ToString))
                Exit Sub
            End If
            'add the item if we don't already have it
            If HandleCollection.Contains(DbObjectHandle) = False Then
                HandleCollection.Enqueue(DbObjectHandle)
                ddebug(11, String.Format("ReactorQueue.add - added item to list. List Length : {0} : {1}", HandleCollection.Count.ToString, DbObjectHandle))
                ' A handle added during a drain goes onto the same queue, so the running Do While
                ' loop reaches it in the same pass. Listing it in ItemsAddedWhileClearingQueue
                ' makes UpdateRelationshipsForAnEntity skip its ceUpdate relationships and run
                ' only its ceReference ones.
                If _CurrentlyClearingQueue Then
                    ddebug(11, String.Format("ReactorQueue.add - added to 'in queue' list "))
                    AddChildLevelInfoOnReactorWindow(DbObjectHandle)
                    ItemsAddedWhileClearingQueue.Add(DbObjectHandle)
                    Dim Key As String = _CurrentlyClearingQueueHandle & "-" & DbObjectHandle
                    If Me.RelationshipConnections.Contains(Key) = False Then
                        Dim r As New RelationshipConnection()
                        r.Reference = _CurrentlyClearingQueueHandle
                        r.Update = DbObjectHandle
                        Me.RelationshipConnections.Add(r, Key)
                    End If

                End If
                ' The handle appears in the waiting list whether or not a drain is running.
                AddUnprocessedToReactorWindow(DbObjectHandle)
            Else
                ddebug(11, String.Format("ReactorQueue.add  - object already in list List Length : {0} : {1}", HandleCollection.Count.ToString, DbObjectHandle))
            End If

        End Sub
        ''' <summary>
        ''' When True, AutoProcessQueue returns at once. ManualProcessQueue does not test this flag.
        ''' </summary>
        Public SuspendClearQueue As Boolean

        ''' <summary>
        ''' Tested by both Add and AddDeleted.
        ''' </summary>
        Public SuspendAddQueue As Boolean

        ''' <summary>
        ''' Called from event callbacks with the handle of the object just closed, or "" when the
        ''' event concerns no single object. Only a non-empty handle can cause that object's
        ''' ceUpdate work to be deferred.
        ''' </summary>
        Public Sub AutoProcessQueue(ByVal ClosedObjectHandle As String)
            If SuspendClearQueue Then
                ddebug(11, String.Format("ReactorQueue.AutoProcessQueue auto process suspended - exiting"))
                Exit Sub
            End If
            ' Returns only when both queues are empty; a non-empty delete queue alone is enough to
            ' continue.
            If HandleCollection.Count = 0 And DeleteHandleCollection.Count = 0 Then
                ddebug(11, String.Format("ReactorQueue.AutoProcessQueue reactor queue(s) count 0 - exiting"))
                Exit Sub
            End If
            ' Erased handles are handled first, and only then are the modified handles updated.
            ProcessDeleteQueue(ClosedObjectHandle)


            ProcessQueue(ClosedObjectHandle)

        End Sub
        ''' <summary>
        ''' Passes "" to both drains, so no handle is treated as just closed and every handle's
        ''' ceUpdate relationships run, unless SuspendEvent is set.
        ''' </summary>
        Public Sub ManualProcessQueue()
            If HandleCollection.Count = 0 And DeleteHandleCollection.Count = 0 Then
                ddebug(11, String.Format("ReactorQueue.ManualProcessQueue reactor queue count 0 - exiting"))
                Exit Sub
            End If

            ProcessDeleteQueue("")

            ProcessQueue("")

        End Sub

        ''' <summary>
        ''' Handles whose update is deferred go into ItemsToReAddQueue and return to the queue only
        ''' after the loop. Put straight back, they would keep Count above zero and the loop would
        ''' never finish.
        ''' </summary>
        Private Sub ProcessQueue(ByVal ClosedObjectHandle As String)
            Dim ItemsToReAddQueue As New Queue
            ' A callback that fires during the drain lands here and returns. Whatever it queued is
            ' picked up by the outer loop, which is still running.
            If _CurrentlyClearingQueue Then
                ddebug(11, String.Format("ReactorQueue.ProcessQueue was started- but leaving because _CurrentlyClearingQueue "))
                Exit Sub
            End If
            ddebug(11, String.Format("B--------------------------------------------------------------------------------------------"))
            ddebug(11, String.Format("B--------------------------------------------------------------------------------------------"))
            ddebug(11, String.Format("ReactorQueue.ProcessQueue clear of queue started"))
            ' Set before the Try, so the Finally clears it even when the circular check exits
            ' early or an exception escapes the loop.
            _CurrentlyClearingQueue = True
            Try

            ' On a circular result the queued handles are dropped without being updated, so later
            ' triggers do not meet the same loop again.
            If CheckForCircular() Then
                ddebug(11, String.Format("ReactorQueue.ProcessQueue circular reference found - aborting"))
                HandleCollection.Clear()
                Exit Sub
            End If
            ' Cleared at the start so that only handles queued during this drain get the reduced
            ' handling.
            ItemsAddedWhileClearingQueue.Clear()
            Do While HandleCollection.Count > 0
                Dim strHand As String = HandleCollection.Dequeue
                _CurrentlyClearingQueueHandle = strHand
                AddTopLevelOnReactorWindow(strHand)
                ddebug(11, String.Format("ReactorQueue.ProcessQueue - Processing an item ({0} items) (Handle {1})", HandleCollection.Count, strHand))
                ' Passing True for the just-closed handle lets UpdateRelationshipsForAnEntity
                ' defer its ceUpdate work. For example, ObjectClosed for "2A3" with the queue
                ' ["2A3","4F1"] puts 2A3 back and processes 4F1 normally.
                If strHand = ClosedObjectHandle Then
                    If UpdateRelationshipsForAnEntity(strHand, True) Then
                        ddebug(11, String.Format("ReactorQueue.ProcessQueue - Removed Item from queue ({0} items) (Handle {1})", HandleCollection.Count, strHand))
                    Else
                        ddebug(11, String.Format("ReactorQueue.ProcessQueue - Skipping this Item from queue ({0} items) (Handle {1})", HandleCollection.Count, strHand))
                        ItemsToReAddQueue.Enqueue(strHand)
                    End If
                Else
                    If UpdateRelationshipsForAnEntity(strHand, False) Then
                        ddebug(11, String.Format("ReactorQueue.ProcessQueue - Removed Item from queue ({0} items) (Handle {1})", HandleCollection.Count, strHand))
                    Else
                        ddebug(11, String.Format("ReactorQueue.ProcessQueue - Skipping this Item from queue ({0} items) (Handle {1})", HandleCollection.Count, strHand))
                        ItemsToReAddQueue.Enqueue(strHand)
                    End If
                End If
            Loop
            Finally
            ' Runs in the Finally, so deferred handles are returned even if an exception ends the
            ' loop. After a circular abort this queue is empty, so nothing comes back.
            Do While ItemsToReAddQueue.Count > 0
                Dim ReAdd As String = ItemsToReAddQueue.Dequeue
                HandleCollection.Enqueue(ReAdd)
                AddUnprocessedToReactorWindow(ReAdd)
            Loop
            ddebug(11, String.Format("ReactorQueue.ProcessQueue exiting"))

            ddebug(11, String.Format("E--------------------------------------------------------------------------------------------"))
            ddebug(11, String.Format("E--------------------------------------------------------------------------------------------"))
            _CurrentlyClearingQueue = False
            ItemsAddedWhileClearingQueue.Clear()

            ' Dropping the node references makes the window helpers start fresh under the next
            ' drain's first top-level node.
            myfrmReactorProcessTreeNode = Nothing
            myfrmReactorRelationshipTreeNode = Nothing
            End Try
        End Sub
        Private Function CheckForCircular() As Boolean
            'This is a big fancy function because we have to find out if an arbitrary 
            'number of circular references is all connected methodically. . An example is a Alignment is dependent
            'on the surface, whcih is dependent on the another surface, which is dependent on the alignment.
            'if we call update on the first Alignment it has some pretty complicated relationship sthat need to be updated.
            '
            'Overview:
            'basically what we are doing is finding out the complete set of stuff connected togher and complete seeing
            'if we are trying to update an Object that is in the middle of another updating (that if another alignment thing is
            'trying to update us, and also wants us to wait until it updates, something terrible is about to happen)

            'the queue has the current, saved, original set of stuff to be updated.
            'my variable "ItemsToExamine" will be the current work varibale, if a item is processed from here we don't need to
            'process it again. So basically we keep adding and processing ItemsToExamine until it is empty
            'then note that a link leading back to the item it starts from means we have a circular reference
            Dim ItemsToExamine As New ArrayList
            ' A snapshot of the queue seeds the walk. HandleCollection itself is not changed here
            ' except by the Clear in ProcessQueue.
            ItemsToExamine.AddRange(HandleCollection.ToArray)
            ' Each entry is a two-element string array {from, to} for one reference relationship
            ' found so far.
            Dim Edges As New ArrayList

            'now lets start refrencing. Look at the relationship items to see if they reference itself. if they reference something alreadry in the queue, then thats a duplicate update, but thats ok, because the second updatge will put it rught
            Dim CeReferences As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
            Dim counter As Integer = 0
            Dim x As Integer = 0
            ' ItemsToExamine grows inside the loop, so its bound is read again on each turn. The
            ' walk ends when every appended handle has been examined or a loop is found.
            ' Example: the queue holds A, A's references target B, and B's target C; the list
            ' becomes A, B, C and the loop runs three times.
            While counter <= ItemsToExamine.Count - 1
                Dim handle As String = ItemsToExamine.Item(counter)
                Dim strRelationshipKey As String
                ' Each examined handle gets its own read transaction, which is committed after a
                ' successful read and always disposed.
                Dim myWorkingDb As Database = HostApplicationServices.WorkingDatabase
                Dim pTrans As Transaction = myWorkingDb.TransactionManager.StartTransaction
                Dim pNOD As DBDictionary

                Dim pCerefdic As DBDictionary = Nothing
                ' Reset on each turn, so a handle whose read fails adds no edges instead of
                ' reusing the previous handle's buffer.
                CeReferences = Nothing
                Try
                    pCerefdic = pTrans.GetObject(myWorkingDb.NamedObjectsDictionaryId, OpenMode.ForRead, False)
                    ddebug(13, "    CheckForCircular  - reading references")
                    pNOD = pTrans.GetObject(pCerefdic.GetAt("ceReference"), OpenMode.ForRead, False)
                    ' Path: named objects dictionary, then the "ceReference" dictionary, then the
                    ' Xrecord keyed by the handle text. Its Data holds the relationship key
                    ' strings. A handle without an entry throws here, the exception is caught, and
                    ' the handle contributes no edges.
                    CeReferences = CType(pTrans.GetObject(pNOD.GetAt(handle), OpenMode.ForRead, False), Xrecord).Data

                    ddebug(13, "    CheckForCircular  - Done reading references")

                    pTrans.Commit()
                    ddebug(13, "    CheckForCircular  - commit completed")

                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Finally
                    ddebug(13, "    CheckForCircular  - begin dispose")
                    pTrans.Dispose()
                    pCerefdic.Dispose()
                    ddebug(11, "    CheckForCircular  - end dispose")
                End Try
                'get the relationship  information/
                'in the form of Key Value pairs
                'Note that the buffer here may have more than
                'one key-value pair that contains "source" for the
                'same key value pair.

                If CeReferences IsNot Nothing Then
                    'handle our ceReferences here
                    ddebug(11, String.Format("    CheckForCircular  - found {0} relationships on ce_reference ({1} handle) )", (CeReferences.AsArray.GetUpperBound(0) + 1).ToString, handle))
                    For x = 0 To CeReferences.AsArray.GetUpperBound(0)
                        strRelationshipKey = CeReferences.AsArray(x).Value
                        Dim NewRelationship As CivilEssentials.ceRelationShip
                        Try
                            'make sure we can actually create it
                            ddebug(13, String.Format("    CheckForCircular  - creating relationship"))
                            ' Only AutoCAD runtime exceptions from building or reading a
                            ' relationship are caught and logged for this key. Any other exception
                            ' type leaves CheckForCircular and passes out of ProcessQueue through
                            ' its Finally.
                            NewRelationship = New CivilEssentials.ceRelationShip(strRelationshipKey)

                            'ok we can create it, let see if our target is already in the queue

                            ddebug(13, String.Format("    CheckForCircular  - adding items for relationship ({0} handle) (key {1})", handle, strRelationshipKey))
                            'ok so we need to add the items to the existing queue, 
                            'but not if they are already in the queue.
                            'but if they are pointing to me.... then thats bad.

                            Dim TargetItems = NewRelationship.UpdateItems
                            If TargetItems IsNot Nothing Then
                                For Each itm In TargetItems
                                    ' A target that leads back to this handle closes a loop,
                                    ' and that counts as circular. A target reached twice is only
                                    ' a duplicate update.
                                    If PathExists(Edges, itm, handle) Then
                                        Return True
                                    End If
                                    ' The edge is recorded only after the test, so a handle cannot
                                    ' reach itself through the edge being considered.
                                    Edges.Add(New String() {handle, itm})
                                    ' Each handle is appended once, so a target reached by several
                                    ' routes is examined only one time.
                                    If ItemsToExamine.IndexOf(itm) < 0 Then ItemsToExamine.Add(itm)
                                Next

                            End If

                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            ddebug(1, "UpdateRelationshipsForAnEntity - ref 1 exception ", ex)
                        End Try

                    Next
                End If
                counter += 1
            End While
            ' Reached only when every reachable handle has been examined and no edge closed a
            ' loop. An empty queue returns False at once.
            Return False

        End Function

        ''' <summary>
        ''' A breadth-first search over Edges from FromHandle. It returns True as soon as ToHandle
        ''' is dequeued, which includes FromHandle = ToHandle. Visited stops a handle's outgoing
        ''' edges from being expanded twice, so cycles in Edges cannot make it loop forever.
        ''' </summary>
        Private Function PathExists(ByVal Edges As ArrayList, ByVal FromHandle As String, ByVal ToHandle As String) As Boolean
            Dim Visited As New ArrayList
            Dim Pending As New Queue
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
        ''' Update the relationship for the given entity handle.
        ''' </summary>
        ''' <param name="strHand">Handle of CAD Entity whose relationships we
        ''' want to update.</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function UpdateRelationshipsForAnEntity(ByVal strHand As String, ByVal bIsObjectClosed As Boolean) As Boolean
            ddebug(11, "")
            ddebug(11, "")
            ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - Start ({0} strHand) ", strHand))

            '+++ SO SO IMPORTANT, THE OBJECTID CAN BE BAD. IT CAN BE DIFFERENT BEFORE THE OBJECT COMES GOOD AND BEFORE THE ITEM COMES GOOD.

            If SuspendEvent Then
                ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - Exiting - suspended  "))
                Return True
            End If
            Dim bOkToRemoveFromQueue As Boolean = True
            Dim bMakeSureThatWeDontDoUpdateOnItemsJustAdded As Boolean
            ' Handles queued during the current drain skip the ceUpdate read and loop; only their
            ' ceReference relationships below are run.
            If ItemsAddedWhileClearingQueue.Contains(strHand) = False Then
                bMakeSureThatWeDontDoUpdateOnItemsJustAdded = True
            Else
                bMakeSureThatWeDontDoUpdateOnItemsJustAdded = False
            End If
            'get the relationship  information/
            'in the form of Key Value pairs
            'Note that the buffer here may have more than
            'one key-value pair that contains "source" for the
            'same key value pair.
            Dim strRelationshipKey As String
            Dim j As Integer
            Dim myWorkingDb As Database = HostApplicationServices.WorkingDatabase
            Dim pTrans As Transaction = myWorkingDb.TransactionManager.StartTransaction
            Dim pNOD As DBDictionary
            Dim pCerefdic As DBDictionary = Nothing

            Dim myUpdateRXB As Autodesk.AutoCAD.DatabaseServices.ResultBuffer

            Dim myReferenceRXB As Autodesk.AutoCAD.DatabaseServices.ResultBuffer

            Try
                pCerefdic = pTrans.GetObject(myWorkingDb.NamedObjectsDictionaryId, OpenMode.ForRead, False)

                If bMakeSureThatWeDontDoUpdateOnItemsJustAdded Then

                    ddebug(11, "    UpdateRelationshipsForAnEntity  - reading updates")
                    ' Path: named objects dictionary, then "ceUpdate", then the Xrecord keyed by
                    ' the handle. A missing dictionary or entry throws and is swallowed, so the
                    ' update buffer stays unset and counts as no relationships.
                    pNOD = pTrans.GetObject(pCerefdic.GetAt("ceUpdate"), OpenMode.ForRead, False)
                    myUpdateRXB = CType(pTrans.GetObject(pNOD.GetAt(strHand), OpenMode.ForRead, False), Xrecord).Data
                    ddebug(11, "    UpdateRelationshipsForAnEntity  - finished reading updates")

                End If
            Catch ex As System.Exception
            End Try

            ' The reference read shares the transaction opened above. Commit is reached only if
            ' this read succeeds; otherwise the Finally disposes the transaction uncommitted,
            ' which aborts it. Nothing is written here, so no changes are lost.
            Try
                ddebug(11, "    UpdateRelationshipsForAnEntity  - reading references")
                pNOD = pTrans.GetObject(pCerefdic.GetAt("ceReference"), OpenMode.ForRead, False)
                myReferenceRXB = CType(pTrans.GetObject(pNOD.GetAt(strHand), OpenMode.ForRead, False), Xrecord).Data

                ddebug(11, "    UpdateRelationshipsForAnEntity  - Done reading references")

                pTrans.Commit()
                ddebug(11, "    UpdateRelationshipsForAnEntity  - commit completed")

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Finally
                ddebug(11, "    UpdateRelationshipsForAnEntity  - begin dispose")
                pTrans.Dispose()
                pCerefdic.Dispose()
                ddebug(11, "    UpdateRelationshipsForAnEntity  - end dispose")
            End Try
            If bMakeSureThatWeDontDoUpdateOnItemsJustAdded Then
                ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - reading ceUpdate ({0} handle) ", strHand))
                If myUpdateRXB IsNot Nothing Then


                    ' Only the ceUpdate work is deferred. The ceReference loops below still run
                    ' now, and because the handle is queued again they run once more on its next
                    ' drain.
                    If bIsObjectClosed Then
                        ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - object has just been  closed, exiting ({0} handle) )", strHand))
                        bOkToRemoveFromQueue = False
                    Else
                        ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - found {0} relationships on ce_update ({1} handle) )", (myUpdateRXB.AsArray.GetUpperBound(0) + 1).ToString, strHand))
                        ' The current SuspendEvent value is saved and the flag is raised, so
                        ' objects modified by these updates are not queued. It is restored to the
                        ' saved value rather than to False, and each key's exception is caught
                        ' inside the loop, so the restore line is always reached.
                        Dim mySuspendUpdate As Boolean
                        mySuspendUpdate = SuspendEvent
                        SuspendEvent = True
                        For j = 0 To myUpdateRXB.AsArray.GetUpperBound(0)

                            strRelationshipKey = myUpdateRXB.AsArray(j).Value
                            Dim myNewRel As ceRelationShip
                            Try
                                myNewRel = New ceRelationShip(strRelationshipKey)

                                AddReactorInfoOnReactorWindow("Update-" & strRelationshipKey, myNewRel.ToString)
                                ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - upd 1 updating a relationship ({0} handle) (key {1})", strHand, strRelationshipKey))
                                myNewRel.UpdateTarget()
                            Catch ex As System.Exception
                                ddebug(1, String.Format("UpdateRelationshipsForAnEntity - upd 1 exception ({0} handle) (key {1})", strHand, strRelationshipKey), ex)
                            End Try

                        Next
                        SuspendEvent = mySuspendUpdate
                    End If
                End If  'update relationships


            End If
            ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - reading ceReference  ({0} handle) )", strHand))


            ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - done reading  ({0} handle) )", strHand))

            ' Two passes over the same keys: first every key not containing "slope", then every
            ' key that does. Each key is updated exactly once. For example, ["a-surf","b-slope"]
            ' updates a-surf, then b-slope. Contains is case-sensitive.
            If myReferenceRXB IsNot Nothing Then
                'handle our ceReferences here
                ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - found {0} relationships on ce_reference ({1} handle) )", (myReferenceRXB.AsArray.GetUpperBound(0) + 1).ToString, strHand))
                For j = 0 To myReferenceRXB.AsArray.GetUpperBound(0)
                    strRelationshipKey = myReferenceRXB.AsArray(j).Value
                    ' These updates run with SuspendEvent False. Any object they modify raises
                    ' ObjectModified and comes back through Add, where it is recorded as a child
                    ' of the handle being processed.
                    If strRelationshipKey.Contains("slope") = False Then
                        Dim myNewRel As ceRelationShip

                        Try
                            myNewRel = New ceRelationShip(strRelationshipKey)
                            AddReactorInfoOnReactorWindow("Reference-" & strRelationshipKey, myNewRel.ToString)
                            ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - ref 1 updating a relationship ({0} handle) (key {1})", strHand, strRelationshipKey))
                            myNewRel.UpdateTarget()
                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            ddebug(1, "UpdateRelationshipsForAnEntity - ref 1 exception ", ex)
                        End Try
                    End If
                Next

                For j = 0 To myReferenceRXB.AsArray.GetUpperBound(0)
                    strRelationshipKey = myReferenceRXB.AsArray(j).Value
                    If strRelationshipKey.Contains("slope") Then
                        Dim myNewRel As ceRelationShip

                        Try
                            myNewRel = New ceRelationShip(strRelationshipKey)
                            AddReactorInfoOnReactorWindow("Reference-" & strRelationshipKey, myNewRel.ToString)
                            ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - ref 2 updating a relationship ({0} handle) (key {1})", strHand, strRelationshipKey))
                            myNewRel.UpdateTarget()
                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            ddebug(1, "UpdateRelationshipsForAnEntity - ref 2 exception ", ex)

                        End Try
                    End If
                Next

            End If
            ddebug(11, String.Format("    UpdateRelationshipsForAnEntity  - Done Working ({0} handle) )", strHand))
            ddebug(11, "")
            ddebug(11, "")
            ' True unless the closed-object deferral above set it to False.
            Return bOkToRemoveFromQueue
        End Function

#End Region

#Region "Deleted Object Handling"

        ''' <summary>
        ''' Pending erased handles, drained by ProcessDeleteQueue before each update drain.
        ''' </summary>
        Private DeleteHandleCollection As New Queue
        Private _CurrentlyClearingDeleteQueue As Boolean
        Private _CurrentlyClearingDeleteQueueHandle As String
        ''' <summary>
        ''' Unlike Add, this also refuses handles while the delete queue is draining, so erasures
        ''' caused by Delete calls are not queued again.
        ''' </summary>
        Public Sub AddDeleted(ByVal DbObjectHandle As String)
            If SuspendAddQueue Then
                ddebug(11, String.Format("ReactorQueue.AddDeleted - NOT Added - adding is suspended: {0}", DeleteHandleCollection.Count.ToString))
                Exit Sub
            End If
            If _CurrentlyClearingDeleteQueue Then
                ddebug(11, String.Format("ReactorQueue.AddDeleted - NOT Added - we are updating reactors: {0}", DeleteHandleCollection.Count.ToString))
                Exit Sub
            End If
            'add the item if we don't already have it
            If DeleteHandleCollection.Contains(DbObjectHandle) = False Then
                DeleteHandleCollection.Enqueue(DbObjectHandle)
                ddebug(11, String.Format("ReactorQueue.AddDeleted - added item to list. List Length : {0} : {1}", DeleteHandleCollection.Count.ToString, DbObjectHandle))
                AddUnprocessedToReactorWindow(DbObjectHandle)
            Else
                ddebug(11, String.Format("ReactorQueue.AddDeleted  - object already in list List Length : {0} : {1}", DeleteHandleCollection.Count.ToString, DbObjectHandle))
            End If

        End Sub

        ''' <summary>
        ''' Drains DeleteHandleCollection in FIFO order. It refuses to start during either drain,
        ''' and it returns handles whose deletion reports False to the queue after the loop.
        ''' </summary>
        Private Sub ProcessDeleteQueue(ByVal ClosedObjectHandle As String)
            Dim ItemsToReAddQueue As New Queue
            If _CurrentlyClearingQueue Then
                ddebug(11, String.Format("ReactorQueue.ProcessDeleteQueue was started- but leaving because _CurrentlyClearingQueue "))
                Exit Sub
            End If
            If _CurrentlyClearingDeleteQueue Then
                ddebug(11, String.Format("ReactorQueue.ProcessDeleteQueue was started- but leaving because _CurrentlyClearingDeleteQueue "))
                Exit Sub
            End If

            ddebug(11, String.Format("......................................................"))
            ddebug(11, String.Format("ReactorQueue.ProcessDeleteQueue clear of queue started"))
            _CurrentlyClearingDeleteQueue = True
            Do While DeleteHandleCollection.Count > 0
                Dim strHand As String = DeleteHandleCollection.Dequeue
                _CurrentlyClearingDeleteQueueHandle = strHand

                ' The window helpers test _CurrentlyClearingQueue, which is False during this
                ' drain. The tree therefore gets no entries for deletions and the handle stays in
                ' the waiting list.
                AddTopLevelOnReactorWindow(strHand)
                ddebug(11, String.Format("ReactorQueue.ProcessDeleteQueue - Processing an item ({0} items) (Handle {1})", DeleteHandleCollection.Count, strHand))
                If strHand = ClosedObjectHandle Then
                    If DeleteAllRelationshipsForAnEntity(strHand) Then
                        ddebug(11, String.Format("ReactorQueue.ProcessDeleteQueue - Removed Item from queue ({0} items) (Handle {1})", DeleteHandleCollection.Count, strHand))
                    Else
                        ddebug(11, String.Format("ReactorQueue.ProcessDeleteQueue - Skipping this Item from queue ({0} items) (Handle {1})", DeleteHandleCollection.Count, strHand))
                        ItemsToReAddQueue.Enqueue(strHand)
                    End If
                Else
                    If DeleteAllRelationshipsForAnEntity(strHand) Then
                        ddebug(11, String.Format("ReactorQueue.ProcessDeleteQueue - Removed Item from queue ({0} items) (Handle {1})", HandleCollection.Count, strHand))
                    Else
                        ddebug(11, String.Format("ReactorQueue.ProcessDeleteQueue - Skipping this Item from queue ({0} items) (Handle {1})", HandleCollection.Count, strHand))
                        ItemsToReAddQueue.Enqueue(strHand)
                    End If
                End If
            Loop
            Do While ItemsToReAddQueue.Count > 0
                Dim ReAdd As String = ItemsToReAddQueue.Dequeue
                DeleteHandleCollection.Enqueue(ReAdd)
                AddUnprocessedToReactorWindow(ReAdd)
            Loop
            ddebug(11, String.Format("ReactorQueue.ProcessDeleteQueue exiting"))

            ddebug(11, String.Format("......................................................"))
            _CurrentlyClearingDeleteQueue = False
            ItemsAddedWhileClearingQueue.Clear()

            ' The node references are cleared, as at the end of ProcessQueue, so tree entries do
            ' not attach to nodes from an earlier drain.
            myfrmReactorProcessTreeNode = Nothing
            myfrmReactorRelationshipTreeNode = Nothing
        End Sub


        ''' <summary>
        ''' Delete all the relationship(s) for a given entity handle
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function DeleteAllRelationshipsForAnEntity(ByVal strHand As String) As Boolean


            'get the relationship  information/
            'in the form of Key Value pairs
            'Note that the buffer here may have more than
            'one key-value pair that contains "source" for the
            'same key value pair.
            ddebug(11, String.Format("    DeleteAllRelationshipsForAnEntity  - Start ({0} strHand) ", strHand))

            ' Returning True drops the handle from the delete queue without deleting anything.
            If SuspendEvent Then
                ddebug(11, String.Format("    DeleteAllRelationshipsForAnEntity  - Exiting - suspended  "))
                Return True
            End If
            Dim strRelationshipKey As String
            Dim j As Integer
            Dim myWorkingDb As Database = HostApplicationServices.WorkingDatabase
            Dim pTrans As Transaction = myWorkingDb.TransactionManager.StartTransaction
            Dim pNOD As DBDictionary
            Dim pCerefdic As DBDictionary = Nothing
            Dim myUpdateRXB As Autodesk.AutoCAD.DatabaseServices.ResultBuffer  'the resubuffer of stuff
            Dim myReferenceRXB As Autodesk.AutoCAD.DatabaseServices.ResultBuffer  'the resubuffer of stuff
            Try
                pCerefdic = pTrans.GetObject(myWorkingDb.NamedObjectsDictionaryId, OpenMode.ForRead, False)

                ddebug(11, "    DeleteAllRelationshipsForAnEntity  - reading updates")
                pNOD = pTrans.GetObject(pCerefdic.GetAt("ceUpdate"), OpenMode.ForRead, False)
                myUpdateRXB = CType(pTrans.GetObject(pNOD.GetAt(strHand), OpenMode.ForRead, False), Xrecord).Data

                ddebug(11, "    DeleteAllRelationshipsForAnEntity  - finished reading updates")


            Catch ex As System.Exception
            End Try

            Try
                ddebug(11, "    DeleteAllRelationshipsForAnEntity  - reading references")
                pNOD = pTrans.GetObject(pCerefdic.GetAt("ceReference"), OpenMode.ForRead, False)
                myReferenceRXB = CType(pTrans.GetObject(pNOD.GetAt(strHand), OpenMode.ForRead, False), Xrecord).Data

                ddebug(11, "    DeleteAllRelationshipsForAnEntity  - Done reading references")

                pTrans.Commit()
                ddebug(11, "    DeleteAllRelationshipsForAnEntity  - commit completed")

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Finally
                ddebug(11, "    DeleteAllRelationshipsForAnEntity  - begin dispose")
                pTrans.Dispose()

                pCerefdic.Dispose()
                ddebug(11, "    DeleteAllRelationshipsForAnEntity  - end dispose")
            End Try

            ddebug(11, String.Format("    DeleteAllRelationshipsForAnEntity  - reading ceUpdate ({0} handle) ", strHand))

            ' Any exception from a ceUpdate key is swallowed without logging. In the ceReference
            ' loop below, only AutoCAD runtime exceptions are caught, and they are logged.
            If myUpdateRXB IsNot Nothing Then
                ddebug(11, String.Format("    DeleteAllRelationshipsForAnEntity  - found {0} relationships on ce_update ({1} handle) )", (myUpdateRXB.AsArray.GetUpperBound(0) + 1).ToString, strHand))
                For j = 0 To myUpdateRXB.AsArray.GetUpperBound(0)
                    strRelationshipKey = myUpdateRXB.AsArray(j).Value
                    Dim myNewRel As ceRelationShip
                    Try
                        myNewRel = New ceRelationShip(strRelationshipKey)
                        AddReactorInfoOnReactorWindow("Delete-" & strRelationshipKey, myNewRel.ToString)
                        ddebug(11, String.Format("    DeleteAllRelationshipsForAnEntity  - deleting upd relationship ({0} handle) (key {1})", strHand, strRelationshipKey))

                        myNewRel.Delete()
                    Catch ex As System.Exception
                    End Try
                Next
            End If
            ddebug(11, String.Format("    DeleteAllRelationshipsForAnEntity  - reading ceReference  ({0} handle) )", strHand))


            ddebug(11, String.Format("    DeleteAllRelationshipsForAnEntity  - done reading  ({0} handle) )", strHand))

            If myReferenceRXB IsNot Nothing Then

                'handle our ceReferences here
                ddebug(11, String.Format("    DeleteAllRelationshipsForAnEntity  - found {0} relationships on ce_reference ({1} handle) )", (myReferenceRXB.AsArray.GetUpperBound(0) + 1).ToString, strHand))
                For j = 0 To myReferenceRXB.AsArray.GetUpperBound(0)
                    strRelationshipKey = myReferenceRXB.AsArray(j).Value
                    Dim myNewRel As ceRelationShip
                    Try
                        myNewRel = New ceRelationShip(strRelationshipKey)
                        AddReactorInfoOnReactorWindow("Delete-" & strRelationshipKey, myNewRel.ToString)
                        ddebug(11, String.Format("    DeleteAllRelationshipsForAnEntity  - deleting ref relationship ({0} handle) (key {1})", strHand, strRelationshipKey))

                        myNewRel.Delete()
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        ddebug(1, "DeleteAllRelationshipsForAnEntity - ref 1 exception ", ex)
                    End Try
                Next
            End If  'ceReferences
            ddebug(11, String.Format("    DeleteAllRelationshipsForAnEntity  - Done Working ({0} handle) )", strHand))
            Return True
        End Function
#End Region

#Region "Reactor Window informtion code"
        ''' <summary>
        ''' The process node is the root for the handle being drained. The relationship node is the
        ''' last relationship added under it, and child handles attach to that node.
        ''' </summary>
        Dim myfrmReactorProcessTreeNode As System.Windows.Forms.TreeNode
        Dim myfrmReactorRelationshipTreeNode As System.Windows.Forms.TreeNode
        ''' <summary>
        ''' Each call creates a new form and replaces the stored reference. The form is modeless, so
        ''' the drawing stays usable while it is shown.
        ''' </summary>
        Public Sub ShowfrmReactorProcess()
            Dim myNewfrmReactorProcess As New frmReactorProcess
            myfrmReactorProcess = myNewfrmReactorProcess
            myfrmReactorProcessOpen = True
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(myNewfrmReactorProcess)
        End Sub
        ''' <summary>
        ''' The label is "handle-description", for example "2A3-Surface : Existing".
        ''' AddTopLevelOnReactorWindow builds the same text, so its Remove can match this waiting
        ''' entry.
        ''' </summary>
        Public Sub AddUnprocessedToReactorWindow(ByVal HandleToAdd As String)
            HandleToAdd = HandleToAdd & "-" & HandleToReadableDescription(HandleToAdd)
            If myfrmReactorProcessOpen Then
                myfrmReactorProcess.lstWaiting.Items.Add(HandleToAdd)
                myfrmReactorProcess.lblCount.Text = Me.HandleCollection.Count.ToString
                myfrmReactorProcess.Refresh()
                ' DoEvents pumps window messages so the form repaints during a long drain; other
                ' UI input may also be handled at this point.
                System.Windows.Forms.Application.DoEvents()
                Dim x As Integer = myfrmReactorProcess.lstWaiting.Items.Count
                Dim y As Integer = Me.HandleCollection.Count
            End If
        End Sub
        Public Sub AddTopLevelOnReactorWindow(ByVal HandleToProcess As String)
            HandleToProcess = HandleToProcess & "-" & HandleToReadableDescription(HandleToProcess)

            If myfrmReactorProcessOpen And _CurrentlyClearingQueue Then
                If myfrmReactorProcess.lstWaiting.Items.Contains(HandleToProcess) Then
                    myfrmReactorProcess.lstWaiting.Items.Remove(HandleToProcess)
                End If
                ' Each processed handle becomes a new root node, and the next relationship entries
                ' hang under it.
                myfrmReactorProcessTreeNode = myfrmReactorProcess.treeProcessed.Nodes.Add(HandleToProcess)
                myfrmReactorProcess.lblCount.Text = Me.HandleCollection.Count.ToString
                myfrmReactorProcess.Refresh()
                System.Windows.Forms.Application.DoEvents()
                Dim x As Integer = myfrmReactorProcess.lstWaiting.Items.Count
                Dim y As Integer = Me.HandleCollection.Count
            End If
        End Sub
        Public Sub AddReactorInfoOnReactorWindow(ByVal RelationshipKey As String, ByVal Description As String)

            ' Requires a process node, so relationship entries appear only after
            ' AddTopLevelOnReactorWindow has run in the same drain.
            If myfrmReactorProcessOpen And _CurrentlyClearingQueue And myfrmReactorProcessTreeNode IsNot Nothing Then
                myfrmReactorRelationshipTreeNode = myfrmReactorProcessTreeNode.Nodes.Add(RelationshipKey)
                myfrmReactorRelationshipTreeNode.Nodes.Add(Description)
                myfrmReactorProcess.lblCount.Text = Me.HandleCollection.Count.ToString
                myfrmReactorProcess.Refresh()
                System.Windows.Forms.Application.DoEvents()
                Dim x As Integer = myfrmReactorProcess.lstWaiting.Items.Count
                Dim y As Integer = Me.HandleCollection.Count
            End If

        End Sub
        Public Sub AddChildLevelInfoOnReactorWindow(ByVal NodeInfo As String)
            ' The queued handle is shown under the relationship whose update was running when it
            ' was added.
            If myfrmReactorProcessOpen And _CurrentlyClearingQueue And myfrmReactorRelationshipTreeNode IsNot Nothing Then
                NodeInfo = NodeInfo & "-" & HandleToReadableDescription(NodeInfo)
                myfrmReactorRelationshipTreeNode.Nodes.Add(NodeInfo)
                myfrmReactorProcess.lblCount.Text = Me.HandleCollection.Count.ToString
                myfrmReactorProcess.Refresh()
                System.Windows.Forms.Application.DoEvents()
                Dim x As Integer = myfrmReactorProcess.lstWaiting.Items.Count
                Dim y As Integer = Me.HandleCollection.Count
            End If

        End Sub


#End Region

        ''' <summary>
        ''' Handles queued while the current update drain runs. It is checked by
        ''' UpdateRelationshipsForAnEntity and cleared at the start and end of each update drain and
        ''' at the end of each delete drain.
        ''' </summary>
        Private ItemsAddedWhileClearingQueue As New ArrayList

        Private Sub CheckForCircularReference(ByVal StartHandle As String, ByVal EndHandle As String)


        End Sub

#Region "UI Code"

#End Region


    End Class
#Region "Old Code"
    ''' <summary>
    ''' The single queue instance that every callback and ManualProcessQueue share.
    ''' </summary>
    Public myReactorQueue As New ReactorQueue
#End Region
    Public dbClosedEvent As New ArrayList
    ''' <summary>
    ''' AddEvents appends the active document's full name on each call, so a repeated call adds the
    ''' same name again.
    ''' </summary>
    Public DocumentsWithEvents As New ArrayList
    ''' <summary>
    ''' Attaches the database and document handlers, then finds every handle that is a key in
    ''' "ceUpdate" or "ceReference" and attaches ObjectClosed to each object. Closing a related
    ''' object then starts AutoProcessQueue with that object's handle.
    ''' </summary>
    Public Sub AddEvents()
        Dim myWorkingDb As Database
        myWorkingDb = HostApplicationServices.WorkingDatabase
        ddebug(1, "ceAddEvents: Entering Add Events")

        'the trycatch is because sometimes you get a hard AutoCAD crash when you try to remove an event you don't already have
        Try : RemoveHandler myWorkingDb.ObjectModified, AddressOf callback_ObjectModified : Catch : End Try
        Try : RemoveHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.EnteringQuiescentState, AddressOf callback_EnteringQuiescentState : Catch : End Try
        Try : RemoveHandler myWorkingDb.ObjectErased, AddressOf callback_ObjectErased : Catch : End Try
        Try : RemoveHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LispEnded, AddressOf callback_General : Catch : End Try
        Try : RemoveHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LispCancelled, AddressOf callback_General : Catch : End Try
        Try : RemoveHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.CommandEnded, AddressOf callback_CommandEnded : Catch : End Try
        Try : RemoveHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.CommandCancelled, AddressOf callback_CommandEnded : Catch : End Try
        Try : RemoveHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.CommandFailed, AddressOf callback_CommandEnded : Catch : End Try


        ' Each handler is removed just above and then added here, so calling AddEvents again for
        ' the same database and document leaves one subscription each.
        AddHandler myWorkingDb.ObjectModified, AddressOf callback_ObjectModified
        AddHandler myWorkingDb.ObjectErased, AddressOf callback_ObjectErased

        AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.EnteringQuiescentState, AddressOf callback_EnteringQuiescentState
        AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LispEnded, AddressOf callback_General
        AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LispCancelled, AddressOf callback_General
        AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.CommandEnded, AddressOf callback_CommandEnded
        AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.CommandCancelled, AddressOf callback_CommandEnded
        AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.CommandFailed, AddressOf callback_CommandEnded
        AreReactorsLoaded = True
        ddebug(1, "ceAddEvents:  Added Reactors")

        Dim NewObjectList As New ArrayList

        Dim pTrans As Transaction = myWorkingDb.TransactionManager.StartTransaction
        Dim pNOD, pCerefdic As DBDictionary
        Try
            pCerefdic = pTrans.GetObject(myWorkingDb.NamedObjectsDictionaryId, OpenMode.ForWrite, False)
            ' Keys of this dictionary are object handle texts. If "ceUpdate" is missing, GetAt
            ' throws, the error is logged, and the "ceReference" pass below still runs.
            pNOD = pTrans.GetObject(pCerefdic.GetAt("ceUpdate"), OpenMode.ForWrite, False)
            Dim AppEntry As System.Collections.DictionaryEntry
            For Each AppEntry In pNOD
                Dim item As String = AppEntry.Key.ToString
                ' NewObjectList collects keys from both dictionaries, with each handle kept once.
                If NewObjectList.Contains(item) = False Then
                    NewObjectList.Add(item)
                End If
            Next
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ddebug(1, "Util.Read_From_Dictionary", ex)
        Finally
            pTrans.Commit()
            pTrans.Dispose()
        End Try


        pTrans = myWorkingDb.TransactionManager.StartTransaction
        Try
            pCerefdic = pTrans.GetObject(myWorkingDb.NamedObjectsDictionaryId, OpenMode.ForWrite, False)
            pNOD = pTrans.GetObject(pCerefdic.GetAt("ceReference"), OpenMode.ForWrite, False)
            Dim AppEntry As System.Collections.DictionaryEntry
            For Each AppEntry In pNOD
                Dim item As String = AppEntry.Key.ToString
                If NewObjectList.Contains(item) = False Then
                    NewObjectList.Add(item)
                End If
            Next
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ddebug(1, "Util.Read_From_Dictionary", ex)
        Finally
            pTrans.Commit()
            pTrans.Dispose()
        End Try
        Dim myDb As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database


        pTrans = myWorkingDb.TransactionManager.StartTransaction
        Dim myDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Try
            ' A handle that cannot be opened is skipped, and the loop goes on with the
            ' remaining objects.
            For Each item As String In NewObjectList
                Dim objid As ObjectId
                Dim myObj As DBObject = Nothing
                Try
                    ' The key is parsed as hexadecimal, so "2A3" becomes handle 675. An unparsable
                    ' key, or a handle that does not resolve or open, skips just that item.
                    objid = myDb.GetObjectId(False, New Handle(Convert.ToInt64(item, 16)), 1)
                    myObj = pTrans.GetObject(objid, OpenMode.ForRead)
                Catch
                    Continue For
                End Try
                Try
                    ' Removing first keeps a repeat AddEvents from attaching a second ObjectClosed
                    ' handler to the same object.
                    RemoveHandler myObj.ObjectClosed, AddressOf callback_ObjectClosed
                Catch

                End Try

                AddHandler myObj.ObjectClosed, AddressOf callback_ObjectClosed
            Next
            pTrans.Commit()
            pTrans.Dispose()
        Catch x As System.Exception
            If pTrans.IsDisposed = False Then pTrans.Dispose() ' ignore this!!
        Finally
            If pTrans.IsDisposed = False Then pTrans.Dispose()
        End Try

        ' The document is recorded by the full name of the active COM document.
        Dim tstring As String = ceApp.AcadCOMApp.ActiveDocument.FullName
        DocumentsWithEvents.Add(tstring)

    End Sub
    ''' <summary>
    ''' True when TypeName, the ToString of a modified or erased object, is one of the type
    ''' names whose objects callback_ObjectModified and callback_ObjectErased queue. The match
    ''' is exact: Select Case compares like =, here case-sensitive, and trailing spaces count.
    ''' </summary>
    Private Function IsQueuedTypeName(ByVal TypeName As String) As Boolean
        Select Case TypeName
            Case "Autodesk.AutoCAD.DatabaseServices.ImpEntity",
                 "Autodesk.AutoCAD.DatabaseServices.BlockReference",
                 "Autodesk.AutoCAD.DatabaseServices.ImpCurve",
                 "Autodesk.AutoCAD.DatabaseServices.Polyline",
                 "Autodesk.AutoCAD.DatabaseServices.Polyline2d",
                 "Autodesk.AutoCAD.DatabaseServices.Polyline3d",
                 "Autodesk.Civil.Land.DatabaseServices.Alignment",
                 "Autodesk.Civil.Land.DatabaseServices.Profile",
                 "Autodesk.Civil.Land.DatabaseServices.TinSurface",
                 "Autodesk.Civil.Land.DatabaseServices.DBObject",
                 "Autodesk.Civil.Land.DatabaseServices.PointEntity",
                 "Autodesk.Civil.Land.DatabaseServices.FeatureLine",
                 "Autodesk.Civil.Land.DatabaseServices.CogoPoint",
                 "Autodesk.Civil.Land.DatabaseServices.Parcel",
                 "Autodesk.Civil.DatabaseServices.Alignment",
                 "Autodesk.Civil.DatabaseServices.Profile",
                 "Autodesk.Civil.DatabaseServices.TinSurface",
                 "Autodesk.Civil.DatabaseServices.DBObject",
                 "Autodesk.Civil.DatabaseServices.PointEntity",
                 "Autodesk.Civil.DatabaseServices.FeatureLine",
                 "Autodesk.Civil.DatabaseServices.CogoPoint",
                 "Autodesk.Civil.DatabaseServices.Parcel",
                 "AeccDbAlignment",
                 "AeccDbSurfaceTin"
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Queues a modified object's handle only if events are not suspended, the object is not one of
    ''' the listed symbol table records, and its ToString is an accepted type name.
    ''' </summary>
    Public Sub callback_ObjectModified(ByVal sender As Object, ByVal e As ObjectEventArgs)
        ddebug(14, String.Format("callback_ObjectModified - starting - {0} {1}", e.DBObject.ToString, e.DBObject.Handle.ToString))

        'exit if we are not enabled
        If SuspendEvent Then
            ddebug(14, "callback_ObjectModified Events Suspended - exiting")
            Exit Sub
        End If

        ' TypeOf also matches subclasses. Or evaluates every test, and the result is the same as
        ' with OrElse.
        If TypeOf e.DBObject Is Autodesk.AutoCAD.DatabaseServices.LinetypeTableRecord Or
            TypeOf e.DBObject Is Autodesk.AutoCAD.DatabaseServices.RegAppTableRecord Or
            TypeOf e.DBObject Is Autodesk.AutoCAD.DatabaseServices.TextStyleTableRecord Or
            TypeOf e.DBObject Is Autodesk.AutoCAD.DatabaseServices.BlockTableRecord Or
            TypeOf e.DBObject Is Autodesk.AutoCAD.DatabaseServices.DimStyleTableRecord Then

            ddebug(14, "callback_ObjectModified first filter detected - exiting")
            Exit Sub
        End If
        ddebug(14, "callback_ObjectModified - past first filter")
        ' Only the exact type names listed in IsQueuedTypeName are queued, here and in
        ' callback_ObjectErased. The test is a string comparison on ToString, so a type missing
        ' from that list is never tracked, whatever relationships it has.
        If IsQueuedTypeName(e.DBObject.ToString) = False Then
            ddebug(14, "callback_ObjectModified second filter detected - exiting")
            Exit Sub
        End If

        ddebug(10, String.Format("callback_ObjectModified - Trying to add - {0} {1}", e.DBObject.ToString, e.DBObject.Handle.ToString))
        ' Handle.ToString gives hexadecimal text, the same form AddEvents parses back with base
        ' 16.
        myReactorQueue.Add(e.DBObject.Handle.ToString)
    End Sub

    ''' <summary>
    ''' Applies the same filters as callback_ObjectModified, but sends the handle to the delete
    ''' queue through AddDeleted.
    ''' </summary>
    Public Sub callback_ObjectErased(ByVal sender As Object, ByVal e As ObjectErasedEventArgs)
        ddebug(14, String.Format("callback_ObjectErased - starting - {0} {1}", e.DBObject.ToString, e.DBObject.Handle.ToString))
        'exit if we are not enabled
        If SuspendEvent Then
            ddebug(14, "callback_ObjectErased Events Suspended - exiting")
            Exit Sub
        End If

        If TypeOf e.DBObject Is Autodesk.AutoCAD.DatabaseServices.LinetypeTableRecord Or
            TypeOf e.DBObject Is Autodesk.AutoCAD.DatabaseServices.RegAppTableRecord Or
            TypeOf e.DBObject Is Autodesk.AutoCAD.DatabaseServices.TextStyleTableRecord Or
            TypeOf e.DBObject Is Autodesk.AutoCAD.DatabaseServices.BlockTableRecord Or
            TypeOf e.DBObject Is Autodesk.AutoCAD.DatabaseServices.DimStyleTableRecord Then


            ddebug(14, "callback_ObjectErased first filter detected - exiting")
            Exit Sub
        End If
        ddebug(14, "callback_ObjectErased - past first filter")
        If IsQueuedTypeName(e.DBObject.ToString) = False Then
            ddebug(14, "callback_ObjectErased second filter detected - exiting")
            Exit Sub
        End If

        ddebug(10, String.Format("callback_ObjectErased - Trying to add - {0} {1}", e.DBObject.ToString, e.DBObject.Handle.ToString))
        myReactorQueue.AddDeleted(e.DBObject.Handle.ToString)
    End Sub

    ''' <summary>
    ''' Passes the closed object's handle, so if that handle is queued, ProcessQueue defers its
    ''' ceUpdate relationships and keeps it for a later drain.
    ''' </summary>
    Public Sub callback_ObjectClosed(ByVal sender As Object, ByVal e As ObjectClosedEventArgs)
        ddebug(10, String.Format("callback_ObjectClosed - starting ({0} items) (Clearing={1}) )", myReactorQueue.Count, myReactorQueue.CurrentlyClearingQueue.ToString))

        'exit if we are not enabled
        If SuspendEvent Then
            ddebug(10, "callback_ObjectClosed Events Suspended - exiting")
            Exit Sub
        End If
        myReactorQueue.AutoProcessQueue(e.Id.Handle.ToString)
        ddebug(10, String.Format("callback_ObjectClosed - End Processing an item ({0} items) (Clearing={1}) )", myReactorQueue.Count, myReactorQueue.CurrentlyClearingQueue.ToString))

    End Sub
    ''' <summary>
    ''' Drains only when this document's lock goes from AutoWrite to Write while the overall current
    ''' mode is NotLocked.
    ''' </summary>
    Public Sub callback_DocumentLockModeChanged(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentLockModeChangedEventArgs)

        ddebug(10, String.Format("callback_DocumentLockModeChanged - Start with {0} items. Curr = {1}. MyCurr= {2}. Prev = {3} ", myReactorQueue.Count, e.CurrentMode, e.MyCurrentMode, e.MyPreviousMode))
        If SuspendEvent Then
            ddebug(10, "callback_DocumentLockModeChanged  - Exiting - suspended  ")
            Exit Sub
        End If

        If e.CurrentMode = Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.NotLocked _
            And e.MyCurrentMode = Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.Write _
            And e.MyPreviousMode = Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.AutoWrite Then

            myReactorQueue.AutoProcessQueue("")
        End If

        ddebug(10, "callback_DocumentLockModeChanged - exiting")
    End Sub

    Public Sub callback_EnteringQuiescentState(ByVal sender As Object, ByVal e As EventArgs)
        ddebug(10, String.Format("callback_EnteringQuiescentState "))
        callback_General(sender, e)
    End Sub

    ''' <summary>
    ''' Passes "", so no queued handle is treated as just closed.
    ''' </summary>
    Public Sub callback_General(ByVal sender As Object, ByVal e As EventArgs)


        ddebug(10, String.Format("callback_General - Start with {0} items (Clearing={1}) )", myReactorQueue.Count, myReactorQueue.CurrentlyClearingQueue.ToString))
        If SuspendEvent Then
            ddebug(10, "callback_General  - Exiting - suspended  ")
            Exit Sub
        End If
        myReactorQueue.AutoProcessQueue("")
        ddebug(10, "callback_General - exiting")
    End Sub
    ''' <summary>
    ''' Attached by AddEvents to CommandEnded, CommandCancelled and CommandFailed, so a command's
    ''' end drains the queue however the command finished.
    ''' </summary>
    Public Sub callback_CommandEnded(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.CommandEventArgs)


        ddebug(10, String.Format("callback_CommandEnded - Start with {0} items (Clearing={1}) )", myReactorQueue.Count, myReactorQueue.CurrentlyClearingQueue.ToString))
        If SuspendEvent Then
            ddebug(10, "callback_CommandEnded  - Exiting - suspended  ")
            Exit Sub
        End If
        myReactorQueue.AutoProcessQueue("")
        ddebug(10, "callback_CommandEnded - exiting")
    End Sub
    ''' <summary>
    ''' Skips the SuspendEvent test and uses ManualProcessQueue, which ignores SuspendClearQueue. If
    ''' SuspendEvent is set, the drain still removes handles, but without updating or deleting
    ''' anything.
    ''' </summary>
    Public Sub callback_UserInitiated()
        ddebug(10, String.Format("callback_UserInitiated - Start with {0} items (Clearing={1}) )", myReactorQueue.Count, myReactorQueue.CurrentlyClearingQueue.ToString))
        myReactorQueue.ManualProcessQueue()
        ddebug(10, "callback_UserInitiated - exiting")
    End Sub


    ''' <summary>
    ''' Enter with no pick returns status None because AllowNone is set, and nothing runs. The
    ''' pick's ObjectId is mapped through OldIdPtr to the Civil COM object.
    ''' </summary>
    Public Sub UpdateAnObject()
        Dim myEditor As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim AcadApp As Autodesk.AutoCAD.Interop.AcadApplication = ceApp.AcadCOMApp
        Dim myAeccDoc As Autodesk.AECC.Interop.UiLand.AeccDocument = CType(CType(ceApp.AeccCOMApp, Autodesk.AECC.Interop.UiLand.AeccApplication).ActiveDocument, Autodesk.AECC.Interop.UiLand.AeccDocument)
        Dim opts As New PromptEntityOptions(vbCrLf + "Select a entity: ")
        opts.AllowNone = True

        Dim entResult As PromptEntityResult
        entResult = myEditor.GetEntity(opts)

        If entResult.Status = PromptStatus.OK Then
            UpdateAnObject(myAeccDoc.ObjectIdToObject(entResult.ObjectId.OldIdPtr))
        End If
    End Sub

    ''' <summary>
    ''' This routine will update every control entity and surfce associated with the CAD entity
    ''' It is harmless if you don't have any relationships defined, but does take time if you have
    ''' a lot of entities or a lot or reationships for a single entity
    ''' 
    ''' </summary>
    Public Sub UpdateAnObject(ByVal myacadobj As Autodesk.AutoCAD.Interop.Common.AcadEntity)
        ' Follows the same order as UpdateRelationshipsForAnEntity: ceUpdate keys, then
        ' ceReference keys without "slope", then those with it. There is no queue, no
        ' closed-object deferral, no SuspendEvent raising and no window output. A Nothing result
        ' from Read_From_Dictionary counts as no relationships.
        Dim AllRel As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim strRelationshipKey As String
        Dim handle As String
        handle = myacadobj.Handle

        Dim j As Integer
        'first do control entities
        AllRel = Util.Read_From_Dictionary("ceUpdate", handle)
        If AllRel IsNot Nothing Then
            For j = 0 To AllRel.AsArray.GetUpperBound(0)
                strRelationshipKey = CType(AllRel.AsArray(j).Value, String)
                ' Only AutoCAD runtime exceptions are caught per key, and they are logged. Any
                ' other exception ends the whole update.
                Try
                    Dim newrel As New ceRelationShip(strRelationshipKey)
                    newrel.UpdateTarget()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ddebug(1, "UpdateanObject 1", ex)
                End Try

            Next
        End If

        'if we have refernce on slope, then do slope
        AllRel = Util.Read_From_Dictionary("ceReference", handle)
        If AllRel IsNot Nothing Then
            For j = 0 To AllRel.AsArray.GetUpperBound(0)
                strRelationshipKey = CType(AllRel.AsArray(j).Value, String)
                If strRelationshipKey.Contains("slope") = False Then
                    Try

                        Dim newrel As New ceRelationShip(strRelationshipKey)
                        newrel.UpdateTarget()
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        ddebug(1, "UpdateAnObject 2", ex)
                    End Try
                End If
            Next
            For j = 0 To AllRel.AsArray.GetUpperBound(0)
                strRelationshipKey = CType(AllRel.AsArray(j).Value, String)
                If strRelationshipKey.Contains("slope") Then
                    Try
                        Dim newrel As New ceRelationShip(strRelationshipKey)
                        newrel.UpdateTarget()
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        ddebug(1, "updateAnObject 3", ex)
                    End Try
                End If
            Next
        End If


    End Sub
    ''' <summary>
    ''' Returns a Lisp list, ListBegin, one Text per key, then ListEnd. KeyType must be exactly
    ''' "update", "reference" or "both". For example, "both" with two update keys and one reference
    ''' key gives ListBegin, three texts, ListEnd. With no keys it returns Nothing rather than an
    ''' empty list.
    ''' </summary>
    Public Function GetListOfRelationshipKeys(ByVal KeyType As String, ByVal myacadobj As Autodesk.AutoCAD.Interop.Common.AcadEntity) As ResultBuffer
        Dim AllRel As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim AllRel2 As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        AllRel2 = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer 'the resubuffer of stuff

        Dim strRelationshipKey As String
        Dim j As Integer
        Dim handle As String
        Dim NumberOfRelationships As Integer = 0
        handle = myacadobj.Handle


        AllRel2.Add(New TypedValue(LispDataType.ListBegin, -1))
        'first do control entities


        If KeyType = "update" Or KeyType = "both" Then
            AllRel = Util.Read_From_Dictionary("ceUpdate", handle)
            If AllRel IsNot Nothing Then
                For j = 0 To AllRel.AsArray.GetUpperBound(0)
                    strRelationshipKey = CType(AllRel.AsArray(j).Value, String)
                    AllRel2.Add(New TypedValue(LispDataType.Text, strRelationshipKey))
                    NumberOfRelationships += 1
                Next
            End If
        End If
        If KeyType = "reference" Or KeyType = "both" Then
            AllRel = Util.Read_From_Dictionary("ceReference", handle)
            If AllRel IsNot Nothing Then
                For j = 0 To AllRel.AsArray.GetUpperBound(0)
                    strRelationshipKey = CType(AllRel.AsArray(j).Value, String)
                    AllRel2.Add(New TypedValue(LispDataType.Text, strRelationshipKey))
                    NumberOfRelationships += 1
                Next
            End If
        End If

        If NumberOfRelationships > 0 Then
            AllRel2.Add(New TypedValue(LispDataType.ListEnd, -1))
        Else
            ' Dropping the buffer means a caller never receives a ListBegin without its ListEnd.
            AllRel2 = Nothing
        End If

        Return AllRel2
    End Function

    ''' <summary>
    ''' AutoCAD runtime failures while building or deleting the relationship are ignored, so the
    ''' caller gets no sign that nothing was deleted.
    ''' </summary>
    Public Sub DeleteARelationship(ByVal RelationshipKey As String)
        Try
            Dim newrel As New ceRelationShip(RelationshipKey)
            newrel.Delete()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Sub

    ''' <summary>
    ''' On an AutoCAD runtime exception the function runs off its end and returns Nothing, the
    ''' default for a reference-type result.
    ''' </summary>
    Public Function GetRelationshipInfo(ByVal RelationshipKey As String) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Try

            Dim newrel As New ceRelationShip(RelationshipKey)
            Return newrel.ToList
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Function

    ''' <summary>
    ''' Looks the handle up through the Civil COM document and starts from the object's ObjectName.
    ''' Known types get friendlier text, for example "Surface : " and the surface name, or "Profile
    ''' : alignment-name". Any failure, including an unknown handle, gives "n/a".
    ''' </summary>
    Public Function HandleToReadableDescription(ByVal key As String) As String
        Dim tempdesc As String
        Try
            Dim Obj As AcadEntity = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(key)
            tempdesc = Obj.ObjectName
            ' Cogo points and block references and text match ObjectName exactly, while the
            ' surface, vertical alignment and feature line tests compare upper-cased names.
            If Obj.ObjectName = "AeccDbCogoPoint" Then
                Dim myPoint As AeccPoint = Obj
                tempdesc = "CogoPoint :" & myPoint.Number.ToString
            ElseIf Obj.ObjectName.ToUpper = "AECCDBSURFACETIN" Or
                Obj.ObjectName.ToUpper = "AECCDBSURFACETINVOLUME" Or
                Obj.ObjectName.ToUpper = "AECCDBSURFACEGRID" Then
                Dim Surface As AeccSurface = Obj
                tempdesc = "Surface : " & Surface.Name
            ElseIf Obj.ObjectName.ToUpper = "AECCDBVALIGNMENT" Then
                Dim myPoint As AeccProfile = Obj
                tempdesc = "Profile : " & myPoint.Alignment.Name & "-" & myPoint.DisplayName
            ElseIf Obj.ObjectName.ToUpper = "AECCDBFEATURELINE" Then
                Dim myFeatline As AeccLandFeatureLine = Obj
                tempdesc = "Featureline"
            ElseIf Obj.ObjectName = "AcDbBlockReference" Then
                Dim myBlockReference As Autodesk.AutoCAD.Interop.Common.AcadBlockReference = Obj
                tempdesc = "Insert Block"
            ElseIf Obj.ObjectName = "AcDbText" Then
                Dim myText As Autodesk.AutoCAD.Interop.Common.AcadText = Obj
                tempdesc = "Text"
            End If
        Catch ex As System.Exception
            tempdesc = "n/a"
        End Try

        Return tempdesc
    End Function

End Module
