' Keeps an in-memory list of links between pairs of drawing objects, each tagged with a link kind,
' and stores them in the drawing as numbered Xrecords under a two-level named dictionary.
' LinkedItem's equality ignores which end is the parent, so the list's Contains and Remove treat a
' reversed pair of the same kind as the same link. SaveToDatabase rewrites the records from the
' list in order and erases leftover ones. LoadFromDatabase reads them back in key order and
' appends only links whose objects are still present. Both find the storage through
' GetLinkDictionaryId, which creates it only when saving.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
''' <summary>
''' Base record for one link. Save and load cast items by Type, so an item typed
''' PipeInterferenceLabel, SuperimposedLabel or InvertLabel must be a PipeInterferenceLinkedItem,
''' SuperImposedLabelLinkedItem or InvertLabelLinkedItem.
''' </summary>
Public Class LinkedItem
    ''' <summary>
    ''' Member names are written into the drawing as text and parsed back by name, so renaming a
    ''' member stops older drawings from loading that kind.
    ''' </summary>
    Public Enum LinkType
        PipeInterferenceLabel = 0
        SuperimposedLabel = 1
        InvertLabel = 2
    End Enum
    Public Property Type As LinkType
    Public Property ParentObjId As ObjectId
    Public Property ChildObjId As ObjectId

    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then
            Return False
        End If
        Dim other As LinkedItem = TryCast(obj, LinkedItem)
        If other Is Nothing Then
            Return False
        End If
        ' Two links match when they have the same Type and either the same ends or swapped ends,
        ' so A→B equals B→A.
        If other.ParentObjId = ParentObjId And other.ChildObjId = ChildObjId And other.Type = Type Then
            Return True
        ElseIf other.ParentObjId = ChildObjId And other.ChildObjId = ParentObjId And other.Type = Type Then
            Return True
        End If
        Return False
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' XOR gives the same result in either order, so a swapped pair hashes the same and the
        ' hash agrees with Equals.
        Return ParentObjId.GetHashCode Xor ChildObjId.GetHashCode Xor Type.GetHashCode
    End Function

End Class

Public Class LinkedObjectManager
    Public Const kCompanyDict As String = "RENDALORCivilEssentials"
    Public Const kApplicationDict As String = "RENDALORCivilEssentialsLinkedObjects"
    Public Const kXrecPrefix As String = "LINKXREC"
    Public Const kLinkPipeConflict As Integer = 0


    ''' <summary>
    ''' Held as a List, so Contains, Remove and the lookups below are linear scans that use
    ''' LinkedItem.Equals.
    ''' </summary>
    Dim m_dict As New List(Of LinkedItem)

    Public Sub CreateLink(ByVal linkedInfo As LinkedItem)
        Try
            ' Skips a link that is already present, including one stored with parent and child
            ' swapped.
            If m_dict.Contains(linkedInfo) Then Return
            m_dict.Add(linkedInfo)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            'throw no errors!
        End Try
    End Sub
    Public Sub RemoveLinks(ByVal from As ObjectId)
        ' GetLinkedObjects returns a separate list, so removing from m_dict inside this loop does
        ' not disturb the enumeration. Every link that touches the object at either end is
        ' dropped.
        Dim links As List(Of LinkedItem) = GetLinkedObjects(from)
        For Each link As LinkedItem In links
            m_dict.Remove(link)
        Next
    End Sub
    Public Sub RemoveLinks(ByVal lnkdObj As LinkedItem)
        ' List.Remove drops only the first equal entry.
        If m_dict.Contains(lnkdObj) Then
            m_dict.Remove(lnkdObj)
        End If
    End Sub
    Public Function GetLinkedObjects(ByVal fromObjId As ObjectId) As List(Of LinkedItem)
        Try
            ' Matches the id at either end of a link.
            Return m_dict.Where(Function(l) l.ParentObjId = fromObjId Or l.ChildObjId = fromObjId).Select(Function(l) l).ToList
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return New List(Of LinkedItem)
        End Try
    End Function
    Public Function Contains(ByVal key As ObjectId) As Boolean
        Return m_dict.Where(Function(l) l.ParentObjId = key Or l.ChildObjId = key).Select(Function(l) l).Any
    End Function
    Public Function Count() As Integer
        Return m_dict.Count
    End Function
    Public Sub SaveToDatabase()
        ' Needs an active document.
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        SaveToDatabase(db)
    End Sub
    Public Sub SaveToDatabase(ByVal db As Database)
        Using tr As Transaction = db.TransactionManager.StartTransaction
            'Save the dctionary ID
            Dim DictId As ObjectId = GetLinkDictionaryId(db, True)
            ' Storage is created here if the drawing has none yet.
            Dim CompDict As DBDictionary = tr.GetObject(DictId, OpenMode.ForWrite)
            Dim i As Integer = 0
            ' Link i goes to key LINKXREC plus i, so the third link is LINKXREC2. Each record's
            ' layout is positional and is read back by index in LoadFromDatabase.
            For Each linkedObj In m_dict
                'make a result buffer with the ObjectIds of the linked objects
                Dim rb As New ResultBuffer(New TypedValue(CType(DxfCode.SoftPointerId, DxfCode), linkedObj.ParentObjId))
                rb.Add(New TypedValue(1, linkedObj.Type.ToString))
                Select Case linkedObj.Type
                    Case LinkedItem.LinkType.PipeInterferenceLabel
                        Dim pLinked As PipeInterferenceLinkedItem = DirectCast(linkedObj, PipeInterferenceLinkedItem)
                        rb.Add(New TypedValue(CType(DxfCode.SoftPointerId, DxfCode), pLinked.ChildObjId))
                        rb.Add(New TypedValue(CType(DxfCode.SoftPointerId, DxfCode), pLinked.LabelObjectId))
                    Case LinkedItem.LinkType.SuperimposedLabel
                        Dim sLinked As SuperImposedLabelLinkedItem = DirectCast(linkedObj, SuperImposedLabelLinkedItem)
                        rb.Add(New TypedValue(CType(DxfCode.SoftPointerId, DxfCode), sLinked.ChildObjId))
                        rb.Add(New TypedValue(CType(DxfCode.SoftPointerId, DxfCode), sLinked.LabelObjectId))
                        rb.Add(New TypedValue(1, sLinked.LabelType.ToString))
                        ' Code 40 stores Number as a real.
                        rb.Add(New TypedValue(40, sLinked.Number))
                    Case LinkedItem.LinkType.InvertLabel
                        Dim pLinked As InvertLabelLinkedItem = DirectCast(linkedObj, InvertLabelLinkedItem)
                        rb.Add(New TypedValue(CType(DxfCode.SoftPointerId, DxfCode), pLinked.ChildObjId))
                        rb.Add(New TypedValue(CType(DxfCode.SoftPointerId, DxfCode), pLinked.MtextObjId))
                        rb.Add(New TypedValue(CType(DxfCode.SoftPointerId, DxfCode), pLinked.ProfViewObjId))
                        rb.Add(New TypedValue(1, pLinked.InvertLabelInfo.ToString))
                    Case Else
                        ' For any other Type value, only the child id follows.
                        rb.Add(New TypedValue(CType(DxfCode.SoftPointerId, DxfCode), linkedObj.ChildObjId))
                End Select

                'get the xrecord associated with the linked object
                Dim bNewXrec As Boolean = False
                Dim x As Xrecord
                ' Reuses the record already under this key. Anything under the key that is not an
                ' Xrecord is erased, and SetAt puts a new Xrecord in its place.
                If CompDict.Contains(kXrecPrefix & i.ToString) Then
                    Dim obj As DBObject = tr.GetObject(CompDict.GetAt(kXrecPrefix & i.ToString), OpenMode.ForWrite)
                    x = TryCast(obj, Xrecord)
                    If x Is Nothing Then
                        obj.Erase()
                        x = New Xrecord
                        bNewXrec = True
                    End If
                Else
                    x = New Xrecord
                    bNewXrec = True
                End If
                ' Asks for the soft pointer ids in the record to be translated when the objects
                ' are deep-cloned, so links follow copied objects.
                x.XlateReferences = True
                x.Data = rb
                If bNewXrec Then
                    CompDict.SetAt(kXrecPrefix & i.ToString, x)
                    ' New objects must be registered with the transaction before commit.
                    tr.AddNewlyCreatedDBObject(x, True)
                End If
                i += 1
            Next
            'check if there are more of them and erase them if there are
            Dim noMoreXrecs As Boolean = False
            ' Erases records left over from a longer earlier save. With five records saved before
            ' and three now, i starts at 3, erases LINKXREC3 and LINKXREC4, and stops at the
            ' missing LINKXREC5.
            Do
                If CompDict.Contains(kXrecPrefix & i.ToString) Then
                    Dim obj As DBObject = tr.GetObject(CompDict.GetAt(kXrecPrefix & i.ToString), OpenMode.ForWrite)
                    obj.Erase()
                Else
                    noMoreXrecs = True
                End If
                i += 1
            Loop Until noMoreXrecs

            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Loaded links are appended to whatever the list already holds.
    ''' </summary>
    Public Sub LoadFromDatabase(ByVal db As Database)
        Try
            ' The editor of the active document is used for messages, so a document must be open.
            Dim Ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim CompDictId As ObjectId = GetLinkDictionaryId(db, False)
                ' Nothing has been saved to this drawing yet.
                If CompDictId.IsNull Then
                    'There aren't any linked objects
                    tr.Abort()
                    Exit Sub
                End If
                Dim CompDict As DBDictionary = tr.GetObject(CompDictId, OpenMode.ForRead)
                'loop through the xrecords and rebuild the list of linked objects
                Dim i As Integer = 0
                Dim bFinished As Boolean = False
                Do Until bFinished
                    ' Reading stops at the first missing key, so records after a gap in the
                    ' numbering are never loaded.
                    If CompDict.Contains(kXrecPrefix & i.ToString) Then
                        Dim oId As ObjectId = CompDict.GetAt(kXrecPrefix & i.ToString)
                        Dim xRec As Xrecord = TryCast(tr.GetObject(oId, OpenMode.ForRead), Xrecord)
                        If xRec Is Nothing Then
                            Ed.WriteMessage(vbLf & "Dictionary contains non-xrecords.")
                            ' Leaves without committing, and disposing the transaction ends it.
                            ' Links read before this point stay in the list.
                            Exit Sub
                        End If
                        Dim values As List(Of TypedValue) = xRec.Data.AsArray.ToList
                        Dim typeLabel As String = values.Item(1).Value
                        ' Parses the Type name written at item 1 by SaveToDatabase.
                        Dim intOption As LinkedItem.LinkType = [Enum].Parse(GetType(LinkedItem.LinkType), typeLabel)

                        Select Case intOption
                            Case LinkedItem.LinkType.PipeInterferenceLabel
                                Dim p As New PipeInterferenceLinkedItem
                                p.Type = intOption
                                p.ParentObjId = DirectCast(values.Item(0).Value, ObjectId)
                                p.ChildObjId = DirectCast(values.Item(2).Value, ObjectId)
                                p.LabelObjectId = DirectCast(values.Item(3).Value, ObjectId)
                                AddValidatedLinks(db, p.ParentObjId, p)
                            Case LinkedItem.LinkType.SuperimposedLabel
                                Dim s As New SuperImposedLabelLinkedItem
                                s.Type = intOption
                                s.ParentObjId = DirectCast(values.Item(0).Value, ObjectId)
                                s.ChildObjId = DirectCast(values.Item(2).Value, ObjectId)
                                s.LabelObjectId = DirectCast(values.Item(3).Value, ObjectId)
                                s.LabelType = [Enum].Parse(GetType(SuperImposedLabelLinkedItem.SuperImposedLabelType), values.Item(4).Value.ToString)
                                ' Number was saved with code 40 and is converted back from its
                                ' text form.
                                s.Number = values.Item(5).Value.ToString.ToDouble
                                AddValidatedLinks(db, s.ParentObjId, s)
                            Case LinkedItem.LinkType.InvertLabel
                                ' Any failure here skips only this record, and loading continues
                                ' with the next key.
                                Try
                                    Dim p As New InvertLabelLinkedItem
                                    p.Type = intOption
                                    p.ParentObjId = DirectCast(values.Item(0).Value, ObjectId)
                                    p.ChildObjId = DirectCast(values.Item(2).Value, ObjectId)
                                    p.MtextObjId = DirectCast(values.Item(3).Value, ObjectId)
                                    p.ProfViewObjId = DirectCast(values.Item(4).Value, ObjectId)
                                    ' Rebuilds the label information from the text that
                                    ' InvertLabelInfo.ToString wrote at save.
                                    p.InvertLabelInfo = InvertLabelInformation.GetInvertLabelInfo(CStr(values.Item(5).Value))
                                    AddValidatedLinks(db, p.ParentObjId, p)
                                Catch ex As Exception

                                End Try

                        End Select
                    Else
                        bFinished = True
                    End If
                    i += 1
                Loop
                tr.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            'throw no errors!!
        End Try
    End Sub
    ''' <summary>
    ''' Adds a link only when its parent opens and its other objects are not erased. A rejected link
    ''' is dropped silently.
    ''' </summary>
    Private Sub AddValidatedLinks(ByVal db As Database, ByVal from As ObjectId, ByVal oLinkedItem As LinkedItem)
        Dim Ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Try
                ' With openErased False, an erased parent makes GetObject throw, and the outer
                ' catch reports it.
                Dim from_obj As DBObject = tr.GetObject(from, OpenMode.ForRead, False)
                If from_obj Is Nothing Then
                    'do nothing
                ElseIf oLinkedItem.Type = LinkedItem.LinkType.PipeInterferenceLabel Then
                    Dim oLink As PipeInterferenceLinkedItem = DirectCast(oLinkedItem, PipeInterferenceLinkedItem)
                    Try
                        ' Pipe interference and superimposed links need both the child and the
                        ' label to be live.
                        If oLink.ChildObjId.IsErased = False And oLink.LabelObjectId.IsErased = False Then
                            ' Added directly, without the duplicate check that CreateLink does.
                            Me.m_dict.Add(oLink)
                        End If
                    Catch ex As Exception

                    End Try

                ElseIf oLinkedItem.Type = LinkedItem.LinkType.SuperimposedLabel Then
                    Dim oLink As SuperImposedLabelLinkedItem = DirectCast(oLinkedItem, SuperImposedLabelLinkedItem)
                    Try
                        If oLink.ChildObjId.IsErased = False And oLink.LabelObjectId.IsErased = False Then
                            Me.m_dict.Add(oLink)
                        End If
                    Catch ex As Exception

                    End Try
                ElseIf oLinkedItem.Type = LinkedItem.LinkType.InvertLabel Then
                    Dim oLink As InvertLabelLinkedItem = DirectCast(oLinkedItem, InvertLabelLinkedItem)
                    Try
                        ' Only the child is checked. The MText and profile view ids are not
                        ' checked.
                        If oLink.ChildObjId.IsErased = False Then
                            Me.m_dict.Add(oLink)
                        End If
                    Catch ex As Exception

                    End Try

                End If
            Catch ex As Exception
                Ed.WriteMessage(vbLf & "Filtered out link from an erased object.")
            End Try
            ' Nothing is written here; the commit just ends the read transaction.
            tr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Layout: named objects dictionary, then kCompanyDict, then kApplicationDict, which holds
    ''' the LINKXREC records. The id returned is always the inner dictionary's. Null means it is
    ''' absent and was not created, or could not be read; an error while creating is rethrown.
    ''' </summary>
    Private Function GetLinkDictionaryId(ByVal db As Database, ByVal createIfNotExisting As Boolean) As ObjectId
        Try
            Dim rval As ObjectId = ObjectId.Null  'this is the thing that this function returns
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim NoDict As DBDictionary = tr.GetObject(db.NamedObjectsDictionaryId, OpenMode.ForRead)
                ' If the outer dictionary is missing, the inner one cannot exist either.
                If NoDict.Contains(kCompanyDict) = False Then
                    'there is no company dictionary
                    If Not createIfNotExisting Then
                        'we don't want to create one!!!
                        tr.Abort()
                        Return ObjectId.Null
                    End If
                    'create the dictionary
                    Dim DictName As String = kCompanyDict
                    Dim CompDictObj As New DBDictionary
                    NoDict.UpgradeOpen()
                    NoDict.SetAt(DictName, CompDictObj)
                    tr.AddNewlyCreatedDBObject(CompDictObj, True)
                    Dim AppDictObj As New DBDictionary
                    ' SetAt returns the id of the new inner dictionary, and that id is what gets
                    ' returned.
                    rval = CompDictObj.SetAt(kApplicationDict, AppDictObj)
                    tr.AddNewlyCreatedDBObject(AppDictObj, True)
                Else
                    Dim CompDict As DBDictionary = tr.GetObject(NoDict.GetAt(kCompanyDict), OpenMode.ForRead)
                    If CompDict.Contains(kApplicationDict) = False Then
                        If Not createIfNotExisting Then
                            ' Returns without committing, and disposing the transaction ends it.
                            Return ObjectId.Null
                        End If
                        'create application dictionary
                        Dim DictName As String = kApplicationDict
                        Dim AppDictObj As New DBDictionary
                        CompDict.UpgradeOpen()
                        rval = CompDict.SetAt(DictName, AppDictObj)
                        tr.AddNewlyCreatedDBObject(AppDictObj, True)
                    Else
                        ' Both levels exist, so the stored inner dictionary id is returned as is.
                        rval = CompDict.GetAt(kApplicationDict)
                    End If
                End If
                tr.Commit()
            End Using
            Return rval
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            'throw no errors when only reading; a failed create is rethrown
            If createIfNotExisting Then Throw
        End Try
    End Function

End Class
