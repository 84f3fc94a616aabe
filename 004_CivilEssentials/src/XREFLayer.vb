Option Compare Text
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports CoreApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>
''' Compares each referenced drawing's layers with their host copies. LayTable and LineTypTable are
''' shared so that UpdateLayers, called while the dialog is open, works inside the transaction
''' started in CompareXREFLayers.
''' </summary>
Public Class XREFLayer

    Public Shared Function CompareXREFLayers(ByVal helpTopic As String) As String

        'Get an editor object.
        Dim doc As Document = CoreApp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Dim xrefLayerList As New List(Of XREFLayerItem)

        'Start a transaction.
        Using trans As Transaction = db.TransactionManager.StartTransaction
            ' Kept in the shared properties until the dialog closes. UpdateLayers opens host
            ' layers for write through them.
            LayTable = TryCast(trans.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)
            LineTypTable = TryCast(trans.GetObject(db.LinetypeTableId, OpenMode.ForRead), LinetypeTable)

            'Get the XREF info.
            db.ResolveXrefs(True, False)
            Dim xrefGraph As XrefGraph = db.GetHostDwgXrefGraph(True)
            Dim root As GraphNode = xrefGraph.RootNode

            'Start the recursive process of getting all XREF layer information.
            GetXREFLayers(root, LayTable, xrefLayerList, ed, trans)

            'Show the frmXREFLayers in a modal form.
            Dim xLayers As New frmXREFLayers(xrefLayerList, helpTopic)
            ' The dialog runs while the transaction is still open, so layer edits made from it are
            ' saved by the Commit below.
            AcApp.ShowModalDialog(xLayers)

            'Clean up.
            LayTable = Nothing
            LineTypTable = Nothing
            ' Commit only after the dialog closes, or changes made through UpdateLayers would be
            ' lost.
            trans.Commit()

        End Using
        Return "success"

    End Function

    ''' <summary>
    ''' Walks the xref graph depth first. Only resolved nodes are read or descended into, so an
    ''' unresolved xref hides all of its nested xrefs.
    ''' </summary>
    Private Shared Sub GetXREFLayers(ByVal root As GraphNode, ByRef hostLayTable As LayerTable, ByRef layerInfoList As List(Of XREFLayerItem),
                                     ByVal ed As Editor, ByVal tr As Transaction)

        For i = 0 To root.NumOut - 1
            Dim xref As XrefGraphNode = TryCast(root.Out(i), XrefGraphNode)

            'Get all the XREF layers in each resolved XREF.
            If xref.XrefStatus = XrefStatus.Resolved Then 'Only find layers for resolved XREFs, otherwise, nothing and  errors abound.

                ' xref.Database is the referenced drawing's own database (btr.Database is the host's),
                ' so its layers are read in a separate transaction on that database.
                Dim btr As BlockTableRecord = TryCast(tr.GetObject(xref.BlockTableRecordId, OpenMode.ForRead), BlockTableRecord)
                Using xDB As Transaction = xref.Database.TransactionManager.StartTransaction
                    Dim xrefLayTable = TryCast(xDB.GetObject(xref.Database.LayerTableId, OpenMode.ForRead), LayerTable)

                    'Loop through all layers in the XREF.
                    For Each objX In xrefLayTable
                        Dim ltrX As LayerTableRecord = TryCast(objX.GetObject(OpenMode.ForRead), LayerTableRecord)
                        'Exclude standard layers "0" and "DEFPOINTS" as well as dependent XREF layers (which contain "|").
                        If Not (ltrX.Name = "0" Or ltrX.Name.ToLower = "defpoints" Or ltrX.Name.Contains("|")) Then
                            ' The host copy is named after the xref block, e.g. xref "Site" with
                            ' layer "C-ROAD" gives "Site|C-ROAD".
                            Dim xLayerName As String = btr.Name & "|" & ltrX.Name
                            'This XREF Layer exists in the host drawing.
                            If hostLayTable.Has(xLayerName) Then
                                Dim pltr As LayerTableRecord = TryCast(hostLayTable(xLayerName).GetObject(OpenMode.ForRead), LayerTableRecord)
                                Dim lInfo As New XREFLayerItem With {
                                        .XREFPath = btr.PathName,
                                        .XREFName = btr.Name,
                                        .ColorLayer = pltr.Color,
                                        .ColorLayerXREF = ltrX.Color,
                                        .ColorMatches = .ColorLayer = .ColorLayerXREF,
                                        .LayerNameXREF = ltrX.Name,
                                        .LayerName = pltr.Name}
                                Dim lTyp As LinetypeTableRecord = TryCast(pltr.LinetypeObjectId.GetObject(OpenMode.ForRead), LinetypeTableRecord)
                                Dim lTypXREF As LinetypeTableRecord = TryCast(ltrX.LinetypeObjectId.GetObject(OpenMode.ForRead), LinetypeTableRecord)
                                lInfo.LinetypeName = lTyp.Name
                                lInfo.LinetypeNameXREF = lTypXREF.Name

                                'Watch out for linetype names that coming from XREFLayers (contain "|").
                                Dim lTypNameX As String
                                ' A host dependent layer usually carries a prefixed linetype, e.g.
                                ' "Site|DASHED". The text after the first "|" ("DASHED") is
                                ' compared with the xref's own name.
                                If lTyp.Name.Contains("|") Then
                                    lTypNameX = lTyp.Name.Split("|"c)(1)
                                Else
                                    lTypNameX = lTyp.Name
                                End If
                                ' This comparison is case-insensitive under Option Compare Text.
                                lInfo.LinetypeMatches = lTypXREF.Name = lTypNameX
                                layerInfoList.Add(lInfo)
                            End If
                        End If
                    Next
                End Using
                'Recursive loop to get layer information for all of the embedded XREFs.
                GetXREFLayers(xref, hostLayTable, layerInfoList, ed, tr)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only works while CompareXREFLayers has its dialog open. Otherwise LayTable is Nothing and
    ''' every item fails inside the Try.
    ''' </summary>
    Public Shared Sub UpdateLayers(ByRef layerListToChange As List(Of XREFLayerItem), ByVal isColorToChange As Boolean)

        'Update all of the color or linetype layer properties to match the XREF.
        For Each L In layerListToChange
            ' A failure leaves that item's match flag unchanged and moves on to the next item.
            Try
                Dim pltr As LayerTableRecord = TryCast(LayTable(L.LayerName).GetObject(OpenMode.ForWrite), LayerTableRecord)
                If isColorToChange = True Then
                    pltr.Color = L.ColorLayerXREF
                    L.ColorMatches = True
                Else
                    ' The indexer throws if the host has no linetype by that name. The exception
                    ' is caught below, and LinetypeMatches stays False.
                    pltr.LinetypeObjectId = LineTypTable(L.LinetypeNameXREF)
                    L.LinetypeMatches = True
                End If
            Catch ex As Exception
                'This may occur when a bad linetype name from an XREF is selected for a layer name in the host drawing.
            End Try
        Next

    End Sub

    Public Shared Property LayTable As LayerTable
    Public Shared Property LineTypTable As LinetypeTable

    ''' <summary>
    ''' Recolours the dependent layers of the selected xrefs. In model space the layer colour itself
    ''' changes. In a layout only the current viewport's override changes.
    ''' </summary>
    Public Shared Function ChangeXREFVPLayerColor() As String

        'Get a ref to the current drawing.
        Dim doc As Document = CoreApp.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        'Prompt to select XREFs.
        Dim filList(0) As TypedValue
        ' DXF code 0 is the entity type. "INSERT" also admits ordinary block references, which
        ' GetSelectedXREFNames removes.
        filList.SetValue(New TypedValue(DxfCode.Start, "INSERT"), 0)
        Dim filter As New SelectionFilter(filList)
        Dim pso As New PromptSelectionOptions()
        pso.MessageForAdding = "Select XREFs:"
        ' Duplicate names are harmless because IsXREFLayerWeWant returns on the first match.
        pso.AllowDuplicates = True
        Dim psr As PromptSelectionResult = ed.GetSelection(pso, filter)
        If psr.Status <> PromptStatus.OK Then
            Return "XREFs not selected."
        End If

        'Get the new color value.
        Dim sel As New Autodesk.AutoCAD.Windows.ColorDialog
        If sel.ShowDialog <> DialogResult.OK Then
            Return "Color not selected."
        End If
        Dim newColor As Color = sel.Color

        'Get a ref to the database.
        Dim db As Database = doc.Database

        'Start a transaction.
        Using trans As Transaction = db.TransactionManager.StartTransaction()

            'Open the LAYER table for editing.
            Dim layTabId As ObjectId = db.LayerTableId
            Dim layerTbl As LayerTable = TryCast(layTabId.GetObject(OpenMode.ForRead), LayerTable)

            'Find the location.
            ed.GetCurrentView()
            ' In a layout this viewport receives the colour overrides.
            Dim locationTableRecordId As ObjectId = ed.CurrentViewportObjectId

            'Get the Xref objectID list.
            Dim xrefObjIdList As List(Of ObjectId) = GetXREFObjIds()

            'Get the selected XREF names, in ALL CAPS, and ignore any generic blocks that are selected by accident.
            Dim xrefList As List(Of String) = GetSelectedXREFNames(psr.Value.GetObjectIds, xrefObjIdList)

            'Loop through all of the layers in the drawing.
            For Each l As ObjectId In layerTbl
                Dim ltr As LayerTableRecord = TryCast(l.GetObject(OpenMode.ForRead), LayerTableRecord)

                'If this is a dependent XREF layer, and the layer belongs to one of the selected XREFs, then change its color.
                If ltr.IsDependent Then
                    If IsXREFLayerWeWant(xrefList, ltr.Name) Then
                        ' The layer was opened for read, so it must be upgraded before its colour
                        ' or overrides are set.
                        ltr.UpgradeOpen()

                        If doc.IsInModel Then
                            'This if we are in model space.
                            ltr.Color = newColor
                        Else
                            'This if we are not in model space, get overrides and change them in the viewport.
                            Dim ovrd As LayerViewportProperties = ltr.GetViewportOverrides(locationTableRecordId)
                            ovrd.Color = newColor
                        End If

                    End If
                End If
            Next
            trans.Commit()
        End Using
        Return "success"
    End Function

    ''' <summary>
    ''' Reads the working database, so the ids only match the selection when that is the active
    ''' document's database.
    ''' </summary>
    Private Shared Function GetXREFObjIds() As List(Of ObjectId)

        'Get a ref to the database.
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim xrefObjIds As New List(Of ObjectId)

        'Recursively process the children for XREFs.
        Dim xrefGraph As XrefGraph = db.GetHostDwgXrefGraph(True)
        Dim root As GraphNode = xrefGraph.RootNode
        ProcessXREFChildren(root, xrefObjIds)

        Return xrefObjIds

    End Function

    ''' <summary>
    ''' Collects the block ids of xrefs at every depth, whatever their resolution status.
    ''' </summary>
    Private Shared Sub ProcessXREFChildren(ByRef root As GraphNode, ByRef xrefObjIds As List(Of ObjectId))

        For i = 0 To root.NumOut - 1

            ' Convert generic object to result
            Dim xref As XrefGraphNode = TryCast(root.Out(i), XrefGraphNode)

            xrefObjIds.Add(xref.BlockTableRecordId)

            'Recursive call to work your way up the XREF tree.
            ProcessXREFChildren(xref, xrefObjIds)

        Next
    End Sub

    Private Shared Function GetSelectedXREFNames(ByVal objIds() As ObjectId, ByRef xrefObjIds As List(Of ObjectId)) As List(Of String)

        Dim xrefList As New List(Of String)
        Dim ed As Editor = CoreApp.DocumentManager.MdiActiveDocument.Editor
        For Each o As ObjectId In objIds
            Dim blkRef As BlockReference = TryCast(o.GetObject(OpenMode.ForRead), BlockReference)
            'Only add XREFs to the list, filter out other blocks that are selected.
            If Not xrefObjIds.Contains(blkRef.BlockTableRecord) Then
                ed.WriteMessage(Environment.NewLine & "Selected object filtered out since it is a block and not an XREF " & blkRef.Name & Environment.NewLine)
            Else
                ' Upper-cased to match the upper-cased layer names in IsXREFLayerWeWant.
                xrefList.Add(blkRef.Name.ToUpper)
            End If
        Next
        Return xrefList
    End Function

    Private Shared Function IsXREFLayerWeWant(ByVal xrefNames As List(Of String), ByVal layerName As String) As Boolean

        'Used to filter for XREF layers coming from XREFs in the XREF name list.
        For Each x As String In xrefNames
            ' StartsWith ignores Option Compare Text, hence the upper-casing. The "|" keeps xref
            ' "SITE" from matching "SITE2|C-ROAD" while matching "SITE|C-ROAD".
            If layerName.ToUpper.StartsWith(x & "|") Then
                Return True
            End If
        Next
        Return False
    End Function
End Class

''' <summary>
''' One row per host layer copying an xref layer. UpdateLayers sets the match flags to True after a
''' successful change.
''' </summary>
Public Class XREFLayerItem
    Public Property LayerName As String
    Public Property LayerNameXREF As String
    Public Property ColorLayer As Color
    Public Property ColorLayerXREF As Color
    Public Property ColorMatches As Boolean
    Public Property LinetypeName As String
    Public Property LinetypeNameXREF As String
    Public Property LinetypeMatches As Boolean
    Public Property XREFPath As String
    Public Property XREFName As String
End Class
