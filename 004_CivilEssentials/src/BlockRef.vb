Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Class BlockRef
    Inherits Block

#Region "AutoCAD Database Block Creation and Block Table Record Retrieval Methods"
    ''' <summary>
    ''' Only the id and handle are stored here; the name, space and attribute collection are not
    ''' filled in by this constructor.
    ''' </summary>
    Public Sub New(ByVal blkObjId As ObjectId, Optional ByVal OnlyFirstAtt As Boolean = False)
        m_UseFirstAttOnly = OnlyFirstAtt
        m_ObjId = blkObjId
        m_Handle = m_ObjId.Handle.ToString
    End Sub

    ''' <summary>
    ''' Places a new reference to the named definition in the current space, so m_ObjId is the
    ''' reference's id and not the definition's id.
    ''' </summary>
    Public Sub New(ByVal blkTblRecName As String, ByVal insPt As Point3d, ByVal xScale As Double, ByVal yScale As Double, ByVal zScale As Double, ByVal ang As Double)
        m_ObjId = InsertBlock(blkTblRecName, insPt, xScale, yScale, zScale, ang)
        m_Name = blkTblRecName
        m_Space = GetBlkSpaceType()
    End Sub

    ''' <summary>
    ''' The whole drawing file becomes a definition named after the file, and one reference to it is
    ''' placed at the model space origin.
    ''' </summary>
    Public Sub New(ByVal fileName As String)
        m_ObjId = InsertDwgAsBlock(fileName)
        m_Name = GetBlockName() 'This actually gets the modelspace block name, which will have the same name as the dwg file name as inserted to paperspace
        m_Space = GetBlkSpaceType()
    End Sub

    ''' <summary>
    ''' Allows referenced blocks to be created from inserted blocks found via ObjectId
    ''' </summary>
    ''' <param name="blockName"></param>
    ''' <param name="blkTableRecObjId"></param>
    ''' <remarks>Meant to be used with blocks found via ObjectId, usually from a selection set, 
    ''' where blkTblRecName does not need to be provided.</remarks>
    Public Sub New(ByVal blockName As String, ByVal blkTableRecObjId As ObjectId)
        ' Callers pass a block table record id, so m_ObjId holds a definition id here, and the
        ' attribute collection is built from it straight away.
        m_Name = blockName
        m_ObjId = blkTableRecObjId

        'provide Attributes Collection
        m_AttColl = New Attributes(m_ObjId, blockName, False)
    End Sub

    Public Function InsertBlock(ByVal blkName As String, ByVal insPt As Point3d, ByVal xBlkScale As Double,
                                ByVal yBlkScale As Double, ByVal zBlkScale As Double, ByVal ang As Double) As ObjectId
        Dim acCurDb As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord

            'Get Block Table Object Id
            Dim blkId As ObjectId = GetBlkRefObjIdByName(blkName)

            'Create block reference object and provide required properties
            Dim acBlkRef As BlockReference = New BlockReference(insPt, blkId)
            ' Layer, colour and linetype come from the drawing's current settings; scale and
            ' rotation are set right after this.
            acBlkRef.SetDatabaseDefaults()
            acBlkRef.ScaleFactors = New Scale3d(xBlkScale, yBlkScale, zBlkScale)
            ' Rotation is in radians.
            acBlkRef.Rotation = ang

            'Add block ref to current space 
            acBlkTblRec = TryCast(acTrans.GetObject(acCurDb.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            ' The reference is added to the space and registered with the transaction before any
            ' attribute is appended to it.
            acBlkTblRec.AppendEntity(acBlkRef)
            acTrans.AddNewlyCreatedDBObject(acBlkRef, True)

            'Open Block Table Record to access attributes
            Dim blkDefRec As BlockTableRecord = TryCast(blkId.GetObject(OpenMode.ForRead), BlockTableRecord)

            ' The collection is keyed on the current space id and the reference's Name, not on the
            ' reference's own id.
            Dim atts As New Attributes(acBlkTblRec.ObjectId, acBlkRef.Name, False)
            AddBlockAttributes(acTrans, acBlkRef, blkDefRec, atts)
            m_AttColl = atts

            ' If anything throws before Commit, disposing the transaction discards the new
            ' reference and its attributes.
            acTrans.Commit()
            Return acBlkRef.ObjectId
        End Using
    End Function

    ''' <summary>
    ''' Adds one attribute reference for each attribute definition in blkTblR, carrying the
    ''' definition's default text. Other entities are skipped.
    ''' </summary>
    Private Shared Sub AddBlockAttributes(ByVal tr As Transaction, ByVal blkRef As BlockReference, ByVal blkTblR As BlockTableRecord, ByVal atts As Attributes)
        ' We proceed to traverse the definition,
        ' adding new references for each attdef it contains:
        For Each id As ObjectId In blkTblR
            If TypeOf (id.GetObject(OpenMode.ForRead)) Is AttributeDefinition Then
                Dim attDef As AttributeDefinition =
                    TryCast(id.GetObject(OpenMode.ForRead), AttributeDefinition)
                Dim attRef As New AttributeReference
                attRef.SetAttributeFromBlock(attDef, blkRef.BlockTransform)

                ' The AutoCAD .NET SDK docs actually have a bug (as of V2009):
                attRef.Position = attDef.Position.TransformBy(blkRef.BlockTransform)
                blkRef.AttributeCollection.AppendAttribute(attRef)
                tr.AddNewlyCreatedDBObject(attRef, True)
                ' This runs after AppendAttribute, so attRef already has a database ObjectId.
                atts.AddAtt(attRef.ObjectId, attRef.Tag, attRef.TextString)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads attribute definitions, so the values are the definition defaults. m_ObjId must be a
    ''' block table record, m_AttColl must already exist, and a transaction must be active for
    ''' GetObject.
    ''' </summary>
    Private Sub GetAttributesFromBlockTblRec()
        'This method is used with Blocks Inserted into The Drawing, not those that are selected for manual import
        Dim acBlkTblRec As BlockTableRecord = TryCast(m_ObjId.GetObject(OpenMode.ForRead), BlockTableRecord)
        For Each id As ObjectId In acBlkTblRec
            If TypeOf (id.GetObject(OpenMode.ForRead)) Is AttributeDefinition Then
                Dim att As New Attribute(id, acBlkTblRec.Name)
                m_AttColl.AddAtt(id, att.AttTag, att.AttValue)
            End If
        Next
    End Sub

    Private Function InsertDwgAsBlock(ByVal fileName As String) As ObjectId
        Dim db As Database =
            Core.Application.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction =
            db.TransactionManager.StartTransaction()
            Dim btr As BlockTableRecord =
                TryCast(TryCast(tr.GetObject(db.BlockTableId,
                                 OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace).GetObject(OpenMode.ForWrite), BlockTableRecord)

            ' We copy the data into a new block table record, for use as an
            ' XRef or a block reference, for example
            Dim idBtr As ObjectId
            idBtr = New ObjectId
            ' A side database with no default objects and no document, disposed once the copy is
            ' made.
            Using db2 As Database = New Database(False, True)
                ' FileShare.Read lets other processes keep reading the file while it is loaded.
                db2.ReadDwgFile(fileName, System.IO.FileShare.Read, True, "")
                ' The definition name is the file name without folder or extension, so
                ' "C:\Sheets\Title.dwg" gives "Title".
                idBtr = db.Insert(System.IO.Path.GetFileNameWithoutExtension(fileName), db2, True)
            End Using

            ' Insert a block referencing the inserted block table record
            Dim br As New BlockReference(New Point3d(0, 0, 0), idBtr)
            ' The reference always goes into model space, whatever space is current.
            btr.AppendEntity(br)

            'Open Block Table Record to access attributes
            Dim btrBlk As BlockTableRecord = TryCast(idBtr.GetObject(OpenMode.ForRead), BlockTableRecord)

            Dim atts As New Attributes(btr.ObjectId, br.Name, False)
            AddBlockAttributes(tr, br, btrBlk, atts)
            m_AttColl = atts

            tr.AddNewlyCreatedDBObject(br, True)
            tr.Commit()
            Return br.ObjectId
        End Using
    End Function

    ''' <summary>
    ''' Returns the id of the block table record named blkName, not the id of a reference.
    ''' </summary>
    Public Function GetBlkRefObjIdByName(ByVal blkName As String) As ObjectId
        Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim blkTblObjId As New ObjectId
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim blkTbl As BlockTable = TryCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            blkTblObjId = blkTbl.Item(blkName)
        End Using
        Return blkTblObjId
    End Function
#End Region

End Class
