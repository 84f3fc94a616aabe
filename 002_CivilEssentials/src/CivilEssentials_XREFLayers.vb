' Compares layer colors and linetypes between the host drawing and its XREFs, and recolors
' XREF-dependent layers chosen by picking XREF inserts. CompareXREFLayers opens the host layer and
' linetype tables into shared properties. It then walks the XREF graph recursively to build
' XREFLayerItem rows and shows them in a modal dialog. UpdateLayers reads those shared tables,
' which are set only until that dialog closes, so its edits land in the comparison's transaction.
' ChangeXREFVPLayerColor keeps only picked inserts whose definitions appear in the XREF graph. It
' then sets either the layer color or the current viewport's override.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Public Class XREFLayer

    ''' <summary>
    ''' Host layer table used by UpdateLayers. It is Nothing except while the comparison dialog is
    ''' showing.
    ''' </summary>
    Public Shared Property LayTable As LayerTable

    Public Shared Property LineTypTable As LinetypeTable

#Region "Compare XREF Layers"

    Public Shared Function CompareXREFLayers(ByVal helpTopic As String) As String
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Dim layerInfoList As New List(Of XREFLayerItem)
        Using tr As Transaction = db.TransactionManager.StartTransaction
            ' Opened for read here. UpdateLayers later opens individual records for write within
            ' this same transaction.
            LayTable = TryCast(tr.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)
            LineTypTable = TryCast(tr.GetObject(db.LinetypeTableId, OpenMode.ForRead), LinetypeTable)
            ' XREFs are resolved before the graph is built, so node statuses reflect the current
            ' attachments.
            db.ResolveXrefs(True, False)
            Dim hostDwgXrefGraph As XrefGraph = db.GetHostDwgXrefGraph(True)
            ' The root node is the host drawing itself, and its outgoing nodes are the attached
            ' XREFs.
            Dim root As GraphNode = hostDwgXrefGraph.RootNode
            GetXREFLayers(root, LayTable, layerInfoList, ed, tr)
            Dim frmXREFLayers As New frmXREFLayers(layerInfoList, helpTopic)
            ' The dialog runs while the transaction is still open, so changes made through
            ' UpdateLayers are saved by the Commit below.
            Application.ShowModalDialog(frmXREFLayers)
            ' The shared tables are cleared before commit, so nothing uses them once their
            ' transaction has ended.
            LayTable = Nothing
            LineTypTable = Nothing
            tr.Commit()
        End Using
        Return "success"
    End Function

    ''' <summary>
    ''' Collects the layers of each resolved XREF under the root node that also exist in the host drawing,
    ''' and then goes through the node children and grandchildren, etc. Recursively.
    ''' </summary>
    Private Shared Sub GetXREFLayers(ByVal root As GraphNode, ByRef layTable As LayerTable, ByRef layerInfoList As List(Of XREFLayerItem), ByVal ed As Editor, ByVal tr As Transaction)
        For idxNode As Integer = 0 To root.NumOut - 1
            Dim nodeOut As XrefGraphNode = TryCast(root.Out(idxNode), XrefGraphNode)   'child
            ' Unresolved XREFs are skipped together with everything nested under them, because the
            ' recursive call sits inside this branch.
            If nodeOut.XrefStatus = XrefStatus.Resolved Then
                Dim btrXREF As BlockTableRecord = TryCast(tr.GetObject(nodeOut.BlockTableRecordId, OpenMode.ForRead), BlockTableRecord)
                Dim xrefDb As Database = btrXREF.GetXrefDatabase(False)
                Using trX As Transaction = xrefDb.TransactionManager.StartTransaction
                    'need to open the layer table in the XREF database and check each layer name and color
                    Dim layTableXREF As LayerTable = TryCast(trX.GetObject(xrefDb.LayerTableId, OpenMode.ForRead), LayerTable)
                    For Each layerId As ObjectId In layTableXREF
                        Dim ltrXREF As LayerTableRecord = TryCast(layerId.GetObject(OpenMode.ForRead), LayerTableRecord)
                        ' Layer 0, Defpoints in any letter case, and names that already contain a
                        ' pipe (layers of this XREF's own XREFs) are skipped.
                        If ltrXREF.Name = "0" Or ltrXREF.Name.ToLower = "defpoints" Or ltrXREF.Name.Contains("|") Then Continue For
                        'check if the xref layer is also in the host drawing...
                        Dim fullXREFLayerName As String = btrXREF.Name & "|" & ltrXREF.Name
                        ' For example, an XREF block named Site with a layer Road is looked up as
                        ' the host layer Site|Road.
                        If layTable.Has(fullXREFLayerName) Then

                            Dim ltr As LayerTableRecord = TryCast(layTable.Item(fullXREFLayerName).GetObject(OpenMode.ForRead), LayerTableRecord)
                            Dim xLayerItem As New XREFLayerItem
                            xLayerItem.XREFPath = btrXREF.PathName
                            xLayerItem.XREFName = btrXREF.Name
                            xLayerItem.ColorLayer = ltr.Color
                            xLayerItem.ColorLayerXREF = ltrXREF.Color
                            ' True only when the host layer's Color compares equal to the XREF
                            ' layer's Color.
                            xLayerItem.ColorMatches = xLayerItem.ColorLayer = xLayerItem.ColorLayerXREF

                            xLayerItem.LayerNameXREF = ltrXREF.Name
                            xLayerItem.LayerName = ltr.Name
                            Dim linetypeTableRecord As LinetypeTableRecord = TryCast(ltr.LinetypeObjectId.GetObject(OpenMode.ForRead), LinetypeTableRecord)
                            Dim linetypeTableRecordXREF As LinetypeTableRecord = TryCast(ltrXREF.LinetypeObjectId.GetObject(OpenMode.ForRead), LinetypeTableRecord)
                            xLayerItem.LinetypeName = linetypeTableRecord.Name
                            xLayerItem.LinetypeNameXREF = linetypeTableRecordXREF.Name
                            Dim xrefNameForLayerWeHave As String
                            ' A host linetype such as Site|Dashed is reduced to Dashed so it can
                            ' be compared with the XREF's own unprefixed linetype name. A host
                            ' linetype without a pipe is compared unchanged.
                            If linetypeTableRecord.Name.Contains("|") Then
                                xrefNameForLayerWeHave = linetypeTableRecord.Name.Split("|"c)(1)
                            Else
                                xrefNameForLayerWeHave = linetypeTableRecord.Name
                            End If
                            xLayerItem.LinetypeMatches = linetypeTableRecordXREF.Name = xrefNameForLayerWeHave
                            layerInfoList.Add(xLayerItem)
                        End If
                    Next
                End Using


                ' Recurses with this XREF as the root so nested XREFs are collected too, still
                ' checking against the host layer table and transaction.
                GetXREFLayers(nodeOut, layTable, layerInfoList, ed, tr)
            End If
        Next
    End Sub

    ''' <summary>
    ''' For each item, copies either the XREF color or the XREF linetype onto the host layer and
    ''' marks that item as matching. The linetype is found in the host table by its unprefixed XREF
    ''' name. If any lookup or write fails for an item, the exception is swallowed and that item's
    ''' flag stays as it was.
    ''' </summary>
    Public Shared Sub UpdateLayers(ByRef layerListToChange As List(Of XREFLayerItem), ByVal isColorToChange As Boolean)
        For Each layerItem In layerListToChange
            Try
                Dim ltr As LayerTableRecord = TryCast(LayTable.Item(layerItem.LayerName).GetObject(OpenMode.ForWrite), LayerTableRecord)
                If isColorToChange Then
                    ltr.Color = layerItem.ColorLayerXREF
                    layerItem.ColorMatches = True
                Else
                    ltr.LinetypeObjectId = LineTypTable.Item(layerItem.LinetypeNameXREF)
                    layerItem.LinetypeMatches = True
                End If
            Catch ex As Exception

            End Try
        Next
    End Sub

    Public Shared Function ChangeXREFVPLayerColor() As String

        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed = doc.Editor
        ' Only block references can be picked. Ordinary blocks among them are removed later by
        ' GetSelectedXREFNames.
        Dim filter = New SelectionFilter({New TypedValue(DxfCode.Start, "INSERT")})
        Dim pso As New PromptSelectionOptions()
        pso.MessageForAdding = "Select XREFs:"
        pso.AllowDuplicates = True
        Dim sr = ed.GetSelection(pso, filter)
        If sr.Status <> PromptStatus.OK Then Return "XREFs not selected."
        Dim cd As New Autodesk.AutoCAD.Windows.ColorDialog
        If cd.ShowDialog <> DialogResult.OK Then Return "Color not selected."
        Dim pickedColor As Autodesk.AutoCAD.Colors.Color = cd.Color
        Dim db As Database = doc.Database

        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim LayerTable As LayerTable = TryCast(db.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)

            Dim vw = ed.GetCurrentView
            Dim vpId = ed.CurrentViewportObjectId
            ' Collects block table record ids for every node in the XREF graph, nested XREFs
            ' included.
            Dim xrefObjIds = GetXREFObjIds()
            Dim xrefNames = GetSelectedXREFNames(sr.Value.GetObjectIds, xrefObjIds)

            For Each layerId As ObjectId In LayerTable
                Dim layerRecord As LayerTableRecord = TryCast(layerId.GetObject(OpenMode.ForRead), LayerTableRecord)
                ' Only XREF-dependent layers can match.
                If Not layerRecord.IsDependent Then Continue For
                If Not IsXREFLayerWeWant(xrefNames, layerRecord.Name) Then Continue For
                layerRecord.UpgradeOpen()
                ' In model space the layer's own color changes. In a layout only the override for
                ' the current viewport changes, so other viewports keep their colors.
                If doc.IsInModel Then

                    layerRecord.Color = pickedColor
                Else
                    Dim override As LayerViewportProperties = layerRecord.GetViewportOverrides(vpId)
                    override.Color = pickedColor
                End If
            Next
            tr.Commit()
        End Using
        Return "success"
    End Function

    Private Shared Function GetXREFObjIds() As List(Of ObjectId)
        ' Uses the working database rather than the active document's database used elsewhere in
        ' this region.
        Dim db = HostApplicationServices.WorkingDatabase
        Dim xrefObjIds As New List(Of ObjectId)
        Dim hostDwgXrefGraph As XrefGraph = db.GetHostDwgXrefGraph(True)
        Dim root As GraphNode = hostDwgXrefGraph.RootNode
        ProcessXREFChildren(root, xrefObjIds)
        Return xrefObjIds
    End Function

    Private Shared Sub ProcessXREFChildren(ByRef root As GraphNode, ByRef xrefObjIds As List(Of ObjectId))
        ' Depth-first walk. An XREF reached through more than one parent is added more than once,
        ' which does not matter because callers only test membership.
        For idxNode As Integer = 0 To root.NumOut - 1
            Dim nodeOut As XrefGraphNode = TryCast(root.Out(idxNode), XrefGraphNode)   'child
            xrefObjIds.Add(nodeOut.BlockTableRecordId)
            ProcessXREFChildren(nodeOut, xrefObjIds)
        Next
    End Sub

    Private Shared Function GetSelectedXREFNames(ByVal objIds() As ObjectId, ByRef xrefObjIds As List(Of ObjectId)) As List(Of String)
        Dim res As New List(Of String)
        Dim ed = Core.Application.DocumentManager.MdiActiveDocument.Editor

        For Each objId In objIds
            Dim br As BlockReference = TryCast(objId.GetObject(OpenMode.ForRead), BlockReference)
            ' A block reference whose definition is not an XREF node is reported on the command
            ' line and skipped.
            If Not xrefObjIds.Contains(br.BlockTableRecord) Then
                ed.WriteMessage(Environment.NewLine & "Selected object filtered out since it is a block and not an XREF " & br.Name & Environment.NewLine)
                Continue For
            End If
            ' Upper-cased so the prefix test in IsXREFLayerWeWant is case-insensitive.
            res.Add(br.Name.ToUpper)
        Next
        Return res
    End Function

    Private Shared Function IsXREFLayerWeWant(ByVal xrefNames As List(Of String), ByVal layerName As String) As Boolean
        For Each xrefName In xrefNames
            ' The pipe is part of the prefix. For example, the name SITE matches layer SITE|ROAD
            ' but not SITE2|ROAD.
            If layerName.ToUpper.StartsWith(xrefName & "|") Then Return True
        Next
        Return False
    End Function
#End Region
End Class


''' <summary>
''' One comparison row: a host layer named XREF|layer paired with the XREF's own layer. The match
''' flags start from the comparison, and UpdateLayers sets them to True.
''' </summary>
Public Class XREFLayerItem

    Public Property LayerName As String
    Public Property LayerNameXREF As String

    Public Property ColorLayer As Autodesk.AutoCAD.Colors.Color
    Public Property ColorLayerXREF As Autodesk.AutoCAD.Colors.Color
    Public Property ColorMatches As Boolean

    Public Property LinetypeName As String
    Public Property LinetypeNameXREF As String
    Public Property LinetypeMatches As Boolean

    Public Property XREFPath As String
    Public Property XREFName As String

End Class
