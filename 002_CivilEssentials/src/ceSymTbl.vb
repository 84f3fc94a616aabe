Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Public Class ceSymTbl
    ''' <summary>
    ''' Function to retrieve the object id of a symbol table.
    ''' </summary>
    ''' <param name="classType">Specifies the class type of symbol table record.  Use these with this function: BlockTableRecord, DimStyleTableRecord, LayerTableRecord, TextStyleTableRecord, LinetypeTableRecord, RegAppTableRecord, UcsTableRecord, ViewTableRecord, ViewportTableRecord.</param>
    ''' <param name="db">Specifies the database that contains the requested symbol table.</param>
    ''' <returns>Returns an objectid of the symbol table or, if the class type is not supported, returns an invalid objectId.</returns>
    Public Shared Function GetSymbolTableId(ByVal classType As Type, ByVal db As Database) As ObjectId
        Debug.Assert(classType IsNot Nothing)
        Debug.Assert(db <> Nothing)
        If classType Is GetType(BlockTableRecord) Then
            Return db.BlockTableId
        ElseIf classType Is GetType(DimStyleTableRecord) Then
            Return db.DimStyleTableId
        ElseIf classType Is GetType(LayerTableRecord) Then
            Return db.LayerTableId
        ElseIf classType Is GetType(LinetypeTableRecord) Then
            Return db.LinetypeTableId
        ElseIf classType Is GetType(TextStyleTableRecord) Then
            Return db.TextStyleTableId
        ElseIf classType Is GetType(RegAppTableRecord) Then
            Return db.RegAppTableId
        ElseIf classType Is GetType(UcsTableRecord) Then
            Return db.UcsTableId
        ElseIf classType Is GetType(ViewTableRecord) Then
            Return db.ViewTableId
        ElseIf classType Is GetType(ViewportTableRecord) Then
            Return db.ViewportTableId
        End If
        ' An unsupported type reaches here. Debug.Assert acts only in debug builds, and the result
        ' is ObjectId.Null.
        Debug.Assert(False)
        Return Nothing
    End Function

    ''' <summary>
    ''' Function to retrieve the object id of a symbol table record.
    ''' </summary>
    ''' <param name="classType">Specifies the class type of symbol table record.  Use these with this function: BlockTableRecord, DimStyleTableRecord, LayerTableRecord, TextStyleTableRecord, LinetypeTableRecord.</param>
    ''' <param name="symName">Name of symbol table record</param>
    ''' <param name="db">Specifies the database that contains the requested symbol table record.</param>
    ''' <returns>Returns an objectid of the symbolic table record or, if the record does not exist, returns an invalid objectId.</returns>
    Public Shared Function GetSymbolTableRecId(ByVal classType As Type, ByVal symName As String, ByVal db As Database) As ObjectId
        Dim SymTblId As ObjectId = GetSymbolTableId(classType, db)
        If SymTblId.IsNull Then
            Return ObjectId.Null
        End If
        Dim SymTblRecId As ObjectId = Nothing
        With db.TransactionManager
            Using Trans As Transaction = .StartTransaction
                Dim SymTbl As SymbolTable = Trans.GetObject(SymTblId, OpenMode.ForRead)
                ' Has is checked first because Item throws for a missing name. A missing record
                ' leaves the id Null.
                If SymTbl.Has(symName) Then
                    SymTblRecId = SymTbl.Item(symName)
                End If
                ' Nothing was changed, so the commit only ends the transaction.
                Trans.Commit()
            End Using
            ' An ObjectId stays usable after the transaction that found it has ended.
            Return SymTblRecId
        End With
    End Function

End Class
