' Connects a Civil 3D add-in to AutoCAD. On load it hooks drawing lifecycle events plus each
' database's modify, erase, save and command-end events, and keeps one LinkedObjectManager per
' open database. ObjectModified queues ids that have links, CommandEnded walks that queue and
' sends each linked item to its label updater, ObjectErased drops links, and BeginSave writes a
' drawing's manager back into it. The Shared fields hold this state: m_linkManager is switched to
' the current drawing's manager, and m_entitiesToUpdate queues ids for that drawing. Separately,
' UDPValues lazily parses the part parameter XML into PipeNetworkUDP entries, which the later
' usage nodes then flag as pipe or structure parameters.
Option Compare Text

Imports System.IO
Imports System.Xml
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Class Initialization
    Implements Autodesk.AutoCAD.Runtime.IExtensionApplication

    ''' <summary>
    ''' Set by CheckLayerCreated only when the test layer exists, and never reset to False there.
    ''' </summary>
    Private bAutoCADFinished As Boolean
    Private bCheckLayer As Boolean
    ''' <summary>
    ''' Backing list for UDPValues, created by the constructor and filled by the XML walk below.
    ''' </summary>
    Private Shared _UDPValues As List(Of PipeNetworkUDP)
    ''' <summary>
    ''' True only while onDocumentCreated loads links, and reset by its catch so a failure doesn't
    ''' leave it set.
    ''' </summary>
    Public Shared m_C3DLoading As Boolean = False
    ''' <summary>
    ''' The instance Initialize ran on, so RemoveHandlers can detach handlers that another instance
    ''' attached.
    ''' </summary>
    Private Shared s_extension As Initialization

    ''' <summary>
    ''' Runs when the assembly loads. ShouldUpdate starts as False and is set here, so the guarded
    ''' handlers do nothing before this point.
    ''' </summary>
    Public Sub Initialize() Implements IExtensionApplication.Initialize

        Dim cb As New CatchBasin

        Dim docManager = Application.DocumentManager

        AddHandler docManager.DocumentCreated,
           AddressOf Me.onDocumentCreated

        AddHandler docManager.DocumentActivated,
           AddressOf Me.onDocumentActivated

        AddHandler docManager.DocumentToBeDestroyed,
           AddressOf Me.onDocumentToBeDestroyed

        ' Update the application state
        ShouldUpdate = True
        s_extension = Me
        ' Maps the active drawing to the current shared manager, so onDocumentActivated finds it
        ' and reuses it instead of loading links from that drawing.
        If docManager.MdiActiveDocument IsNot Nothing Then m_linkManagers(docManager.MdiActiveDocument.Database) = m_linkManager

        For Each Doc As Document In Application.DocumentManager
            Dim db As Database = Doc.Database
            ' The constructor has already hooked the active drawing, so its handlers are removed
            ' first to be attached once.
            DetachHandlers(Me, Doc)
            AddHandler db.ObjectModified, AddressOf OnObjectModified
            AddHandler db.ObjectErased, AddressOf OnObjectErased
            AddHandler db.BeginSave, AddressOf OnBeginSave
            AddHandler Doc.CommandEnded, AddressOf OnCommandEnded
        Next
    End Sub

    ''' <summary>
    ''' Detaches only from the active drawing, so other open drawings keep their handlers. Errors
    ''' are swallowed, including the null reference when no document is active.
    ''' </summary>
    Public Sub RemoveHandlers()
        Try
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            ' Remove the handlers
            DetachHandlers(Me, doc)
            ' The extension instance holds the handlers attached by Initialize.
            If s_extension IsNot Nothing AndAlso s_extension IsNot Me Then
                DetachHandlers(s_extension, doc)
            End If
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' AddressOf target.X builds a delegate equal to the one attached for that same instance, which
    ''' is why the attaching instance must be passed. Removing a delegate that isn't attached does
    ''' nothing in .NET, so this can be called for any drawing.
    ''' </summary>
    Private Shared Sub DetachHandlers(ByVal target As Initialization, ByVal doc As Document)
        Dim db As Database = doc.Database
        RemoveHandler db.ObjectModified, AddressOf target.OnObjectModified
        RemoveHandler db.ObjectErased, AddressOf target.OnObjectErased
        RemoveHandler db.BeginSave, AddressOf target.OnBeginSave
        RemoveHandler doc.CommandEnded, AddressOf target.OnCommandEnded
    End Sub

    Sub onDocumentActivated(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
        Dim doc As Document = e.Document
        If doc Is Nothing Then Return

        Dim db As Database = doc.Database
        ' Activation switches to this drawing's manager, loaded from it the first time, and
        ' replaces the pending queue, so ids queued for the previously active drawing are
        ' discarded.
        m_entitiesToUpdate = New ObjectIdCollection()
        ' On a miss, TryGetValue sets m_linkManager to Nothing, and the next line replaces it.
        If Not m_linkManagers.TryGetValue(db, m_linkManager) Then
            m_linkManager = New LinkedObjectManager
            m_linkManager.LoadFromDatabase(db)
            m_linkManagers(db) = m_linkManager
        End If
    End Sub
    ''' <summary>
    ''' m_linkManager isn't changed here, so it can still point to this drawing's manager until
    ''' another drawing is activated.
    ''' </summary>
    Sub onDocumentToBeDestroyed(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
        If e.Document IsNot Nothing Then m_linkManagers.Remove(e.Document.Database)
    End Sub
    ''' <summary>
    ''' While ShouldUpdate is set, a new drawing gets its handlers, an empty queue, and a fresh
    ''' manager loaded from it, which becomes the current one. If something fails after the
    ''' AddHandler lines, the handlers stay attached.
    ''' </summary>
    Sub onDocumentCreated(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
        If ShouldUpdate Then
            Try
                Dim doc As Document = e.Document
                Dim db As Database = doc.Database

                ' Add event handlers
                AddHandler db.ObjectModified, AddressOf OnObjectModified
                AddHandler db.ObjectErased, AddressOf OnObjectErased
                AddHandler db.BeginSave, AddressOf OnBeginSave
                AddHandler doc.CommandEnded, AddressOf OnCommandEnded
                m_linkManager = New LinkedObjectManager
                m_entitiesToUpdate = New ObjectIdCollection()
                m_linkManager.LoadFromDatabase(db)
                m_linkManagers(db) = m_linkManager
                m_C3DLoading = True
                For iIdxNumber As Integer = 0 To m_linkManager.Count - 1

                Next
                m_C3DLoading = False
            Catch ex As System.Exception
                m_C3DLoading = False
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Each new instance replaces _UDPValues with an empty list, so the next UDPValues read parses
    ''' the XML again. The shared manager and queue are created only when missing, so a later
    ''' instance keeps the existing ones.
    ''' </summary>
    Public Sub New()
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        _UDPValues = New List(Of PipeNetworkUDP)()
        If doc IsNot Nothing Then
            Dim db As Database = doc.Database
            ' Add event handlers
            AddHandler db.ObjectModified, AddressOf OnObjectModified
            AddHandler db.ObjectErased, AddressOf OnObjectErased
            AddHandler db.BeginSave, AddressOf OnBeginSave
            AddHandler doc.CommandEnded, AddressOf OnCommandEnded
        End If
        If m_linkManager Is Nothing Then m_linkManager = New LinkedObjectManager
        If m_entitiesToUpdate Is Nothing Then m_entitiesToUpdate = New ObjectIdCollection()
    End Sub
    ''' <summary>
    ''' Detaches this instance only from whichever drawing is active when it is collected, and
    ''' swallows any error.
    ''' </summary>
    Protected Overrides Sub Finalize()
        Try
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then Exit Sub

            ' Remove the handlers
            DetachHandlers(Me, doc)
        Catch ex As System.Exception
        End Try
    End Sub


    ''' <summary>
    ''' Replaces the active drawing's manager with one reloaded from the drawing, so links that were
    ''' not saved are dropped. The queue is kept, and its ids are then checked against the new
    ''' manager.
    ''' </summary>
    <CommandMethod("C3DRLOADLINKS")>
    Public Sub LoadLinkSettings()
        Dim db As Database =
                Application.DocumentManager.MdiActiveDocument.Database
        m_linkManager = New LinkedObjectManager
        m_linkManagers(db) = m_linkManager
        m_linkManager.LoadFromDatabase(db)
    End Sub


    ''' <summary>
    ''' Removes event handlers only. ShouldUpdate stays True, so onDocumentCreated still hooks
    ''' drawings opened later.
    ''' </summary>
    <CommandMethod("C3DRTurnOffLinks")>
    Public Sub RemoveLinkSettings()
        RemoveHandlers()
    End Sub

    ''' <summary>
    ''' Queues an id only when the current manager has links for it. The work itself waits until the
    ''' command ends.
    ''' </summary>
    Private Sub OnObjectModified(ByVal sender As Object, ByVal e As ObjectEventArgs)
        Try
            If Not ShouldUpdate Then Exit Sub
            If CheckForCommandsToNotTrack() Then Exit Sub
            ' Because of the Contains check, an id modified several times in one command is queued
            ' once, and its labels are updated once.
            Dim id As ObjectId = e.DBObject.ObjectId
            If m_linkManager.Contains(id) Then
                If Not m_entitiesToUpdate.Contains(id) Then m_entitiesToUpdate.Add(id)
            End If

        Catch ex As System.Exception
        End Try

    End Sub


    ''' <summary>
    ''' e.Erased is False when an object is unerased, so links are dropped on erase and are not
    ''' restored by unerase. The untracked-command check is not applied here.
    ''' </summary>
    Private Sub OnObjectErased(ByVal sender As Object, ByVal e As ObjectErasedEventArgs)
        If ShouldUpdate Then
            If e.Erased Then
                m_linkManager.RemoveLinks(e.DBObject.ObjectId)
            End If

        End If
    End Sub


    ''' <summary>
    ''' Runs for whichever database is saving, which need not be the active one, so the manager is
    ''' looked up by database.
    ''' </summary>
    Private Sub OnBeginSave(ByVal sender As Object, ByVal e As DatabaseIOEventArgs)
        If ShouldUpdate Then
            ' Sender is the database that's going to be saved
            Dim db As Database = TryCast(sender, Database)
            If db Is Nothing Then Return
            ' Each drawing is saved with its own links; one whose links were never loaded is left
            ' as it is.
            Dim mgr As LinkedObjectManager = Nothing
            If Not m_linkManagers.TryGetValue(db, mgr) Then Return
            ' Save the link state
            ' (Note that we pass the database in order for it to be
            ' visited in the correct context)
            mgr.SaveToDatabase(db)
        End If
    End Sub


    ''' <summary>
    ''' Processes every id queued since the last command end. Each linked item goes to its updater
    ''' by link type, and types other than the three handled here are ignored.
    ''' </summary>
    Private Sub OnCommandEnded(sender As Object, e As CommandEventArgs)
        If ShouldUpdate Then
            Try
                For Each id As ObjectId In m_entitiesToUpdate
                    ' If ClassDictionary doesn't yield an RXClass for AeccDbVAlignment, the method
                    ' is left before Clear, either here or through the outer catch, so the queued
                    ' ids remain.
                    If Not TypeOf SystemObjects.ClassDictionary("AeccDbVAlignment") Is RXClass Then Exit Sub
                    Dim aLinks As List(Of LinkedItem) = New List(Of LinkedItem)()
                    Try
                        Dim RTXlst As List(Of LinkedItem) = m_linkManager.GetLinkedObjects(id)
                        For Each RItem In RTXlst
                            Select Case RItem.Type
                                Case LinkedItem.LinkType.PipeInterferenceLabel
                                    'Update The Interference label
                                    PipeInterferenceLabels.UpdatePipeLabels(CType(RItem, PipeInterferenceLinkedItem))
                                Case LinkedItem.LinkType.SuperimposedLabel
                                    'Update the superimposed label
                                    Dim sLinkItem1 As SuperImposedLabelLinkedItem = CType(RItem, SuperImposedLabelLinkedItem)
                                    SuperimposedLabelsCommand.UpdateLabel(sLinkItem1)
                                Case LinkedItem.LinkType.InvertLabel
                                    ' Update the invert label
                                    Dim sLAbel As InvertLabelLinkedItem = CType(RItem, InvertLabelLinkedItem)
                                    ' Invert labels whose watch should end are not updated. They
                                    ' are collected and removed only after RTXlst has been fully
                                    ' enumerated.
                                    If sLAbel.ShouldRemoveWatch() Then
                                        aLinks.Add(RItem)
                                    Else
                                        sLAbel.UpdateInvertLabel()
                                    End If
                            End Select
                        Next
                    Catch ex As System.Exception
                    End Try
                    ' These removals run even when the inner catch stopped the item loop partway,
                    ' so links collected before the failure are still dropped.
                    For Each aLink In aLinks
                        m_linkManager.RemoveLinks(aLink)
                    Next
                Next

                ' Clear the array of modified entities
                m_entitiesToUpdate.Clear()

            Catch ex As System.Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' No handlers are detached on unload.
    ''' </summary>
    Public Sub Terminate() Implements IExtensionApplication.Terminate

    End Sub

    ''' <summary>
    ''' Manager of the drawing last activated, created or reloaded. OnObjectModified, OnObjectErased
    ''' and OnCommandEnded all query it.
    ''' </summary>
    Public Shared m_linkManager As LinkedObjectManager
    ''' <summary>
    ''' One manager per open database, used by OnBeginSave and by activation. Entries are removed
    ''' when a document is destroyed.
    ''' </summary>
    Private Shared m_linkManagers As New Dictionary(Of Database, LinkedObjectManager)
    ''' <summary>
    ''' Ids modified since the last command end, cleared after each successful pass and replaced on
    ''' activation.
    ''' </summary>
    Public Shared m_entitiesToUpdate As ObjectIdCollection
    ''' <summary>
    ''' Master switch for every handler except activation and destruction.
    ''' </summary>
    Public Shared ShouldUpdate As Boolean

    ''' <summary>
    ''' Reads only the current drawing's manager.
    ''' </summary>
    Public Function GetLinkedObjsCollection(objId As ObjectId) As List(Of LinkedItem)
        Return m_linkManager.GetLinkedObjects(objId)
    End Function

    ''' <summary>
    ''' Returns whether the test layer exists. On an AutoCAD runtime exception the transaction is
    ''' aborted and False is returned, and both flags are left as they were.
    ''' </summary>
    Private Function CheckLayerCreated() As Boolean

        Dim db As Database =
                Application.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction =
                db.TransactionManager.StartTransaction()
            Try
                Dim lt As LayerTable =
                        DirectCast(tr.GetObject(db.LayerTableId,
                                OpenMode.ForRead, False), LayerTable)

                If lt.Has("C3DRTestLayer") Then
                    bCheckLayer = True
                    bAutoCADFinished = True
                Else
                    bCheckLayer = False
                End If

                tr.Commit()
                Return bCheckLayer
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                tr.Abort()
                Return False
            End Try
        End Using

    End Function

    ''' <summary>
    ''' CMDNAMES may be Nothing, in which case ToLower throws and OnObjectModified's catch skips
    ''' queuing. The export name may appear anywhere in the value, but U and UNDO must match the
    ''' whole value.
    ''' </summary>
    Private Shared Function CheckForCommandsToNotTrack() As Boolean
        Dim cmdname As String = TryCast(Application.GetSystemVariable("CMDNAMES"), String)
        If cmdname.ToLower.Contains("exporttoautocad") Then
            Return True
        ElseIf cmdname.ToLower = "u" OrElse cmdname.ToLower = "undo" Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Loads lazily whenever the list is empty, so a missing or unreadable file is retried on every
    ''' read. It relies on the constructor having created _UDPValues.
    ''' </summary>
    Public Shared Property UDPValues As List(Of PipeNetworkUDP)
        Get
            If _UDPValues.Count = 0 Then
                LoadPartContext()
            End If
            Return _UDPValues
        End Get

        Set(value As List(Of PipeNetworkUDP))
            _UDPValues = value
        End Set
    End Property

    ''' <summary>
    ''' Each call builds a new list that holds the same PipeNetworkUDP objects, so changing an item
    ''' changes the shared entry.
    ''' </summary>
    Public Shared ReadOnly Property UDPPipeValues As List(Of PipeNetworkUDP)
        Get
            Return UDPValues.Where(Function(p) CBool(p.IsPipeUDP)).Select(Function(p) p).ToList
        End Get
    End Property
    ''' <summary>
    ''' Same as UDPPipeValues, filtered on IsStructureUDP instead.
    ''' </summary>
    Public Shared ReadOnly Property UDPStructureValues As List(Of PipeNetworkUDP)
        Get
            Return UDPValues.Where(Function(p) CBool(p.IsStructureUDP)).Select(Function(p) p).ToList
        End Get
    End Property
    ''' <summary>
    ''' The file path is the shared content folder from the current profile (Preferences, then
    ''' AeccUiNetwork100, then SharedContentPath) followed by AeccPartParamCfg.xml. Any exception is
    ''' swallowed and empties the list, so the next read tries again.
    ''' </summary>
    Private Shared Sub LoadPartContext()
        Dim docManager As DocumentCollection = Application.DocumentManager
        Dim doc = docManager.MdiActiveDocument
        Dim prefKey As String = "Preferences"
        Dim UINetworkKey As String = "AeccUiNetwork100"
        Try
            Dim xmlContentFolderKey As String = "SharedContentPath"
            Using configMgr As IConfigurationSection = Application.UserConfigurationManager.OpenCurrentProfile()
                If configMgr.ContainsSubsection(prefKey) Then
                    Using pref As IConfigurationSection = configMgr.OpenSubsection(prefKey)
                        If pref.ContainsSubsection(UINetworkKey) Then
                            Using dataFolder As IConfigurationSection = pref.OpenSubsection(UINetworkKey)
                                ' Each Using closes its configuration section. If a subsection is
                                ' missing, nothing is read and the list stays empty.
                                ReadXMLFile(DirectCast(dataFolder.ReadProperty(xmlContentFolderKey, ""), String) & "\AeccPartParamCfg.xml")
                            End Using
                        End If
                    End Using
                End If
            End Using

        Catch ex As System.Exception
            Dim Message As String = ex.Message
            _UDPValues.Clear()
        End Try

    End Sub

    ''' <summary>
    ''' A missing file leaves the list untouched. Load errors are swallowed here, so
    ''' LoadPartContext's catch never sees them.
    ''' </summary>
    Private Shared Sub ReadXMLFile(fileName As String)

        If File.Exists(fileName) Then
            Dim Document As XmlDocument = New XmlDocument()
            Try
                Document.Load(fileName)

            Catch ex As System.Exception
            End Try

            If Document.ChildNodes.Count <> 0 Then
                GoThroughNodes(Document.ChildNodes)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Walks nodes in document order. Usage nodes can flag only declarations already added, so
    ''' declarations must come before usages for the flags to be set.
    ''' </summary>
    Private Shared Sub GoThroughNodes(nodes As XmlNodeList)
        For Each node As XmlNode In nodes
            Select Case node.Name
                Case "AeccParamConfigSet"
                    GoThroughNodes(node.ChildNodes)
                ' Each declaration block starts with an empty sort group, which the walk below can
                ' change through ByRef.
                Case "AeccParamDeclaration"
                    Dim tempSortname As String = ""
                    GoThroughXMLPartDataParameterNodes(node.ChildNodes, tempSortname)
                Case "AeccParamUsage"
                    GoThroughXMLPartNodes(node.ChildNodes)
                Case Else
            End Select

        Next
    End Sub

    ''' <summary>
    ''' Nodes with children are groups and must carry a name attribute, otherwise the null reference
    ''' reaches LoadPartContext, which clears the whole list. Childless nodes with attributes become
    ''' one PipeNetworkUDP each.
    ''' </summary>
    Private Shared Sub GoThroughXMLPartDataParameterNodes(nodes As XmlNodeList, ByRef SortGroupName As String)

        For Each node As XmlNode In nodes
            If node.ChildNodes.Count > 0 Then
                Dim IndexNumber As String = node.Attributes("name").Value
                Select Case IndexNumber
                    ' Only these group names change SortGroupName. Because it is ByRef, the value
                    ' carries over to later siblings and past the recursion: leaves under an
                    ' unlisted group keep the last listed name.
                    Case "Part Properties", "Geometry", "Catalog Entry", "Data Tracking", "Misc"
                        SortGroupName = IndexNumber
                End Select
                GoThroughXMLPartDataParameterNodes(node.ChildNodes, SortGroupName)
            Else
                ' Text and comment nodes have no attribute collection and are skipped. An element
                ' with no attributes still adds an entry that has only SortGroupName set.
                If Not node.Attributes Is Nothing Then
                    Dim udp As New PipeNetworkUDP
                    udp.SortGroupName = SortGroupName
                    For Each attr As XmlAttribute In node.Attributes
                        Select Case attr.Name.ToLower
                            Case "context"
                                udp.Context = attr.Value
                            Case "datatype"
                                udp.DataType = attr.Value
                            Case "desc"
                                udp.Desc = attr.Value
                            Case "index"
                                udp.Index = attr.Value
                            Case "internal"
                                ' CBool accepts only convertible text such as True or False. Any
                                ' other value throws and empties the list through LoadPartContext,
                                ' while visible below becomes False for anything other than true.
                                udp.Internal = CBool(attr.Value)
                            Case "name"
                                udp.Name = attr.Value
                            Case "unit"
                                udp.Unit = attr.Value
                            Case "usage"
                                udp.Usage = attr.Value
                            Case "visible"
                                udp.Visible = attr.Value.ToLower = "true"
                        End Select
                    Next attr
                    _UDPValues.Add(udp)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each attributed child must have a domain attribute, and domains other than the two below are
    ''' ignored.
    ''' </summary>
    Private Shared Sub GoThroughXMLPartNodes(nodes As XmlNodeList)
        For Each node As XmlNode In nodes
            If Not node.Attributes Is Nothing Then
                Dim domain As String = node.Attributes("domain").Value
                Select Case domain
                    Case "Pipe_Domain"
                        GoThroughPipeNodes(node.ChildNodes)
                    Case "Structure_Domain"
                        GoThroughStructureNodes(node.ChildNodes, False, False)
                End Select

            End If

        Next

    End Sub

    Private Shared Sub GoThroughPipeNodes(nodes As XmlNodeList)
        Dim Context As String = ""
        For Each node As XmlNode In nodes
            Select Case node.Name
                Case "AeccPartTypeCfg"
                    GoThroughPipeNodes(node.ChildNodes)
                Case "AeccReqParam", "AeccShpParam", "AeccOptParam"
                    If Not node.Attributes Is Nothing Then
                        Context = node.Attributes("context").Value
                        'Use the context to find the UDP and set the part as a pipe udp
                        Dim UDPProperty As PipeNetworkUDP = _UDPValues.Where(Function(u) u.Context = Context).Select(Function(u) u).FirstOrDefault
                        If UDPProperty IsNot Nothing Then
                            UDPProperty.IsPipeUDP = True
                        End If
                    End If
                Case Else
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Passing the literal False ByRef hands over temporaries, so each domain starts with both
    ''' flags cleared.
    ''' </summary>
    Private Shared Sub GoThroughStructureNodes(nodes As XmlNodeList, ByRef IsJunction As Boolean, ByRef IsInletOutlet As Boolean)
        Dim Context As String = ""
        For Each node As XmlNode In nodes
            Select Case node.Name
                Case "AeccPartTypeCfg"
                    Context = node.Attributes("type").Value
                    ' Each part type sets both flags, and ByRef keeps them for later sibling
                    ' parameters. A context used by Struct_Junction and later by
                    ' Struct_InletOutlet ends with IsJunctionStructure False and
                    ' IsInletOutletStructure True.
                    IsJunction = Context = "Struct_Junction"
                    IsInletOutlet = Context = "Struct_InletOutlet"
                    GoThroughStructureNodes(node.ChildNodes, IsJunction, IsInletOutlet)
                Case "AeccReqParam", "AeccShpParam", "AeccOptParam"
                    Context = node.Attributes("context").Value
                    'Use the context to find the UDP and set the part as a structure udp
                    Dim UDPProperty As PipeNetworkUDP = _UDPValues.Where(Function(u) u.Context = Context).Select(Function(u) u).FirstOrDefault
                    If UDPProperty IsNot Nothing Then
                        UDPProperty.IsStructureUDP = True
                        ' These two flags are overwritten on each match, while IsStructureUDP,
                        ' once set, stays True.
                        UDPProperty.IsJunctionStructure = IsJunction
                        UDPProperty.IsInletOutletStructure = IsInletOutlet
                    End If
                Case Else
            End Select
        Next

    End Sub
End Class
