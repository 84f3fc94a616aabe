' Gathers block references or block table records from the active drawing into lists of Block
' objects, then narrows those lists by name, space, layout or attribute value. Each subclass of
' Blocks fills the inherited m_BlockList in its constructor. It does so with a selection filter on
' INSERT entities (the whole drawing, a user pick, a block name or a single entity), or by walking
' the block table. The Trim functions never change the source list; each returns a new Blocks that
' holds the matching items, with its own filter settings left at their defaults. Option Compare
' Text makes the = and <> string comparisons in this file ignore case.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices

Public Class Blocks
    'list of all blocks in the drawing.
    Protected m_BlockList As New List(Of Block)
    ''' <summary>
    ''' Applied only when m_FilterByBlockName is True, and compared without regard to case in
    ''' TrimBlocksByNameAndSpace.
    ''' </summary>
    Protected m_FilterBlockName As String = ""
    Protected m_FilterByBlockName As Boolean = False
    ''' <summary>
    ''' The value "AllSpaces" turns off the space filter in TrimBlocksByNameAndSpace.
    ''' </summary>
    Protected m_FilterSpaceName As String = ""
    ''' <summary>
    ''' Filled lazily by the BlockNames getter, or directly by BlockTblRecs. Entries are never
    ''' removed, so names of blocks later dropped from m_BlockList stay here.
    ''' </summary>
    Protected m_BlockNames As New List(Of String)

    ''' <summary>
    ''' Passed to each BlockRef, BlockTblRec and Attributes built in this file. A subclass must set
    ''' it before gathering, because its constructor gathers immediately.
    ''' </summary>
    Protected m_UseFirstAttOnly As Boolean = False
    ''' <summary>
    ''' Used for finding Blocks with External References, since BlockTableRecord selection by name will select all those associated with 
    ''' mutiple blocks and instances of that block
    ''' </summary>
    ''' <remarks></remarks>
    Protected m_chkBlkRefInDWG As Boolean = False

    ''' <summary>
    ''' Keeps blocks whose Space equals m_FilterSpaceName (or any space when that field is
    ''' "AllSpaces") and, if m_FilterByBlockName is True, whose Name equals m_FilterBlockName.
    ''' Example: space "Model" with the name filter on for "TITLE" keeps a "title" block in Model
    ''' and drops a TITLE block in Layout1. With the default empty space name, only blocks whose
    ''' Space is empty pass.
    ''' </summary>
    Public Function TrimBlocksByNameAndSpace() As Blocks
        Dim trimmedBlks As New Blocks
        For Each blk As Block In m_BlockList
            If m_FilterSpaceName <> "AllSpaces" Then
                If blk.Space = m_FilterSpaceName Then 'get those that all blocks for this blkName in the selected layoutSpace
                    If m_FilterByBlockName = True Then 'get the block name too
                        If blk.Name = m_FilterBlockName Then
                            trimmedBlks.m_BlockList.Add(blk)
                        End If
                    Else
                        trimmedBlks.m_BlockList.Add(blk)
                    End If
                End If
            Else  'All spaces  
                ' Gives the same result as the nested branch above in a single condition: either
                ' there is no name filter, or the name matches.
                If m_FilterByBlockName = False OrElse blk.Name = m_FilterBlockName Then trimmedBlks.m_BlockList.Add(blk)
            End If
        Next
        Return trimmedBlks
    End Function
    ''' <summary>
    ''' Unlike the = comparisons elsewhere in this file, List.Contains compares case-sensitively, so
    ''' layout names must match the Space strings exactly.
    ''' </summary>
    Public Function TrimBlocksByLayout(layoutNamesList As List(Of String)) As Blocks
        Dim trimmedBlks As New Blocks
        For Each blk As Block In m_BlockList
            If layoutNamesList.Contains(blk.Space) Then
                trimmedBlks.BlockList.Add(blk)
            End If
        Next
        Return trimmedBlks
    End Function

    ''' <summary>
    ''' Builds a fresh Attributes object from each block's ObjectId. Attribute values are therefore
    ''' read from the drawing on every call rather than taken from blk.AttColl.
    ''' </summary>
    Public Function TrimBlocksByAtt(attSearchValue As String) As Blocks
        Dim trimmedBlks As New Blocks
        For Each blk As Block In m_BlockList
            Dim att As New Attributes(blk.BlkObjId, blk.Name, m_UseFirstAttOnly)
            att.SearchAttValue = attSearchValue
            If att.BlkRefHasAtt(attSearchValue) Then trimmedBlks.BlockList.Add(blk)
        Next
        Return trimmedBlks
    End Function

    'Sort by First Attribute
    Public Sub ReverseSortByFirstAttribute()
        ' Sorts ascending by the first attribute tag in each block's AttColl and replaces
        ' m_BlockList with the new list. A reference obtained earlier from BlockList keeps the old
        ' order.
        m_BlockList = (From bi In m_BlockList
                       Order By bi.AttColl.FirstAttTag
                       Select bi).ToList

    End Sub


    Public Property FilterBlockName() As String
        Get
            Return m_FilterBlockName
        End Get
        Set(ByVal value As String)
            m_FilterBlockName = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the live list, not a copy; the subclasses and the Trim functions add items through
    ''' this property.
    ''' </summary>
    Public ReadOnly Property BlockList() As List(Of Block)
        Get
            Return m_BlockList
        End Get
    End Property

    ''' <summary>
    ''' Returns a new sorted list; m_BlockList itself keeps its order.
    ''' </summary>
    Public Function GetBlockListOrderedByName() As List(Of Block)
        Return (From x In m_BlockList Order By x.Name).ToList
    End Function

    Public Property FilterByBlockName() As Boolean
        Get
            Return m_FilterByBlockName
        End Get
        Set(ByVal value As Boolean)
            m_FilterByBlockName = value
        End Set
    End Property

    Public Property FilterSpaceName() As String
        Get
            Return m_FilterSpaceName
        End Get
        Set(ByVal value As String)
            m_FilterSpaceName = value
        End Set
    End Property


    ''' <summary>
    ''' Adds each name from m_BlockList that is not already stored to m_BlockNames, then returns
    ''' that same list. Repeated reads add no duplicates and keep the order in which names were
    ''' first seen.
    ''' </summary>
    Public ReadOnly Property BlockNames() As List(Of String)
        Get
            For Each blk As Block In m_BlockList
                If m_BlockNames.Contains(blk.Name) = False Then
                    m_BlockNames.Add(blk.Name)
                End If
            Next

            Return m_BlockNames
        End Get
    End Property
    Public Property UseFirstAttOnly As Boolean
        Get
            Return m_UseFirstAttOnly
        End Get
        Set(value As Boolean)
            m_UseFirstAttOnly = value
        End Set
    End Property
End Class

Public Class BlocksAll
    Inherits Blocks
    ''' <summary>
    ''' Gathers at construction time; m_UseFirstAttOnly still holds its initial False, since this
    ''' constructor takes no flag.
    ''' </summary>
    Public Sub New()
        GetAllBlocks()
    End Sub

    Private Sub GetAllBlocks()
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim typedValue(0) As TypedValue
        ' DxfCode.Start with "INSERT" restricts the selection to block references.
        typedValue.SetValue(New TypedValue(DxfCode.Start, "INSERT"), 0)
        Dim filter As New SelectionFilter(typedValue)
        Dim SelectionResult As PromptSelectionResult = Nothing

        ' SelectAll searches the whole drawing without prompting. When nothing matches, the status
        ' is not OK and the list stays empty.
        SelectionResult = ed.SelectAll(filter)

        If SelectionResult.Status = PromptStatus.OK Then
            For Each objId As ObjectId In SelectionResult.Value.GetObjectIds
                Dim blk As New BlockRef(objId, m_UseFirstAttOnly)
                m_BlockList.Add(blk)
            Next
        End If
    End Sub

End Class

Public Class BlocksBySelection
    Inherits Blocks
    Public Sub New(Optional ByVal OnlyFirstAtt As Boolean = False)
        ' Must be set before gathering, because each BlockRef receives the flag when it is
        ' created.
        m_UseFirstAttOnly = OnlyFirstAtt
        GetBlockIdsBySelection()
    End Sub

    Private Sub GetBlockIdsBySelection()
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim typedValue(0) As TypedValue
        typedValue.SetValue(New TypedValue(DxfCode.Start, "INSERT"), 0)
        Dim filter As New SelectionFilter(typedValue)
        Dim SelectionResult As PromptSelectionResult

        ' Prompts the user to pick; a cancelled or empty selection leaves the list empty.
        SelectionResult = ed.GetSelection(filter)

        If SelectionResult.Status = PromptStatus.OK Then
            For Each objId As ObjectId In SelectionResult.Value.GetObjectIds
                Dim blk As New BlockRef(objId, m_UseFirstAttOnly)
                m_BlockList.Add(blk)
            Next
        End If
    End Sub


End Class

Public Class BlocksByName
    Inherits Blocks
    Public Sub New(ByVal blkName As String, Optional ByVal chkBlkRefInDWG As Boolean = False, Optional ByVal OnlyFirstAtt As Boolean = False)
        m_UseFirstAttOnly = OnlyFirstAtt
        GetBlockIdsByName(blkName, chkBlkRefInDWG)
    End Sub

    Private Sub GetBlockIdsByName(ByVal blkName As String, Optional ByVal chkBlkRefInDWG As Boolean = False)
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        ' Both filter values must match, so only INSERT entities whose block name equals blkName
        ' are selected.
        Dim typedValue() As TypedValue = {New TypedValue(DxfCode.Start, "INSERT"), New TypedValue(DxfCode.BlockName, blkName)}
        Dim filter As New SelectionFilter(typedValue)
        Dim SelectionResult As PromptSelectionResult = Nothing

        SelectionResult = ed.SelectAll(filter)

        If SelectionResult.Status = PromptStatus.OK Then
            For Each objId As ObjectId In SelectionResult.Value.GetObjectIds
                Dim blk As New BlockRef(objId, m_UseFirstAttOnly)
                Me.BlockList.Add(blk)
                If chkBlkRefInDWG Then Exit For
                'if just checking whether a blkRef with the BlockTableRecord name exists in the drawing 
                'than only one block needs to be added to the list.
                'subsequent BlokRefs added via Model and paperspace will just add confusion
            Next
        End If
    End Sub


End Class

Public Class BlocksSingleBySelection
    Inherits Blocks
    Public Sub New(ByVal prompt As String)
        GetBlkIdBySelection(prompt)
    End Sub

    Private Sub GetBlkIdBySelection(ByVal prompt As String)
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim typedValue(0) As TypedValue
        typedValue.SetValue(New TypedValue(DxfCode.Start, "INSERT"), 0)
        Dim per As New PromptEntityOptions(prompt)
        per.Message = prompt
        per.SetRejectMessage(vbLf & "Select a block reference.")
        ' Passing True accepts only BlockReference itself, not derived classes. Any other pick
        ' shows the reject message and prompts again.
        per.AddAllowedClass(GetType(BlockReference), True)
        Dim Objres As PromptEntityResult = Nothing

        Try
            Objres = ed.GetEntity(per)
        Catch
            ed.WriteMessage("You did not select a valid entity")
        End Try

        If Objres.Status = PromptStatus.OK Then
            ' m_UseFirstAttOnly is still its initial False here, as this constructor never sets
            ' it.
            Dim blk As New BlockRef(Objres.ObjectId, m_UseFirstAttOnly)
            Me.BlockList.Add(blk)
        End If

    End Sub


End Class

Public Class BlocksAllBlkTblRec
    Inherits Blocks
    Public Sub New(Optional ByVal chkBlkRefInDWG As Boolean = False)
        GetBlocksBlkTblRec(chkBlkRefInDWG)
    End Sub
    ''' <summary>
    ''' For each named block table record, asks BlocksByName whether the drawing holds any reference
    ''' to it, and lists only records that have one, as BlockTblRec items. With chkBlkRefInDWG True,
    ''' each check stops after the first reference found.
    ''' </summary>
    Protected Sub GetBlocksBlkTblRec(Optional ByVal chkBlkRefInDWG As Boolean = False)
        Dim db As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = TryCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)

            For Each btrId As ObjectId In bt
                Dim btr As BlockTableRecord = TryCast(tr.GetObject(btrId, OpenMode.ForRead), BlockTableRecord)
                ' Skips names containing "*", which excludes the model and paper space records and
                ' anonymous blocks.
                If btr.Name.Contains("*") = False Then
                    Dim blks As New BlocksByName(btr.Name, chkBlkRefInDWG, m_UseFirstAttOnly)
                    If blks.BlockList.Count > 0 Then
                        ' m_UseFirstAttOnly holds its initial False here, since the constructor
                        ' calls this method before anything could set it.
                        Dim blk As New BlockTblRec(btrId, btr.Name, m_UseFirstAttOnly)
                        Me.BlockList.Add(blk)
                    End If
                End If
            Next
        End Using
    End Sub
End Class


''' <summary>
''' Stands for a block definition rather than a placed reference. Its Space is the text of
''' BlkType.BlkTblRec, which lets space filtering single these items out.
''' </summary>
Public Class BlockTblRec
    Inherits Block
    Public Sub New(ByVal blkObjId As ObjectId, ByVal name As String, Optional ByVal OnlyFirstAtt As Boolean = False)
        m_UseFirstAttOnly = OnlyFirstAtt
        m_ObjId = blkObjId
        m_Name = name
        m_Space = BlkType.BlkTblRec.ToString
    End Sub
End Class

''' <summary>
''' Used when updating the Tool Palette via the BlocksStandardToolPalette namespace class
''' Requires Adding Xref BlkTblRec via GetBlkRefObjIdByName method
''' </summary>
''' <remarks></remarks>
Public Class BlockTblRecs
    Inherits Blocks

    Public Sub New()
        GetBlocksBlkTblRec()
    End Sub

    ''' <summary>
    ''' Unlike BlocksAllBlkTblRec, lists every named record whether or not the drawing references
    ''' it, and writes each name straight into m_BlockNames. The chkBlkRefInDWG argument is not
    ''' used.
    ''' </summary>
    Protected Sub GetBlocksBlkTblRec(Optional ByVal chkBlkRefInDWG As Boolean = False)
        Dim db As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = TryCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)

            For Each btrId As ObjectId In bt
                Dim btr As BlockTableRecord = TryCast(tr.GetObject(btrId, OpenMode.ForRead), BlockTableRecord)
                If btr.Name.Contains("*") = False Then
                    ' This BlockRef constructor builds its Attributes from the record's ObjectId
                    ' and inserts nothing.
                    Dim blk As Block = New BlockRef(btr.Name, btr.ObjectId)
                    m_BlockList.Add(blk)
                    m_BlockNames.Add(btr.Name)
                End If
            Next
        End Using
    End Sub
End Class
