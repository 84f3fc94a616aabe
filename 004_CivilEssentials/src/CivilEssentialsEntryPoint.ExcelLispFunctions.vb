' Exposes .NET routines to AutoLISP: each function unpacks a ResultBuffer of typed arguments,
' checks the type codes, calls a helper object and packs the result back into a ResultBuffer or a
' plain value. The Excel functions all go through the shared o_excel field and return 0, False or
' Nothing while it is Nothing. The two close functions clear that field, so every later Excel call
' fails until it is set again. The Civil 3D functions each work on their own and turn any
' exception into nil or the string "error" instead of letting it reach the LISP caller. Option
' Compare Text makes string comparisons in this file case-insensitive.
Option Compare Text

Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Partial Public Class CivilEssentialsEntryPoint

    'AutoLISP data types
    Public Const RTSHORT As Integer = 5003
    Public Const RTENAME As Integer = 5006
    ''' <summary>
    ''' RTLB and RTLE are the markers that open and close a list inside a result buffer; the
    ''' functions below use them to find where a list argument starts and where a returned list
    ''' ends.
    ''' </summary>
    Public Const RTLB As Integer = 5016
    Public Const RTLE As Integer = 5017
    Public Const RTNIL As Integer = 5019

#Region "Excel Commands"

    ''' <summary>
    ''' Expects (sheet cell value (list ...)). Sheet, cell and value must be strings, 5005 being the
    ''' text type code, and the fourth item must be the list opener. The list contents are copied
    ''' from index 4 up to UBound - 1, which drops the final closing RTLE. For example,
    ''' (ce_ExcelWrite "S" "A1" "x" '("a" "b")) arrives as 7 items, indices 0 to 6, so only indices
    ''' 4 and 5 ("a" and "b") are copied. The list has to be the last argument for that trimming to
    ''' hold.
    ''' </summary>
    <LispFunction("ce_ExcelWrite")>
    Public Function ce_ExcelWrite(args As ResultBuffer) As Integer
        If o_excel Is Nothing Then Return 0
        Dim tv As TypedValue = args.AsArray()(0)

        If tv.TypeCode <> "5005" Then Return 0

        Dim sheet As String = tv.Value

        Dim tv2 As TypedValue = args.AsArray()(1)

        If tv2.TypeCode <> "5005" Then Return 0

        Dim cell As String = tv2.Value

        Dim tv3 As TypedValue = args.AsArray()(2)

        If tv3.TypeCode <> "5005" Then Return 0

        Dim Value As String = tv3.Value
        Dim tv4 As TypedValue = args.AsArray()(3)
        Dim rb As ResultBuffer

        If tv4.TypeCode <> "5016" Then Return 0

        rb = New ResultBuffer
        For cnt As Integer = 4 To (UBound(args.AsArray()) - 1)
            rb.Add(args.AsArray()(cnt))
        Next
        ce_ExcelWrite = o_excel.ExcelWrite(sheet, cell, Value, rb)

    End Function

    ''' <summary>
    ''' Same argument checks and list trimming as ce_ExcelWrite, but passes True as the extra flag
    ''' to ExcelWrite, which is the only difference from that function.
    ''' </summary>
    <LispFunction("ce_ExcelWriteAndAdd")>
    Public Function ce_ExcelWriteAndAdd(args As ResultBuffer) As Integer
        If o_excel Is Nothing Then Return 0
        Dim tv As TypedValue = args.AsArray()(0)

        If tv.TypeCode <> "5005" Then Return 0

        Dim sheet As String = tv.Value

        Dim tv2 As TypedValue = args.AsArray()(1)

        If tv2.TypeCode <> "5005" Then Return 0

        Dim cell As String = tv2.Value

        Dim tv3 As TypedValue = args.AsArray()(2)

        If tv3.TypeCode <> "5005" Then Return 0

        Dim Value As String = tv3.Value
        Dim tv4 As TypedValue = args.AsArray()(3)
        Dim rb As ResultBuffer

        If tv4.TypeCode <> "5016" Then Return 0

        rb = New ResultBuffer
        For cnt As Integer = 4 To (UBound(args.AsArray()) - 1)
            rb.Add(args.AsArray()(cnt))
        Next
        ce_ExcelWriteAndAdd = o_excel.ExcelWrite(sheet, cell, Value, rb, True)

    End Function

    ''' <summary>
    ''' Takes two cell/value string pairs before the list, so the list opener is at index 5 and its
    ''' contents are copied from index 6 up to the item before the closing RTLE.
    ''' </summary>
    <LispFunction("ce_ExcelWrite2")>
    Public Function ce_ExcelWrite2(args As ResultBuffer) As Integer
        If o_excel Is Nothing Then Return 0
        Dim tv As TypedValue = args.AsArray()(0)

        If tv.TypeCode <> "5005" Then Return 0

        Dim sheet As String = tv.Value

        Dim tv2 As TypedValue = args.AsArray()(1)

        If tv2.TypeCode <> "5005" Then Return 0

        Dim cell As String = tv2.Value

        Dim tv3 As TypedValue = args.AsArray()(2)

        If tv3.TypeCode <> "5005" Then Return 0

        Dim Value As String = tv3.Value
        Dim tv4 As TypedValue = args.AsArray()(3)

        If tv4.TypeCode <> "5005" Then Return 0

        Dim cell2 As String = tv4.Value
        Dim tv5 As TypedValue = args.AsArray()(4)

        If tv5.TypeCode <> "5005" Then Return 0

        Dim Value2 As String = tv5.Value
        Dim tv6 As TypedValue = args.AsArray()(5)
        Dim rb As ResultBuffer

        If tv6.TypeCode <> "5016" Then Return 0

        rb = New ResultBuffer
        For cnt As Integer = 6 To (UBound(args.AsArray()) - 1)
            rb.Add(args.AsArray()(cnt))
        Next
        ce_ExcelWrite2 = o_excel.ExcelWrite(sheet, cell, Value, cell2, Value2, rb)

    End Function

    ''' <summary>
    ''' Same layout as ce_ExcelWrite2, with True passed as the final flag to ExcelWrite.
    ''' </summary>
    <LispFunction("ce_ExcelWrite2AndAdd")>
    Public Function ce_ExcelWrite2AndAdd(args As ResultBuffer) As Integer
        If o_excel Is Nothing Then Return 0
        Dim tv As TypedValue = args.AsArray()(0)

        If tv.TypeCode <> "5005" Then Return 0

        Dim sheet As String = tv.Value

        Dim tv2 As TypedValue = args.AsArray()(1)

        If tv2.TypeCode <> "5005" Then Return 0

        Dim cell As String = tv2.Value

        Dim tv3 As TypedValue = args.AsArray()(2)

        If tv3.TypeCode <> "5005" Then Return 0

        Dim Value As String = tv3.Value
        Dim tv4 As TypedValue = args.AsArray()(3)

        If tv4.TypeCode <> "5005" Then Return 0

        Dim cell2 As String = tv4.Value
        Dim tv5 As TypedValue = args.AsArray()(4)

        If tv5.TypeCode <> "5005" Then Return 0

        Dim Value2 As String = tv5.Value
        Dim tv6 As TypedValue = args.AsArray()(5)
        Dim rb As ResultBuffer

        If tv6.TypeCode <> "5016" Then Return 0

        rb = New ResultBuffer
        For cnt As Integer = 6 To (UBound(args.AsArray()) - 1)
            rb.Add(args.AsArray()(cnt))
        Next
        ce_ExcelWrite2AndAdd = o_excel.ExcelWrite(sheet, cell, Value, cell2, Value2, rb, True)

    End Function

    ''' <summary>
    ''' All four arguments (sheet, cell, value, direction) must be strings, or 0 comes back without
    ''' Excel being touched. The row number returned by ExcelFindRow is passed straight back to
    ''' LISP.
    ''' </summary>
    <LispFunction("ce_ExcelFind")>
    Public Function ce_ExcelFind(args As ResultBuffer) As Integer
        If o_excel Is Nothing Then Return 0
        Dim tv As TypedValue = args.AsArray()(0)
        Dim tv2 As TypedValue = args.AsArray()(1)
        Dim tv3 As TypedValue = args.AsArray()(2)
        Dim tv4 As TypedValue = args.AsArray()(3)
        Dim sheet As String
        Dim cell As String
        Dim value As String
        Dim direction As String

        If tv.TypeCode <> "5005" Then Return 0

        sheet = tv.Value

        If tv2.TypeCode <> "5005" Then Return 0

        cell = tv2.Value

        If tv3.TypeCode <> "5005" Then Return 0

        value = tv3.Value

        If tv4.TypeCode <> "5005" Then Return 0

        direction = tv4.Value

        Dim int As Integer = o_excel.ExcelFindRow(sheet, cell, value, direction)

        ce_ExcelFind = int
    End Function

    ''' <summary>
    ''' The first argument is read as an integer direction with no type check, and the whole
    ''' argument buffer, direction included, goes to ExcelFindRow. True is the flag that sets this
    ''' apart from the wildcard variant.
    ''' </summary>
    <LispFunction("ce_ExcelFindMulti")>
    Public Function ce_ExcelFindMulti(args As ResultBuffer) As Integer
        If o_excel Is Nothing Then Return 0
        Dim direction As Integer = args.AsArray()(0).Value
        Dim rb As ResultBuffer = ceResultBuffer.Nth(args, 1)
        Dim int As Integer = o_excel.ExcelFindRow(direction, args, True)
        ce_ExcelFindMulti = int
    End Function

    ''' <summary>
    ''' Identical to ce_ExcelFindMulti except that it passes False to ExcelFindRow.
    ''' </summary>
    <LispFunction("ce_ExcelFindMultiWildCard")>
    Public Function ce_ExcelFindMultiWildCard(args As ResultBuffer) As Integer
        If o_excel Is Nothing Then Return 0
        Dim direction As Integer = args.AsArray()(0).Value
        Dim rb As ResultBuffer = ceResultBuffer.Nth(args, 1)
        Dim int As Integer = o_excel.ExcelFindRow(direction, args, False)
        ce_ExcelFindMultiWildCard = int
    End Function

    ''' <summary>
    ''' Expects one outer list whose items are (cell) or (cell offset) sublists. It returns one
    ''' (cell value) or (cell offset value) list for each, in input order, and stops at the first
    ''' item that is not a sublist of either shape.
    ''' </summary>
    <LispFunction("ce_ExcelReadMulti")>
    Public Function ce_ExcelreadMulti(ByVal args As ResultBuffer) As ResultBuffer
        If o_excel Is Nothing Then Return Nothing
        Dim n As String
        Dim tvItr As TypedValue
        Dim rb As ResultBuffer

        Dim i As Integer = 1
        tvItr = args.AsArray()(0)
        ' A first item that is not a list opener means the arguments are not a list of sublists,
        ' so nil is returned.
        If tvItr.TypeCode <> 5016 Then Return Nothing

        rb = New ResultBuffer
        tvItr = args.AsArray()(i)
        ' Walkthrough: '(("A1") ("B2" 3)) arrives as LB LB "A1" LE LB "B2" 3 LE LE. When i=1, the
        ' (cell) form matches and i moves to 4; when i=4, the (cell offset) form matches and i
        ' moves to 8. Index 8 holds the outer RTLE, so the loop ends.
        While (tvItr.TypeCode = 5016)
            ' A string followed directly by RTLE is the (cell) form and takes 3 slots, LB, string
            ' and LE, hence i + 3.
            If (args.AsArray()(i + 1).TypeCode = RTSTR) And (args.AsArray()(i + 2).TypeCode = RTLE) Then
                n = o_excel.ExcelRead(args.AsArray()(i + 1).Value)
                rb.Add(New TypedValue(RTLB, -1))
                rb.Add(New TypedValue(RTSTR, args.AsArray()(i + 1).Value))
                rb.Add(New TypedValue(RTSTR, n))
                rb.Add(New TypedValue(RTLE, -1))
                i = i + 3
            ElseIf (args.AsArray()(i + 1).TypeCode = RTSTR) And args.AsArray()(i + 2).TypeCode = RTSHORT And args.AsArray()(i + 3).TypeCode = RTLE Then
                n = o_excel.ExcelRead(args.AsArray()(i + 1).Value, args.AsArray()(i + 2).Value)
                rb.Add(New TypedValue(RTLB, -1))
                rb.Add(New TypedValue(RTSTR, args.AsArray()(i + 1).Value))
                rb.Add(New TypedValue(RTSHORT, args.AsArray()(i + 2).Value))
                rb.Add(New TypedValue(RTSTR, n))
                rb.Add(New TypedValue(RTLE, -1))

                i = i + 4
            Else
                Exit While
            End If
            tvItr = args.AsArray()(i)
        End While
        ce_ExcelreadMulti = rb
    End Function
    ''' <summary>
    ''' Expects (direction sheet (list ...)). The direction may be a real (5001) or a short (5003);
    ''' a real is converted to Integer on assignment. Because the return type is Integer, the False
    ''' and Nothing returns both reach LISP as 0.
    ''' </summary>
    <LispFunction("ce_ListToExcel")>
    Public Function ce_ListToExcel(args As ResultBuffer) As Integer
        If o_excel Is Nothing Then Return Nothing
        Dim tv As TypedValue = args.AsArray()(0)
        Dim direction As Integer
        Dim rb As ResultBuffer
        Dim sheet, temprange As String

        If tv.TypeCode = 5001 Or tv.TypeCode = 5003 Then
            direction = tv.Value
        Else : Return False
        End If

        tv = args.AsArray()(1)
        If tv.TypeCode <> 5005 Then Return False
        sheet = tv.Value

        tv = args.AsArray()(2)
        If tv.TypeCode <> 5016 Then Return False
        rb = New ResultBuffer()
        ' Copies the list contents and drops the last item, the closing RTLE, in the same way as
        ' ce_ExcelWrite.
        For cnt As Integer = 3 To (UBound(args.AsArray()) - 1)
            rb.Add(args.AsArray()(cnt))
        Next
        Return o_excel.ExcelWrite(direction, sheet, rb)
    End Function
    ''' <summary>
    ''' Accepts exactly one string cell, or a string cell followed by a short column offset; any
    ''' other argument count or type returns Nothing, which LISP sees as nil.
    ''' </summary>
    <LispFunction("ce_ExcelRead")>
    Public Function ce_Excelread(args As ResultBuffer) As String
        Dim retstr, cell As String
        If o_excel Is Nothing Then Return Nothing

        If (UBound(args.AsArray()) = 0) And (args.AsArray()(0).TypeCode = 5005) Then
            cell = args.AsArray()(0).Value

            retstr = o_excel.ExcelRead(cell)
        ElseIf (UBound(args.AsArray()) = 1) And (args.AsArray()(0).TypeCode = 5005) And (args.AsArray()(1).TypeCode = RTSHORT) Then
            cell = args.AsArray()(0).Value
            Dim intOffsetCol As Integer = args.AsArray()(1).Value
            retstr = o_excel.ExcelRead(cell, intOffsetCol)
        Else
            Return Nothing
        End If

        Return retstr
    End Function

    ''' <summary>
    ''' Drops the workbook reference without saving it. It returns False only when nothing is held,
    ''' so a second close reports False.
    ''' </summary>
    <LispFunction("ce_ExcelClose")>
    Public Function ce_ExcelClose(args As ResultBuffer) As Boolean
        If o_excel Is Nothing Then Return False

        o_excel = Nothing

        Return True

    End Function

    ''' <summary>
    ''' Saving has to happen before the field is cleared, because after the clear there is no object
    ''' left to save through.
    ''' </summary>
    <LispFunction("ce_ExcelSaveClose")>
    Public Function ce_ExcelSaveClose(args As ResultBuffer) As Boolean
        If o_excel Is Nothing Then Return False
        o_excel.ExcelSaveAndClose()
        o_excel = Nothing

        Return True

    End Function

#End Region

    ''' <summary>
    ''' Arguments are (ename property-name value). It branches on the DXF class name, lowered so
    ''' that any casing matches: a pipe goes to ProcessPipeUDP and anything else goes to
    ''' ProcessStructureUDP. The transaction on the active document's database is committed only if
    ''' the update did not throw; otherwise the Using block disposes it uncommitted and nil is
    ''' returned.
    ''' </summary>
    <LispFunction("ce_update-udp")>
    Public Shared Function CET_PipeOrStructureUDP(args As ResultBuffer) As ResultBuffer
        Try
            Using tr As Transaction = acApp.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                Dim values As List(Of TypedValue) = args.AsArray().ToList()
                Dim objId As ObjectId = CType(values(0).Value, ObjectId)
                Dim propertyName As String = values(1).Value.ToString()
                Dim propertyValue As String = values(2).Value.ToString()
                If objId.ObjectClass.DxfName.ToLower() = "aecc_pipe" Then
                    ModifyPipeNetworkUDP.ProcessPipeUDP(objId, propertyName, propertyValue)
                Else
                    ModifyPipeNetworkUDP.ProcessStructureUDP(objId, propertyName, propertyValue)
                End If
                tr.Commit()
            End Using
            Return New ResultBuffer(New TypedValue(Convert.ToInt32(RTSTR), "Finished"))
        Catch ex As System.Exception
            Return New ResultBuffer(New TypedValue(RTNIL))
        End Try
    End Function

    ''' <summary>
    ''' Takes a network name and returns two lists: first the entity names of the network's pipes,
    ''' then those of the structures at the pipe ends.
    ''' </summary>
    <LispFunction("ce_GetPipesAndStructures")>
    Public Function ce_GetPipesAndStructures(args As ResultBuffer) As ResultBuffer
        Try
            Dim networkArg As TypedValue = args.AsArray().ToList()(0)
            Dim pipes As ArrayList = BRANORIO.GetPipes(DirectCast(networkArg.Value, String))
            Dim pipeIds As New List(Of ObjectId)
            Dim structureIds As New List(Of ObjectId)
            Dim rb As New ResultBuffer()
            Dim pipe As AeccPipe
            For Each pipe In pipes
                ' The pipes are COM objects, so each ObjectID is turned into an IntPtr to build a
                ' managed ObjectId that can be returned as an entity name.
                pipeIds.Add(New ObjectId(CType(pipe.ObjectID, IntPtr)))
                If pipe.StartStructure IsNot Nothing Then
                    Dim startId As New ObjectId(CType(pipe.StartStructure.ObjectID, IntPtr))
                    ' A structure shared by several pipes is added only once. For example, pipes
                    ' P1 (S1 to S2) and P2 (S2 to S3) yield structures S1, S2 and S3, not S2
                    ' twice.
                    If Not structureIds.Contains(startId) Then
                        structureIds.Add(startId)
                    End If
                End If
                If pipe.EndStructure IsNot Nothing Then
                    Dim endId As New ObjectId(CType(pipe.EndStructure.ObjectID, IntPtr))
                    If Not structureIds.Contains(endId) Then
                        structureIds.Add(endId)
                    End If
                End If
            Next
            ' Each group is wrapped in its own RTLB/RTLE pair, so LISP receives a list of two
            ' lists even when one of them is empty.
            rb.Add(New TypedValue(RTLB))
            For Each pipeId As ObjectId In pipeIds
                rb.Add(New TypedValue(RTENAME, pipeId))
            Next
            rb.Add(New TypedValue(RTLE))
            rb.Add(New TypedValue(RTLB))
            For Each structureId As ObjectId In structureIds
                rb.Add(New TypedValue(RTENAME, structureId))
            Next
            rb.Add(New TypedValue(RTLE))
            Return rb
        Catch ex As System.Exception
            Return New ResultBuffer(New TypedValue(RTSTR, "error"))
        End Try
    End Function

    ''' <summary>
    ''' Takes two entity names and returns whatever ResultBuffer OptimizeParcel builds, always
    ''' passing True as its third argument; any exception yields nil.
    ''' </summary>
    <LispFunction("ce_ParcelSegmentOptimizer")>
    Public Shared Function CET_ParcelSegmentOptimizer(args As ResultBuffer) As ResultBuffer
        Try
            Dim values As List(Of TypedValue) = args.AsArray().ToList()
            Dim firstId As ObjectId = CType(values(0).Value, ObjectId)
            Dim secondId As ObjectId = CType(values(1).Value, ObjectId)
            Return ParcelSegmentOptimizer.OptimizeParcel(firstId, secondId, True)
        Catch ex As System.Exception
            Return New ResultBuffer(New TypedValue(RTNIL))
        End Try
    End Function

    ''' <summary>
    ''' The single string argument goes to CompareXREFLayers and its text result is returned as a
    ''' LISP string; any failure yields "error".
    ''' </summary>
    <LispFunction("NET_SeldadorXrefLayer")>
    Public Shared Function CET_SeldadorXrefLayer(args As ResultBuffer) As ResultBuffer
        Try
            Dim result As String = XREFLayer.CompareXREFLayers(DirectCast(args.AsArray().ToList()(0).Value, String))
            Return New ResultBuffer(New TypedValue(RTSTR, result))
        Catch ex As System.Exception
            Return New ResultBuffer(New TypedValue(RTSTR, "error"))
        End Try
    End Function

    <LispFunction("NET_SeldadorXrefVPLayerColor")>
    Public Shared Function CET_SeldadorXrefVPLayerColor(args As ResultBuffer) As ResultBuffer
        Try
            ' The colour change runs only from model space; in a paper space layout a message
            ' string is returned and nothing is changed.
            If DocumentExtensions.IsInLayoutPaper(acApp.DocumentManager.MdiActiveDocument) Then
                Return New ResultBuffer(New TypedValue(RTSTR, "Must be in model space!"))
            End If
            Dim result As String = XREFLayer.ChangeXREFVPLayerColor()
            Return New ResultBuffer(New TypedValue(RTSTR, result))
        Catch ex As System.Exception
            Return New ResultBuffer(New TypedValue(RTSTR, "error"))
        End Try
    End Function
End Class
