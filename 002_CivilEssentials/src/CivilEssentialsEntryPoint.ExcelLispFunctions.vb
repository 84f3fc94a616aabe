' Exposes AutoLISP functions and one command that connect Lisp code to pressure-network objects,
' to a shared Excel helper, and to user-defined property updates on pipes and structures. Lisp
' arguments arrive as ResultBuffer entries whose type codes are checked one by one before their
' values are handed to ceExcel, PressurePipeExtensions or ModifyPipeNetworkUDP. The Excel
' functions share one ceExcel instance in o_excel. ce_ExcelOpen, ce_ExcelOpen2 or ce_ExcelNew must
' run first to create it; the write, find and read functions return 0 or nil while it is Nothing;
' ce_ExcelClose or ce_ExcelSaveClose release it. Type codes are compared with strings such as
' "5005", which VB converts to match the numeric codes (5005 text, 5003 short, 5001 real, 5016
' list begin, 5017 list end).
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Aec.PropertyData.DatabaseServices
Imports Autodesk.Aec.DatabaseServices

Imports System.Collections.Generic
Imports System.Linq
Imports CivilEssentialsMapLibrary


Imports System.IO
Imports Acad = Autodesk.AutoCAD
Imports ADB = Autodesk.AutoCAD.DatabaseServices
Imports ADSK = Autodesk

Partial Public Class CivilEssentialsEntryPoint

    'constants

    'return the properties of a pressure pipe, fitting or appurtenance
    <LispFunction("NET_PipeDotNet")>
    Public Function PipeProperties(ByVal LispArgs As ResultBuffer) As ResultBuffer
        Dim civilDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim vals As TypedValue() = LispArgs.AsArray
        Dim rb As New ResultBuffer
        ' An empty argument list returns a one-string buffer, so the Lisp caller gets a message
        ' instead of nil.
        If vals.Count = 0 Then
            rb.Add(New TypedValue(RTSTR, "No pipe passed."))
            Return rb
        End If
        ' The first argument must be an entity name; its Value is converted to an ObjectId here,
        ' before the Try, so a first argument of another type fails outside the handler.
        Dim id As ObjectId = vals(0).Value
        Try
            ' The transaction is only read from and is disposed without Commit, which aborts it,
            ' so nothing in the drawing changes.
            Using tr As Transaction = db.TransactionManager.StartTransaction
                ' The class DXF name is read from the ObjectId without opening the object. It is
                ' compared with the DXF name of each pressure class to pick the matching
                ' GetProperties overload. An id of any other class leaves rb as the empty buffer
                ' created above.
                Dim dxfName As String = id.ObjectClass.DxfName
                If dxfName = RXObject.GetClass(GetType(PressurePipe)).DxfName Then
                    Dim pipe As PressurePipe = tr.GetObject(id, OpenMode.ForRead)
                    rb = PressurePipeExtensions.GetProperties(pipe)
                ElseIf dxfName = RXObject.GetClass(GetType(PressureFitting)).DxfName Then
                    Dim fitting As PressureFitting = id.GetObject(OpenMode.ForRead)
                    rb = PressurePipeExtensions.GetProperties(fitting)
                ElseIf dxfName = RXObject.GetClass(GetType(PressureAppurtenance)).DxfName Then
                    Dim appurtenance As PressureAppurtenance = id.GetObject(OpenMode.ForRead)
                    rb = PressurePipeExtensions.GetProperties(appurtenance)
                End If
            End Using
        Catch ex As System.Exception
            ' On any failure the exception text is shown in a dialog, and whatever rb holds at
            ' that point is still returned.
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly)
        End Try
        Return rb
    End Function

    'start the test to check for Excel
    <CommandMethod("ce_Exceltest")>
    Public Sub ce_ExcelTest()
        ' The form is shown modally, so the following lines run only after the user dismisses it;
        ' then it is closed and disposed.
        Dim frm As New frmExcelCheck
        Application.ShowModalDialog(frm)
        frm.Close()
        frm.Dispose()
        frm = Nothing
    End Sub

    'excel globals


    'open excel
    <LispFunction("ce_ExcelOpen")>
    <LispFunction("ce_ExcelOpen")>
    Public Function ce_ExcelOpen(ByVal args As ResultBuffer) As Boolean
        ' Each open replaces any earlier ceExcel in o_excel, so only one workbook session is
        ' reachable from Lisp at a time.
        o_excel = New ceExcel
        Dim vTyp As TypedValue = args.AsArray(0)
        ' The single argument must be text (5005) and is the path handed to ExcelOpen. The new
        ' instance is already stored even when this check fails.
        If vTyp.TypeCode <> "5005" Then Return False
        Return o_excel.ExcelOpen(vTyp.Value)
    End Function
    <LispFunction("ce_ExcelNew")>
    Public Function ce_ExcelNew(ByVal args As ResultBuffer) As Boolean
        o_excel = New ceExcel
        Return o_excel.ExcelNew
    End Function
    <LispFunction("ce_ExcelOpen2")>
    Public Function ce_ExcelOpen2(ByVal args As ResultBuffer) As Boolean
        Dim path As String
        Dim sheetname As String
        o_excel = New ceExcel
        ' Exactly two text arguments are required: the path, then the sheet name. o_excel is
        ' already replaced before this count check.
        If args.AsArray.Length() <> 2 Then Return False
        Dim vT1 As TypedValue
        vT1 = args.AsArray(0)
        If vT1.TypeCode <> "5005" Then Return False
        path = vT1.Value
        vT1 = args.AsArray(1)
        If vT1.TypeCode <> "5005" Then Return False
        sheetname = vT1.Value
        Return o_excel.ExcelOpen(path, sheetname)
    End Function

    <LispFunction("ce_ExcelWrite")>
    Public Function ce_ExcelWrite(ByVal args As ResultBuffer) As Integer

        Dim vT3 As TypedValue
        ' Without an open session from ce_ExcelOpen, ce_ExcelOpen2 or ce_ExcelNew, nothing is
        ' written and 0 is returned.
        If o_excel Is Nothing Then Return 0
        Dim theCol As String
        Dim theRowType, theOffset As String
        'col1
        vT3 = args.AsArray(0)
        If vT3.TypeCode <> "5005" Then Return 0
        theCol = vT3.Value
        'rowtype
        vT3 = args.AsArray(1)
        If vT3.TypeCode <> "5005" Then Return 0
        theRowType = vT3.Value
        'offset
        vT3 = args.AsArray(2)
        If vT3.TypeCode <> "5005" Then Return 0
        theOffset = vT3.Value
        'text
        vT3 = args.AsArray(3)
        ' The fourth argument must start a Lisp list (5016); the list's items are copied into v
        ' and passed on as the data to write.
        If vT3.TypeCode <> "5016" Then Return 0
        Dim v As New ResultBuffer
        ' The loop stops one index before the end, so the closing list marker is not copied. For
        ' args "B" "t" "1" ("x" "y"), the upper bound is 6, so only indices 4 and 5 ("x" and "y")
        ' are copied.
        For i As Integer = 4 To UBound(args.AsArray) - 1 Step 1
            v.Add(args.AsArray(i))
        Next
        Return o_excel.ExcelWrite(theCol, theRowType, theOffset, v)
    End Function
    <LispFunction("ce_ExcelWriteAndAdd")>
    Public Function ce_ExcelWriteAndAdd(ByVal args As ResultBuffer) As Integer

        Dim vT3 As TypedValue
        If o_excel Is Nothing Then Return 0
        Dim theCol As String
        Dim theRowType, theOffset As String
        'col1
        vT3 = args.AsArray(0)
        If vT3.TypeCode <> "5005" Then Return 0
        theCol = vT3.Value
        'rowtype
        vT3 = args.AsArray(1)
        If vT3.TypeCode <> "5005" Then Return 0
        theRowType = vT3.Value
        'offset
        vT3 = args.AsArray(2)
        If vT3.TypeCode <> "5005" Then Return 0
        theOffset = vT3.Value
        'text
        vT3 = args.AsArray(3)
        If vT3.TypeCode <> "5016" Then Return 0
        Dim v As New ResultBuffer
        For i As Integer = 4 To UBound(args.AsArray) - 1 Step 1
            v.Add(args.AsArray(i))
        Next
        ' Parsing matches ce_ExcelWrite exactly; the only difference is the extra True passed to
        ' ExcelWrite.
        Return o_excel.ExcelWrite(theCol, theRowType, theOffset, v, True)
    End Function
    <LispFunction("ce_ExcelWrite2")>
    Public Function ce_ExcelWrite2(ByVal args As ResultBuffer) As Integer

        Dim vT3 As TypedValue
        If o_excel Is Nothing Then Return 0
        Dim theKeyCol, theKeyNot, theStartCol As String
        Dim theRowType, theOffset As String
        'col1
        vT3 = args.AsArray(0)
        If vT3.TypeCode <> "5005" Then Return 0
        theKeyCol = vT3.Value
        'rowtype
        vT3 = args.AsArray(1)
        If vT3.TypeCode <> "5005" Then Return 0
        theRowType = vT3.Value
        'offset
        vT3 = args.AsArray(2)
        If vT3.TypeCode <> "5005" Then Return 0
        theOffset = vT3.Value
        vT3 = args.AsArray(3)
        If vT3.TypeCode <> "5005" Then Return 0
        theKeyNot = vT3.Value
        vT3 = args.AsArray(4)
        If vT3.TypeCode <> "5005" Then Return 0
        theStartCol = vT3.Value
        'text
        vT3 = args.AsArray(5)
        ' Here the list opens at index 5, after five text arguments (key column, row type, offset,
        ' key-not value, start column), so items are copied from index 6 up to, but not including,
        ' the final list end.
        If vT3.TypeCode <> "5016" Then Return 0
        Dim v As New ResultBuffer
        For i As Integer = 6 To UBound(args.AsArray) - 1 Step 1
            v.Add(args.AsArray(i))
        Next
        Return o_excel.ExcelWrite(theKeyCol, theRowType, theOffset, theKeyNot, theStartCol, v)
    End Function
    <LispFunction("ce_ExcelWrite2AndAdd")>
    Public Function ce_ExcelWrite2AndAdd(ByVal args As ResultBuffer) As Integer

        Dim vT3 As TypedValue
        If o_excel Is Nothing Then Return 0
        Dim theKeyCol, theKeyNot, theStartCol As String
        Dim theRowType, theOffset As String
        'col1
        vT3 = args.AsArray(0)
        If vT3.TypeCode <> "5005" Then Return 0
        theKeyCol = vT3.Value
        'rowtype
        vT3 = args.AsArray(1)
        If vT3.TypeCode <> "5005" Then Return 0
        theRowType = vT3.Value
        'offset
        vT3 = args.AsArray(2)
        If vT3.TypeCode <> "5005" Then Return 0
        theOffset = vT3.Value
        vT3 = args.AsArray(3)
        If vT3.TypeCode <> "5005" Then Return 0
        theKeyNot = vT3.Value
        vT3 = args.AsArray(4)
        If vT3.TypeCode <> "5005" Then Return 0
        theStartCol = vT3.Value
        'text
        vT3 = args.AsArray(5)
        If vT3.TypeCode <> "5016" Then Return 0
        Dim v As New ResultBuffer
        For i As Integer = 6 To UBound(args.AsArray) - 1 Step 1
            v.Add(args.AsArray(i))
        Next
        ' Identical to ce_ExcelWrite2 except for the trailing True given to ExcelWrite.
        Return o_excel.ExcelWrite(theKeyCol, theRowType, theOffset, theKeyNot, theStartCol, v, True)
    End Function
    <LispFunction("ce_ExcelFind")>
    Public Function ce_ExcelFind(ByVal args As ResultBuffer) As Integer
        Dim vT1 As TypedValue
        If o_excel Is Nothing Then Return 0
        Dim theCol, theText As String
        Dim theRowType, theOffset As String
        vT1 = args.AsArray(0)
        If vT1.TypeCode <> "5005" Then Return 0
        theCol = vT1.Value
        vT1 = args.AsArray(1)
        If vT1.TypeCode <> "5005" Then Return 0
        theText = vT1.Value
        vT1 = args.AsArray(2)
        If vT1.TypeCode <> "5005" Then Return 0
        theRowType = vT1.Value
        vT1 = args.AsArray(3)
        If vT1.TypeCode <> "5005" Then Return 0
        theOffset = vT1.Value

        ' All four arguments must be text; the integer from ExcelFindRow goes straight back to
        ' Lisp.
        Return o_excel.ExcelFindRow(theCol, theText, theRowType, theOffset)
    End Function

    <LispFunction("ce_ExcelFindMulti")>
    Public Function ce_ExcelFindMulti(args As ResultBuffer) As Integer
        If o_excel Is Nothing Then Return 0
        ' The first argument's value is read as an integer column, and the whole argument buffer,
        ' column included, is handed to ExcelFindRow. The True flag is what separates this from
        ' ce_ExcelFindMultiWildCard.
        Dim theCol As Integer = args.AsArray(0).Value
        Dim theVal As ADB.ResultBuffer = ceResultBuffer.Nth(args, 1)
        Return o_excel.ExcelFindRow(theCol, args, True)
    End Function
    <LispFunction("ce_ExcelFindMultiWildCard")>
    Public Function ce_ExcelFindMultiWildCard(args As ResultBuffer) As Integer
        If o_excel Is Nothing Then Return 0
        Dim theCol As Integer = args.AsArray(0).Value
        Dim theVal As ADB.ResultBuffer = ceResultBuffer.Nth(args, 1)
        ' Same call as ce_ExcelFindMulti but with False as the last flag.
        Return o_excel.ExcelFindRow(theCol, args, False)
    End Function

    <LispFunction("ce_ExcelReadMulti")>
    Public Function ce_ExcelreadMulti(args As ResultBuffer) As ResultBuffer
        Dim vT1 As TypedValue
        Dim i As Integer = 1
        Dim theReturn As String
        Dim theRB As ResultBuffer
        If o_excel Is Nothing Then Return Nothing

        vT1 = args.AsArray(0)
        ' The arguments must form one outer list of sublists, each either (col) or (col row), for
        ' example (("A") ("B" 3)).
        If vT1.TypeCode <> "5016" Then Return Nothing
        theRB = New ResultBuffer
        vT1 = args.AsArray(i)
        ' Trace for (("A") ("B" 3)): the args are LB LB "A" LE LB "B" 3 LE LE. At i=1 the (col)
        ' form reads column A and moves i to 4. The (col row) form then reads column B, row 3, and
        ' moves i to 8. args(8) is a list end, so the loop stops.
        Do Until vT1.TypeCode <> "5016"
            If args.AsArray(i + 1).TypeCode = "5005" And args.AsArray(i + 2).TypeCode = "5017" Then
                theReturn = o_excel.ExcelRead(args.AsArray(i + 1).Value)
                ' Each result is returned as its own sublist, echoing the request followed by the
                ' text read, giving ("A" value) or ("B" 3 value).
                theRB.Add(New TypedValue(RTLB, -1))
                theRB.Add(New TypedValue(RTSTR, args.AsArray(i + 1).Value))
                theRB.Add(New TypedValue(RTSTR, theReturn))
                theRB.Add(New TypedValue(RTLE, -1))
                i = i + 3
            ElseIf args.AsArray(i + 1).TypeCode = "5005" And args.AsArray(i + 2).TypeCode = "5003" And args.AsArray(i + 3).TypeCode = "5017" Then
                theReturn = o_excel.ExcelRead(args.AsArray(i + 1).Value, args.AsArray(i + 2).Value)
                theRB.Add(New TypedValue(RTLB, -1))
                theRB.Add(New TypedValue(RTSTR, args.AsArray(i + 1).Value))
                theRB.Add(New TypedValue(RTSHORT, args.AsArray(i + 2).Value))
                theRB.Add(New TypedValue(RTSTR, theReturn))
                theRB.Add(New TypedValue(RTLE, -1))
                i = i + 4
            Else
                ' A sublist of any other shape ends processing; the pairs read so far are still
                ' returned.
                Exit Do
            End If
            vT1 = args.AsArray(i)
        Loop
        Return theRB
    End Function

    <LispFunction("ce_ListToExcel")>
    Public Function ce_ListToExcel(ByVal args As ResultBuffer) As Integer
        Dim rb As ResultBuffer
        Dim vT1 As TypedValue
        Dim theCol As Integer
        Dim theText, theReturn As String
        Dim i As Integer
        ' The function returns Integer, so the Nothing and False returns here reach Lisp as 0.
        If o_excel Is Nothing Then Return Nothing
        'col
        vT1 = args.AsArray(0)
        ' The column may arrive as a real (5001) or a short (5003); either is converted to
        ' Integer.
        If vT1.TypeCode = "5001" Or vT1.TypeCode = "5003" Then
            theCol = vT1.Value
        Else
            Return False
        End If
        'path
        vT1 = args.AsArray(1)
        If vT1.TypeCode <> "5005" Then Return False
        theText = vT1.Value
        vT1 = args.AsArray(2)
        If vT1.TypeCode <> "5016" Then Return False
        rb = New ResultBuffer
        ' As in ce_ExcelWrite, the last argument (the closing list marker) is left out of the
        ' copied items.
        For i = 3 To UBound(args.AsArray) - 1
            rb.Add(args.AsArray(i))
        Next
        Return o_excel.ExcelWrite(theCol, theText, rb)
    End Function

    'read from Excel
    <LispFunction("ce_ExcelRead")>
    Public Function ce_Excelread(ByVal args As ResultBuffer) As String
        Dim vT1 As TypedValue
        Dim theReturn As String
        If o_excel Is Nothing Then Return Nothing
        ' UBound is the last index, so 0 means one argument. One text argument reads by column
        ' alone; a text followed by a short reads that column at the given row; any other argument
        ' shape returns nil.
        If UBound(args.AsArray) = 0 And args.AsArray(0).TypeCode = "5005" Then
            ' theCol 
            theReturn = o_excel.ExcelRead(args.AsArray(0).Value)
        ElseIf UBound(args.AsArray) = 1 And args.AsArray(0).TypeCode = "5005" And args.AsArray(1).TypeCode = "5003" Then
            theReturn = o_excel.ExcelRead(args.AsArray(0).Value, args.AsArray(1).Value)
        Else
            Return Nothing
        End If
        Return theReturn
    End Function
    'close excel
    <LispFunction("ce_ExcelClose")>
    Public Function ce_ExcelClose(ByVal args As ResultBuffer) As Boolean
        If o_excel Is Nothing Then Return False
        ' Dropping the reference calls no save on ceExcel; only ce_ExcelSaveClose calls
        ' ExcelSaveAndClose before releasing it.
        o_excel = Nothing
        Return True
    End Function
    <LispFunction("ce_ExcelSaveClose")>
    Public Function ce_ExcelSaveClose(ByVal args As ResultBuffer) As Boolean
        If o_excel Is Nothing Then Return False
        o_excel.ExcelSaveAndClose()
        o_excel = Nothing
        Return True
    End Function
    'get the pipe or structure for updating.
    <LispFunction("ce_update-udp")>
    Public Shared Function CET_PipeOrStructureUDP(ByVal args As ResultBuffer) As ResultBuffer
        Try
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction

                Dim vals As List(Of TypedValue) = args.AsArray.ToList
                ' The arguments are entity name, property name and value. The last two are turned
                ' into strings with ToString, so numbers arrive as their text form.
                Dim ent As ObjectId = vals(0).Value
                Dim theUD1 As String = (vals(1).Value).ToString
                Dim theUDValue As String = (vals(2).Value).ToString

                ' Only the DXF name aecc_pipe, compared in lower case, goes to the pipe handler.
                ' Every other class is sent to ProcessStructureUDP.
                If ent.ObjectClass.DxfName.ToLower = "aecc_pipe" Then
                    ModifyPipeNetworkUDP.ProcessPipeUDP(ent, theUD1, theUDValue)
                Else
                    ModifyPipeNetworkUDP.ProcessStructureUDP(ent, theUD1, theUDValue)

                End If

                ' Commit ends the transaction so that anything done through it is kept.
                tr.Commit()
            End Using

            Dim r As New ResultBuffer(New TypedValue(Convert.ToInt32(RTSTR), "Finished"))
            Return r

        Catch ex As System.Exception
            ' Any exception, including too few arguments, is caught, and the Lisp caller receives
            ' nil instead of "Finished".
            Dim r As New ResultBuffer(New TypedValue(RTNIL))
            Return r
        End Try
    End Function


End Class
