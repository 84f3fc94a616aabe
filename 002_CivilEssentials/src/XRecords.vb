Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors

Imports aeccDb = Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports aeccApp = Autodesk.Civil.ApplicationServices.CivilApplication


''' <summary>
''' Keeps groups of TypedValues as Xrecords directly under the named objects dictionary, keyed by
''' DictName. Inside a record, each variable sits between two identical text marks (type code 1)
''' reading name &amp; separator.
''' </summary>
Module XRecords

    ''' <summary>
    ''' Given a dictionary name, it returns the data of its xRecord as an Array
    ''' </summary>
    ''' <param name="DictName"></param>
    ''' <returns></returns>
    Public Function qF_GetDict(ByVal DictName As String) As Array
        ' Returns Nothing when DictName is missing or its entry is not an Xrecord; the inner
        ' handler aborts without a message. Any other failure shows a message box and also returns
        ' Nothing.
        Dim doc As Document = acApp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim myT As Transaction = tm.StartTransaction
        Dim q_dictRB As ResultBuffer

        Try
            Dim NOD As DBDictionary =
                  DirectCast(myT.GetObject(db.NamedObjectsDictionaryId, OpenMode.ForRead, False), DBDictionary)
            Try
                Dim q_Id As ObjectId = NOD.GetAt(DictName)
                Dim myRecord As Xrecord = DirectCast(myT.GetObject(NOD.GetAt(DictName), OpenMode.ForRead), Xrecord)
                q_dictRB = myRecord.Data
                myT.Commit()
            Catch ex As System.Exception
                myT.Abort()
                Return Nothing
            End Try

        Catch ex As System.Exception
            MsgBox(ex.ToString)
            Return Nothing
        Finally
            myT.Dispose()
        End Try
        Dim ret() As TypedValue = q_dictRB.AsArray
        q_dictRB.Dispose()
        Return ret
    End Function

    ''' <summary>
    ''' Writes an xRecord named DictName in the named object dictionary. If it exists already, it is overwritten,
    ''' if it is a new Dictionary it ADDS IT
    ''' </summary>
    ''' <param name="DictName"></param>
    ''' <param name="Arr"></param>
    ''' <returns></returns>
    Public Function qF_OverWrtieOrNewDict(ByVal DictName As String, ByVal Arr As Autodesk.AutoCAD.DatabaseServices.TypedValue()) As ObjectId
        ' Replaces the whole record, with no merge of old contents; use qF_OverwriteCreateDictVar
        ' to change one variable and keep the others. Returns the new Xrecord's ObjectId, or a
        ' null ObjectId after a message box on failure.
        Dim doc As Document = acApp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim myT As Transaction = tm.StartTransaction
        Dim myXrec As New Xrecord

        Try
            ' The document is locked for the whole write and released when the Using block ends.
            Dim docLock As DocumentLock = doc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, True)
            Using docLock
                ' open the Named object dict
                Dim dict As DBDictionary =
                    DirectCast(myT.GetObject(db.NamedObjectsDictionaryId, OpenMode.ForWrite, False), DBDictionary)

                ' The old entry is erased first so SetAt stores a fresh Xrecord under the same
                ' key. The delete starts its own transaction while myT is open, so it nests inside
                ' myT and becomes final only when myT commits.
                If dict.Contains(DictName) = True Then
                    ' Delete
                    qF_DeleteDictByName(DictName)
                End If

                myXrec.Data = New ResultBuffer(Arr)
                dict.SetAt(DictName, myXrec)
                ' This must follow SetAt, which makes the Xrecord database-resident; it hands the
                ' new object to the transaction so it is committed with the dictionary entry.
                myT.AddNewlyCreatedDBObject(myXrec, True)

                myT.Commit()
                Return (myXrec.ObjectId)
            End Using

        Catch ex As System.Exception
            myT.Abort()
            MsgBox(ex.ToString)
            Return Nothing
        Finally
            myT.Dispose()
        End Try

    End Function
    ''' <summary>
    '''  Delete Dictionary named DictName
    ''' </summary>
    ''' <param name="DictName"></param>
    ''' <returns>True id the operation was succesful</returns>
    Public Function qF_DeleteDictByName(ByVal DictName As String) As Boolean
        ' Erases the Xrecord stored under DictName and returns True. A missing name shows a
        ' message box and returns False; a failure in the outer block also returns False.
        Dim doc As Document = acApp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim myT As Transaction = tm.StartTransaction

        Try
            Dim NOD As DBDictionary =
                  DirectCast(myT.GetObject(db.NamedObjectsDictionaryId, OpenMode.ForRead, False), DBDictionary)

            Try
                Dim q_Id As ObjectId = NOD.GetAt(DictName)
                Dim myRecord As Xrecord = DirectCast(myT.GetObject(NOD.GetAt(DictName), OpenMode.ForWrite), Xrecord)
                myRecord.Erase()
                myT.Commit()
                Return True
            Catch ex As System.Exception

                MsgBox(ex.ToString)
                Return False
            End Try

        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            myT.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Given an directory array it returns the variable indicated as a Array
    ''' </summary>
    ''' <param name="ArrDict">The dictionary as Array</param>
    ''' <param name="q_Pattern">Name of the desired variable; it is marked in ArrDict as q_Pattern &amp; q_Separator</param>
    ''' <param name="q_Separator">Variable separator as a character</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDictVar(ByVal ArrDict As Array, ByVal q_Pattern As String, ByVal q_Separator As String) As Array
        ' Returns the entries from the first name & separator mark up to the next one, opening
        ' mark included and closing mark excluded. Only type code 1 entries count as marks.
        ' Example, with "A" and ":": {A:, 5, 7, A:, B:, 1, B:} gives {A:, 5, 7}. With no mark the
        ' result is empty.
        Dim RbVariable As New ResultBuffer
        Try
            Dim q_StartInsert As Boolean = False
            For i = 0 To ArrDict.Length - 1
                If ArrDict(i).TypeCode = 1 And ArrDict(i).Value.ToString = q_Pattern & q_Separator Then
                    If q_StartInsert Then
                        q_StartInsert = False
                    Else
                        q_StartInsert = True
                    End If
                End If
                If q_StartInsert Then
                    RbVariable.Add(ArrDict(i))
                End If
            Next
            GetDictVar = RbVariable.AsArray
            RbVariable.Dispose()
            Exit Function
        Catch ex As System.Exception
            MsgBox(ex.ToString)
            GetDictVar = Nothing
        Finally
            RbVariable.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Returns all Record form the ArrDict exluding the bettwen marks q_pattern &amp; q_separator and the next separator
    ''' </summary>
    ''' <param name="ArrDict"></param>
    ''' <param name="q_Pattern"></param>
    ''' <param name="q_Separator"></param>
    ''' <returns>Array</returns>
    Public Function GetDictExludeVar(ByVal ArrDict As Array, ByVal q_Pattern As String, ByVal q_Separator As String) As Array
        ' Keeps every entry outside the named variable's block, dropping both marks and everything
        ' between them. Example, with "A" and ":": {A:, 5, A:, B:, 1, B:} gives {B:, 1, B:}. If
        ' only one mark exists, everything from it onward is dropped.
        Dim q_StartInsert As Boolean = True
        Dim RbVariable As New ResultBuffer
        Try
            For i = 0 To ArrDict.Length - 1
                If ArrDict(i).TypeCode = 1 And ArrDict(i).Value.ToString = q_Pattern & q_Separator Then
                    If q_StartInsert Then
                        q_StartInsert = False
                    Else
                        q_StartInsert = True
                    End If
                Else
                    If q_StartInsert Then
                        RbVariable.Add(ArrDict(i))
                    End If
                End If
            Next
            GetDictExludeVar = RbVariable.AsArray
            RbVariable.Dispose()
            Exit Function
        Catch ex As System.Exception
            MsgBox(ex.ToString)
            GetDictExludeVar = Nothing
        Finally
            RbVariable.Dispose()
        End Try
    End Function
    ''' <summary>
    '''  Overwrite or create a new Varible in a given Dictionary.
    '''  
    '''  The records between the mark q_VarName &amp; q_Separator and its next occurrence
    '''  are removed, then the new values are added between two new marks as follows
    '''  Arr=
    '''  VARIABLE1:
    '''  VOL
    '''  STA
    '''  VARIABLE1:
    '''  VARIABLE2:
    '''  VOL
    '''  VARIABLE2:
    '''  CALL:qF_OverwriteCreateDictVar(DictName, {NEWVALUE}, "VARIABLE1", ":")
    '''  will produce
    '''  Arr=
    '''  VARIABLE2:
    '''  VOL
    '''  VARIABLE2:
    '''  VARIABLE1:
    '''  NEWVALUE
    '''  VARIABLE1:
    '''  
    '''  </summary>
    ''' <param name="DictName">The dictionary to overwrite or create if the dict does not exits</param>
    ''' <param name="q_ArrAdd">The Typedvalue array containing the desired values to insert between the two q_VarName &amp; q_Separator marks</param>
    ''' <param name="q_VarName">Variable name to add f.i: TxtVariable1</param>
    ''' <param name="q_Separator">Variable name separator f.i: Separator = ":"</param>
    ''' <returns>Objectid of the dictionary</returns>
    Public Function qF_OverwriteCreateDictVar(ByVal DictName As String, ByVal q_ArrAdd() As TypedValue,
                                              ByVal q_VarName As String, ByVal q_Separator As String) As ObjectId
        ' Rebuilds the record from all other content, then appends the variable at the end, so an
        ' updated variable always moves last. A missing record starts from an empty list. q_ArrAdd
        ' must not hold a type code 1 entry equal to the mark text, or later reads would treat it
        ' as a boundary.
        Dim q_rbFin As New ResultBuffer
        Try
            Dim q_arrDict As Array, q_arrDictExc As Array
            q_arrDict = qF_GetDict(DictName)
            If q_arrDict IsNot Nothing Then
                q_arrDictExc = GetDictExludeVar(q_arrDict, q_VarName, q_Separator)
                For q_iCount As Integer = 0 To q_arrDictExc.Length - 1
                    q_rbFin.Add(q_arrDictExc(q_iCount))
                Next
            End If

            ' The marks use type code 1 because GetDictVar and GetDictExludeVar only recognise
            ' text entries as boundaries.
            q_rbFin.Add(New TypedValue(1, q_VarName & q_Separator))

            For q_iCount As Integer = 0 To q_ArrAdd.Length - 1
                q_rbFin.Add(q_ArrAdd(q_iCount))
            Next

            q_rbFin.Add(New TypedValue(1, q_VarName & q_Separator))

            Dim q_dictArr As Array = q_rbFin.AsArray()
            q_rbFin.Dispose()
            Dim q_ex As ObjectId
            q_ex = qF_OverWrtieOrNewDict(DictName, q_dictArr)

            Return q_ex

        Catch ex As System.Exception
            MsgBox(ex.ToString)
            Return Nothing
        Finally
            q_rbFin.Dispose()
        End Try
    End Function

End Module
