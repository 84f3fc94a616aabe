Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' Builds entities into one block table record of a database inside its own transaction:
''' Start opens the transaction and the record, AddToDb appends, Commit keeps the work, and
''' disposing without Commit drops it. Subclasses choose the record.
''' </summary>
Public MustInherit Class CompBldr
    Implements IDisposable

    Protected _db As Database
    Protected _trans As Transaction
    Protected m_blkRec As BlockTableRecord

    Public Sub New(ByVal db As Database)
        _db = db
    End Sub

    ''' <summary>Opens m_blkRec for write; _trans is started.</summary>
    Protected MustOverride Sub SetCurrentBlkTblRec()

    Public Sub Start()
        _trans = _db.TransactionManager.StartTransaction()
        SetCurrentBlkTblRec()
    End Sub

    ''' <summary>Appends the entity to the record and the transaction; returns its id.</summary>
    Public Function AddToDb(ByVal ent As Entity) As ObjectId
        Dim id As ObjectId = m_blkRec.AppendEntity(ent)
        _trans.AddNewlyCreatedDBObject(ent, True)
        Return id
    End Function

    ''' <summary>True when the symbol table of the record type holds a record of that name.</summary>
    Public Function SymbolTableRecExists(ByVal classType As Type, ByVal symName As String) As Boolean
        Dim tbl As SymbolTable = _trans.GetObject(ceSymTbl.GetSymbolTableId(classType, _db), OpenMode.ForRead)
        Return tbl.Has(symName)
    End Function

    Public Sub Commit()
        _trans.Commit()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If _trans IsNot Nothing Then
            _trans.Dispose()
            _trans = Nothing
        End If
    End Sub

End Class
