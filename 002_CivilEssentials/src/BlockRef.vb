Imports Autodesk.AutoCAD.ApplicationServices
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.IO
''' <summary>
''' Wraps one block. The id-only constructor wraps an existing reference; the name-and-id
''' constructor wraps a block definition; the others insert a new reference first.
''' </summary>
Public Class BlockRef
    Inherits Block

    ''' <summary>
    ''' Only the id and its handle are stored here; name and space are not set by this constructor.
    ''' </summary>
    Sub New(ByVal blkObjId As Autodesk.AutoCAD.DatabaseServices.ObjectId, Optional ByVal OnlyFirstAtt As Boolean = False)
        m_UseFirstAttOnly = OnlyFirstAtt
        m_ObjId = blkObjId 'block reference id
        m_Handle = m_ObjId.Handle.ToString
    End Sub

    ''' <summary>
    ''' Add a Block Reference to model space given block definition name
    ''' </summary>
    Sub New(ByVal blkTblRecName As String, ByVal insPt As Point3d, ByVal xScale As Double, ByVal yScale As Double, ByVal zScale As Double, ByVal ang As Double)
        ' InsertBlock commits its own transaction and also fills m_AttColl before the name and
        ' space are set.
        m_ObjId = InsertBlock(blkTblRecName, insPt, xScale, yScale, zScale, ang)
        m_Name = blkTblRecName
        m_Space = GetBlkSpaceType()

    End Sub
    ''' <summary>
    ''' insert a dwg into the drawing and into model
    ''' </summary>
    Sub New(ByVal fileName As String)
        ' The block is named after the file without its extension, so inserting Pump.dwg gives a
        ' block named Pump.
        m_ObjId = InsertDwgAsBlock(fileName)

        m_Name = GetBlockName()
        m_Space = GetBlkSpaceType()
    End Sub

    ''' <summary>
    ''' Here the id is a block table record, not a reference, and m_Space is left unset.
    ''' </summary>
    Sub New(blockName As String, blkTableRecObjId As ObjectId)
        m_Name = blockName
        m_ObjId = blkTableRecObjId
        m_AttColl = New Attributes(m_ObjId, blockName, False)
    End Sub

    ''' <summary>
    ''' Insert a block reference to ObjectId of block defintion
    ''' </summary>
    Function InsertBlock(ByVal blkName As String, _
                 ByVal insPt As Point3d, _
                 ByVal xBlkScale As Double, _
                 ByVal yBlkScale As Double, _
                 ByVal zBlkScale As Double, _
                 ByVal ang As Double) As ObjectId

        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        ' Start a transaction
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            ' Open the Block table for read            
            Dim acBlkTbl As BlockTable
            acBlkTbl = TryCast(acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead), BlockTable)
            'open the block defintion id given block defintions name
            Dim blkrefObjId As ObjectId = GetBlkRefObjIdByName(blkName)
            ' Create the block reference except for any attributes            
            Dim acBlkRef As BlockReference = New BlockReference(insPt, blkrefObjId)
            ' Defaults go on first so the explicit scale and rotation below are not overwritten.
            acBlkRef.SetDatabaseDefaults()
            acBlkRef.ScaleFactors = New Scale3d(xBlkScale, yBlkScale, zBlkScale)
            acBlkRef.Rotation = ang
            ' Add the block reference to the current space block table record            
            Dim acBlkTblRec As BlockTableRecord
            ' The reference goes into the current space, model or the active layout, unlike
            ' InsertDwgAsBlock, which always uses model space.
            acBlkTblRec = TryCast(acTrans.GetObject(acCurDb.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            ' Attributes are appended only after the reference is owned by a space and added to
            ' the transaction.
            acBlkTblRec.AppendEntity(acBlkRef)
            acTrans.AddNewlyCreatedDBObject(acBlkRef, True)
            ' Open the BlkRef record
            Dim acBlkRefTblRed As BlockTableRecord
            acBlkRefTblRed = TryCast(blkrefObjId.GetObject(OpenMode.ForRead), BlockTableRecord)
            'add attributes to the block reference
            Dim att As Attributes = New Attributes(acBlkTblRec.ObjectId, acBlkRef.Name, False)
            AddBlockAttributes(acTrans, acBlkRef, acBlkRefTblRed, att)
            m_AttColl = att

            ' Commit the transaction and return                        
            acTrans.Commit()

            'Return the block ref id. Could also return ObjectId(acBlkRef)
            Return acBlkRef.ObjectId

        End Using

    End Function
    ''' <summary>
    ''' add block attributes from the block definition to the block reference in current space
    ''' </summary>
    Private Shared Sub AddBlockAttributes(ByVal tr As Transaction, ByVal blkRef As BlockReference, ByVal blkTblR As BlockTableRecord, ByVal atts As Attributes)
        ' Copies each attribute definition of the definition onto the reference; other entities
        ' are skipped. The reference must already be in the database and the transaction must
        ' still be open.
        For Each objID As ObjectId In blkTblR
            If TypeOf objID.GetObject(OpenMode.ForRead) Is AttributeDefinition Then
                Dim attDef As AttributeDefinition = TryCast(objID.GetObject(OpenMode.ForRead), AttributeDefinition)
                ' create a new attribute reference
                Dim attRef As AttributeReference = New AttributeReference
                ' The block transform carries insertion point, scale and rotation: a definition at
                ' (1,0) inside a block inserted at (10,5) with scale 1 and no rotation lands at
                ' (11,5).
                attRef.SetAttributeFromBlock(attDef, blkRef.BlockTransform)
                attRef.Position = attDef.Position.TransformBy(blkRef.BlockTransform)

                blkRef.AttributeCollection.AppendAttribute(attRef)

                ' The attribute's ObjectId is only valid after AppendAttribute, so the collection
                ' is filled after that call.
                tr.AddNewlyCreatedDBObject(attRef, True)
                'add atts to collection
                atts.AddAtt(attRef.ObjectId, attRef.Tag, attRef.TextString)
            End If

        Next 'For Each objID As ObjectId In blkTblR
    End Sub

    ''' <summary>
    ''' Get the Block Definition Attributes
    ''' </summary>
    Private Sub GetAttributesFromBlockTblRec()
        'open block table record
        Dim blkTblRec As BlockTableRecord
        ' m_ObjId must be a block table record id, and a transaction must be open, because
        ' GetObject uses the top transaction.
        blkTblRec = TryCast(m_ObjId.GetObject(OpenMode.ForRead), BlockTableRecord)
        For Each ObjID As ObjectId In blkTblRec
            If TypeOf ObjID.GetObject(OpenMode.ForRead) Is AttributeDefinition Then
                Dim att As Attribute = New Attribute(ObjID, blkTblRec.Name)
                m_AttColl.AddAtt(ObjID, att.AttTag, att.AttValue)

            End If 'Block table record Contains attributes

        Next '(blkTblRec)

    End Sub

    ''' <summary>
    ''' Insert a Block Reference to ModelSpace Given Filename
    ''' </summary>
    Private Function InsertDwgAsBlock(ByVal fileName As String) As ObjectId

        ' Always inserts into model space at the origin, with unit scale and no rotation.
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        ' Start a transaction                    
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            ' Open the Block table for read            
            Dim acBlkTbl As BlockTable
            acBlkTbl = TryCast(acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead), BlockTable)
            ' Open the Block table record Model space for write            
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = _
                TryCast(acBlkTbl(BlockTableRecord.ModelSpace).GetObject(OpenMode.ForWrite), BlockTableRecord)


            ' Add Dwg as a Block in Block Table            
            Dim acPasteDb As Database = New Database(False, True)
            Dim blkObjId As ObjectId = New ObjectId
            Using (acPasteDb)
                acPasteDb.ReadDwgFile(fileName, IO.FileShare.Read, True, "")
                ' The source database is only read here and is disposed when the Using block ends.
                blkObjId = acCurDb.Insert(Path.GetFileNameWithoutExtension( _
                                                                fileName), acPasteDb, True)
            End Using
            ' Create Block Ref From Block Table            
            Dim acBlkRef As BlockReference  _
                    = New BlockReference(New Point3d(0, 0, 0), blkObjId)
            ' Add Dwg to Model Space            
            acBlkTblRec.AppendEntity(acBlkRef)

            Dim acBlkTblRed As BlockTableRecord
            acBlkTblRed = TryCast(blkObjId.GetObject(OpenMode.ForRead), BlockTableRecord)
            'add attributes to the block reference
            Dim att As Attributes = New Attributes(acBlkTblRec.ObjectId, acBlkRef.Name, False)
            AddBlockAttributes(acTrans, acBlkRef, acBlkTblRed, att)
            m_AttColl = att

            ' add block reference to transaction so that it can change any fields it contains            
            acTrans.AddNewlyCreatedDBObject(acBlkRef, True)

            ' Commit the transaction and return            
            acTrans.Commit()
            ' Return the block reference (could also return ObjectId(acBlkRef)            
            Return acBlkRef.ObjectId
        End Using
    End Function

    ''' <summary>
    ''' The transaction is only read from, so it is never committed.
    ''' </summary>
    Function GetBlkRefObjIdByName(ByVal blkName As String) As ObjectId

        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Dim acBlkTblId As ObjectId
        ' Start a transaction and look for the BlockTableRecord             
        ' with the required name            
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = TryCast(acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead), BlockTable)

            acBlkTblId = acBlkTbl(blkName)
        End Using

        Return acBlkTblId

    End Function

End Class
