' Keeps linked-object records for each open drawing and refreshes the linked labels after commands
' that change watched objects; it also reads pipe-network part parameter definitions from an XML
' configuration file. A dictionary maps each Database to its LinkedObjectManager, and the shared
' m_linkManager and m_entitiesToUpdate point at the drawing most recently created, activated or
' reloaded. Object events queue watched ids and drop links of erased objects, CommandEnded turns
' the queue into label updates, and BeginSave writes each drawing's own manager back into it.
' Parameter definitions are parsed lazily when UDPValues is read while empty: declarations become
' entries first, then usage sections mark them as pipe or structure parameters.
Imports System.Reflection
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.Geometry
Imports System.Xml
Imports System.IO
Imports System.Data
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Internal
Imports CIV3D = System.Single

<Assembly: ExtensionApplication(GetType(CivilEssentials.Initialization))>
''' <summary>
''' The assembly attribute names this class as the extension application, so AutoCAD calls
''' Initialize on load; RemoveHandlers allows for other instances existing besides the one held in
''' s_extension.
''' </summary>
Public Class Initialization
    Implements IExtensionApplication

    Public Sub Initialize() Implements IExtensionApplication.Initialize

        Dim cb As New CatchBasin
        Dim docMan As DocumentCollection = Core.Application.DocumentManager
        AddHandler docMan.DocumentCreated, AddressOf onDocumentCreated
        AddHandler docMan.DocumentActivated, AddressOf onDocumentActivated
        AddHandler docMan.DocumentToBeDestroyed, AddressOf onDocumentToBeDestroyed
        Initialization.ShouldUpdate = True
        s_extension = Me
        ' The active database now maps to the manager made by the constructor, so a later
        ' activation of this drawing reuses that manager rather than loading links from the
        ' drawing.
        If docMan.MdiActiveDocument IsNot Nothing Then m_linkManagers(docMan.MdiActiveDocument.Database) = m_linkManager
        For Each doc As Document In Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
            Dim db As Database = doc.Database
            ' The constructor has already hooked the active drawing, so its handlers are removed
            ' first to be attached once.
            DetachHandlers(Me, doc)
            AddHandler db.ObjectModified, AddressOf OnObjectModified
            AddHandler db.ObjectErased, AddressOf OnObjectErased
            AddHandler db.BeginSave, AddressOf OnBeginSave
            AddHandler doc.CommandEnded, AddressOf OnCommandEnded
        Next

    End Sub

    ''' <summary>
    ''' Only the active drawing is unhooked; other open drawings keep their handlers, and any
    ''' failure, such as having no active document, is swallowed.
    ''' </summary>
    Public Sub RemoveHandlers()
        Try
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            DetachHandlers(Me, doc)
            ' The extension instance holds the handlers attached by Initialize.
            If s_extension IsNot Nothing AndAlso s_extension IsNot Me Then
                DetachHandlers(s_extension, doc)
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Each RemoveHandler builds a delegate from the target instance and method, so only handlers
    ''' that this same instance attached are matched.
    ''' </summary>
    Private Shared Sub DetachHandlers(ByVal target As Initialization, ByVal doc As Document)
        Dim db As Database = doc.Database
        RemoveHandler db.ObjectModified, AddressOf target.OnObjectModified
        RemoveHandler db.ObjectErased, AddressOf target.OnObjectErased
        RemoveHandler db.BeginSave, AddressOf target.OnBeginSave
        RemoveHandler doc.CommandEnded, AddressOf target.OnCommandEnded
    End Sub

    Public Sub onDocumentActivated(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
        Dim doc As Document = e.Document

        If doc Is Nothing Then Return
        Dim db As Database = doc.Database
        ' The manager and queue are shared, so activation switches to this drawing's manager,
        ' loading it from the drawing the first time, and starts a fresh queue. Ids queued for
        ' the previous drawing are dropped.
        m_entitiesToUpdate = New ObjectIdCollection
        ' TryGetValue writes straight into the shared field; on a miss it is set to Nothing and
        ' then replaced by the newly loaded manager.
        If Not m_linkManagers.TryGetValue(db, m_linkManager) Then
            m_linkManager = New LinkedObjectManager
            m_linkManager.LoadFromDatabase(db)
            m_linkManagers(db) = m_linkManager
        End If

    End Sub

    Private Sub onDocumentToBeDestroyed(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
        ' When the closing drawing was current, m_linkManager still refers to its removed manager
        ' until another drawing is created or activated.
        If e.Document IsNot Nothing Then m_linkManagers.Remove(e.Document.Database)
    End Sub

    ''' <summary>
    ''' Unlike activation, creation always loads a new manager and overwrites any entry for the
    ''' database.
    ''' </summary>
    Public Sub onDocumentCreated(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
        If ShouldUpdate Then
            Try
                Dim doc As Document = e.Document

                Dim db As Database = doc.Database
                AddHandler db.ObjectModified, AddressOf OnObjectModified
                AddHandler db.ObjectErased, AddressOf OnObjectErased
                AddHandler db.BeginSave, AddressOf OnBeginSave
                AddHandler doc.CommandEnded, AddressOf OnCommandEnded
                m_linkManager = New LinkedObjectManager
                m_entitiesToUpdate = New ObjectIdCollection
                m_linkManager.LoadFromDatabase(db)
                m_linkManagers(db) = m_linkManager
                m_C3DLoading = True
                For i = 0 To Initialization.m_linkManager.Count - 1
                Next
                m_C3DLoading = False

            Catch ex As Exception
                m_C3DLoading = False

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Every construction replaces the shared _UDPValues with an empty list, so definitions already
    ''' parsed are discarded and reloaded on the next read of UDPValues.
    ''' </summary>
    Public Sub New()

        Dim doc As Document = acApp.DocumentManager.MdiActiveDocument
        _UDPValues = New List(Of PipeNetworkUDP)
        If doc IsNot Nothing Then
            Dim db As Database = doc.Database
            AddHandler db.ObjectModified, AddressOf OnObjectModified
            AddHandler db.ObjectErased, AddressOf OnObjectErased
            AddHandler db.BeginSave, AddressOf OnBeginSave
            AddHandler doc.CommandEnded, AddressOf OnCommandEnded
        End If
        ' The first manager starts empty; links are loaded only on document events or
        ' C3DRLOADLINKS.
        If m_linkManager Is Nothing Then m_linkManager = New LinkedObjectManager
        If m_entitiesToUpdate Is Nothing Then m_entitiesToUpdate = New ObjectIdCollection

    End Sub

    ''' <summary>
    ''' Handlers are removed from whichever drawing is active when the finalizer runs; errors are
    ''' ignored, and the Finally block always calls the base Finalize.
    ''' </summary>
    Protected Overrides Sub Finalize()
        Try
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then Return
            DetachHandlers(Me, doc)
        Catch ex As Exception

        Finally
            MyBase.Finalize()
        End Try

    End Sub

    ''' <summary>
    ''' Gates onDocumentCreated and every database and command handler; Initialize sets it True.
    ''' </summary>
    Public Shared ShouldUpdate As Boolean

    Public Shared m_C3DLoading As Boolean = False

    ''' <summary>
    ''' Set True by CheckLayerCreated when the test layer is found, and never set back to False in
    ''' this class.
    ''' </summary>
    Private bAutoCADFinished As Boolean
    Private bCheckLayer As Boolean
    ''' <summary>
    ''' Shared cache of parameter definitions; an empty list makes the UDPValues getter parse the
    ''' file again.
    ''' </summary>
    Private Shared _UDPValues As List(Of PipeNetworkUDP)
    ''' <summary>
    ''' The instance Initialize ran on, which owns the handlers attached in its loop over open
    ''' drawings.
    ''' </summary>
    Private Shared s_extension As Initialization

    <CommandMethod("C3DRLOADLINKS")>
    Public Sub LoadLinkSettings()
        ' The dictionary entry is replaced before loading, and the queue is kept, so ids already
        ' queued are processed against the reloaded manager.
        Dim db As Database = acApp.DocumentManager.MdiActiveDocument.Database
        m_linkManager = New LinkedObjectManager
        m_linkManagers(db) = m_linkManager
        m_linkManager.LoadFromDatabase(db)

    End Sub

    <CommandMethod("C3DRTurnOffLinks")>
    Public Sub RemoveLinkSettings()

        ' ShouldUpdate stays True and DocumentCreated stays hooked, so other drawings and newly
        ' created ones are still tracked.
        RemoveHandlers()

    End Sub

    ''' <summary>
    ''' Every object and command handler uses this manager whatever database raised the event; only
    ''' OnBeginSave looks its manager up by sender.
    ''' </summary>
    Public Shared m_linkManager As LinkedObjectManager
    ''' <summary>
    ''' Keyed by Database reference; entries are added on creation, first activation, Initialize and
    ''' C3DRLOADLINKS, and removed when the document closes.
    ''' </summary>
    Private Shared m_linkManagers As New Dictionary(Of Database, LinkedObjectManager)
    ''' <summary>
    ''' Ids of modified linked objects waiting for the next CommandEnded; a new collection is
    ''' started on activation and creation.
    ''' </summary>
    Public Shared m_entitiesToUpdate As ObjectIdCollection

    Private Sub OnObjectModified(ByVal sender As Object, ByVal e As ObjectEventArgs)
        Try
            If Not ShouldUpdate Then Return
            ' Changes made by undo or by an export command are not queued.
            If CheckForCommandsToNotTrack() Then Return


            Dim id As ObjectId = e.DBObject.ObjectId
            ' Only ids the current manager knows are queued, and each id at most once per command.
            If m_linkManager.Contains(id) Then
                If Not m_entitiesToUpdate.Contains(id) Then
                    m_entitiesToUpdate.Add(id)
                End If

            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub OnObjectErased(ByVal sender As Object, ByVal e As ObjectErasedEventArgs)
        If ShouldUpdate Then
            ' Links are dropped when the object is erased; an unerase raises the event with Erased
            ' False, which leaves the links as they are.
            If e.Erased Then
                m_linkManager.RemoveLinks(e.DBObject.ObjectId)
            End If

        End If

    End Sub

    Private Sub OnBeginSave(ByVal sender As Object, ByVal e As DatabaseIOEventArgs)
        If ShouldUpdate Then
            ' Looking the manager up by the saving database means a background drawing saves its
            ' own links; a database with no entry saves nothing.
            Dim db As Database = TryCast(sender, Database)
            Dim mgr As LinkedObjectManager = Nothing
            If db IsNot Nothing AndAlso m_linkManagers.TryGetValue(db, mgr) Then
                mgr.SaveToDatabase(db)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Example: with one queued id linked to an interference label and an invert label whose watch
    ''' has ended, the first label is updated, the invert item is removed from the manager, and the
    ''' queue is cleared.
    ''' </summary>
    Private Sub OnCommandEnded(ByVal sender As Object, ByVal e As CommandEventArgs)
        If ShouldUpdate Then
            Try
                For Each id1 In m_entitiesToUpdate
                    Dim id As ObjectId = id1
                    ' Unless the class dictionary holds an RXClass under that name, the handler
                    ' leaves before Clear, so queued ids wait for a later command.
                    If Not TypeOf SystemObjects.ClassDictionary("AeccDbVAlignment") Is RXClass Then Return
                    ' Removal waits until the loop over folItems ends, so the manager's links do
                    ' not change while that list is enumerated.
                    Dim folItemsToBeRemove As New List(Of LinkedItem)
                    ' A failure on one item skips the rest of that id's items, but items already
                    ' collected are still removed and later ids are still processed.
                    Try
                        Dim folItems As List(Of LinkedItem) = m_linkManager.GetLinkedObjects(id)
                        For Each linkedItem As LinkedItem In folItems
                            If linkedItem.Type = LinkedItem.LinkType.InterferenceLabel Then
                                PipeInterferenceLabels.UpdatePipeLabels(linkedItem)
                            ElseIf linkedItem.Type = LinkedItem.LinkType.SuperimposedLabel Then
                                ' The implicit conversion expects the item to be a
                                ' SuperImposedLabelLinkedItem; any other type throws into the
                                ' inner Catch.
                                Dim label As SuperImposedLabelLinkedItem = linkedItem
                                SuperimposedLabelsCommand.UpdateLabel(label)
                            ElseIf linkedItem.Type = LinkedItem.LinkType.InvertLabel Then
                                Dim tmpLinkedItem As InvertLabelLinkedItem = linkedItem
                                If tmpLinkedItem.ShouldRemoveWatch() Then
                                    folItemsToBeRemove.Add(linkedItem)
                                Else
                                    tmpLinkedItem.UpdateInvertLabel()
                                End If
                            End If
                        Next
                    Catch ex As Exception

                    End Try

                    For Each itemToRemove As LinkedItem In folItemsToBeRemove
                        m_linkManager.RemoveLinks(itemToRemove)

                    Next

                Next
                m_entitiesToUpdate.Clear()
            Catch ex As Exception
            End Try

        End If

    End Sub

    Public Sub Terminate() Implements IExtensionApplication.Terminate

    End Sub

    ''' <summary>
    ''' Looks the id up in the current drawing's manager, not in the manager of the database that
    ''' owns the object.
    ''' </summary>
    Public Function GetLinkedObjsCollection(ByVal objId As ObjectId) As List(Of LinkedItem)

        Return m_linkManager.GetLinkedObjects(objId)

    End Function

    ''' <summary>
    ''' Reads the layer table in a transaction and records the result in bCheckLayer; only AutoCAD
    ''' runtime exceptions are caught, and they return False.
    ''' </summary>
    Private Function CheckLayerCreated() As Boolean
        Dim acadDatabase As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using trans As Transaction = acadDatabase.TransactionManager.StartTransaction
            Try
                Dim lyrTbl As LayerTable
                lyrTbl = trans.GetObject(acadDatabase.LayerTableId, OpenMode.ForRead, False)
                ' Check whether the test layer already exists
                Dim lyrName As String = "C3DRTestLayer"
                If lyrTbl.Has(lyrName) = True Then
                    bCheckLayer = True
                    bAutoCADFinished = True
                Else
                    bCheckLayer = False
                End If

                trans.Commit()
                Return bCheckLayer
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                trans.Abort()
                Return False
            End Try
        End Using

    End Function

    Private Shared Function CheckForCommandsToNotTrack() As Boolean
        Dim command As String
        ' CMDNAMES holds the names of the active commands, so the export test matches anywhere in
        ' the value while undo must be the whole value, such as "U" or "UNDO" in any case.
        command = TryCast(acApp.GetSystemVariable("CMDNAMES"), String)
        If command.ToLower.Contains("exporttoautocad") Then
            Return True
        ElseIf command.ToLower = "u" OrElse command.ToLower = "undo" Then
            Return True
        Else
            Return False

        End If

    End Function

    ''' <summary>
    ''' Follows the current profile through Preferences and AeccUiNetwork100 to the
    ''' SharedContentPath value; if a section is missing nothing is read, the list stays empty, and
    ''' the next UDPValues read tries again.
    ''' </summary>
    Private Shared Sub LoadPartContext()
        Dim doc As Document = acApp.DocumentManager.MdiActiveDocument
        Dim sPrefSec As String = "Preferences"
        Dim sAecPreferencesSec As String = "AeccUiNetwork100"

        Try
            Dim sContentPathValue As String = "SharedContentPath"
            Using currentProfile As IConfigurationSection = Autodesk.AutoCAD.ApplicationServices.Core.Application.UserConfigurationManager.OpenCurrentProfile()
                If currentProfile.ContainsSubsection(sPrefSec) Then
                    Using preferencesSection As IConfigurationSection = currentProfile.OpenSubsection(sPrefSec)
                        If preferencesSection.ContainsSubsection(sAecPreferencesSec) Then
                            Using subSetct As IConfigurationSection = preferencesSection.OpenSubsection(sAecPreferencesSec)
                                ReadXMLFile(DirectCast(subSetct.ReadProperty(sContentPathValue, ""), String) & "\AeccPartParamCfg.xml")

                            End Using
                        End If
                    End Using
                End If
            End Using
        Catch ex As Exception
            ' Any exception from parsing empties the list, so entries added before the failure are
            ' discarded.
            Dim strMsg As String = ex.Message
            _UDPValues.Clear()

        End Try


    End Sub

    ''' <summary>
    ''' A missing file is ignored, and a failed Load is swallowed; the walk is skipped when the
    ''' document has no child nodes.
    ''' </summary>
    Private Shared Sub ReadXMLFile(ByVal fileName As String)
        Dim configurtionsXDoc As XmlDocument
        If File.Exists(fileName) Then
            configurtionsXDoc = New XmlDocument
            Try
                configurtionsXDoc.Load(fileName)
            Catch ex As Exception
            End Try
            If configurtionsXDoc.ChildNodes.Count = 0 Then Exit Sub
            GoThroughNodes(configurtionsXDoc.ChildNodes)

        End If

    End Sub

    ''' <summary>
    ''' Entries are created by declarations and only marked by usages, so a usage section that comes
    ''' before its declaration finds nothing to mark.
    ''' </summary>
    Private Shared Sub GoThroughNodes(ByVal nodes As XmlNodeList)
        For Each xmlNode As XmlNode In nodes
            Select Case xmlNode.Name
                Case "AeccParamConfigSet"
                    GoThroughNodes(xmlNode.ChildNodes)
                Case "AeccParamDeclaration"
                    Dim SortGroupName As String = ""
                    GoThroughXMLPartDataParameterNodes(xmlNode.ChildNodes, SortGroupName)
                Case "AeccParamUsage"
                    GoThroughXMLPartNodes(xmlNode.ChildNodes)

            End Select
        Next

    End Sub

    ''' <summary>
    ''' Because SortGroupName is ByRef, a recognised group name set inside a nested call carries on
    ''' to later siblings; leaves under an unlisted group such as "Custom" keep the previous name,
    ''' for example "Geometry".
    ''' </summary>
    Private Shared Sub GoThroughXMLPartDataParameterNodes(ByVal nodes As XmlNodeList, ByRef SortGroupName As String)
        For Each xmlNode As XmlNode In nodes
            If xmlNode.ChildNodes.Count > 0 Then
                ' A node with children must have a name attribute; otherwise the exception reaches
                ' LoadPartContext, which empties the list.
                Dim tmpSortGroupName = xmlNode.Attributes("name").Value
                If tmpSortGroupName = "Part Properties" OrElse
                        tmpSortGroupName = "Geometry" OrElse
                        tmpSortGroupName = "Catalog Entry" OrElse
                        tmpSortGroupName = "Data Tracking" OrElse
                        tmpSortGroupName = "Misc" Then
                    SortGroupName = tmpSortGroupName

                End If
                GoThroughXMLPartDataParameterNodes(xmlNode.ChildNodes, SortGroupName)
            ElseIf Not xmlNode.Attributes Is Nothing Then
                Dim pn As New PipeNetworkUDP
                pn.SortGroupName = SortGroupName
                For Each nodeAttribute As XmlAttribute In xmlNode.Attributes
                    Select Case nodeAttribute.Name.ToLower
                        Case "context"
                            pn.Context = nodeAttribute.Value
                        Case "datatype"
                            pn.DataType = nodeAttribute.Value
                        Case "desc"
                            pn.Desc = nodeAttribute.Value
                        Case "index"
                            pn.Index = nodeAttribute.Value
                        Case "internal"
                            ' Internal goes through VB string-to-Boolean conversion, where a value
                            ' it can't convert throws, while Visible is True only for the text
                            ' "true" in any case.
                            pn.Internal = CType(nodeAttribute.Value, Boolean)
                        Case "name"
                            pn.Name = nodeAttribute.Value
                        Case "unit"
                            pn.Unit = nodeAttribute.Value
                        Case "usage"
                            pn.Usage = nodeAttribute.Value
                        Case "visible"
                            pn.Visible = nodeAttribute.Value.ToLower = "true"

                    End Select
                Next
                _UDPValues.Add(pn)

            End If
        Next


    End Sub

    Private Shared Sub GoThroughXMLPartNodes(ByVal nodes As XmlNodeList)
        For Each xmlNode As XmlNode In nodes
            If Not xmlNode.Attributes Is Nothing Then
                ' Only the pipe and structure domains are walked; a node without a domain
                ' attribute throws.
                Select Case xmlNode.Attributes("domain").Value
                    Case "Pipe_Domain"
                        GoThroughPipeNodes(xmlNode.ChildNodes)
                    Case "Structure_Domain"
                        GoThroughStructureNodes(xmlNode.ChildNodes, False, False)

                End Select
            End If

        Next

    End Sub

    Private Shared Sub GoThroughPipeNodes(ByVal nodes As XmlNodeList)
        Dim partUDP = ""

        For Each xmlNode As XmlNode In nodes
            Select Case xmlNode.Name
                Case "AeccPartTypeCfg"
                    GoThroughPipeNodes(xmlNode.ChildNodes)
                Case "AeccReqParam", "AeccShpParam", "AeccOptParam"
                    If Not xmlNode.Attributes Is Nothing Then

                        partUDP = xmlNode.Attributes("context").Value
                        ' Only the first entry with a matching context is marked when several
                        ' share it.
                        Dim pnUDP As PipeNetworkUDP = _UDPValues.Where(Function(u) u.Context = partUDP).Select(Function(u) u).FirstOrDefault
                        If Not pnUDP Is Nothing Then
                            pnUDP.IsPipeUDP = True
                        End If
                    End If
            End Select

        Next

    End Sub

    ''' <summary>
    ''' The ByRef flags are set from each AeccPartTypeCfg type, so "Struct_Junction" gives
    ''' IsJunction True and IsInletOutlet False; an entry used by several structure types keeps the
    ''' flags of the last one processed.
    ''' </summary>
    Private Shared Sub GoThroughStructureNodes(ByVal nodes As XmlNodeList, ByRef IsJunction As Boolean, ByRef IsInletOutlet As Boolean)
        Dim partUDP = ""
        For Each xmlNode As XmlNode In nodes
            Select Case xmlNode.Name
                Case "AeccPartTypeCfg"
                    partUDP = xmlNode.Attributes("type").Value
                    IsJunction = partUDP = "Struct_Junction"
                    IsInletOutlet = partUDP = "Struct_InletOutlet"
                    GoThroughStructureNodes(xmlNode.ChildNodes, IsJunction, IsInletOutlet)
                Case "AeccReqParam", "AeccShpParam", "AeccOptParam"
                    partUDP = xmlNode.Attributes("context").Value
                    Dim pnUDP As PipeNetworkUDP = _UDPValues.Where(Function(u) u.Context = partUDP).Select(Function(u) u).FirstOrDefault
                    If Not pnUDP Is Nothing Then
                        pnUDP.IsStructureUDP = True
                        pnUDP.IsJunctionStructure = IsJunction
                        pnUDP.IsInletOutletStructure = IsInletOutlet

                    End If

            End Select

        Next


    End Sub

    Public Shared Property UDPValues() As List(Of PipeNetworkUDP)
        Get
            ' If the file yields no entries, every read parses it again.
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
    ''' Each call builds a new filtered list holding the same entry objects, and reading it can
    ''' trigger the lazy load.
    ''' </summary>
    Public Shared ReadOnly Property UDPPipeValues() As List(Of PipeNetworkUDP)
        Get
            Return UDPValues.Where(Function(p) p.IsPipeUDP).Select(Function(p) p).ToList
        End Get
    End Property
    Public Shared ReadOnly Property UDPStructureValues() As List(Of PipeNetworkUDP)
        Get
            Return UDPValues.Where(Function(p) p.IsStructureUDP).Select(Function(p) p).ToList
        End Get
    End Property
End Class
