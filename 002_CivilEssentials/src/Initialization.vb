' Keeps links between drawing objects and the labels that depend on them, and refreshes those
' labels after each command. When loaded, it hooks document events so that each database reports
' modify, erase and begin-save events and each document reports command-end events. Each database
' has its own LinkedObjectManager, held in a shared dictionary, while the shared m_linkManager and
' m_entitiesToUpdate follow the current document. A modification queues an id that has links.
' Command end then walks the queue and hands each linked item to its label updater by link type,
' erasure drops links, and begin-save writes a database's links back into it. A second shared part
' reads part-parameter definitions from an XML file named in the user profile, loads them on first
' access, and flags the ones that pipes or structures use.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports System.IO

Imports AeccPipesMgd
Imports AeccDbMgd
Imports System.Xml

''' <summary>
''' AutoCAD calls Initialize on the instance it creates for this extension. Command methods that are
''' not shared make it create further instances, and each one's constructor subscribes the active
''' document again.
''' </summary>
Public Class Initialization
    Implements IExtensionApplication
    Private bAutoCADFinished As Boolean
    ''' <summary>
    ''' Set only by CheckLayerCreated. bAutoCADFinished is set to True there when the layer exists
    ''' and is never reset.
    ''' </summary>
    Private bCheckLayer As Boolean

    ''' <summary>
    ''' True while onDocumentCreated runs its loading step. It is reset on success and on exception.
    ''' </summary>
    Public Shared m_C3DLoading As Boolean = False
    ''' <summary>
    ''' The handlers read this current-document manager, not the manager of the database that raised
    ''' the event.
    ''' </summary>
    Public Shared m_linkManager As LinkedObjectManager
    ''' <summary>
    ''' Keyed by Database. Entries are added for the initial active document, on activation, on
    ''' creation and on reload, and are removed when a document is about to be destroyed.
    ''' </summary>
    Private Shared m_linkManagers As New Dictionary(Of Database, LinkedObjectManager)
    ''' <summary>
    ''' Ids of modified objects that have links, held without duplicates. The queue is emptied after
    ''' each command and replaced on activation and creation.
    ''' </summary>
    Public Shared m_entitiesToUpdate As ObjectIdCollection
    ''' <summary>
    ''' The instance that Initialize ran on. RemoveHandlers uses it to unhook that instance's
    ''' delegates from any other instance.
    ''' </summary>
    Private Shared s_extension As Initialization

    ''' <summary>
    ''' Document events are hooked before ShouldUpdate is set, so documents opened later are
    ''' subscribed. The manager given to the active document here is empty, because LoadFromDatabase
    ''' is not called; its links arrive through C3DRLOADLINKS.
    ''' </summary>
    Public Sub Initialize() Implements IExtensionApplication.Initialize
        '    'Register the event handler so that
        '    'we can track opening/creating of documents.
        '    'We could keep track of it for ourselves,
        '    'but would have to instantiate all of
        '    'the DynamicBlocks class documents first

        Dim basin As Object = New CatchBasin()

        With Application.DocumentManager
            AddHandler .DocumentCreated, AddressOf onDocumentCreated
            AddHandler .DocumentActivated, AddressOf onDocumentActivated
            AddHandler .DocumentToBeDestroyed, AddressOf onDocumentToBeDestroyed
        End With

        ShouldUpdate = True
        s_extension = Me
        m_linkManager = New LinkedObjectManager()
        m_entitiesToUpdate = New ObjectIdCollection()
        ' Registering the active document means a later activation finds this manager through
        ' TryGetValue and does not load a second one.
        If Application.DocumentManager.MdiActiveDocument IsNot Nothing Then m_linkManagers(Application.DocumentManager.MdiActiveDocument.Database) = m_linkManager
        '    'From the examples
        For Each ldoc As Document In Application.DocumentManager
            ' Removing a handler that is not attached does nothing. Remove-then-add therefore
            ' leaves each open document with exactly one subscription from this instance,
            ' including the active document the constructor already hooked.
            With ldoc.Database
                RemoveHandler .ObjectModified, AddressOf OnObjectModified
                RemoveHandler .ObjectErased, AddressOf OnObjectErased
                RemoveHandler .BeginSave, AddressOf OnBeginSave
                RemoveHandler ldoc.CommandEnded, AddressOf OnCommandEnded
                AddHandler .ObjectModified, AddressOf OnObjectModified
                AddHandler .ObjectErased, AddressOf OnObjectErased
                AddHandler .BeginSave, AddressOf OnBeginSave
                AddHandler ldoc.CommandEnded, AddressOf OnCommandEnded
            End With
        Next
        '-------------------------------------------------------
        '-------------------------------------------------------
    End Sub
    ''' <summary>
    ''' Removes this instance's handlers and the extension instance's. Failures, such as having no
    ''' active document, are swallowed.
    ''' </summary>
    Public Sub RemoveHandlers()
        Try
            Dim adoc As Document = Application.DocumentManager.MdiActiveDocument
            ' With no Initialize instance recorded, Me appears twice and the second pass removes
            ' nothing. Only the active document is unhooked, and DocumentCreated stays hooked.
            For Each target As Initialization In {Me, If(s_extension, Me)}
                With adoc.Database
                    RemoveHandler .ObjectModified, AddressOf target.OnObjectModified
                    RemoveHandler .ObjectErased, AddressOf target.OnObjectErased
                    RemoveHandler .BeginSave, AddressOf target.OnBeginSave
                End With
                RemoveHandler adoc.CommandEnded, AddressOf target.OnCommandEnded
            Next
        Catch ex As System.Exception

        End Try

    End Sub
    ''' <summary>
    ''' The manager and queue are shared fields. Each activation switches to the activated
    ''' document's manager, loaded from it the first time, and starts a new queue, so ids still
    ''' queued for the previous document are dropped.
    ''' </summary>
    Public Sub onDocumentActivated(sender As Object, e As DocumentCollectionEventArgs)

        Dim doc As Document = e.Document

        If doc IsNot Nothing Then
            Dim db As Database = doc.Database

            ' Each activation gets a fresh queue, even when the manager is found in the
            ' dictionary.
            m_entitiesToUpdate = New ObjectIdCollection()
            ' TryGetValue writes straight into the shared field, so on a hit no further step is
            ' needed. On a miss a new manager is loaded from the database and registered.
            If Not m_linkManagers.TryGetValue(db, m_linkManager) Then
                m_linkManager = New LinkedObjectManager()
                m_linkManager.LoadFromDatabase(db)
                m_linkManagers(db) = m_linkManager
            End If
        End If
    End Sub

    Public Sub onDocumentToBeDestroyed(sender As Object, e As DocumentCollectionEventArgs)
        ' Only the dictionary entry is dropped. m_linkManager can still refer to this document's
        ' manager until another document is activated or created.
        If e.Document IsNot Nothing Then m_linkManagers.Remove(e.Document.Database)
    End Sub

    Public Sub onDocumentCreated(sender As Object, e As DocumentCollectionEventArgs)

        ' When ShouldUpdate is False, the new document gets no handlers. Activation does not
        ' subscribe handlers, so this document stays unhooked.
        If ShouldUpdate = False Then Return
        'From the examples but attached to new docs
        Try
            Dim ldoc As Document = e.Document
            With ldoc.Database
                AddHandler .ObjectModified, AddressOf OnObjectModified
                AddHandler .ObjectErased, AddressOf OnObjectErased
                AddHandler .BeginSave, AddressOf OnBeginSave
            End With
            AddHandler ldoc.CommandEnded, AddressOf OnCommandEnded
            '-------------------------------------------------------

            'overrides for new document
            m_linkManager = New LinkedObjectManager()
            m_entitiesToUpdate = New ObjectIdCollection()

            'reload all links for the document
            m_linkManager.LoadFromDatabase(ldoc.Database)
            ' When activation of this same document follows, TryGetValue finds this manager and it
            ' is not loaded again.
            m_linkManagers(ldoc.Database) = m_linkManager

            m_C3DLoading = True
            For i = 0 To m_linkManager.Count() - 1 Step 1

            Next

            m_C3DLoading = False
        Catch ex As System.Exception
            m_C3DLoading = False
        End Try

    End Sub
    ''' <summary>
    ''' Creates objects, sets up event handlers
    ''' </summary>
    Public Sub New()
        ' The constructor subscribes only the active document, if any. Initialize later
        ' subscribes every open document.
        Dim adoc As Document = Application.DocumentManager.MdiActiveDocument
        'Set up event handlers for the initial (probable) document
        _UDPValues = New List(Of PipeNetworkUDP)
        ' _UDPValues is shared, so each construction replaces it with an empty list, and the next
        ' UDPValues read reloads the XML.
        If adoc Is Nothing Then Return
        Dim adb As Database = adoc.Database

        With adb
            AddHandler .ObjectModified, AddressOf OnObjectModified
            AddHandler .ObjectErased, AddressOf OnObjectErased
            AddHandler .BeginSave, AddressOf OnBeginSave
        End With
        AddHandler adoc.CommandEnded, AddressOf OnCommandEnded

    End Sub
    ''' <summary>
    ''' Just in case we need this again
    ''' </summary>
    Protected Overrides Sub Finalize()
        '    'remove all event handlers
        Try
            ' Runs when the instance is garbage collected. Only the active document is unhooked,
            ' and any exception, including having no active document, is swallowed.
            Dim adoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim adb As Database = adoc.Database
            With adb
                RemoveHandler .ObjectModified, AddressOf OnObjectModified
                RemoveHandler .ObjectErased, AddressOf OnObjectErased
                RemoveHandler .BeginSave, AddressOf OnBeginSave
            End With
            RemoveHandler adoc.CommandEnded, AddressOf OnCommandEnded
        Catch ex As System.Exception

        End Try
    End Sub
    ''' <summary>
    ''' This reloads links from the active document into a new manager without resetting the
    ''' queue.
    ''' </summary>
    <CommandMethod("C3DRLOADLINKS")>
    Public Sub LoadLinkSettings()
        'load links
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        m_linkManager = New LinkedObjectManager()
        ' Replacing the dictionary entry makes OnBeginSave save the reloaded manager rather than
        ' the previous one.
        m_linkManagers(db) = m_linkManager
        m_linkManager.LoadFromDatabase(db) 'everything else!
    End Sub

    <CommandMethod("C3DRTurnOffLinks")>
    Public Sub RemoveLinkSettings()
        ' Handlers are unhooked, but ShouldUpdate, the managers and the queue are left as they
        ' are.
        RemoveHandlers()
    End Sub

    ''' <summary>
    ''' Only ids known to the current manager are queued. For example, a linked object changed twice
    ''' within one command is queued once.
    ''' </summary>
    Private Sub OnObjectModified(sender As Object, e As ObjectEventArgs)
        '        'for now just mark ObjectId as modified
        '        'if not already on the list
        Try
            If ShouldUpdate = False Then Return
            ' Changes made during U, UNDO or any command chain that contains exporttoautocad are
            ' not queued, so they trigger no label refresh.
            If CheckForCommandsToNotTrack() Then Return
            Dim ent As DBObject = e.DBObject
            Dim id As ObjectId = ent.ObjectId
            If m_linkManager.Contains(id) Then
                If Not m_entitiesToUpdate.Contains(id) Then
                    m_entitiesToUpdate.Add(id)
                End If
            End If
        Catch ex As System.Exception

        End Try

    End Sub
    Private Sub OnObjectErased(sender As Object, e As ObjectErasedEventArgs)
        If ShouldUpdate = False Then Return
        ' Erased is False when an erase is undone. In that case nothing is done, and links removed
        ' earlier are not restored.
        If e.Erased Then
            'remove all links
            m_linkManager.RemoveLinks(e.DBObject.ObjectId)
        End If
    End Sub
    ''' <summary>
    ''' sender is the database being saved, so its own links are written into the file being saved. A
    ''' database whose links were never loaded is left as it is.
    ''' </summary>
    Private Sub OnBeginSave(sender As Object, e As DatabaseIOEventArgs)
        '        'save the .... database
        If ShouldUpdate = False Then Return
        Dim db As Database = TryCast(sender, Database)
        ' Only a Database sender can be matched against the dictionary.
        If db Is Nothing Then Return
        Dim manager As LinkedObjectManager = Nothing
        If m_linkManagers.TryGetValue(db, manager) Then manager.SaveToDatabase(db)
    End Sub

    ''' <summary>
    ''' Exceptions inside an id's update are caught per id, so one failing id does not stop the
    ''' rest.
    ''' </summary>
    Private Sub OnCommandEnded(sender As Object, e As Autodesk.AutoCAD.ApplicationServices.CommandEventArgs)

        If ShouldUpdate = False Then Return
        Try
            'update all objects that need to be updated
            For Each id As ObjectId In m_entitiesToUpdate
                Dim linkedId As ObjectId = id

                Dim rxc As RXClass = TryCast(SystemObjects.ClassDictionary("AeccDbVAlignment"), RXClass)
                ' If the AeccDbVAlignment class is not registered, the method returns before
                ' Clear, so the queued ids stay for the next command.
                If rxc Is Nothing Then
                    Return
                End If
                ' Created once per queued id. Invert labels collected here are unlinked only after
                ' the loop over that id's linked items has ended.
                Dim RemoveLabelWatchList As New List(Of LinkedItem)

                Try
                    'get v alignments
                    Dim lk = m_linkManager.GetLinkedObjects(linkedId)
                    ' Three link types are dispatched to their updaters, and any other type is
                    ' skipped.
                    For Each item As LinkedItem In lk
                        If item.Type = LinkedItem.LinkType.PipeInterferenceLabel Then
                            Dim sLabel As PipeInterferenceLinkedItem = CType(item, PipeInterferenceLinkedItem)
                            PipeInterferenceLabels.UpdatePipeLabels(sLabel)
                        ElseIf item.Type = LinkedItem.LinkType.SuperimposedLabel Then
                            Dim sLabel As SuperImposedLabelLinkedItem = CType(item, SuperImposedLabelLinkedItem)
                            SuperimposedLabelsCommand.UpdateLabel(sLabel)
                        ElseIf item.Type = LinkedItem.LinkType.InvertLabel Then
                            Dim sLabel As InvertLabelLinkedItem = CType(item, InvertLabelLinkedItem)
                            ' An invert label that reports it should no longer be watched is not
                            ' updated but is unlinked below.
                            If sLabel.ShouldRemoveWatch() Then
                                RemoveLabelWatchList.Add(item)
                            Else
                                sLabel.UpdateInvertLabel()
                            End If

                        End If
                    Next

                Catch ex As System.Exception

                End Try
                ' Runs even when an update threw partway through, covering the items collected
                ' before the throw.
                For Each item In RemoveLabelWatchList
                    m_linkManager.RemoveLinks(item)
                Next
            Next
            ' Reached only after every id is processed. If the outer loop throws, Clear is skipped
            ' and the ids carry over to the next command.
            m_entitiesToUpdate.Clear()
        Catch ex As System.Exception

        End Try

    End Sub

#Region "Globals"

    ''' <summary>
    ''' Left empty. The handlers and the dictionary are not released here.
    ''' </summary>
    Public Sub Terminate() Implements IExtensionApplication.Terminate
        'Called only when Autocad closes
        'but not when .net is dumped
    End Sub

    Public Function GetLinkedObjsCollection(ByVal objId As ObjectId) As List(Of LinkedItem)
        ' Always looks in the current document's manager, whatever database objId belongs to.
        Return m_linkManager.GetLinkedObjects(objId)
    End Function

    ''' <summary>
    ''' Opens the active database's layer table read-only and reports whether C3DRTestLayer exists.
    ''' Committing ends the read-only transaction, and on an AutoCAD runtime exception the
    ''' transaction is aborted and False is returned.
    ''' </summary>
    Private Function CheckLayerCreated() As Boolean

        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim tm As TransactionManager = db.TransactionManager
        Using tr As Transaction = tm.StartTransaction()
            Try
                Dim lyrTbl As LayerTable
                lyrTbl = CType(tr.GetObject(db.LayerTableId,
                OpenMode.ForRead, False), LayerTable)

                Dim strLayerName As String = "C3DRTestLayer"

                If lyrTbl.Has(strLayerName) = True Then
                    bCheckLayer = True
                    bAutoCADFinished = True
                Else
                    bCheckLayer = False
                End If

                tr.Commit()
                Return bCheckLayer
            Catch es As Autodesk.AutoCAD.Runtime.Exception
                tr.Abort()
                Return False
            End Try
        End Using

    End Function

    Private Shared Function CheckForCommandsToNotTrack() As Boolean
        Dim v As Object
        ' CMDNAMES holds the names of the running commands, nested ones included.
        v = Application.GetSystemVariable("CMDNAMES")
        Dim cName As String = TryCast(v, String)
        ' The Contains test matches exporttoautocad anywhere in the chain, while U and UNDO match
        ' only as the whole value. For example, "UNDO" gives True and "MOVE" gives False.
        If cName.ToLower.Contains("exporttoautocad") Then Return True
        If cName.ToLower = "u" OrElse cName.ToLower = "undo" Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Checks to see where the xml config file is that has the part info 'read only'
    ''' </summary>
    Private Shared Sub LoadPartContext()
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim user_subsection As String = "Preferences"
        Dim prop_subsection As String = "AeccUiNetwork100"

        Try

            Dim SharedPartPropString As String = "SharedContentPath"

            ' The path is found through the current profile, under Preferences and then
            ' AeccUiNetwork100, as the SharedContentPath property with the file name appended. If
            ' either subsection is missing, nothing is read, and the empty list makes the next
            ' UDPValues read try again.
            Using ucfg As IConfigurationSection = Application.UserConfigurationManager.OpenCurrentProfile()

                If ucfg.ContainsSubsection(user_subsection) Then
                    Using ucfg_user As IConfigurationSection = ucfg.OpenSubsection(user_subsection)

                        If ucfg_user.ContainsSubsection(prop_subsection) Then
                            Dim ucfg_prop As IConfigurationSection = ucfg_user.OpenSubsection(prop_subsection)

                            Using ucfg_prop
                                Dim FilePath = DirectCast(ucfg_prop.ReadProperty(SharedPartPropString, ""), String)
                                FilePath = IO.Path.Combine(FilePath, "AeccPartParamCfg.xml")
                                ReadXMLFile(FilePath)
                            End Using
                        End If
                    End Using
                End If
            End Using
        Catch exc As System.Exception
            Dim s As String = exc.Message
            ' Any exception during the read, including one from the XML walk, discards the entries
            ' already added, so the list is never left partly filled.
            _UDPValues.Clear()
        End Try
    End Sub
    Private Shared Sub ReadXMLFile(ByVal fileName As String)
        ' A missing file leaves the list empty.
        If Not File.Exists(fileName) Then Return
        Dim xmlDoc As XmlDocument = New XmlDocument()
        Try
            xmlDoc.Load(fileName)
        Catch ex As System.Exception

        End Try
        ' A load exception is swallowed, and this child-count check then stops the walk when
        ' nothing was loaded.
        If xmlDoc.ChildNodes.Count = 0 Then Return

        GoThroughNodes(xmlDoc.ChildNodes)
    End Sub
    ''' <summary>
    ''' Declarations add the entries and usages flag them, so the flags are set only on entries
    ''' whose declaration appears before the usage in the file.
    ''' </summary>
    Private Shared Sub GoThroughNodes(nodes As XmlNodeList)
        For Each node As XmlNode In nodes
            Select Case node.Name
                Case "AeccParamConfigSet"
                    GoThroughNodes(node.ChildNodes)
                Case "AeccParamDeclaration"
                    'call child here for String table
                    GoThroughXMLPartDataParameterNodes(node.ChildNodes, "")
                Case "AeccParamUsage"
                    GoThroughXMLPartNodes(node.ChildNodes)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' SortGroupName is passed ByRef, so a group name set deep in the tree stays in effect for
    ''' later siblings at outer levels. For example, leaves inside an unlisted group nested in
    ''' "Geometry" are tagged "Geometry". A node with children is a group and must carry a name
    ''' attribute.
    ''' </summary>
    Private Shared Sub GoThroughXMLPartDataParameterNodes(nodes As XmlNodeList, ByRef SortGroupName As String)

        For Each node As XmlNode In nodes
            If node.ChildNodes.Count > 0 Then
                Select Case node.Attributes("name").Value
                    Case "Part Properties", "Geometry", "Catalog Entry", "Data Tracking", "Misc"
                        SortGroupName = node.Attributes("name").Value '

                    Case Else

                End Select
                GoThroughXMLPartDataParameterNodes(node.ChildNodes, SortGroupName)
            Else


                ' Text and comment nodes have no attributes and are skipped. Each leaf element
                ' becomes one entry, with attribute names matched case-insensitively and unknown
                ' attributes ignored.
                If node.Attributes IsNot Nothing Then
                    Dim SaveListValue As New PipeNetworkUDP
                    SaveListValue.SortGroupName = SortGroupName  'this is how to find it agian!!!! name with/sortgroup

                    For Each nodeAttribute As XmlAttribute In node.Attributes
                        'get attributes, not values
                        Select Case nodeAttribute.Name.ToLower
                            Case "context"
                                SaveListValue.Context = nodeAttribute.Value
                            Case "datatype"
                                SaveListValue.DataType = nodeAttribute.Value
                            Case "desc"
                                SaveListValue.Desc = nodeAttribute.Value
                            Case "index"
                                SaveListValue.Index = nodeAttribute.Value
                            Case "internal"
                                ' CBool throws on non-boolean text. The exception ends the whole
                                ' read in LoadPartContext, which empties the list again.
                                SaveListValue.Internal = CBool(nodeAttribute.Value)
                            Case "name"
                                SaveListValue.Name = nodeAttribute.Value
                            Case "unit"
                                SaveListValue.Unit = nodeAttribute.Value
                            Case "usage"
                                SaveListValue.Usage = nodeAttribute.Value
                            Case "visible"
                                ' Any text other than "true", in any case, gives False here
                                ' without throwing, unlike the internal attribute.
                                SaveListValue.Visible = nodeAttribute.Value.ToLower = "true"
                        End Select
                    Next
                    _UDPValues.Add(SaveListValue)
                End If
            End If
        Next

    End Sub
    Private Shared Sub GoThroughXMLPartNodes(nodes As XmlNodeList)

        For Each node As XmlNode In nodes
            If node.Attributes IsNot Nothing Then
                ' A child element without a domain attribute throws, which clears the list in
                ' LoadPartContext. Domains other than the two pipe and structure domains are
                ' ignored.
                Select Case node.Attributes("domain").Value
                    Case "Pipe_Domain"
                        GoThroughPipeNodes(node.ChildNodes)
                    Case "Structure_Domain"
                        GoThroughStructureNodes(node.ChildNodes, False, False)
                End Select
            End If
        Next
    End Sub
    Private Shared Sub GoThroughPipeNodes(nodes As XmlNodeList)
        Dim RootContext As String = ""

        For Each node As XmlNode In nodes

            Select Case node.Name
                Case "AeccPartTypeCfg"
                    GoThroughPipeNodes(node.ChildNodes)                    'iterate
                Case "AeccReqParam", "AeccShpParam", "AeccOptParam" 'maybe also changed these values
                    If node.Attributes IsNot Nothing Then
                        ' Only the first entry with this context is flagged, so a second
                        ' declaration that shares the context stays unflagged.
                        RootContext = node.Attributes("context").Value
                        '                    'this is how to find it agian!!!! name with/sortgroup

                        'find the udp where the context belong...
                        Dim item = (From u As PipeNetworkUDP In _UDPValues Where u.Context = RootContext Select u).FirstOrDefault
                        If item IsNot Nothing Then item.IsPipeUDP = True
                    End If
            End Select
        Next

    End Sub
    ''' <summary>
    ''' The flags are ByRef, so after recursion returns they stay in effect for later siblings until
    ''' the next AeccPartTypeCfg. The first call passes False for both.
    ''' </summary>
    Private Shared Sub GoThroughStructureNodes(nodes As XmlNodeList, ByRef IsJunction As Boolean, ByRef IsInletOutlet As Boolean)
        Dim RootContext As String = ""
        For Each node As XmlNode In nodes

            Select Case node.Name
                Case "AeccPartTypeCfg"
                    ' An AeccPartTypeCfg without a type attribute throws here.
                    RootContext = node.Attributes("type").Value
                    IsJunction = RootContext = "Struct_Junction"
                    IsInletOutlet = RootContext = "Struct_InletOutlet"
                    GoThroughStructureNodes(node.ChildNodes, IsJunction, IsInletOutlet)                    'iterate
                Case "AeccReqParam", "AeccShpParam", "AeccOptParam" 'maybe also changed these values
                    RootContext = node.Attributes("context").Value
                    '                    'this is how to find it agian!!!! name with/sortgroup

                    'find the udp where the context belong...
                    Dim item = (From u As PipeNetworkUDP In _UDPValues Where u.Context = RootContext Select u).FirstOrDefault
                    If item IsNot Nothing Then
                        item.IsStructureUDP = True
                        ' The flags are assigned rather than combined. For example, a context used
                        ' by Struct_Junction and then by Struct_InletOutlet ends with
                        ' IsJunctionStructure False and IsInletOutletStructure True.
                        item.IsJunctionStructure = IsJunction
                        item.IsInletOutletStructure = IsInletOutlet
                    End If

            End Select
        Next

    End Sub
    ''' <summary>
    ''' Loading is lazy, and it is retried on every read for as long as the list stays empty. The
    ''' setter replaces the list without any reading.
    ''' </summary>
    Public Shared Property UDPValues() As List(Of PipeNetworkUDP)
        Get
            'need to iterate the xml to get them
            If _UDPValues.Count = 0 Then
                LoadPartContext()
            End If
            Return _UDPValues
        End Get
        Set(ByVal value As List(Of PipeNetworkUDP))
            _UDPValues = value
        End Set
    End Property
    Public Shared ReadOnly Property UDPPipeValues() As List(Of PipeNetworkUDP)
        Get
            ' Returns a new filtered list on each call. It holds the same entry objects, and
            ' reading it can trigger the XML load through UDPValues.
            Return (From p As PipeNetworkUDP In UDPValues Where p.IsPipeUDP = True Select p).ToList()
        End Get

    End Property
    ''' <summary>
    ''' Same as UDPPipeValues, filtered on the structure flag instead.
    ''' </summary>
    Public Shared ReadOnly Property UDPStructureValues() As List(Of PipeNetworkUDP)
        Get
            Return (From p As PipeNetworkUDP In UDPValues Where p.IsStructureUDP = True Select p).ToList()
        End Get

    End Property
    ''' <summary>
    ''' Each constructor run replaces this list with an empty one.
    ''' </summary>
    Private Shared _UDPValues As List(Of PipeNetworkUDP)
    ''' <summary>
    ''' False until Initialize sets it. Every event handler except document activation and
    ''' destruction checks it first.
    ''' </summary>
    Public Shared ShouldUpdate As Boolean
#End Region

End Class
