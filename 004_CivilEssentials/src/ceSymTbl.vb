Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

''' <summary>
''' Finds symbol tables and their records in a drawing Database by record type and record name.
''' </summary>
Public Class ceSymTbl
    ''' <summary>
    ''' Gets the ObjectID of the specified symbol table
    ''' </summary>
    ''' <param name="classType">The class type of the symbol (i.e. GetType(BlockTableRecord))</param>
    ''' <param name="db">The database of the drawing containing the symbol</param>
    ''' <returns>the requested ObjectID or an empty ObjectID if there was an error</returns>
    ''' <remarks>Example:
    ''' Dim layerTableId As ObjectId = ceSymTbl.GetSymbolTableId(GetType(LayerTable), db)
    ''' </remarks>
    Public Shared Function GetSymbolTableId(ByVal classType As Type, ByVal db As Database) As ObjectId

        ' Matching is by exact record type. Any type not listed here falls through to Nothing,
        ' which is the null ObjectId.
        If classType Is GetType(BlockTableRecord) Then
            Return db.BlockTableId
        End If

        If classType Is GetType(DimStyleTableRecord) Then
            Return db.DimStyleTableId
        End If

        If classType Is GetType(LayerTableRecord) Then
            Return db.LayerTableId
        End If

        If classType Is GetType(LinetypeTableRecord) Then
            Return db.LinetypeTableId
        End If

        If classType Is GetType(TextStyleTableRecord) Then
            Return db.TextStyleTableId
        End If

        If classType Is GetType(RegAppTableRecord) Then
            Return db.RegAppTableId
        End If

        If classType Is GetType(UcsTableRecord) Then
            Return db.UcsTableId
        End If

        If classType Is GetType(ViewTableRecord) Then
            Return db.ViewTableId
        End If

        If classType Is GetType(ViewportTableRecord) Then
            Return db.ViewportTableId
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Gets the ObjectID of the specified record within the symbol table
    ''' </summary>
    ''' <param name="classType">The class type of the symbol (i.e. GetType(BlockTableRecord))</param>
    ''' <param name="symName">The name of the symbol to find (i.e. "0")</param>
    ''' <param name="db">The database of the drawing containing the symbol</param>
    ''' <returns>the requested ObjectID or an empty ObjectID if there was an error</returns>
    ''' <remarks>Example:
    ''' Dim layer0Id As ObjectId = ceSymTbl.GetSymbolTableRecId(GetType(LayerTableRecord), "0", db)
    ''' </remarks>
    Public Shared Function GetSymbolTableRecId(ByVal classType As Type, ByVal symName As String, _
                                  ByVal db As Database) As ObjectId

        Dim symTblId As ObjectId = GetSymbolTableId(classType, db)
        If symTblId.IsNull Then
            Return ObjectId.Null
        End If
        Dim sid As ObjectId = Nothing

        ' The table is opened only for reading, so committing ends the transaction without
        ' changing the drawing.
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim syms As SymbolTable = CType(tr.GetObject(symTblId, OpenMode.ForRead), SymbolTable)

            ' Has is checked first, so a missing name leaves sid as the null ObjectId instead of
            ' reaching the indexer.
            If syms.Has(symName) = True Then
                sid = syms(symName)
            End If

            tr.Commit()
        End Using

        Return sid
    End Function
End Class
