Imports Autodesk.AutoCAD.ApplicationServices
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
''' <summary>
''' Base collection. Subclasses fill m_BlockList in their constructors. The Trim methods return new
''' Blocks that share the same Block objects.
''' </summary>
Public Class Blocks

#Region "Properties"

    Protected m_BlockList As New List(Of Block)
    Protected m_FilterBlockName As String = ""
    Protected m_FilterByBlockName As Boolean = False
    Protected m_FilterSpaceName As String = ""
    Protected m_BlockNames As New List(Of String)
    Protected m_UseFirstAttOnly As Boolean = False
    Protected m_chkBlkRefInDWG As Boolean = False

#End Region 'Properties

#Region "Methods"
    ''' <summary>
    ''' it may be necessary to output a reduced list of blocks that meet certain criteria
    ''' </summary>
    ''' <returns> the new List of Blocks that meets a certain criteria</returns>
    Public Function TrimBlocksByNameAndSpace() As Blocks

        ' The returned Blocks has default filter settings and UseFirstAttOnly False; nothing is
        ' copied over.
        Dim NewBlks As New Blocks

        For Each blk As Block In m_BlockList
            'first test if the space name is all spaces or a particular space name
            'test if all spaces is selected
            If m_FilterSpaceName <> "AllSpaces" Then
                'only comparing particular space name so only catch those that are from selected specific space
                If blk.Space = m_FilterSpaceName Then

                    If m_FilterByBlockName = True Then
                        'the space name is specific and the block name is specific
                        If blk.Name = m_FilterBlockName Then NewBlks.m_BlockList.Add(blk)
                    Else
                        'filter not by block name so any name is ok
                        NewBlks.m_BlockList.Add(blk)
                    End If

                End If

            Else
                'All spaces were selected
                If m_FilterByBlockName = False OrElse blk.Name = m_FilterBlockName Then NewBlks.m_BlockList.Add(blk)

            End If
        Next 'blk As Block In m_BlockList

        Return NewBlks
    End Function

    ''' <summary>
    ''' Return a block list given a List object of layout names
    ''' </summary>
    ''' <param name="layoutNamesList"></param>
    ''' <returns></returns>
    Public Function TrimBlocksByLayout(layoutNamesList As List(Of String)) As Blocks
        Dim NewBlks As New Blocks

        ' Exact membership test: an empty list gives an empty result.
        For Each blk As Block In m_BlockList
            If layoutNamesList.Contains(blk.Space) Then
                NewBlks.BlockList.Add(blk)
            End If
        Next

        Return NewBlks
    End Function

    'trim blocks by att value
    Public Function TrimBlocksByAtt(ByVal attSearchValue As String) As Blocks
        Dim NewBlks As New Blocks

        For Each blk As Block In m_BlockList
            ' Attributes are reread from the drawing for every block, so the cost grows with the
            ' list size.
            Dim atts As New Attributes(blk.BlkObjId, blk.Name, m_UseFirstAttOnly)
            atts.SearchAttValue = attSearchValue

            If atts.BlkRefHasAtt(attSearchValue) Then NewBlks.BlockList.Add(blk)

        Next
        Return NewBlks
    End Function
    ''' <summary>
    ''' Sort the blocklist by the first attribute tag
    ''' </summary>
    Public Sub ReverseSortByFirstAttribute()
        ' Sorts ascending by FirstAttTag. OrderBy is stable, so blocks with equal tags keep their
        ' prior order. The list is replaced, so a BlockList reference taken earlier keeps the old
        ' order.
        m_BlockList = (From b As Block In m_BlockList _
           Order By b.AttColl.FirstAttTag _
           Select b).ToList()

    End Sub
#End Region 'Methods

#Region "Properties"
    Property FilterBlockName() As String
        Get
            Return m_FilterBlockName
        End Get
        Set(value As String)
            m_FilterBlockName = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the live list, so callers' changes alter this collection.
    ''' </summary>
    ReadOnly Property BlockList() As List(Of Block)
        Get
            Return m_BlockList
        End Get
    End Property

    Public Function GetBlockListOrderedByName() As List(Of Block)
        ' Returns a new list; m_BlockList itself is unchanged.
        Return (From x In m_BlockList Order By x.Name Ascending Select x).ToList

    End Function

    Property FilterByBlockName() As Boolean
        Get
            Return m_FilterByBlockName
        End Get
        Set(value As Boolean)
            m_FilterByBlockName = value
        End Set
    End Property

    Public Property FilterSpaceName() As String
        Get
            Return m_FilterSpaceName
        End Get
        Set(value As String)
            m_FilterSpaceName = value
        End Set
    End Property

    ''' <summary>
    ''' Distinct names in first-seen order. Names accumulate across calls and are never removed,
    ''' even when their blocks leave BlockList.
    ''' </summary>
    ReadOnly Property BlockNames() As List(Of String)
        Get
            For Each blk As Block In m_BlockList
                If m_BlockNames.Contains(blk.Name) = False Then
                    m_BlockNames.Add(blk.Name)
                End If
            Next
            Return m_BlockNames
        End Get
    End Property

    Property UseFirstAttOnly As Boolean
        Get
            Return m_UseFirstAttOnly
        End Get
        Set(value As Boolean)
            m_UseFirstAttOnly = value
        End Set
    End Property

#End Region 'Properties

End Class


''' <summary>
''' Every block reference in the drawing, across all spaces. UseFirstAttOnly is always False here,
''' since no constructor sets it before the search.
''' </summary>
Public Class BlocksAll
    Inherits Blocks

#Region "Methods"

    Sub New()
        GetAllBlocks()
    End Sub

    Private Sub GetAllBlocks()
        ' Get the current document and editor
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acEd As Editor = acDoc.Editor
        'Filter for Block Reference
        Dim TypeFilterValue(0) As TypedValue
        TypeFilterValue.SetValue(New TypedValue(DxfCode.Start, "INSERT"), 0)
        'Create a selection filter
        Dim TypeSelectFilter As SelectionFilter = New SelectionFilter(TypeFilterValue)

        Dim objset As PromptSelectionResult = Nothing 'file selection set

        objset = acEd.SelectAll(TypeSelectFilter)


        ' Any status but OK, including nothing found, leaves the list empty.
        If objset.Status = PromptStatus.OK Then
            Dim ss As SelectionSet = objset.Value
            For Each objID As ObjectId In ss.GetObjectIds
                Dim blk As New BlockRef(objID, m_UseFirstAttOnly)
                m_BlockList.Add(blk)
            Next
        End If
    End Sub

#End Region 'Methods
End Class


Public Class BlocksBySelection
    Inherits Blocks

#Region "Methods"

    ''' <summary>
    ''' The user is prompted during construction; a cancelled prompt leaves the list empty.
    ''' </summary>
    Sub New(Optional ByVal OnlyFirstAtt As Boolean = False)
        m_UseFirstAttOnly = OnlyFirstAtt
        GetBlockIdsBySelection()
    End Sub
    ''' <summary>
    ''' Give the user a prompt to select blocks
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetBlockIdsBySelection()
        ' Get the current document and editor
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acEd As Editor = acDoc.Editor

        'Filter for Block Reference
        Dim TypeFilterValue(0) As TypedValue
        TypeFilterValue.SetValue(New TypedValue(DxfCode.Start, "INSERT"), 0)

        'Create a selection filter
        Dim TypeSelectFilter As SelectionFilter = New SelectionFilter(TypeFilterValue)

        Dim pr As PromptSelectionResult

        pr = acEd.GetSelection(TypeSelectFilter)


        If pr.Status = PromptStatus.OK Then
            Dim ss As SelectionSet = pr.Value
            For Each objId As ObjectId In ss.GetObjectIds()
                Dim blk As New BlockRef(objId, m_UseFirstAttOnly)
                m_BlockList.Add(blk)
            Next
        End If
    End Sub

#End Region 'Methods

End Class

Public Class BlocksByName
    Inherits Blocks

#Region "Methods"

    ''' <summary>
    ''' With chkBlkRefInDWG True, the search stops at the first match, so the list holds at most one
    ''' block and serves as an existence test.
    ''' </summary>
    Sub New(ByVal blkName As String, Optional ByVal chkBlkRefInDWG As Boolean = False, Optional ByVal OnlyFirstAtt As Boolean = False)
        m_UseFirstAttOnly = OnlyFirstAtt
        GetBlockIdsByName(blkName, chkBlkRefInDWG)
    End Sub
    ''' <summary>
    ''' search for block ids with a given block referance name search all transactions
    ''' </summary>
    ''' <remarks>Search for block ids using a block referance name. Then check if any block refereance found in database.</remarks>
    Private Sub GetBlockIdsByName(ByVal blkName As String, Optional ByVal chkBlkRefInDWG As Boolean = False)
        ' Get the current document and editor
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acEd As Editor = acDoc.Editor

        'Filter for Block Reference
        Dim TypeFilterValue(1) As TypedValue
        TypeFilterValue(0) = New TypedValue(DxfCode.Start, "INSERT")
        ' Selection filter strings are wildcard patterns, so a name containing characters such as
        ' * or # can match other blocks too.
        TypeFilterValue(1) = New TypedValue(DxfCode.BlockName, blkName)  ' group code for block reference is 2

        'Create a selection filter
        Dim TypeSelectFilter As SelectionFilter = New SelectionFilter(TypeFilterValue)

        Dim objset As PromptSelectionResult = Nothing

        objset = acEd.SelectAll(TypeSelectFilter)

        If objset.Status = PromptStatus.OK Then
            Dim ss As SelectionSet = objset.Value
            For Each objID As ObjectId In ss.GetObjectIds
                Dim blk As New BlockRef(objID, m_UseFirstAttOnly)
                'we just need to verify that a block reference exsists just once so break out of the loop
                BlockList.Add(blk)
                If chkBlkRefInDWG = True Then Exit For
            Next
        End If

    End Sub

#End Region 'Methods
End Class

''' <summary>
''' Holds at most one block, picked by the user with the given prompt.
''' </summary>
Public Class BlocksSingleBySelection
    Inherits Blocks
    Public Sub New(ByVal prompt As String)

        GetBlkIdBySelection(prompt)

    End Sub
    Private Sub GetBlkIdBySelection(ByVal prompt As String)
        ' Get the current document and editor
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acEd As Editor = acDoc.Editor

        'Filter for Block Reference
        Dim TypeFilterValue(0) As TypedValue
        TypeFilterValue.SetValue(New TypedValue(DxfCode.Start, "INSERT"), 0)
        Dim options As New PromptEntityOptions(prompt)
        options.Message = prompt
        options.SetRejectMessage(vbLf & "Select a block reference.")
        options.AddAllowedClass(GetType(BlockReference), True)
        Dim result As PromptEntityResult = Nothing
        ' A failed or cancelled pick writes a message or simply returns, leaving the list empty.
        Try
            result = acEd.GetEntity(options)
        Catch
            acEd.WriteMessage("You did not select a valid entity")
        End Try

        If result Is Nothing OrElse result.Status <> PromptStatus.OK Then Exit Sub
        Dim blk As New BlockRef(result.ObjectId, m_UseFirstAttOnly)
        BlockList.Add(blk)
    End Sub
End Class
''' <summary>
''' Get the Blocks using all Block Table Records that have a block reference in the drawing
''' </summary>
''' <remarks></remarks>
Public Class BlocksAllBlkTblRec
    Inherits Blocks

#Region "Methods"

    ''' <summary>
    ''' One entry per definition that has at least one reference; this runs one drawing-wide search
    ''' per definition.
    ''' </summary>
    Public Sub New(Optional ByVal chkBlkRefInDWG As Boolean = False)

        GetBlocksBlkTblRec(chkBlkRefInDWG)

    End Sub
    ''' <summary>
    ''' Get the blocks using all Block Table Records that have a block reference in the drawing
    ''' </summary>
    Protected Sub GetBlocksBlkTblRec(Optional ByVal chkBlkRefInDWG As Boolean = False)


        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            Dim acBlkTbl As BlockTable
            acBlkTbl = TryCast(acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead), BlockTable)

            'get the block ids and names from the block table
            For Each acObjId As ObjectId In acBlkTbl
                'get the block table record.
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = TryCast(acTrans.GetObject(acObjId, OpenMode.ForRead), BlockTableRecord)

                ' Skips anonymous and layout definitions, whose names start with *. Passed to the
                ' name filter, such a name would also act as a wildcard.
                If acBlkTblRec.Name.Contains("*") Then
                    Continue For
                End If
                'Get block names from all block table records
                Dim blks As New BlocksByName(acBlkTblRec.Name, chkBlkRefInDWG, m_UseFirstAttOnly)
                If blks.BlockList.Count > 0 Then
                    Dim blk As New BlockTblRec(acObjId, acBlkTblRec.Name, m_UseFirstAttOnly)
                    BlockList.Add(blk)
                End If


            Next 'For Each acObjId As ObjectId In acBlkTbl

        End Using
    End Sub

#End Region 'Methods

End Class

''' <summary>
''' Collect All block records in the block table record No block reference
''' </summary>
Public Class BlockTblRecs
    Inherits Blocks

#Region "Methods"

    ''' <summary>
    ''' Every named definition, whether or not it is referenced in the drawing.
    ''' </summary>
    Public Sub New()
        GetBlocksBlkTblRec()
    End Sub
    Protected Sub GetBlocksBlkTblRec(Optional ByVal chkBlkRefInDWG As Boolean = False)

        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            Dim acBlkTbl As BlockTable
            acBlkTbl = TryCast(acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead), BlockTable)

            For Each acObjId As ObjectId In acBlkTbl
                'get the block table record.
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = TryCast(acTrans.GetObject(acObjId, OpenMode.ForRead), BlockTableRecord)

                If acBlkTblRec.Name.Contains("*") Then
                    Continue For
                End If

                Dim blk As Block
                blk = New BlockRef(acBlkTblRec.Name, acBlkTblRec.ObjectId)

                m_BlockList.Add(blk)
                ' Names are added directly here, so the BlockNames getter finds them already
                ' present and does not add them twice.
                m_BlockNames.Add(acBlkTblRec.Name)
            Next 'For Each acObjId As ObjectId In acBlkTbl

        End Using
    End Sub

#End Region 'Methods

End Class
