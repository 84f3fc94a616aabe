Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.Civil

Partial Module Global_Relationship

#Region "Global Variables"

    Public AreReactorsLoaded As Boolean = False
    ''' <summary>
    ''' One shared queue receives events from every document AddEvents has run for.
    ''' </summary>
    Public myReactorQueue As New ReactorQueue
    '//
    ' Relationship GUI
    '//
    Public frmDisplayReactors As Object ' Frm_Display
    Private myfrmReactorProcess As frmReactorProcess
    Public myfrmReactorProcessOpen As Boolean

    Public dbClosedEvent As New ArrayList
    ''' <summary>
    ''' Full paths of documents AddEvents has run for.
    ''' </summary>
    Public DocumentsWithEvents As New ArrayList
    ''' <summary>
    ''' When set, every callback and both entity workers return early.
    ''' UpdateRelationshipsForAnEntity raises it while running ceUpdate targets.
    ''' </summary>
    Public SuspendEvent As Boolean

#End Region

    ''' <summary>
    ''' Hooks change, erase, command, Lisp and idle events on the working database and the active
    ''' document. It then attaches ObjectClosed to every object named in the ceUpdate or ceReference
    ''' dictionaries.
    ''' </summary>
    Public Sub AddEvents()

        Dim oLocalDb As Database = HostApplicationServices.WorkingDatabase
        ddebug(1, "ceAddEvents: Entering Add Events")

        ' Each handler is removed before it is added, so running AddEvents again for the same
        ' document does not run a callback twice per event.
        Try
            RemoveHandler oLocalDb.ObjectModified, AddressOf callback_ObjectModified
        Catch
        End Try

        Try
            RemoveHandler DocumentManager.MdiActiveDocument.Editor.EnteringQuiescentState, AddressOf callback_EnteringQuiescentState
        Catch
        End Try

        Try
            RemoveHandler oLocalDb.ObjectErased, AddressOf callback_ObjectErased
        Catch
        End Try
        Try
            RemoveHandler DocumentManager.MdiActiveDocument.LispEnded, AddressOf callback_General

        Catch
        End Try

        Try
            RemoveHandler DocumentManager.MdiActiveDocument.LispCancelled, AddressOf callback_General
        Catch
        End Try

        Try
            RemoveHandler DocumentManager.MdiActiveDocument.CommandEnded, AddressOf callback_CommandEnded
        Catch
        End Try

        Try
            RemoveHandler DocumentManager.MdiActiveDocument.CommandCancelled, AddressOf callback_CommandEnded
        Catch
        End Try

        Try
            RemoveHandler DocumentManager.MdiActiveDocument.CommandFailed, AddressOf callback_CommandEnded
        Catch
        End Try
        ' object events
        AddHandler oLocalDb.ObjectModified, AddressOf callback_ObjectModified
        AddHandler oLocalDb.ObjectErased, AddressOf callback_ObjectErased

        ' application events
        AddHandler DocumentManager.MdiActiveDocument.Editor.EnteringQuiescentState, AddressOf callback_EnteringQuiescentState
        AddHandler DocumentManager.MdiActiveDocument.LispEnded, AddressOf callback_General
        AddHandler DocumentManager.MdiActiveDocument.LispCancelled, AddressOf callback_General
        AddHandler DocumentManager.MdiActiveDocument.CommandEnded, AddressOf callback_CommandEnded
        AddHandler DocumentManager.MdiActiveDocument.CommandCancelled, AddressOf callback_CommandEnded
        AddHandler DocumentManager.MdiActiveDocument.CommandFailed, AddressOf callback_CommandEnded

        AreReactorsLoaded = True
        ddebug(1, "ceAddEvents:  Added Reactors")

        ' lets add reactors that right now are not loaded (will of been by a previous drawing- will attach to the Database
        '   (we are attaching to the screen- so it doesnt have to be"drawing")

        Dim mystrs As New ArrayList
        ' Collects every key of ceUpdate and ceReference without duplicates, so each object gets
        ' one close handler.
        Dim Trans As Transaction = oLocalDb.TransactionManager.StartTransaction
        Try
            Dim NOD As DBDictionary = DirectCast(Trans.GetObject(oLocalDb.NamedObjectsDictionaryId, OpenMode.ForWrite), DBDictionary)
            Dim DICT_Update As DBDictionary = DirectCast(Trans.GetObject(NOD.GetAt("ceUpdate"), OpenMode.ForWrite), DBDictionary)
            Dim myentry As System.Collections.DictionaryEntry
            Dim mystr As String
            For Each myentry In DICT_Update
                mystr = myentry.Key.ToString
                If Not mystrs.Contains(mystr) Then
                    mystrs.Add(mystr)
                End If

            Next

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ddebug(1, "Util.Read_From_Dictionary", ex)
        Finally
            ' Commit runs whether or not the read threw. Nothing is changed before it.
            Trans.Commit()
            Trans.Dispose()
        End Try

        Trans = oLocalDb.TransactionManager.StartTransaction
        Try
            Dim NOD As DBDictionary = DirectCast(Trans.GetObject(oLocalDb.NamedObjectsDictionaryId, OpenMode.ForWrite), DBDictionary)

            Dim DICT_Reference As DBDictionary = DirectCast(Trans.GetObject(NOD.GetAt("ceReference"), OpenMode.ForWrite), DBDictionary)
            Dim myentry As System.Collections.DictionaryEntry
            Dim mystr As String
            For Each myentry In DICT_Reference
                mystr = myentry.Key.ToString
                If Not mystrs.Contains(mystr) Then
                    mystrs.Add(mystr)
                End If

            Next

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ddebug(1, "Util.Read_From_Dictionary", ex)
        Finally
            Trans.Commit()
            Trans.Dispose()
        End Try

        ' end of - lets add reactors
        '------------
        ' lets detect drawing changes between drawings- keep track of the name of the previous drawing
        ' we want to add events for every drawing that is editing

        Dim oDoc As Autodesk.AutoCAD.ApplicationServices.Document
        oDoc = DocumentManager.MdiActiveDocument
        Dim myLocaldb As Database = oDoc.Database

        Trans = oLocalDb.TransactionManager.StartTransaction

        Dim curDoc As Autodesk.AutoCAD.ApplicationServices.Document = DocumentManager.MdiActiveDocument


        Try
            For Each StrKey As String In mystrs
                ' handle is a hex key
                Dim ID As ObjectId
                Dim ent As DBObject = Nothing

                ' Keys are hex handle strings; "2A3" becomes 675.
                Dim l As Long = Convert.ToInt64(StrKey, 16)


                ' A key whose object no longer exists makes this throw. That key is skipped and
                ' the loop goes on with the later keys.
                Try
                    ID = myLocaldb.GetObjectId(False, New Handle(l), 1)
                    ent = Trans.GetObject(ID, OpenMode.ForRead)
                Catch
                    Continue For
                End Try

                Try
                    ' Removed first so a repeated AddEvents does not attach the same handler twice
                    ' to one object.
                    RemoveHandler ent.ObjectClosed, AddressOf callback_ObjectClosed
                Catch
                End Try
                ' ObjectClosed is the main trigger that drains the queues.
                AddHandler ent.ObjectClosed, AddressOf callback_ObjectClosed

            Next

            Trans.Commit()
            Trans.Dispose()

        Catch
            If Not Trans.IsDisposed Then Trans.Dispose()
        Finally
            If Not Trans.IsDisposed Then Trans.Dispose()
        End Try
        Dim sCurDwgName As String
        sCurDwgName = ceApp.AcadCOMApp.ActiveDocument.FullName
        DocumentsWithEvents.Add(sCurDwgName)

    End Sub

    ''' <summary>
    ''' True when TypeName, the ToString of a modified or erased object, is one of the type
    ''' names whose objects callback_ObjectModified and callback_ObjectErased queue. The match
    ''' is exact: Select Case compares like =, here case-sensitive, and trailing spaces count.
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
    ''' Updates the AutoCAD reactor queue
    ''' </summary>
    ''' <param name="sender">used by AutoCAD to send events</param>
    ''' <param name="e">any event is forwarded from AutoCAD to this function</param>
    ''' <remarks></remarks>
    Public Sub callback_ObjectModified(ByVal sender As Object, ByVal e As ObjectEventArgs)
        ' This logging runs before the SuspendEvent check.
        ddebug(14, String.Format("callback_ObjectModified - starting - {0} {1}", e.DBObject.ToString, e.DBObject.Handle.ToString))
        If SuspendEvent Then
            ddebug(14, "callback_ObjectModified Events Suspended - exiting")
            Exit Sub
        End If

        ' Symbol table records are excluded by type before the string test below.
        If TypeOf e.DBObject Is LinetypeTableRecord Or TypeOf e.DBObject Is RegAppTableRecord Or _
        TypeOf e.DBObject Is TextStyleTableRecord Or TypeOf e.DBObject Is BlockTableRecord Or TypeOf e.DBObject Is DimStyleTableRecord Then
            'these objs should not be processed like this
            ddebug(14, "callback_ObjectModified first filter detected - exiting")
            Exit Sub
        Else
            ddebug(14, "callback_ObjectModified - past first filter")
        End If

        ' Only objects whose ToString equals one of the names in IsQueuedTypeName exactly are
        ' queued; anything else is ignored. The comparison is case-sensitive and includes any
        ' trailing space.
        If IsQueuedTypeName(e.DBObject.ToString) Then
            ' pass


        Else
            ddebug(14, "callback_ObjectModified second filter detected - exiting")
            Exit Sub
        End If

        ddebug(10, String.Format("callback_ObjectModified - Trying to add - {0} {1}", e.DBObject.ToString, e.DBObject.Handle.ToString))

        ' Handle.ToString gives the hex form also used as dictionary keys.
        myReactorQueue.Add(e.DBObject.Handle.ToString)

    End Sub

    ''' <summary>
    ''' Updates the AutoCAD reactor queue on a callback erase
    ''' </summary>
    ''' <param name="sender">used by AutoCAD to send events</param>
    ''' <param name="e">any event is forwarded from AutoCAD to this function</param>
    ''' <remarks></remarks>
    Public Sub callback_ObjectErased(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.DatabaseServices.ObjectErasedEventArgs)
        ddebug(14, String.Format("callback_ObjectErased - starting - {0} {1}", e.DBObject.ToString, e.DBObject.Handle.ToString))

        If SuspendEvent Then
            ddebug(14, "callback_ObjectErased Events Suspended - exiting")

            Exit Sub
        End If

        If TypeOf e.DBObject Is LinetypeTableRecord Or TypeOf e.DBObject Is RegAppTableRecord Or _
        TypeOf e.DBObject Is TextStyleTableRecord Or TypeOf e.DBObject Is BlockTableRecord Or TypeOf e.DBObject Is DimStyleTableRecord Then
            'these objs should not be processed like this
            ddebug(14, "callback_ObjectErased first filter detected - exiting")
            Exit Sub
        Else
            ddebug(14, "callback_ObjectErased - past first filter")
        End If

        ' The same type names as in callback_ObjectModified, from IsQueuedTypeName.
        If IsQueuedTypeName(e.DBObject.ToString) Then
            ' pass


        Else
            ddebug(14, "callback_ObjectErased second filter detected - exiting")
            Exit Sub
        End If

        ddebug(10, String.Format("callback_ObjectErased - Trying to add - {0} {1}", e.DBObject.ToString, e.DBObject.Handle.ToString))
        myReactorQueue.AddDeleted(e.DBObject.Handle.ToString)


    End Sub

    ''' <summary>
    ''' Updates the AutoCAD reactor queue. It is called once an object is closed. This is the main processing event.
    ''' </summary>
    ''' <param name="sender">used by AutoCAD to send events</param>
    ''' <param name="e">any event is forwarded from AutoCAD to this function</param>
    ''' <remarks></remarks>
    Public Sub callback_ObjectClosed(ByVal sender As Object, ByVal e As ObjectClosedEventArgs)
        ddebug(10, String.Format("callback_ObjectClosed - starting ({0} items) (Clearing={1}) )", myReactorQueue.Count, myReactorQueue.CurrentlyClearingQueue.ToString))

        If SuspendEvent Then
            ddebug(10, "callback_ObjectClosed Events Suspended - exiting")
            Exit Sub
        End If

        ' Passes the closing object's handle, so that handle is processed in closed mode.
        myReactorQueue.AutoProcessQueue(e.Id.Handle.ToString)
        ddebug(10, String.Format("callback_ObjectClosed - End Processing an item ({0} items) (Clearing={1}) )", myReactorQueue.Count, myReactorQueue.CurrentlyClearingQueue.ToString))

    End Sub

    Public Sub callback_DocumentLockModeChanged(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentLockModeChangedEventArgs)
        ddebug(10, String.Format("callback_DocumentLockModeChanged - Start with {0} items. Curr = {1}. MyCurr= {2}. Prev = {3} ", myReactorQueue.Count, e.CurrentMode, e.MyCurrentMode, e.MyPreviousMode))

        If SuspendEvent Then
            ddebug(10, "callback_DocumentLockModeChanged  - Exiting - suspended  ")

            Exit Sub
        End If
        ' Processing runs only when all three lock modes match.
        If e.CurrentMode = Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.NotLocked _
        And e.MyCurrentMode = Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.Write _
        And e.MyPreviousMode = Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.AutoWrite Then
            myReactorQueue.AutoProcessQueue("")
        End If
        ddebug(10, "callback_DocumentLockModeChanged - exiting")
    End Sub

    Public Sub callback_EnteringQuiescentState(ByVal sender As Object, ByVal e As System.EventArgs)
        ddebug(10, "callback_EnteringQuiescentState ")
        callback_General(sender, e)
    End Sub

    Public Sub callback_General(ByVal sender As Object, ByVal e As System.EventArgs)

        ddebug(10, String.Format("callback_General - Start with {0} items (Clearing={1}) )", myReactorQueue.Count, myReactorQueue.CurrentlyClearingQueue.ToString))

        If SuspendEvent Then
            ddebug(10, "callback_General  - Exiting - suspended  ")

            Exit Sub
        End If
        myReactorQueue.AutoProcessQueue("")
        ddebug(10, "callback_General - exiting")

    End Sub

    Public Sub callback_CommandEnded(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.CommandEventArgs)
        ddebug(10, String.Format("callback_CommandEnded - Start with {0} items (Clearing={1}) )", myReactorQueue.Count, myReactorQueue.CurrentlyClearingQueue.ToString))

        If SuspendEvent Then
            ddebug(10, "callback_CommandEnded  - Exiting - suspended  ")

            Exit Sub
        End If
        ' Command end, cancel and failure all drain the queues the same way.
        myReactorQueue.AutoProcessQueue("")
        ddebug(10, "callback_CommandEnded - exiting")
    End Sub

    Public Sub callback_UserInitiated()
        ddebug(10, String.Format("callback_UserInitiated - Start with {0} items (Clearing={1}) )", myReactorQueue.Count, myReactorQueue.CurrentlyClearingQueue.ToString))
        ' Runs even when SuspendClearQueue is set. SuspendEvent is still honoured inside the
        ' entity workers.
        myReactorQueue.ManualProcessQueue()
        ddebug(10, "callback_UserInitiated - exiting")
    End Sub

    ''' <summary>
    ''' Asks the user for an object then pushes it to the ReactorQueue.Add() function
    ''' </summary>        
    Public Sub UpdateAnObject()
        Dim ed As Editor = DocumentManager.MdiActiveDocument.Editor
        Dim acApp As Autodesk.AutoCAD.Interop.AcadApplication = ceApp.AcadCOMApp
        Dim aeccApp As Autodesk.AECC.Interop.UiLand.AeccApplication = ceApp.AeccCOMApp
        Dim acDoc As Autodesk.AECC.Interop.UiLand.AeccDocument = aeccApp.ActiveDocument

        Dim myacadobj As AcadEntity
        Dim Opt As PromptEntityOptions

        Opt = New PromptEntityOptions(vbCrLf & _
            "Select a entity: ")
        ' Pressing Enter gives a status other than OK, so nothing is updated.
        Opt.AllowNone = True

        Dim Res As PromptEntityResult = ed.GetEntity(Opt)

        If Res.Status = PromptStatus.OK Then
            ' Turns the .NET ObjectId into the COM object through the Civil document.
            myacadobj = acDoc.ObjectIdToObject(Res.ObjectId.OldIdPtr)

            UpdateAnObject(myacadobj)

        End If
    End Sub

    ''' <summary>
    ''' Runs one object's relationships directly, without the queue, the circular check or a
    ''' SuspendEvent check. Order: ceUpdate first, then references without "slope", then references
    ''' with "slope".
    ''' </summary>
    Public Sub UpdateAnObject(ByVal myacadobj As AcadEntity)
        Dim myRelationshipListBuffer As ResultBuffer
        Dim myRelationshipStringToAdd As String
        Dim myRelationship As ceRelationShip
        Dim i As Integer

        Dim strHand As String = myacadobj.Handle

        ' try to update the object- read all of the relationships
        ' first we try to handle update records- in this case we treat them as 2 way handles, and update everything
        ' AND add this as a reference

        myRelationshipListBuffer = Read_From_Dictionary("ceUpdate", strHand)
        If Not myRelationshipListBuffer Is Nothing Then

            For i = 0 To myRelationshipListBuffer.AsArray.GetUpperBound(0)
                myRelationshipStringToAdd = myRelationshipListBuffer.AsArray(i).Value
                Try
                    myRelationship = New ceRelationShip(myRelationshipStringToAdd)
                    myRelationship.UpdateTarget()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ddebug(1, "UpdateanObject 1", ex)
                End Try
            Next
        End If


        'here we read all of the references- AFTER we updated updates
        myRelationshipListBuffer = Read_From_Dictionary("ceReference", strHand)
        If Not myRelationshipListBuffer Is Nothing Then

            For i = 0 To myRelationshipListBuffer.AsArray.GetUpperBound(0)
                myRelationshipStringToAdd = myRelationshipListBuffer.AsArray(i).Value

                If Not myRelationshipStringToAdd.Contains("slope") Then
                    Try
                        myRelationship = New ceRelationShip(myRelationshipStringToAdd)
                        myRelationship.UpdateTarget()

                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        ddebug(1, "UpdateAnObject 2", ex)

                    End Try
                End If
            Next
            For i = 0 To myRelationshipListBuffer.AsArray.GetUpperBound(0)
                myRelationshipStringToAdd = myRelationshipListBuffer.AsArray(i).Value

                If myRelationshipStringToAdd.Contains("slope") Then
                    Try
                        myRelationship = New ceRelationShip(myRelationshipStringToAdd)
                        myRelationship.UpdateTarget()

                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        ddebug(1, "updateAnObject 3", ex)
                    End Try
                End If
            Next

        End If


    End Sub

    ''' <summary>
    ''' Returns a list of relationship which contain a given information
    ''' </summary>
    ''' <param name="KeyType">Input Parameter -Must be "update" or "reference" or "both". If it is "update" only relationship keys from the ceUpdates list are searched , if it is "reference" only relationship keys from the ceReference list are searched, otherwise both are searched</param>
    ''' <param name="myacadobj">Input Parameter-A handle to an AutoCAD object</param>
    ''' <returns>A list of relationship keys in the order specified here: KeyType (blank or "both")- 1. First all Updates 2. Then all references, (IF KeyType ="update")-1. First all Updates (IF KeyType ="reference")-1. Then all references </returns>
    ''' <remarks>A ResultBuffer does not expose the underlying structure as a collection or a list. To query a specific TypedValue inside of a ResultBuffer use something like the code I am including here to return an array</remarks>
    Public Function GetListOfRelationshipKeys(ByVal KeyType As String, ByVal myacadobj As AcadEntity) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        ' Returns a Lisp list of relationship keys, or Nothing when none are found. KeyType "both"
        ' with 2 update keys and 1 reference key gives 5 values: ListBegin, 3 texts and ListEnd.
        Dim myRelationshipListBuffer, returnresultbuffer As ResultBuffer


        returnresultbuffer = New ResultBuffer

        Dim myRelationshipStringToAdd As String

        Dim i As Integer
        Dim numberadded As Integer = 0

        Dim strHand As String = myacadobj.Handle

        returnresultbuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin, -1))

        ' KeyType is compared exactly, so "Update" or "Both" match neither branch.
        If KeyType = "update" Or KeyType = "both" Then

            myRelationshipListBuffer = Read_From_Dictionary("ceUpdate", strHand)
            If Not myRelationshipListBuffer Is Nothing Then
                For i = 0 To myRelationshipListBuffer.AsArray.GetUpperBound(0)
                    myRelationshipStringToAdd = myRelationshipListBuffer.AsArray(i).Value
                    returnresultbuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, myRelationshipStringToAdd))
                    numberadded += 1
                Next
            End If

        End If


        If KeyType = "reference" Or KeyType = "both" Then
            myRelationshipListBuffer = Read_From_Dictionary("ceReference", strHand)
            If Not myRelationshipListBuffer Is Nothing Then
                For i = 0 To myRelationshipListBuffer.AsArray.GetUpperBound(0)
                    myRelationshipStringToAdd = myRelationshipListBuffer.AsArray(i).Value
                    returnresultbuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, myRelationshipStringToAdd))
                    numberadded += 1
                Next
            End If
        End If

        ' The opening ListBegin is discarded with the buffer when no key was added.
        If numberadded > 0 Then
            returnresultbuffer.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd, -1))
        Else
            returnresultbuffer = Nothing
        End If
        Return returnresultbuffer
    End Function

    ''' <summary>
    ''' Given a key- it deletes a relationship
    ''' </summary>
    ''' <param name="RelationshipKey">Input Parameter-Relationship Key</param>    
    ''' <remarks></remarks>
    Public Sub DeleteARelationship(ByVal RelationshipKey As String)
        'a Relationship Key is a 'ZZEE' string

        Try
            ' Only AutoCAD runtime exceptions are swallowed; others reach the caller.
            Dim myRelationship As New ceRelationShip(RelationshipKey)
            myRelationship.Delete()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

    End Sub

    ''' <summary>
    ''' Given a key- it returns a result buffer with information about that relationship
    ''' </summary>
    ''' <param name="RelationshipKey">Input Parameter-Relationship Key (string)</param>
    ''' <returns>A result buffer with the data of a relationship</returns>
    ''' <remarks>This function is designed mainly for a deletion undo</remarks>
    Public Function GetRelationshipInfo(ByVal RelationshipKey As String) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        'a Relationship Key is a 'ZZEE' string
        'Returns a result buffer with information about the relationship

        Try
            ' After an AutoCAD runtime exception the function falls through and returns Nothing.
            Dim myRelationship As New ceRelationShip(RelationshipKey)
            Return myRelationship.ToList
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Function

    ''' <summary>
    ''' Returns the COM ObjectName, or a friendlier text for some types such as "CogoPoint :12". Any
    ''' failure, including an unknown handle, returns "n/a".
    ''' </summary>
    Public Function HandleToReadableDescription(ByVal key As String) As String
        Try
            Dim obj As AcadEntity = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(key)
            Dim ReadableDescription As String = obj.ObjectName

            ' CogoPoint and the AcDb names are compared case-sensitively; the other names are
            ' upper-cased first.
            If obj.ObjectName = "AeccDbCogoPoint" Then
                Dim mypoint As Autodesk.AECC.Interop.Land.AeccPoint = obj
                ReadableDescription = "CogoPoint :" & mypoint.Number.ToString
            ElseIf obj.ObjectName.ToUpper = "AECCDBSURFACETIN" Or obj.ObjectName.ToUpper = "AECCDBSURFACETINVOLUME" Or obj.ObjectName.ToUpper = "AECCDBSURFACEGRID" Then
                Dim mysurface As Autodesk.AECC.Interop.Land.AeccSurface = obj
                ReadableDescription = "Surface : " & mysurface.Name
            ElseIf obj.ObjectName.ToUpper = "AECCDBVALIGNMENT" Then
                Dim myprofile As Autodesk.AECC.Interop.Land.AeccProfile = obj
                ReadableDescription = "Profile : " & myprofile.Alignment.Name & "-" & myprofile.DisplayName
            ElseIf obj.ObjectName.ToUpper = "AECCDBFEATURELINE" Then ' AeccFeatureline
                Dim myFeatureLine As Autodesk.AECC.Interop.Land.AeccLandFeatureLine = obj
                ReadableDescription = "Featureline"
            ElseIf obj.ObjectName = "AcDbBlockReference" Then
                Dim myBlockReference As Autodesk.AutoCAD.Interop.Common.AcadBlockReference = obj
                ReadableDescription = "Insert Block"

            ElseIf obj.ObjectName = "AcDbText" Then
                Dim myText As Autodesk.AutoCAD.Interop.Common.AcadText = obj
                ReadableDescription = "Text"

            End If

            Return ReadableDescription
        Catch
            Return "n/a"
        End Try
    End Function

End Module
