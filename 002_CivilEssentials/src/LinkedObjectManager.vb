' Keeps an in-memory list of LinkedItem pairs and stores it in the drawing as numbered Xrecords
' under a two-level dictionary in the named objects dictionary. Callers add and remove links
' through CreateLink and RemoveLinks, and can query links by an object id on either side of a
' link. SaveToDatabase rewrites the Xrecords from LINKXREC0 onward in list order and erases
' leftover records. LoadFromDatabase reads them back in the same index order and rebuilds each
' derived item from fixed positions in the Xrecord data. Loaded links are kept only when the
' objects they reference still exist, and both directions locate the storage through
' GetLinkDictionaryId.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.GraphicsInterface

''' <summary>
''' Class used to manage links between entities, usually between a labeled object and
''' the label itself. This can be used, for example. to delete the label when the object is deleted
''' </summary>
''' <remarks></remarks>
Public Class LinkedObjectManager
    ''' <summary>
    ''' Key of the root dictionary in the named objects dictionary; the application dictionary that
    ''' holds the link Xrecords sits beneath it.
    ''' </summary>
    Public Const kCompanyDict = "RENDALORCivilEssentials"
    Public Const kApplicationDict = "RENDALORCivilEssentialsLinkedObjects"
    ''' <summary>
    ''' Xrecord keys are this prefix plus a zero-based index, such as LINKXREC0 and LINKXREC1, and
    ''' both saving and loading rely on these indices being contiguous.
    ''' </summary>
    Public Const kXrecPrefix = "LINKXREC"
    Public Const kLinkPipeConflict = 0

    ''' <summary>
    ''' Holds the links in insertion order, which is also the order in which SaveToDatabase numbers
    ''' their Xrecords.
    ''' </summary>
    Private m_dict As List(Of LinkedItem)

    Sub New()
        m_dict = New List(Of LinkedItem)
    End Sub

    Public Sub CreateLink(linkedInfo As LinkedItem)
        Try
            ' Contains uses LinkedItem.Equals, so a link of the same type with parent and child
            ' swapped counts as already present and is not added.
            If Not m_dict.Contains(linkedInfo) Then m_dict.Add(linkedInfo)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            'Nothing
        End Try
    End Sub

    Public Sub RemoveLinks(from As ObjectId)
        ' GetLinkedObjects returns a new list, so removing from m_dict inside this loop does not
        ' change the collection being enumerated; every link with the id on either side is
        ' removed.
        Dim lObjToDel = GetLinkedObjects(from)
        For Each obj In lObjToDel
            m_dict.Remove(obj)
        Next
    End Sub

    Public Sub RemoveLinks(lnkdObj As LinkedItem)
        ' List.Remove drops only the first entry equal to lnkdObj, and an entry with reversed ids
        ' also matches.
        If m_dict.Contains(lnkdObj) Then m_dict.Remove(lnkdObj)
    End Sub

    Public Function GetLinkedObjects(fromObjId As ObjectId) As List(Of LinkedItem)
        Try
            ' Matches the id on either side of a link, so asking for a label's id also returns its
            ' link to the labeled object.
            Return (From l In m_dict Where l.ParentObjId = fromObjId Or l.ChildObjId = fromObjId Select l).ToList
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return New List(Of LinkedItem)
        End Try
    End Function

    Public Function Contains(key As ObjectId) As Boolean
        Return (From l In m_dict Where l.ParentObjId = key Or l.ChildObjId = key Select l).Any
    End Function

    Public Function Count() As Integer
        Return m_dict.Count
    End Function

    Public Sub SaveToDatabase()
        ' Targets the active document's database; use the overload that takes a Database when
        ' working on another drawing.
        Dim oDoc = Application.DocumentManager.MdiActiveDocument
        Dim oDb = oDoc.Database
        SaveToDatabase(oDb)
    End Sub

    Public Sub SaveToDatabase(db As Database)
        Using trans = db.TransactionManager.StartTransaction
            ' Creates the root and application dictionaries when they are missing; this runs in
            ' its own transaction nested inside trans, so the returned id can be opened here.
            Dim oDictId = GetLinkDictionaryId(db, True)
            Dim oDict = trans.GetObject(oDictId, OpenMode.ForWrite)
            Dim i As Integer = 0
            For Each l In m_dict
                ' Each record starts with the parent id (group 330) at index 0 and the type name
                ' (group 1) at index 1. LoadFromDatabase reads the remaining items by the same
                ' fixed positions, so the order for each type must match there.
                Dim oRes As New ResultBuffer(New TypedValue(330, l.ParentObjId))
                oRes.Add(New TypedValue(1, l.Type.ToString))
                Select Case l.Type
                    Case LinkedItem.LinkType.PipeInterferenceLabel
                        Dim Ll = DirectCast(l, PipeInterferenceLinkedItem)
                        oRes.Add(New TypedValue(330, Ll.ChildObjId))
                        oRes.Add(New TypedValue(330, Ll.LabelObjectId))
                    Case LinkedItem.LinkType.SuperimposedLabel
                        Dim Ll = DirectCast(l, SuperImposedLabelLinkedItem)
                        oRes.Add(New TypedValue(330, Ll.ChildObjId))
                        oRes.Add(New TypedValue(330, Ll.LabelObjectId))
                        ' The label type is stored by name at position 4 and Number as a real
                        ' (group 40) at position 5.
                        oRes.Add(New TypedValue(1, Ll.LabelType.ToString))
                        oRes.Add(New TypedValue(40, Ll.Number))
                    Case LinkedItem.LinkType.InvertLabel
                        Dim Ll = DirectCast(l, InvertLabelLinkedItem)
                        oRes.Add(New TypedValue(330, Ll.ChildObjId))
                        oRes.Add(New TypedValue(330, Ll.MtextObjId))
                        oRes.Add(New TypedValue(330, Ll.ProfViewObjId))
                        ' Stored as text at position 5; on load it is turned back into an object
                        ' by InvertLabelInformation.GetInvertLabelInfo.
                        oRes.Add(New TypedValue(1, Ll.InvertLabelInfo.ToString))
                    Case Else
                        oRes.Add(New TypedValue(330, l.ChildObjId))
                End Select
                Dim bNew As Boolean = False
                Dim oXrec As Xrecord
                ' An existing Xrecord under the same key is reused so its object id stays the
                ' same; an entry under that key that is not an Xrecord is erased and replaced by a
                ' new one.
                If DirectCast(oDict, DBDictionary).Contains(kXrecPrefix & i.ToString) Then
                    Dim oTempXrec = trans.GetObject(DirectCast(oDict, DBDictionary).GetAt(kXrecPrefix & i.ToString), OpenMode.ForWrite)
                    oXrec = TryCast(oTempXrec, Xrecord)
                    If oXrec Is Nothing Then
                        oTempXrec.Erase()
                        oXrec = New Xrecord
                        bNew = True
                    End If
                Else
                    oXrec = New Xrecord
                    bNew = True
                End If
                ' Lets the group 330 ids in the data be translated when the Xrecord is deep cloned
                ' or wblocked, so the links follow the copied objects.
                oXrec.XlateReferences = True
                oXrec.Data = oRes
                If bNew Then
                    ' Only new Xrecords are added to the dictionary and registered with the
                    ' transaction; reused ones are already open for write and just receive the new
                    ' data.
                    DirectCast(oDict, DBDictionary).SetAt(kXrecPrefix & i.ToString, oXrec)
                    trans.AddNewlyCreatedDBObject(oXrec, True)
                End If
                i = i + 1
            Next
            ' Erases leftover records from an earlier, longer save: with 5 records stored before
            ' and 3 links now, LINKXREC3 and LINKXREC4 are erased and the loop stops at the
            ' missing LINKXREC5.
            Dim bDoContinue As Boolean = False
            Do Until bDoContinue = True
                If DirectCast(oDict, DBDictionary).Contains(kXrecPrefix & i.ToString) Then
                    Dim oObj = trans.GetObject(DirectCast(oDict, DBDictionary).GetAt(kXrecPrefix & i.ToString), OpenMode.ForWrite)
                    oObj.Erase()
                Else
                    bDoContinue = True
                End If
                i = i + 1
            Loop

            ' Nothing is written unless this commit is reached; an exception leaves the Using
            ' block and the disposed transaction aborts every change.
            trans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Loads the Dictionary from the database
    ''' </summary>
    ''' <param name="db"></param>
    ''' <remarks></remarks>
    Public Sub LoadFromDatabase(db As Database)
        Try
            Dim oDoc = Application.DocumentManager.MdiActiveDocument
            Dim oEd = oDoc.Editor

            ' Links read here are appended to whatever the list already holds; nothing is cleared
            ' first.
            Dim oTrans = db.TransactionManager.StartTransaction
            Using oTrans
                Dim oExtdDictId = GetLinkDictionaryId(db, False)
                ' A null id means no link storage exists, which is the normal state for a drawing
                ' where links were never saved.
                If oExtdDictId.IsNull Then
                    oTrans.Abort()
                    Return
                End If
                Dim oDict = oTrans.GetObject(oExtdDictId, OpenMode.ForRead)
                Dim i As Integer = 0
                Dim bDoCont As Boolean = False
                Do Until bDoCont = True
                    ' Reads LINKXREC0, LINKXREC1 and so on up to the first missing index, matching
                    ' the contiguous numbering that SaveToDatabase writes.
                    If DirectCast(oDict, DBDictionary).Contains(kXrecPrefix & i.ToString) Then
                        Dim oXrecId = DirectCast(oDict, DBDictionary).GetAt(kXrecPrefix & i.ToString)
                        Dim oXrec = TryCast(oTrans.GetObject(oXrecId, OpenMode.ForRead), Xrecord)
                        If oXrec Is Nothing Then
                            oEd.WriteMessage(vbLf & "Dictionary contains non-xrecords.")
                            ' Leaving here disposes the uncommitted transaction, which aborts it,
                            ' and any links read before this point stay in the list.
                            Exit Sub
                        End If

                        ' Positions follow the layout written by SaveToDatabase: 0 is the parent
                        ' id, 1 is the type name, and type-specific values start at 2.
                        Dim oRes = oXrec.Data.AsArray.ToList
                        Dim oLinkTypeString = CStr(oRes(1).Value)
                        Dim oLinkType = CType([Enum].Parse(GetType(LinkedItem.LinkType), oLinkTypeString), LinkedItem.LinkType)
                        If oLinkType = LinkedItem.LinkType.PipeInterferenceLabel Then
                            Dim oLinkedInfo = New PipeInterferenceLinkedItem With {.Type = oLinkType}
                            oLinkedInfo.ParentObjId = oRes(0).Value
                            oLinkedInfo.ChildObjId = oRes(2).Value
                            oLinkedInfo.LabelObjectId = oRes(3).Value
                            ' The link is not added directly; AddValidatedLinks first checks that
                            ' the objects it references still exist.
                            AddValidatedLinks(db, oLinkedInfo.ParentObjId, oLinkedInfo)
                        ElseIf oLinkType = LinkedItem.LinkType.SuperimposedLabel Then
                            Dim oLinkedInfo = New SuperImposedLabelLinkedItem With {.Type = oLinkType}
                            oLinkedInfo.ParentObjId = oRes(0).Value
                            oLinkedInfo.ChildObjId = oRes(2).Value
                            oLinkedInfo.LabelObjectId = oRes(3).Value
                            oLinkedInfo.LabelType = [Enum].Parse(GetType(SuperImposedLabelLinkedItem.SuperImposedLabelType), oRes(4).Value.ToString)
                            oLinkedInfo.Number = oRes(5).Value.ToString.ToDouble
                            AddValidatedLinks(db, oLinkedInfo.ParentObjId, oLinkedInfo)
                        ElseIf oLinkType = LinkedItem.LinkType.InvertLabel Then
                            Try
                                Dim oLinkedInfo = New InvertLabelLinkedItem With {.Type = oLinkType}
                                oLinkedInfo.ParentObjId = oRes(0).Value
                                oLinkedInfo.ChildObjId = oRes(2).Value
                                oLinkedInfo.MtextObjId = oRes(3).Value
                                oLinkedInfo.ProfViewObjId = oRes(4).Value
                                Dim oId = CStr(oRes(5).Value)
                                oLinkedInfo.InvertLabelInfo = InvertLabelInformation.GetInvertLabelInfo(oId)
                                AddValidatedLinks(db, oLinkedInfo.ParentObjId, oLinkedInfo)
                            Catch
                                'Invert label links saved with an older syntax are skipped.
                            End Try
                        End If
                        ' The index advances only after a record is handled, so the loop ends at
                        ' the first gap in the keys.
                        i = i + 1
                    Else
                        bDoCont = True
                    End If
                Loop
                oTrans.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            'If ever we should parse objects and errors got out, we don't want to annoy the user with this.
        End Try
    End Sub

    ''' <summary>
    ''' We are loading from the Databse so the only links we will add are valid ones.
    ''' When a user deletes an object while the drawing is not loaded (like deleting a xref)
    ''' there would be many orphans in the XRECrather than cleanning, we'll filter them out upon loadtime
    ''' </summary>
    ''' <param name="db"></param>
    ''' <param name="from"></param>
    ''' <param name="oLinkedItem"></param>
    ''' <remarks></remarks>
    Private Sub AddValidatedLinks(db As Database, from As ObjectId, oLinkedItem As LinkedItem)
        Dim oDoc = Application.DocumentManager.MdiActiveDocument
        Dim oEd = oDoc.Editor

        Dim ltrans = db.TransactionManager.StartTransaction
        Using ltrans
            Try 'If the link is erroneous because the object was deleted externally, we will move on
                ' Passing False for openErased makes GetObject throw when the parent has been
                ' erased; the outer Catch then reports it and skips the link.
                Dim oObj = ltrans.GetObject(from, OpenMode.ForRead, False)
                If oObj IsNot Nothing Then
                    If oLinkedItem.Type = LinkedItem.LinkType.PipeInterferenceLabel Then
                        Dim oClone = DirectCast(oLinkedItem, PipeInterferenceLinkedItem)
                        Try
                            ' Pipe interference and superimposed links need both the child and the
                            ' label to be unerased, while invert label links below check only the
                            ' child.
                            If Not oClone.ChildObjId.IsErased And Not oClone.LabelObjectId.IsErased Then
                                ' Added without a duplicate check, unlike CreateLink.
                                m_dict.Add(oClone)
                            End If
                        Catch ex As System.Exception
                            'Nothing
                        End Try
                    ElseIf oLinkedItem.Type = LinkedItem.LinkType.SuperimposedLabel Then
                        Dim oClone = DirectCast(oLinkedItem, SuperImposedLabelLinkedItem)
                        Try
                            If Not oClone.ChildObjId.IsErased And Not oClone.LabelObjectId.IsErased Then
                                m_dict.Add(oClone)
                            End If
                        Catch ex As System.Exception
                            'Nothing
                        End Try
                    ElseIf oLinkedItem.Type = LinkedItem.LinkType.InvertLabel Then
                        Dim oClone = DirectCast(oLinkedItem, InvertLabelLinkedItem)
                        Try
                            If Not oClone.ChildObjId.IsErased Then
                                m_dict.Add(oClone)
                            End If
                        Catch ex As System.Exception
                            'Nothing
                        End Try
                    End If
                End If
            Catch ex As System.Exception
                oEd.WriteMessage(vbLf & "Filtered out link from an erased object.")
            End Try

            ' Only reads were made, so committing changes nothing in the drawing; this transaction
            ' is nested in the caller's open one.
            ltrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Returns the null id when the dictionary is missing and createIfNotExisting is False, or when
    ''' an AutoCAD exception occurs and createIfNotExisting is False; otherwise the exception is rethrown.
    ''' </summary>
    Private Function GetLinkDictionaryId(db As Database, createIfNotExisting As Boolean) As ObjectId
        Try
            Dim oExtdDictId As ObjectId = ObjectId.Null
            Using trans = db.TransactionManager.StartTransaction
                ' Storage path is the named objects dictionary, then kCompanyDict, then
                ' kApplicationDict; each level is opened for read and upgraded only when a child
                ' must be added.
                Dim oNOD = DirectCast(trans.GetObject(db.NamedObjectsDictionaryId, OpenMode.ForRead), DBDictionary)
                If Not oNOD.Contains(kCompanyDict) Then
                    'Need to create company dictionary.
                    If Not createIfNotExisting Then
                        ' When only reading and the root dictionary is absent, no links were ever
                        ' saved, and the null id tells callers to skip loading.
                        trans.Abort()
                        Return ObjectId.Null
                    Else
                        Dim oRootDict As New DBDictionary
                        oNOD.UpgradeOpen()
                        oNOD.SetAt(kCompanyDict, oRootDict)
                        trans.AddNewlyCreatedDBObject(oRootDict, True)

                        'If not contained by Root, then not contained by anything.
                        'No need to open anything here, just create a new dictionary to hold Xrecords.
                        Dim oExtDict As New DBDictionary
                        ' When the root is new, the application dictionary is created directly
                        ' under it, since nothing can already exist there.
                        oExtdDictId = oRootDict.SetAt(kApplicationDict, oExtDict)
                        trans.AddNewlyCreatedDBObject(oExtDict, True)
                    End If
                Else
                    Dim oRootDict = DirectCast(trans.GetObject(oNOD.GetAt(kCompanyDict), OpenMode.ForRead), DBDictionary)
                    If Not oRootDict.Contains(kApplicationDict) Then
                        'Need to create dict for xrecs
                        If Not createIfNotExisting Then
                            ' Returning inside Using disposes the uncommitted transaction, which
                            ' aborts it.
                            Return ObjectId.Null
                        Else
                            'Application dict isn't found, create it.
                            Dim oExtDict As New DBDictionary
                            oRootDict.UpgradeOpen()
                            oExtdDictId = oRootDict.SetAt(kApplicationDict, oExtDict)
                            trans.AddNewlyCreatedDBObject(oExtDict, True)
                        End If
                    Else
                        oExtdDictId = oRootDict.GetAt(kApplicationDict)
                    End If
                End If
                trans.Commit()
            End Using
            Return oExtdDictId
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            'When only reading, the returned id is the null id
            If createIfNotExisting Then Throw
        End Try
    End Function

End Class
