' Builds a two-column legend table in the current space of the active drawing, with a block's
' graphic in one column and its name in the other. BlockLegend_Core receives a result buffer of
' typed values, reads block names, an optional point, widths, text height and titles from it, and
' replies with a one-string buffer. The BlockLegendManual command instead prompts for a point and
' applies no name filter. Both paths end in CreateBlockLegendTable, which sizes the table with
' GetBlockNames and fills one row per matching block.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Class BlockLegend
    
    ''' <summary>
    ''' Returns a single text value: ProbableSuccess after the table is built, an error text when
    ''' the point prompt is cancelled, or ProbableFailure when any exception is thrown, including
    ''' when the buffer is Nothing.
    ''' </summary>
    Public Function BlockLegend_Core(rbfArgs As ResultBuffer) As ResultBuffer
        Try
            Dim db As Database = Application.DocumentManager _
            .MdiActiveDocument.Database
            Dim ed As Editor = Application.DocumentManager _
            .MdiActiveDocument.Editor

            ' CreateBlockLegendTable starts its own transaction while this one is open, so it is
            ' nested and its table is kept only once this outer transaction commits.
            Using myT As Transaction = db.TransactionManager _
                .StartTransaction
                Dim arInputArgs As List(Of TypedValue) = Nothing
                Dim blockNamesToAdd As List(Of String) = New List(Of String)
                arInputArgs = GetResultBufferAsList(rbfArgs, arInputArgs)

                Dim pt As Point3d = New Point3d(Double.MaxValue, Double.MaxValue, Double.MaxValue)
                Dim x As Double = Double.NaN
                Dim y As Double = Double.NaN
                Dim widthSymbol As Double = Double.NaN
                Dim widthDescription As Double = Double.NaN
                Dim textHeight As Double = Double.NaN
                Dim symbolTitle As String = Nothing
                Dim descriptionTitle As String = Nothing
                ' The loop runs in two phases. Index 0 is always skipped. After it, each entry
                ' with code 5005 is lowercased and stored as a block name until an entry with code
                ' 5017 switches to the second phase. For example, entries [name, Tree, Well, 5017
                ' entry, 10, 20, 2.5, 8, 0.2, Sym, Desc] give the names tree and well, the point
                ' 10,20, widths 2.5 and 8, text height 0.2 and the two titles.
                Dim firstArgument As Boolean = True
                Dim indexOfFirstArgument As Integer = 0
                For i As Integer = 0 To arInputArgs.Count - 1
                    If firstArgument Then 'skip the name "BlockLegend"
                        If i = 0 Then
                            firstArgument = True
                        ElseIf arInputArgs.Item(i).TypeCode = 5017 Then
                            firstArgument = False
                            indexOfFirstArgument = i
                        ElseIf arInputArgs.Item(i).TypeCode = 5005 Then
                            blockNamesToAdd.Add(arInputArgs.Item(i).Value.ToString.ToLower)
                        End If
                    Else

                        ' Here i is the index just after the switching entry, and the next seven
                        ' slots are read by position. The five numbers accept code 5001 or 5003
                        ' and are converted from their text form, and the two titles accept code
                        ' 5005. A missing slot, or one with another code, keeps its NaN or Nothing
                        ' default, and the loop then exits.
                        If arInputArgs.Count > i AndAlso (arInputArgs.Item(i).TypeCode = 5001 OrElse arInputArgs.Item(i).TypeCode = 5003) Then
                            x = arInputArgs.Item(i).Value.ToString.ToDouble
                        End If
                        If arInputArgs.Count > i + 1 AndAlso (arInputArgs.Item(i + 1).TypeCode = 5001 OrElse arInputArgs.Item(i + 1).TypeCode = 5003) Then
                            y = arInputArgs.Item(i + 1).Value.ToString.ToDouble
                        End If
                        If arInputArgs.Count > i + 2 AndAlso (arInputArgs.Item(i + 2).TypeCode = 5001 OrElse arInputArgs.Item(i + 2).TypeCode = 5003) Then
                            widthSymbol = arInputArgs.Item(i + 2).Value.ToString.ToDouble
                        End If
                        If arInputArgs.Count > i + 3 AndAlso (arInputArgs.Item(i + 3).TypeCode = 5001 OrElse arInputArgs.Item(i + 3).TypeCode = 5003) Then
                            widthDescription = arInputArgs.Item(i + 3).Value.ToString.ToDouble
                        End If
                        If arInputArgs.Count > i + 4 AndAlso (arInputArgs.Item(i + 4).TypeCode = 5001 OrElse arInputArgs.Item(i + 4).TypeCode = 5003) Then
                            textHeight = arInputArgs.Item(i + 4).Value.ToString.ToDouble
                        End If
                        If arInputArgs.Count > i + 5 AndAlso (arInputArgs.Item(i + 5).TypeCode = 5005) Then
                            symbolTitle = arInputArgs.Item(i + 5).Value.ToString
                        End If
                        If arInputArgs.Count > i + 6 AndAlso (arInputArgs.Item(i + 6).TypeCode = 5005) Then
                            descriptionTitle = arInputArgs.Item(i + 6).Value.ToString
                        End If
                        Exit For
                    End If
                Next


                ' A given point is used only when both x and y were supplied, with z always 0.
                ' Otherwise the user is prompted, and a cancel returns an error text without
                ' drawing anything.
                If Not Double.IsNaN(x) AndAlso Not Double.IsNaN(y) Then
                    pt = New Point3d(x, y, 0)
                Else
                    Dim prPtRes As PromptPointResult = ed.GetPoint(vbLf & "Enter legend insertion point: ")
                    If prPtRes.Status = PromptStatus.OK Then
                        pt = prPtRes.Value
                    Else
                        Dim rb2 As ResultBuffer = New ResultBuffer
                        rb2 = New ResultBuffer(New TypedValue(Convert.ToInt32(5005), "Error Getting Insert Point"))
                        Return rb2
                    End If
                End If

                ' False restricts the table to the collected names. With no names before the
                ' switching entry, the table holds only its header row.
                CreateBlockLegendTable(pt, blockNamesToAdd, False, textHeight, widthSymbol, widthDescription, descriptionTitle, symbolTitle)
                Dim rb As ResultBuffer = New ResultBuffer
                rb = New ResultBuffer(New TypedValue(Convert.ToInt32(5005), "ProbableSuccess"))
                myT.Commit()
                Return rb

            End Using
        Catch ex As System.Exception
            Dim rb As ResultBuffer = New ResultBuffer
            rb = New ResultBuffer(New TypedValue(Convert.ToInt32(5005), "ProbableFailure"))
            Return rb

        End Try
    End Function

    ''' <summary>
    ''' Copies the buffer's typed values into a list in their original order.
    ''' </summary>
    Private Shared Function GetResultBufferAsList(rbfArgs As ResultBuffer, arInputArgs As List(Of TypedValue)) As List(Of TypedValue)
        Dim arIn1() As TypedValue = rbfArgs.AsArray
        arInputArgs = (From r In arIn1 Select r).ToList
        Return arInputArgs
    End Function

    ''' <Summary>used to run the command via a command 
    ''' compared to the command being run directly thru the controller</Summary>
    <CommandMethod("BlockLegendManual")> _
    Public Sub RunCommandBlockLegend()
        ' Get the current document and database
        Dim doc As Document = Application.DocumentManager _
            .MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Dim pt As PromptPointResult = ed.GetPoint(vbLf & "Enter legend insertion point: ")
        If pt.Status = PromptStatus.OK Then
            ' The name filter is switched off and every size is left as NaN, so widths, heights
            ' and titles all take the defaults in CreateBlockLegendTable.
            CreateBlockLegendTable(pt.Value, New List(Of String), True, Double.NaN, Double.NaN, Double.NaN, Nothing, Nothing)

        End If
    End Sub

    Private Shared Sub CreateBlockLegendTable(LegendInsertPt As Point3d, blockNamesToAdd As List(Of String), AddAllBlocks As Boolean, textHeight As Double, widthSymbol As Double, widthDescription As Double, descriptionTitle As String, symbolTitle As String)
        ' Empty titles default to Symbol and Description. A NaN text height falls back to the
        ' style's Header height for titles and widths and to its Data height for rows. A NaN width
        ' becomes the width of that column's title measured with the Header text style plus the
        ' horizontal cell margin.
        If String.IsNullOrEmpty(descriptionTitle) Then
            descriptionTitle = "Description"
        End If
        If String.IsNullOrEmpty(symbolTitle) Then
            symbolTitle = "Symbol"
        End If

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim dwg As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Using myT As Transaction = doc.TransactionManager.StartTransaction()
            Dim blocksAllBlkTblRec As Blocks = New BlockTblRecs
            Dim mylegend As Table = New Table
            mylegend.TableStyle = dwg.Tablestyle
            Dim tblStyle As TableStyle = TryCast(mylegend.TableStyle.GetObject(OpenMode.ForRead), TableStyle)
            If Double.IsNaN(widthSymbol) Then
                widthSymbol = symbolTitle.GetTextWidth( _
                                        If(Double.IsNaN(textHeight), tblStyle.TextHeight("Header"), textHeight), tblStyle.TextStyle("Header"), tblStyle.HorizontalCellMargin)
            End If
            If Double.IsNaN(widthDescription) Then
                widthDescription = descriptionTitle.GetTextWidth( _
                If(Double.IsNaN(textHeight), tblStyle.TextHeight("Header"), textHeight), tblStyle.TextStyle("Header"), tblStyle.HorizontalCellMargin)
            End If
            ' The table gets one header row plus one row per matching block, in two columns, so
            ' three matches give 4 by 2.
            Dim numBlocksUsed As Double = GetBlockNames(blockNamesToAdd, AddAllBlocks, blocksAllBlkTblRec)
            mylegend.SetSize(Convert.ToInt32(numBlocksUsed) + 1, 2)
            mylegend.Position = LegendInsertPt
            mylegend.SetRowHeight(If(Double.IsNaN(textHeight), tblStyle.TextHeight("Data"), textHeight))
            mylegend.Columns(0).Width = widthSymbol
            mylegend.Columns(1).Width = widthDescription
            Dim lst As List(Of Block) = blocksAllBlkTblRec.GetBlockListOrderedByName
            mylegend.Rows(0).Style = "Header"
            mylegend.Rows(0).TextHeight = If(Double.IsNaN(textHeight), tblStyle.TextHeight("Header"), textHeight)
            mylegend.Cells(0, 0).Contents.Add()
            mylegend.Cells(0, 0).Contents.Item(0).TextString = symbolTitle
            mylegend.Cells(0, 0).Alignment = CellAlignment.MiddleCenter
            mylegend.Cells(0, 1).Contents.Add()
            mylegend.Cells(0, 1).Contents.Item(0).TextString = descriptionTitle
            mylegend.Cells(0, 1).Alignment = CellAlignment.MiddleCenter
            ' rowIndex advances only when a row is filled, so matches sit under the header with no
            ' gaps, in the order of the list from GetBlockListOrderedByName. Names are lowercased
            ' before comparing, so matching ignores case.
            Dim rowIndex As Integer = 1
            For i As Integer = 0 To blocksAllBlkTblRec.BlockList.Count - 1
                If AddAllBlocks OrElse blockNamesToAdd.Contains(lst.Item(i).Name.ToLower) Then
                    mylegend.Rows(rowIndex).Style = "Data"
                    mylegend.Rows(rowIndex).TextHeight = If(Double.IsNaN(textHeight), tblStyle.TextHeight("Data"), textHeight)
                    With mylegend.Cells(rowIndex, 0)
                        .Contents.Add()
                        .Alignment = CellAlignment.MiddleCenter
                        ' The cell shows the block definition referenced by its id, and auto scale
                        ' fits the graphic to the cell.
                        .Contents.Item(0).IsAutoScale = True
                        .Contents.Item(0).BlockTableRecordId = lst.Item(i).BlkObjId
                    End With
                    With mylegend.Cells(rowIndex, 1)
                        .Contents.Add()
                        .Contents.Item(0).TextString = lst.Item(i).Name
                        .Alignment = CellAlignment.MiddleCenter
                    End With
                    rowIndex += 1
                End If

            Next
            ' The layout is generated before the table is appended to whichever space is current
            ' and registered with the transaction, so the table joins the drawing on commit.
            mylegend.GenerateLayout()
            Dim blkTbl As BlockTable = CType( _
            myT.GetObject(doc.Database.BlockTableId,  _
                OpenMode.ForRead), BlockTable)
            'Open the current space for write
            Dim blkTblRecCurrentSpace As BlockTableRecord = CType(myT.GetObject(dwg.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            'Add table to the current space:
            blkTblRecCurrentSpace.AppendEntity(mylegend)
            myT.AddNewlyCreatedDBObject(mylegend, True) 'Add table to Database 
            myT.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Uses the same case-insensitive name test as the row loop, so the table size matches the rows
    ''' filled. The count comes back as a Double and is converted for SetSize.
    ''' </summary>
    Private Shared Function GetBlockNames(blockNamesToAdd As List(Of String), AddAllBlocks As Boolean, blocksAllBlkTblRec As Blocks) As Double
        Dim numBlocksUsed As Double = If(AddAllBlocks, blocksAllBlkTblRec.BlockNames.Count,
                                         blocksAllBlkTblRec.BlockNames.Where(
             Function(s)
                 Return blockNamesToAdd.Contains(s.ToLower)
             End Function).Count)
        Return numBlocksUsed
    End Function

End Class
