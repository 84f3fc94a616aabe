' Stores and reads lists of typed values as Xrecords filed by name in the active AutoCAD
' document's named objects dictionary, showing the exception in a message box on most failures.
' Inside one record, each named variable is a block of values enclosed by two identical type code
' 1 entries whose text is the name plus a separator. qF_OverwriteCreateDictVar ties the parts
' together: it reads the record with qF_GetDict, drops the variable's old block with
' GetDictExludeVar, appends a new block and rewrites the record through qF_OverWrtieOrNewDict,
' which first erases the old entry with qF_DeleteDictByName.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Friend Module XRecords

    ''' <summary>
    ''' Returns the Xrecord data under DictName as a TypedValue array; if looking up or casting the
    ''' entry fails, the transaction is aborted and Nothing is returned without a message.
    ''' </summary>
    Public Function qF_GetDict(ByVal DictName As String) As Array
        Dim curDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim rbres As ResultBuffer

        Dim curDb As Database = curDoc.Database
        Using curtrans As Autodesk.AutoCAD.DatabaseServices.Transaction = curDb.TransactionManager.StartTransaction

            Try

                Dim NOD As DBDictionary = curTrans.GetObject(curDb.NamedObjectsDictionaryId, OpenMode.ForRead, False)
                Try

                    NOD.GetAt(DictName)

                    rbres = CType(curTrans.GetObject(NOD.GetAt(DictName), OpenMode.ForRead), Xrecord).Data
                    curTrans.Commit()
                Catch ex As System.Exception
                    curTrans.Abort()
                    Return Nothing
                End Try

            Catch ex As System.Exception
                MsgBox(ex.ToString)
                Return Nothing
            End Try
        End Using

        Dim ret() As TypedValue = rbres.AsArray
        rbres.Dispose()
        Return ret

    End Function

#Region "Create or add a Dictionnary"
    ''' <summary>
    ''' Replaces what is stored under DictName with a new Xrecord holding Arr and returns its
    ''' ObjectId; on failure it aborts, shows the exception and returns Nothing, which yields a
    ''' default ObjectId.
    ''' </summary>
    Public Function qF_OverWrtieOrNewDict(ByVal DictName As String, ByVal Arr() As TypedValue) As ObjectId
        Dim curDoc As Document = Application.DocumentManager.MdiActiveDocument


        Dim curDb As Database = curDoc.Database
        Using curtrans As Transaction = curDb.TransactionManager.StartTransaction
            Dim Xrec As New Xrecord
            Try
                Using acDocument As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, True)

                    Dim NOD As DBDictionary = curTrans.GetObject(curDb.NamedObjectsDictionaryId, OpenMode.ForWrite, False)


                    ' The existing entry is erased first, and SetAt below then stores the new
                    ' Xrecord under the same key.
                    If NOD.Contains(DictName) Then
                        qF_DeleteDictByName(DictName)
                    End If


                    Xrec.Data = New ResultBuffer(Arr)

                    NOD.SetAt(DictName, Xrec)
                    curTrans.AddNewlyCreatedDBObject(Xrec, True)

                    curTrans.Commit()
                    Return Xrec.ObjectId
                End Using

            Catch ex As System.Exception
                curTrans.Abort()
                MsgBox(ex.ToString)
                Return Nothing
            End Try
        End Using


    End Function

    ''' <summary>
    ''' Erases the Xrecord under DictName and returns True; a failed lookup or erase shows the
    ''' exception and returns False, as does an outer failure by exiting.
    ''' </summary>
    Public Function qF_DeleteDictByName(ByVal DictName As String) As Boolean
        Dim curDoc As Document = Application.DocumentManager.MdiActiveDocument

        Dim curDb As Database = curDoc.Database
        Using curtrans As Transaction = curDb.TransactionManager.StartTransaction
            Try
                Dim NOD As DBDictionary = curTrans.GetObject(curDb.NamedObjectsDictionaryId, OpenMode.ForRead, False)
                Try
                    NOD.GetAt(DictName)
                    Dim Xrec As Xrecord = curTrans.GetObject(NOD.GetAt(DictName), OpenMode.ForWrite)
                    Xrec.Erase()
                    curTrans.Commit()
                    Return True
                Catch ex As System.Exception
                    MsgBox(ex.ToString)
                    Return False
                End Try
            Catch ex As System.Exception
                MsgBox(ex.ToString)
                Exit Function
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Each matching marker flips bFlag before the add check, so the opening marker is kept and the
    ''' closing one dropped; with M as pattern plus separator, [a, M, b, c, M, d] gives [M, b, c],
    ''' and a third M would start collecting again.
    ''' </summary>
    Function GetDictVar(ByVal ArrDict As Array, ByVal q_Pattern As String, ByVal q_Separator As String) As Array
        Dim rBuilder As New ResultBuffer
        Try
            Dim bFlag As Boolean = False
            For i As Integer = 0 To ArrDict.Length - 1
                If ArrDict(i).TypeCode = 1 And ArrDict(i).Value.ToString = q_Pattern + q_Separator Then
                    If bFlag = True Then
                        bFlag = False
                    Else
                        bFlag = True
                    End If
                End If
                If bFlag = True Then
                    rBuilder.Add(ArrDict(i))
                End If
            Next
            Dim ret() As TypedValue = rBuilder.AsArray
            rBuilder.Dispose()
            Return ret
        Catch ex As System.Exception
            MsgBox(ex.ToString)
            Return Nothing
        Finally
            rBuilder.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' bFlag starts True and markers only flip it without being added, so [a, M, b, M, c] gives [a,
    ''' c]; an unmatched marker drops everything after it.
    ''' </summary>
    Function GetDictExludeVar(ByVal ArrDict As Array, ByVal q_Pattern As String, ByVal q_Separator As String) As Array
        Dim bFlag As Boolean = True
        Dim rBuilder As New ResultBuffer
        Try
            For i As Integer = 0 To ArrDict.Length - 1
                If ArrDict(i).TypeCode = 1 And ArrDict(i).Value.ToString = q_Pattern + q_Separator Then
                    If bFlag = True Then
                        bFlag = False
                    Else
                        bFlag = True
                    End If
                ElseIf bFlag = True Then
                    rBuilder.Add(ArrDict(i))

                End If
            Next
            Dim ret() As TypedValue = rBuilder.AsArray
            rBuilder.Dispose()
            Return ret
        Catch ex As System.Exception
            MsgBox(ex.ToString)
            Return Nothing
        Finally
            rBuilder.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' The new record is the old one minus this variable's block, then marker, q_ArrAdd, marker;
    ''' updating X in [Mx, 1, Mx, My, 2, My] with [5] gives [My, 2, My, Mx, 5, Mx], moving the
    ''' variable to the end.
    ''' </summary>
    Public Function qF_OverwriteCreateDictVar(ByVal DictName As String, ByVal q_ArrAdd() As TypedValue, ByVal q_VarName As String, q_Separator As String) As ObjectId
        Dim rBuilder As New ResultBuffer
        Try
            Dim ArrDict As Array = qF_GetDict(DictName)
            If ArrDict IsNot Nothing Then
                Dim ArrNewDict As Array = GetDictExludeVar(ArrDict, q_VarName, q_Separator)
                For i As Integer = 0 To ArrNewDict.Length - 1
                    rBuilder.Add(ArrNewDict(i))
                Next
            End If
            rBuilder.Add(New TypedValue(1, q_VarName + q_Separator))
            For i As Integer = 0 To q_ArrAdd.Length - 1
                rBuilder.Add(q_ArrAdd(i))
            Next
            rBuilder.Add(New TypedValue(1, q_VarName + q_Separator))
            Dim ArrResult As Array = rBuilder.AsArray
            rBuilder.Dispose()
            Return qF_OverWrtieOrNewDict(DictName, ArrResult)
        Catch ex As System.Exception
            MsgBox(ex.ToString)
            Return Nothing
        Finally
            rBuilder.Dispose()
        End Try
    End Function

#End Region

End Module
