' Builds a two-column legend table, with block symbols in one column and their names in the other,
' and appends it to the current space. BlockLegend_Core takes its block names, position, widths,
' text height and titles from a ResultBuffer. RunCommandBlockLegend only asks for a point and
' lists every block. Both paths end in CreateBlockLegendTable, which sizes the table with
' GetBlockNames, fills unset values from the drawing's current table style, and writes one row per
' matching block definition.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Class BlockLegend

    ''' <summary>
    ''' Returns a one-item buffer: "Error Getting Insert Point" when the point prompt is cancelled,
    ''' "ProbableSuccess" after the table is built, or "ProbableFailure" when any exception is
    ''' raised, including a Nothing argument.
    ''' </summary>
    Public Function BlockLegend_Core(rbfArgs As ResultBuffer) As ResultBuffer

        Try

            Dim Doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim dwgDB As Database = Doc.Database
            Dim ed As Editor = Doc.Editor

            ' CreateBlockLegendTable starts its own transaction, which nests inside this one, so
            ' the table is kept only once Trans.Commit runs.
            Using Trans As Transaction = dwgDB.TransactionManager.StartTransaction
                Dim ed1Args As List(Of TypedValue) = Nothing
                Dim BlockNames As New List(Of String)
                ed1Args = GetResultBufferAsList(rbfArgs, ed1Args)

                Dim Results_Rbf As ResultBuffer
                ' The MaxValue coordinates are only a placeholder: they are replaced from the
                ' arguments or the prompt, or the function returns before they are used.
                Dim InsertionPoint As New Point3d(Double.MaxValue, Double.MaxValue, Double.MaxValue)
                Dim InsPtX As Double = Double.NaN
                Dim InsPtY As Double = Double.NaN
                Dim txtHeight As Double = Double.NaN
                Dim SymbolWidth As Double = Double.NaN
                Dim DescriptionWidth As Double = Double.NaN
                Dim DescriptionTitle As String = Nothing
                Dim SymbolTitle As String = Nothing
                ' True while block names are being collected. The first 5017 entry switches to
                ' reading the fixed-position values.
                Dim ValuesReadyAfterAppNameValue As Boolean = True

                ' Example: for [a, "Tree", "Pole", 5017-entry, 10, 20, 15, 40, 2.5, "Sym",
                ' "Desc"], the names become tree and pole and the point becomes (10, 20, 0). The
                ' widths are 15 and 40, the text height is 2.5, and the titles are Sym and Desc.
                For i As Integer = 0 To ed1Args.Count - 1
                    If ValuesReadyAfterAppNameValue = True Then
                        ' The entry at index 0 is never read as a block name.
                        If i = 0 Then
                            ValuesReadyAfterAppNameValue = True
                        ElseIf ed1Args(i).TypeCode = 5017 Then
                            ValuesReadyAfterAppNameValue = False
                        ElseIf ed1Args(i).TypeCode = 5005 Then
                            ' Names are lowered so that the comparison in CreateBlockLegendTable,
                            ' which lowers definition names, ignores case.
                            BlockNames.Add(ed1Args(i).Value.ToString.ToLower)
                        End If
                    Else
                        ' Each guard stops reading past the end. A missing or wrongly typed entry
                        ' leaves its value as NaN or Nothing, so the defaults apply later.
                        If ed1Args.Count > i Then
                            If ed1Args(i).TypeCode = 5001 OrElse ed1Args(i).TypeCode = 5003 Then InsPtX = ed1Args(i).Value.ToString.ToDouble
                        End If
                        If ed1Args.Count > i + 1 Then
                            If ed1Args(i + 1).TypeCode = 5001 OrElse ed1Args(i + 1).TypeCode = 5003 Then InsPtY = ed1Args(i + 1).Value.ToString.ToDouble
                        End If
                        If ed1Args.Count > i + 2 Then
                            If ed1Args(i + 2).TypeCode = 5001 OrElse ed1Args(i + 2).TypeCode = 5003 Then SymbolWidth = ed1Args(i + 2).Value.ToString.ToDouble
                        End If
                        If ed1Args.Count > i + 3 Then
                            If ed1Args(i + 3).TypeCode = 5001 OrElse ed1Args(i + 3).TypeCode = 5003 Then DescriptionWidth = ed1Args(i + 3).Value.ToString.ToDouble
                        End If
                        If ed1Args.Count > i + 4 Then
                            If ed1Args(i + 4).TypeCode = 5001 OrElse ed1Args(i + 4).TypeCode = 5003 Then txtHeight = ed1Args(i + 4).Value.ToString.ToDouble
                        End If
                        If ed1Args.Count > i + 5 Then
                            If ed1Args(i + 5).TypeCode = 5005 Then SymbolTitle = ed1Args(i + 5).Value.ToString
                        End If
                        If ed1Args.Count > i + 6 Then
                            If ed1Args(i + 6).TypeCode = 5005 Then DescriptionTitle = ed1Args(i + 6).Value.ToString
                        End If
                        ' The positional values are read only once, in the first iteration after
                        ' the 5017 entry.
                        Exit For

                    End If
                Next i

                ' Both coordinates are needed to skip the prompt, and Z is always 0. If no 5017
                ' entry appears, X and Y stay NaN and the user is asked for a point.
                If Double.IsNaN(InsPtX) = False AndAlso Double.IsNaN(InsPtY) = False Then
                    InsertionPoint = New Point3d(InsPtX, InsPtY, 0.0)
                Else
                    Dim p1 As PromptPointResult = ed.GetPoint(vbLf & "Enter legend insertion point: ")
                    If p1.Status = PromptStatus.OK Then
                        InsertionPoint = p1.Value
                    Else
                        Results_Rbf = New ResultBuffer
                        Results_Rbf.Add(New TypedValue(5005, "Error Getting Insert Point"))
                        Return Results_Rbf
                    End If
                End If

                ' False limits the table to the collected names. An empty list gives a table with
                ' only the header row.
                CreateBlockLegendTable(InsertionPoint, BlockNames, False, txtHeight, SymbolWidth, DescriptionWidth, DescriptionTitle, SymbolTitle)
                Results_Rbf = New ResultBuffer
                Results_Rbf.Add(New TypedValue(5005, "ProbableSuccess"))

                Trans.Commit()
                Return Results_Rbf
            End Using

        Catch ex As Exception
            Dim errorResultBuffer As New ResultBuffer
            errorResultBuffer.Add(New TypedValue(5005, "ProbableFailure"))
            Return errorResultBuffer
        End Try


    End Function

    ''' <summary>
    ''' Copies the buffer's entries into a new list. The incoming list argument is ignored and
    ''' overwritten.
    ''' </summary>
    Private Shared Function GetResultBufferAsList(rbfArgs As ResultBuffer, arInputArgs As List(Of TypedValue)) As List(Of TypedValue)
        Dim arInputRbfArgs As TypedValue() = rbfArgs.AsArray()
        arInputArgs = arInputRbfArgs.Select(Function(r) r).ToList()
        Return arInputArgs
    End Function

    ''' <summary>
    ''' Command path: after a point is picked, every block is listed using the style defaults and
    ''' the default titles. A cancelled prompt does nothing.
    ''' </summary>
    Public Sub RunCommandBlockLegend()
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim dwgDB As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Dim PromptPts As PromptPointResult = ed.GetPoint(vbLf & "Enter legend insertion point: ")
        If PromptPts.Status = PromptStatus.OK Then

            CreateBlockLegendTable(PromptPts.Value, New List(Of String), True, Double.NaN, Double.NaN, Double.NaN, Nothing, Nothing)

        End If
    End Sub

    ''' <summary>
    ''' NaN for a size, or Nothing or empty for a title, means the table style value or the default
    ''' text is used instead.
    ''' </summary>
    Private Shared Sub CreateBlockLegendTable(LegendInsertPt As Point3d, blockNamesToAdd As List(Of String), AddAllBlocks As Boolean,
                                              textHeight As Double, widthSymbol As Double, widthDescription As Double, descriptionTitle As String,
                                              symbolTitle As String)
        If String.IsNullOrEmpty(descriptionTitle) Then
            descriptionTitle = "Description"
        End If

        If String.IsNullOrEmpty(symbolTitle) Then
            symbolTitle = "Symbol"
        End If


        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim dwgDB As Database = doc.Database
        Dim ed As Editor = doc.Editor

        ' When called from BlockLegend_Core this transaction is nested in the caller's, and its
        ' commit is final only after the outer commit.
        Using tr As Transaction = doc.TransactionManager.StartTransaction

            Dim blocksAllBlkTblRec As Blocks = New BlockTblRecs()
            Dim legendTable As New Table
            ' Uses the drawing's current table style. The "Header" and "Data" text heights below
            ' come from it whenever textHeight is NaN.
            legendTable.TableStyle = dwgDB.Tablestyle
            Dim tabstyle As TableStyle = TryCast(legendTable.TableStyle.GetObject(OpenMode.ForRead), TableStyle)
            If Double.IsNaN(widthSymbol) Then
                ' Without a given width, the column is sized to fit its header title by
                ' GetTextWidth, using the header text height, header text style and the style's
                ' horizontal cell margin.
                widthSymbol = GetTextWidth(symbolTitle, If(Double.IsNaN(textHeight), tabstyle.TextHeight("Header"), textHeight), tabstyle.TextStyle("Header"), tabstyle.HorizontalCellMargin)
            End If
            If Double.IsNaN(widthDescription) Then
                widthDescription = GetTextWidth(descriptionTitle, If(Double.IsNaN(textHeight), tabstyle.TextHeight("Header"), textHeight), tabstyle.TextStyle("Header"), tabstyle.HorizontalCellMargin)
            End If

            ' The row count depends on BlockNames holding the same names that the ordered list
            ' walked below contains, so each matching block gets exactly one row.
            Dim BlockCount As Double = GetBlockNames(blockNamesToAdd, AddAllBlocks, blocksAllBlkTblRec)

            ' One extra row holds the header. For example, 2 matching blocks give a 3-by-2 table.
            legendTable.SetSize(Convert.ToInt32(BlockCount) + 1, 2)
            legendTable.Position = LegendInsertPt

            legendTable.SetRowHeight(If(Double.IsNaN(textHeight), tabstyle.TextHeight("Data"), textHeight))

            legendTable.Columns(0).Width = widthSymbol
            legendTable.Columns(1).Width = widthDescription

            Dim lstBlocksinTblRec As List(Of Block) = blocksAllBlkTblRec.GetBlockListOrderedByName

            'Set the style for the table header.
            legendTable.Rows(0).Style = "Header"
            legendTable.Rows(0).TextHeight = If(Double.IsNaN(textHeight), tabstyle.TextHeight("Header"), textHeight)

            'Add blocks cell
            legendTable.Cells(0, 0).Contents.Add()
            legendTable.Cells(0, 0).Contents(0).TextString = symbolTitle
            legendTable.Cells(0, 0).Alignment = CellAlignment.MiddleCenter

            'Add description cell
            legendTable.Cells(0, 1).Contents.Add()
            legendTable.Cells(0, 1).Contents(0).TextString = descriptionTitle
            legendTable.Cells(0, 1).Alignment = CellAlignment.MiddleCenter

            '   Loop to populate the table.
            Dim intRowCounter As Integer = 1
            ' i walks every block in name order, while intRowCounter advances only on matches.
            ' With blocks [Pole, Tree, Well] and names {tree}, Tree goes into row 1.
            For i As Integer = 0 To blocksAllBlkTblRec.BlockList.Count - 1

                If AddAllBlocks OrElse (blockNamesToAdd.Contains(lstBlocksinTblRec(i).Name.ToLower)) Then
                    legendTable.Rows(intRowCounter).Style = "Data"
                    legendTable.Rows(intRowCounter).TextHeight = If(Double.IsNaN(textHeight), tabstyle.TextHeight("Data"), textHeight)

                    With legendTable.Cells(intRowCounter, 0)
                        .Contents.Add()
                        .Alignment = CellAlignment.MiddleCenter
                        .Contents(0).IsAutoScale = True
                        ' BlkObjId is used here as a block table record id. IsAutoScale makes the
                        ' symbol fit its cell.
                        .Contents(0).BlockTableRecordId = lstBlocksinTblRec(i).BlkObjId
                    End With
                    With legendTable.Cells(intRowCounter, 1)
                        .Contents.Add()
                        .Contents(0).TextString = lstBlocksinTblRec(i).Name
                        .Alignment = CellAlignment.MiddleCenter
                    End With
                    intRowCounter += 1
                End If
            Next

            ' The layout is computed before the table is added to the database, so rows and
            ' columns get their final sizes from the contents.
            legendTable.GenerateLayout()

            Dim bt As BlockTable = CType(tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)
            ' Add the new object to the block table record and the transaction
            CType(tr.GetObject(dwgDB.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord).AppendEntity(legendTable)
            tr.AddNewlyCreatedDBObject(legendTable, True)

            tr.Commit()
        End Using

    End Sub


    Private Shared Function GetBlockNames(ByVal blockNamesToAdd As List(Of String), ByVal AddAllBlocks As Boolean, ByVal blocksAllBlkTblRec As Blocks) As Double
        Dim BlocksCount As Double
        If AddAllBlocks = True Then
            BlocksCount = blocksAllBlkTblRec.BlockNames.Count
        Else
            BlocksCount = blocksAllBlkTblRec.BlockNames.Where(Function(s) blockNamesToAdd.Contains(s.ToLower)).Count
        End If
        Return BlocksCount
    End Function
End Class
