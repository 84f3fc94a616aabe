' Shared helpers for commands: they write messages to the AutoCAD command line or to captioned
' message boxes, and they keep small values in the drawing as Xrecords. Those Xrecords live either
' in a named subdictionary of the drawing's Named Objects Dictionary or in an entity's extension
' dictionary. Writers take a key and either a type tag with one value or a whole ResultBuffer,
' create any missing dictionary or record, and overwrite existing record data. Readers return the
' whole buffer, its first value, typed conversions of that value, or collections of records
' optionally filtered by key prefix. Most methods open and commit their own transaction on the
' working database, while the Entity-and-Transaction overloads work inside the caller's
' transaction and leave committing to it; WriteXData registers an application name before
' attaching extended data.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Runtime = Autodesk.AutoCAD.Runtime
Imports System.Collections.Specialized
Imports System.Windows.Forms


''' <summary>
''' All argument checks run before any transaction is opened, so a bad argument throws without
''' touching the drawing. By contrast, a Runtime.Exception raised inside most transactions is caught
''' and the transaction aborted, and the call returns normally, so callers of the write, copy and
''' remove helpers cannot tell that nothing was stored.
''' </summary>
Public Class Util

    ''' <summary>
    ''' Used as the caption of all four message box helpers, so every dialog from these helpers
    ''' carries the same title.
    ''' </summary>
    Public Const ApplicationName As String = "Civil Essentials"

    Public Shared Sub Print_To_Command_Line(ByVal message As String)
        ' An empty message is rejected before the editor is touched, so callers must always pass
        ' some text.
        If message.Length = 0 Then Throw New ArgumentException("Util.Print_To_Command_Line")
        Try
            Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
            ' Each message is forced onto its own command-line row: "Done" is written as vbCrLf &
            ' "Done", while a message that already begins with vbCrLf is passed through unchanged,
            ' so no blank line is doubled.
            If Not message.StartsWith(vbCrLf, StringComparison.Ordinal) Then
                message = vbCrLf & message
            End If
            ed.WriteMessage(message)
        Catch ex As Runtime.Exception
            'This may be a code execution thread error
        End Try
    End Sub

    Public Shared Sub MessageBoxError(ByVal message As String)
        MessageBox.Show(message, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Public Shared Sub MessageBoxInfo(ByVal message As String)
        MessageBox.Show(message, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Public Shared Sub MessageBoxExclamation(ByVal message As String)
        MessageBox.Show(message, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

    ''' <summary>
    ''' Offers only Yes and No buttons, so the caller can compare the result against
    ''' DialogResult.Yes or DialogResult.No without handling Cancel.
    ''' </summary>
    Public Shared Function MessageBoxQuestion(ByVal message As String) As DialogResult
        Return MessageBox.Show(message, ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
    End Function

    ''' <summary>
    ''' Delegates to AutoCAD's own modal dialog routine rather than Form.ShowDialog, so the form is
    ''' shown modally within the host application and the chosen DialogResult is passed back to the
    ''' caller.
    ''' </summary>
    Public Shared Function ShowModalDialog(ByVal formToShow As Form) As DialogResult
        Return AcadApp.ShowModalDialog(formToShow)
    End Function

    ''' <summary>
    ''' Stores one typed value as the sole content of the Xrecord at dictionaryKey inside the NOD
    ''' subdictionary dictionaryName, creating the subdictionary and the record when absent. The
    ''' whole record is replaced, so an earlier multi-value record under the same key ends up
    ''' holding just this value.
    ''' </summary>
    Public Shared Sub Write_To_Dictionary(ByVal dictionaryName As String, ByVal dictionaryKey As String, ByVal infoType As String, ByVal dictionaryValue As Object)
        If (dictionaryName Is Nothing) OrElse (dictionaryName.Length = 0) Then
            Throw New ArgumentNullException(NameOf(dictionaryName))
        End If
        If (dictionaryKey Is Nothing) OrElse (dictionaryKey.Length = 0) Then
            Throw New ArgumentNullException(NameOf(dictionaryKey))
        End If
        If (infoType Is Nothing) OrElse (infoType.Length = 0) Then
            Throw New ArgumentNullException(NameOf(infoType))
        End If
        If (dictionaryValue Is Nothing) Then
            Throw New ArgumentNullException(NameOf(dictionaryValue))
        End If

        Dim rb As New ResultBuffer()

        ' The type tag selects the DXF group code: for example, infoType "integer" with value 5
        ' yields a TypedValue of code Int32 holding 5. Any other tag throws here, before the
        ' transaction starts, so nothing in the drawing changes.
        Select Case infoType
            Case "string"
                rb.Add(New TypedValue(CInt(DxfCode.Text), dictionaryValue))
            Case "integer"
                rb.Add(New TypedValue(CInt(DxfCode.Int32), dictionaryValue))
            Case "double"
                rb.Add(New TypedValue(CInt(DxfCode.Real), dictionaryValue))
            Case Else
                Throw New ArgumentNullException(NameOf(infoType))
        End Select

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Using currTrans As Transaction = acCurDb.TransactionManager.StartTransaction

            Try

                ' The Named Objects Dictionary is the drawing-wide root, so data written under it
                ' belongs to the drawing rather than to any single entity.
                Dim dictCMEDctnry As DBDictionary = DirectCast(currTrans.GetObject(acCurDb.NamedObjectsDictionaryId, OpenMode.ForWrite, False), DBDictionary)
                Dim GisDictionary As DBDictionary
                Dim rec As Xrecord

                ' GetAt raises a Runtime.Exception when dictionaryName is not present; that
                ' failure is the signal to create the subdictionary below instead of an error.
                Try
                    GisDictionary = DirectCast(currTrans.GetObject(dictCMEDctnry.GetAt(dictionaryName), OpenMode.ForWrite, False), DBDictionary)
                Catch ex As Runtime.Exception
                    dictCMEDctnry.UpgradeOpen()
                    GisDictionary = New DBDictionary()
                    dictCMEDctnry.SetAt(dictionaryName, GisDictionary)
                    ' Registering the new dictionary with the transaction ties its fate to the
                    ' Commit or Abort below; without it the new object would not be managed by
                    ' this transaction.
                    currTrans.AddNewlyCreatedDBObject(GisDictionary, True)
                End Try

                ' An existing record keeps its ObjectId and only has its Data replaced; a missing
                ' key again surfaces as a Runtime.Exception from GetAt and leads to a fresh
                ' Xrecord stored under that key.
                Try
                    rec = CType(currTrans.GetObject(GisDictionary.GetAt(dictionaryKey), OpenMode.ForWrite, False), Xrecord)
                    rec.Data = rb
                Catch ex As Runtime.Exception
                    rec = New Xrecord()
                    rec.Data = rb
                    GisDictionary.SetAt(dictionaryKey, rec)
                    currTrans.AddNewlyCreatedDBObject(rec, True)
                End Try

                ' Commit is reached only when every step above succeeded, so the subdictionary and
                ' record appear together or not at all.
                currTrans.Commit()

            Catch ex As Runtime.Exception
                currTrans.Abort()
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Same flow as the typed overload, but the caller supplies the complete ResultBuffer, so
    ''' records can hold several values of mixed types, such as a name followed by a count.
    ''' </summary>
    Public Shared Sub Write_To_Dictionary(ByVal dictionaryName As String, ByVal dictionaryKey As String, ByVal dataValue As ResultBuffer)
        If (dictionaryName Is Nothing) OrElse (dictionaryName.Length = 0) Then
            Throw New ArgumentNullException(NameOf(dictionaryName))
        End If
        If (dictionaryKey Is Nothing) OrElse (dictionaryKey.Length = 0) Then
            Throw New ArgumentNullException(NameOf(dictionaryKey))
        End If
        If (dataValue Is Nothing) Then
            Throw New ArgumentNullException("dictionaryValue")
        End If

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Using currTrans As Transaction = acCurDb.TransactionManager.StartTransaction
            Try

                Dim dictCMEDctnry As DBDictionary = DirectCast(currTrans.GetObject(acCurDb.NamedObjectsDictionaryId, OpenMode.ForWrite, False), DBDictionary)
                Dim dict2 As DBDictionary
                Dim rec2 As Xrecord

                Try
                    dict2 = DirectCast(currTrans.GetObject(dictCMEDctnry.GetAt(dictionaryName), OpenMode.ForWrite, False), DBDictionary)
                Catch ex As Runtime.Exception
                    dictCMEDctnry.UpgradeOpen()
                    dict2 = New DBDictionary()
                    dictCMEDctnry.SetAt(dictionaryName, dict2)
                    currTrans.AddNewlyCreatedDBObject(dict2, True)
                End Try

                ' This handler catches any Exception, not just Runtime.Exception: if the entry
                ' exists but is not an Xrecord, TryCast yields Nothing, the Data assignment fails,
                ' and a new Xrecord is stored under the same key.
                Try
                    ''Xrecord Information 
                    rec2 = TryCast(currTrans.GetObject(dict2.GetAt(dictionaryKey), OpenMode.ForWrite, False), Xrecord)
                    rec2.Data = dataValue
                Catch ex As Exception
                    rec2 = New Xrecord()
                    rec2.Data = dataValue
                    dict2.SetAt(dictionaryKey, rec2)
                    currTrans.AddNewlyCreatedDBObject(rec2, True)
                End Try

                currTrans.Commit()

            Catch ex As Runtime.Exception
                currTrans.Abort()
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Writes into the extension dictionary of the entity oid rather than into the Named Objects
    ''' Dictionary, so the data travels with that entity. Beyond the NOD overload, it also accepts
    ''' "resultbuffer", which stores the supplied buffer as is, and "handle".
    ''' </summary>
    Public Shared Sub Write_To_Dictionary(ByVal oid As ObjectId, ByVal dictionaryKey As String, ByVal infoType As String, ByVal dictionaryValue As Object)
        If (oid.IsNull) Then
            Throw New ArgumentNullException("Util.Write_To_Dictionary.oid")
        End If
        If (dictionaryKey Is Nothing) OrElse (dictionaryKey.Length = 0) Then
            Throw New ArgumentNullException("Util.Write_To_Dictionary.dictionaryKey")
        End If
        If (infoType Is Nothing) OrElse (infoType.Length = 0) Then
            Throw New ArgumentNullException("Util.Write_To_Dictionary.infoType")
        End If
        If (dictionaryValue Is Nothing) Then
            Throw New ArgumentNullException("Util.Write_To_Dictionary.dictionaryValue")
        End If

        Dim rb As New ResultBuffer()

        Select Case infoType

            Case "string"
                rb.Add(New TypedValue(CInt(DxfCode.Text), dictionaryValue))

            Case "integer"
                rb.Add(New TypedValue(CInt(DxfCode.Int32), dictionaryValue))

            Case "long"
                rb.Add(New TypedValue(CInt(DxfCode.Real), dictionaryValue))

            Case "double"
                rb.Add(New TypedValue(CInt(DxfCode.Real), dictionaryValue))

            ' The supplied buffer replaces the empty one created above, so dictionaryValue must
            ' actually be a ResultBuffer or the DirectCast throws before any transaction starts.
            Case "resultbuffer"
                rb = DirectCast(dictionaryValue, ResultBuffer)

            Case "handle"
                ' A handle tag is accepted only when the value is a Handle, so a handle is never
                ' stored under the Handle group code from a string or number.
                If TypeOf dictionaryValue Is Handle Then
                    rb.Add(New TypedValue(CInt(DxfCode.Handle), dictionaryValue))
                Else
                    Throw New ArgumentNullException("Util.Write_To_Dictionary.infoType_handle")
                End If

            Case Else
                Throw New ArgumentNullException("Util.Write_To_Dictionary.infoType")

        End Select

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Using currTrans As Transaction = acCurDb.TransactionManager.StartTransaction

            Try

                ' The entity is opened for write because creating its extension dictionary changes
                ' the entity itself.
                Dim acEnt As Entity = DirectCast(currTrans.GetObject(oid, OpenMode.ForWrite, False), Entity)

                CELayer.IsLocked(acEnt.Layer)

                Dim dict2 As DBDictionary
                Dim rec2 As Xrecord

                ' Any Runtime.Exception from creating the extension dictionary is ignored; whether
                ' the dictionary was created now or already existed, the next step opens it
                ' through ExtensionDictionary.
                Try
                    acEnt.CreateExtensionDictionary()
                Catch ex As Runtime.Exception

                End Try

                ' Opened for write because the Xrecord may be added to it with SetAt below.
                dict2 = DirectCast(currTrans.GetObject(acEnt.ExtensionDictionary, OpenMode.ForWrite, False), DBDictionary)

                Try
                    rec2 = DirectCast(currTrans.GetObject(dict2.GetAt(dictionaryKey), OpenMode.ForWrite, False), Xrecord)
                    rec2.Data = rb
                Catch ex As Runtime.Exception
                    rec2 = New Xrecord()
                    rec2.Data = rb
                    dict2.SetAt(dictionaryKey, rec2)
                    currTrans.AddNewlyCreatedDBObject(rec2, True)
                End Try

                currTrans.Commit()

            Catch ex As Runtime.Exception
                currTrans.Abort()
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Entity counterpart of the ResultBuffer overload: the given buffer becomes the whole Data of
    ''' the record at dictionaryKey in the entity's extension dictionary, and the record is created
    ''' if absent.
    ''' </summary>
    Public Shared Sub Write_To_Dictionary(ByVal oid As ObjectId, ByVal dictionaryKey As String, ByVal dataValue As ResultBuffer)
        If (oid.IsNull) Then
            Throw New ArgumentNullException("Util.Write_To_Dictionary.oid")
        End If
        If (dictionaryKey Is Nothing) OrElse (dictionaryKey.Length = 0) Then
            Throw New ArgumentNullException("Util.Write_To_Dictionary.dictionaryKey")
        End If
        If (dataValue Is Nothing) Then
            Throw New ArgumentNullException("Util.Write_To_Dictionary.dataValue")
        End If

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Using currTrans As Transaction = acCurDb.TransactionManager.StartTransaction
            Try
                Dim acEnt As Entity = DirectCast(currTrans.GetObject(oid, OpenMode.ForWrite, False), Entity)

                CELayer.IsLocked(acEnt.Layer)

                Dim dict2 As DBDictionary
                Dim rec2 As Xrecord
                Try
                    acEnt.CreateExtensionDictionary()
                Catch ex As Runtime.Exception

                End Try

                dict2 = DirectCast(currTrans.GetObject(acEnt.ExtensionDictionary, OpenMode.ForWrite, False), DBDictionary)

                Try
                    rec2 = CType(currTrans.GetObject(dict2.GetAt(dictionaryKey), OpenMode.ForWrite, False), Xrecord)
                    rec2.Data = dataValue
                Catch ex As Runtime.Exception
                    rec2 = New Xrecord()
                    rec2.Data = dataValue
                    dict2.SetAt(dictionaryKey, rec2)
                    currTrans.AddNewlyCreatedDBObject(rec2, True)
                End Try

                currTrans.Commit()

            Catch ex As Runtime.Exception
                currTrans.Abort()
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Flattens a whole NOD subdictionary into name/value pairs: each Xrecord key receives one
    ''' string per TypedValue it holds. Because NameValueCollection.Add appends to an existing name,
    ''' a record holding 3 and "x" reads back as "3,x" through nvc(key). A missing dictionary is
    ''' logged and yields an empty collection.
    ''' </summary>
    Public Shared Function Read_NameValueCollection_From_Dictionary(ByVal dictionaryName As String) As NameValueCollection

        Dim nvc As NameValueCollection = New NameValueCollection()

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Using currTrans As Transaction = acCurDb.TransactionManager.StartTransaction
            Try

                Dim dictCMEDctnry As DBDictionary = DirectCast(currTrans.GetObject(acCurDb.NamedObjectsDictionaryId, OpenMode.ForRead, False), DBDictionary)
                Dim dict2 As DBDictionary = DirectCast(currTrans.GetObject(dictCMEDctnry.GetAt(dictionaryName), OpenMode.ForRead, False), DBDictionary)
                Dim rec2 As Xrecord
                Dim kvp As DictionaryEntry

                For Each de As DBDictionaryEntry In dict2
                    kvp = de
                    Dim key As String = kvp.Key.ToString()

                    rec2 = DirectCast(currTrans.GetObject(dict2.GetAt(key), OpenMode.ForRead, False), Xrecord)

                    ' A record without data still appears, with an empty string, so callers can
                    ' tell that a key exists even when nothing is stored in it.
                    If rec2.Data Is Nothing Then
                        nvc.Add(key, "")
                    Else
                        For i As Integer = 0 To UBound(rec2.Data.AsArray)
                            Dim value As String = rec2.Data.AsArray()(i).Value.ToString
                            nvc.Add(key, value)
                        Next
                    End If
                Next
                ' Only read access was used, so committing changes nothing in the drawing; it
                ' simply ends the transaction normally.
                currTrans.Commit()

            Catch ex As Runtime.Exception
                ' Entries gathered before the failure stay in nvc, so a failure part way through
                ' the loop can return a partial collection rather than an empty one.
                currTrans.Abort()
                DebugProc.ddebug(1, "Util.Read_From_Dictionary", ex)
            End Try
        End Using

        Return nvc

    End Function

    ''' <summary>
    ''' Returns each Xrecord's ResultBuffer from the named NOD subdictionary as an item of a VB
    ''' Collection, keyed by the entry name, so a caller can fetch one with lc(key). An item is
    ''' Nothing when its record has no data.
    ''' </summary>
    Public Shared Function Read_ArrayList_From_Dictionary(ByVal dictionaryName As String) As Collection

        Dim lc As New Collection

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Using currTrans As Transaction = acCurDb.TransactionManager.StartTransaction
            Try

                Dim dictCMEDctnry As DBDictionary = DirectCast(currTrans.GetObject(acCurDb.NamedObjectsDictionaryId, OpenMode.ForRead, False), DBDictionary)
                Dim dict2 As DBDictionary = DirectCast(currTrans.GetObject(dictCMEDctnry.GetAt(dictionaryName), OpenMode.ForRead, False), DBDictionary)
                Dim rec2 As Xrecord
                Dim kvp As DictionaryEntry

                For Each de As DBDictionaryEntry In dict2
                    kvp = de
                    Dim key As String = kvp.Key.ToString()
                    rec2 = DirectCast(currTrans.GetObject(dict2.GetAt(key), OpenMode.ForRead, False), Xrecord)

                    lc.Add(rec2.Data, key)

                Next
                currTrans.Commit()

            Catch ex As Runtime.Exception
                currTrans.Abort()
                DebugProc.ddebug(1, "Util.Read_From_Dictionary", ex)
            End Try
        End Using

        Return lc

    End Function

    ''' <summary>
    ''' Collects the records in an entity's extension dictionary whose names start with
    ''' dictionaryKey, using an ordinal and therefore case-sensitive match: the prefix "PT_" picks
    ''' "PT_1" and "PT_2" but not "pt_3". Each matching buffer is keyed by its full entry name.
    ''' </summary>
    Public Shared Function Read_ArrayList_From_Dictionary(ByVal oid As ObjectId, ByVal dictionaryKey As String) As Collection

        If (oid.IsNull) Then
            Throw New ArgumentNullException(NameOf(oid))
        End If

        If (dictionaryKey Is Nothing) OrElse (dictionaryKey.Length = 0) Then
            Throw New ArgumentNullException(NameOf(dictionaryKey))
        End If

        Dim lc As New Collection

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Using currTrans As Transaction = acCurDb.TransactionManager.StartTransaction
            Try

                ' Opened only for reading, since this method changes neither the entity nor its
                ' dictionary.
                Dim acEnt As Entity = DirectCast(currTrans.GetObject(oid, OpenMode.ForRead, False), Entity)

                CELayer.IsLocked(acEnt.Layer)

                Dim dict2 As DBDictionary = DirectCast(currTrans.GetObject(acEnt.ExtensionDictionary, OpenMode.ForRead, False), DBDictionary)
                Dim rec2 As Xrecord
                Dim kvp As DictionaryEntry

                For Each de As DBDictionaryEntry In dict2
                    kvp = de
                    Dim key As String = kvp.Key.ToString()

                    If key.StartsWith(dictionaryKey, StringComparison.Ordinal) Then

                        rec2 = DirectCast(currTrans.GetObject(dict2.GetAt(key), OpenMode.ForRead, False), Xrecord)

                        lc.Add(rec2.Data, key)

                    End If
                Next
                currTrans.Commit()

            Catch ex As Runtime.Exception
                ' Any Runtime.Exception, including one caused by a missing extension dictionary,
                ' is logged, and whatever matches were collected before it are returned.
                currTrans.Abort()
                DebugProc.ddebug(1, "Util.Read_From_Dictionary:", ex)
            End Try

        End Using

        Return lc

    End Function

    ''' <summary>
    ''' NOD version of the prefix reader: only entries of the dictionaryName subdictionary whose
    ''' names begin with dictionaryKey (ordinal comparison) are returned, each keyed by its full
    ''' name.
    ''' </summary>
    Public Shared Function Read_ArrayList_From_Dictionary(ByVal dictionaryName As String, ByVal dictionaryKey As String) As Collection

        If (dictionaryKey Is Nothing) OrElse (dictionaryKey.Length = 0) Then
            Throw New ArgumentNullException(NameOf(dictionaryKey))
        End If


        Dim lc As New Collection

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Using currTrans As Transaction = acCurDb.TransactionManager.StartTransaction
            Try

                Dim dictCMEDctnry As DBDictionary = DirectCast(currTrans.GetObject(acCurDb.NamedObjectsDictionaryId, OpenMode.ForRead, False), DBDictionary)
                Dim dict2 As DBDictionary = DirectCast(currTrans.GetObject(dictCMEDctnry.GetAt(dictionaryName), OpenMode.ForRead, False), DBDictionary)
                Dim rec2 As Xrecord
                Dim kvp As DictionaryEntry

                For Each de As DBDictionaryEntry In dict2
                    kvp = de
                    Dim key As String = kvp.Key.ToString()
                    If key.StartsWith(dictionaryKey, StringComparison.Ordinal) Then
                        rec2 = DirectCast(currTrans.GetObject(dict2.GetAt(key), OpenMode.ForRead, False), Xrecord)

                        lc.Add(rec2.Data, key)

                    End If
                Next
                currTrans.Commit()

            Catch ex As Runtime.Exception
                currTrans.Abort()
                DebugProc.ddebug(1, "Util.Read_From_Dictionary:", ex)
            End Try
        End Using

        Return lc

    End Function

    ''' <summary>
    ''' Returns the complete ResultBuffer stored at dictionaryKey, or Nothing when the subdictionary
    ''' or key is missing or the record has no data. Callers therefore cannot tell "absent" from
    ''' "empty" through this result.
    ''' </summary>
    Public Shared Function Read_From_Dictionary(ByVal dictionaryName As String, ByVal dictionaryKey As String) As ResultBuffer

        If (dictionaryName Is Nothing) OrElse (dictionaryName.Length = 0) Then
            Throw New ArgumentNullException(NameOf(dictionaryName))
        End If

        If (dictionaryKey Is Nothing) OrElse (dictionaryKey.Length = 0) Then
            Throw New ArgumentNullException(NameOf(dictionaryKey))
        End If

        Dim rb As ResultBuffer

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Using currTrans As Transaction = acCurDb.TransactionManager.StartTransaction

            Try

                Dim dictCMEDctnry As DBDictionary = DirectCast(currTrans.GetObject(acCurDb.NamedObjectsDictionaryId, OpenMode.ForRead, False), DBDictionary)
                Dim GisDictionary As DBDictionary = DirectCast(currTrans.GetObject(dictCMEDctnry.GetAt(dictionaryName), OpenMode.ForRead, False), DBDictionary)
                Dim rec As Xrecord = CType(currTrans.GetObject(GisDictionary.GetAt(dictionaryKey), OpenMode.ForRead, False), Xrecord)
                rb = rec.Data

                ' Aborting here discards nothing, since the transaction only read; the Return
                ' inside the Using block still disposes the transaction.
                If rb Is Nothing Then
                    currTrans.Abort()
                    Return Nothing
                End If

                currTrans.Commit()

            Catch ex As Runtime.Exception
                currTrans.Abort()
                Return Nothing
            End Try
        End Using
        Return rb
    End Function

    ''' <summary>
    ''' Returns the first stored value rather than the buffer, which suits records written by the
    ''' typed overload that holds exactly one value; any later values are ignored.
    ''' </summary>
    Public Shared Function Read_From_Dictionary_Value(ByVal dictionaryName As String, ByVal dictionaryKey As String) As Object

        If (dictionaryName Is Nothing) OrElse (dictionaryName.Length = 0) Then
            Throw New ArgumentNullException(NameOf(dictionaryName))
        End If

        If (dictionaryKey Is Nothing) OrElse (dictionaryKey.Length = 0) Then
            Throw New ArgumentNullException(NameOf(dictionaryKey))
        End If

        Dim objRB As Object

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Using currTrans As Transaction = acCurDb.TransactionManager.StartTransaction

            Try

                Dim dictCMEDctnry As DBDictionary = DirectCast(currTrans.GetObject(acCurDb.NamedObjectsDictionaryId, OpenMode.ForRead, False), DBDictionary)
                Dim GisDictionary As DBDictionary = DirectCast(currTrans.GetObject(dictCMEDctnry.GetAt(dictionaryName), OpenMode.ForRead, False), DBDictionary)
                Dim rec As Xrecord = CType(currTrans.GetObject(GisDictionary.GetAt(dictionaryKey), OpenMode.ForRead, False), Xrecord)
                objRB = rec.Data

                If objRB Is Nothing Then
                    currTrans.Abort()
                    Return Nothing
                End If

                ' Only element 0 is used, so a record written from a multi-value buffer reads back
                ' as its first value alone.
                Dim tvs As TypedValue() = objRB.AsArray()

                If tvs.Length > 0 Then
                    objRB = tvs(0).Value
                End If

                currTrans.Commit()

            Catch ex As Runtime.Exception
                currTrans.Abort()
                Return Nothing
            End Try
        End Using
        Return objRB
    End Function

    ''' <summary>
    ''' A missing dictionary or key reads as 0. Otherwise CDbl converts the stored value: an Int32
    ''' of 5 gives 5.0 and a text value "2.5" gives 2.5, while text that is not numeric throws
    ''' InvalidCastException to the caller.
    ''' </summary>
    Public Shared Function Read_From_Dictionary_Value_Double(ByVal dictionaryName As String, ByVal dictionaryKey As String) As Double
        Dim objRB As Object = Read_From_Dictionary_Value(dictionaryName, dictionaryKey)
        If objRB Is Nothing Then
            Return 0
        Else
            Return CDbl(objRB)
        End If
    End Function

    ''' <summary>
    ''' A missing value reads as False. Otherwise CBool applies VB conversion rules: any nonzero
    ''' number is True, and text must be "True" or "False" or the conversion throws.
    ''' </summary>
    Public Shared Function Read_From_Dictionary_Value_Boolean(ByVal dictionaryName As String, ByVal dictionaryKey As String) As Boolean
        Dim objRB As Object = Read_From_Dictionary_Value(dictionaryName, dictionaryKey)
        If objRB Is Nothing Then
            Return False
        Else
            Return CBool(objRB)
        End If
    End Function

    ''' <summary>
    ''' A missing value reads as an empty string; anything else is converted with ToString, so a
    ''' stored double comes back in its default string form.
    ''' </summary>
    Public Shared Function Read_From_Dictionary_Value_String(ByVal dictionaryName As String, ByVal dictionaryKey As String) As String
        Dim objRB As Object = Read_From_Dictionary_Value(dictionaryName, dictionaryKey)
        If objRB Is Nothing Then
            Return ""
        Else
            Return objRB.ToString
        End If
    End Function

    ''' <summary>
    ''' Reads the first value of the record at dictionaryKey in the entity's extension dictionary,
    ''' using the given database's transaction manager rather than the working database. It returns
    ''' Nothing when the record is missing, empty or unreadable.
    ''' </summary>
    Public Shared Function Read_From_Dictionary(ByVal oid As ObjectId, ByVal dictionaryKey As String, ByVal db As Database) As Object

        If (oid.IsNull) Then
            Throw New ArgumentNullException(NameOf(oid))
        End If

        If (dictionaryKey Is Nothing) OrElse (dictionaryKey.Length = 0) Then
            Throw New ArgumentNullException(NameOf(dictionaryKey))
        End If

        Dim objRB As Object = Nothing

        Using currTrans As Transaction = db.TransactionManager.StartTransaction
            Try
                Dim acEnt As Entity = DirectCast(currTrans.GetObject(oid, OpenMode.ForRead, False), Entity)

                CELayer.IsLocked(acEnt.Layer)

                Dim dict2 As DBDictionary = DirectCast(currTrans.GetObject(acEnt.ExtensionDictionary, OpenMode.ForRead, False), DBDictionary)
                Dim rb As ResultBuffer = CType(currTrans.GetObject(dict2.GetAt(dictionaryKey), OpenMode.ForRead, False), Xrecord).Data
                If (rb IsNot Nothing) Then
                    Dim values As TypedValue() = rb.AsArray()
                    If values.Length > 0 Then
                        objRB = values(0).Value
                    End If
                End If
                currTrans.Commit()

            Catch ex As Runtime.Exception
                currTrans.Abort()
                DebugProc.ddebug(1, "Util.Read_From_Dictionary:", ex)
            End Try
        End Using

        Return objRB

    End Function

    ''' <summary>
    ''' Works inside the caller's transaction and never commits or aborts it, so it can be called
    ''' while the caller already holds ent open. A Runtime.Exception is logged and leads to Nothing.
    ''' </summary>
    Public Shared Function Read_From_Dictionary(ByVal ent As Entity, ByVal dictionaryKey As String, ByVal trans As Transaction) As Object

        If ent Is Nothing Then
            Throw New ArgumentNullException(NameOf(ent))
        End If

        If (dictionaryKey Is Nothing) OrElse (dictionaryKey.Length = 0) Then
            Throw New ArgumentNullException(NameOf(dictionaryKey))
        End If

        Dim objRB As Object = Nothing

        Try
            ' This log call runs on every read, not only on failure.
            DebugProc.ddebug(1, "Util.Read_From_Dictionary" + GetType(Entity).ToString)
            CELayer.IsLocked(ent.Layer)

            Dim dict2 As DBDictionary = DirectCast(trans.GetObject(ent.ExtensionDictionary, OpenMode.ForRead, False), DBDictionary)
            Dim rb As ResultBuffer = CType(trans.GetObject(dict2.GetAt(dictionaryKey), OpenMode.ForRead, False), Xrecord).Data
            If (rb IsNot Nothing) Then
                Dim values As TypedValue() = rb.AsArray()
                If values.Length > 0 Then
                    objRB = values(0).Value
                End If
            End If
        Catch ex As Runtime.Exception
            DebugProc.ddebug(1, "Util.Read_From_Dictionary:", ex)
        End Try

        Return objRB

    End Function

    ''' <summary>
    ''' Opens both entities for write in one transaction and delegates to the Entity overload, so
    ''' either all copied records are committed or, on a Runtime.Exception, none are.
    ''' </summary>
    Public Shared Sub Copy_Dictionary(ByVal oidSource As ObjectId, ByVal oidDestination As ObjectId)

        If (oidSource.IsNull) Then
            Throw New ArgumentNullException("Util.Copy_Dictionary.oidSource")
        End If

        If (oidDestination.IsNull) Then
            Throw New ArgumentNullException("Util.Copy_Dictionary.oidDestination")
        End If

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Using currTrans As Transaction = acCurDb.TransactionManager.StartTransaction
            Try

                Dim acEnt As Entity = DirectCast(currTrans.GetObject(oidSource, OpenMode.ForWrite, False), Entity)
                Dim acEntDest As Entity = DirectCast(currTrans.GetObject(oidDestination, OpenMode.ForWrite, False), Entity)

                Copy_Dictionary(acEnt, acEntDest, currTrans)

                currTrans.Commit()
            Catch ex As Runtime.Exception
                currTrans.Abort()
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Copies every Xrecord of the source's extension dictionary into the destination's, creating
    ''' the destination dictionary if needed. A destination key equal to a source key receives the
    ''' source data through SetAt, and other destination keys are not touched. entDestination must
    ''' be open for write in trans, as the ObjectId overload arranges.
    ''' </summary>
    Public Shared Sub Copy_Dictionary(entSource As Entity, entDestination As Entity, trans As Transaction)
        If (entSource Is Nothing) Then
            Throw New ArgumentNullException("Util.Copy_Dictionary.entSource")
        End If

        If (entDestination Is Nothing) Then
            Throw New ArgumentNullException("Util.Copy_Dictionary.entDestination")
        End If

        If (trans Is Nothing) Then
            Throw New ArgumentNullException("Util.Copy_Dictionary.trans")
        End If

        Dim xrecords As DBDictionary
        Dim sourceRecord As Xrecord

        Try
            ' A Runtime.Exception while opening the source's extension dictionary ends the method
            ' with no change, which is how an entity without that dictionary is passed over.
            xrecords = DirectCast(trans.GetObject(entSource.ExtensionDictionary(), OpenMode.ForWrite, False), DBDictionary)
        Catch ex As Runtime.Exception
            Exit Sub
        End Try

        ' An empty source dictionary is skipped entirely, so no extension dictionary is created on
        ' the destination just to stay empty.
        If xrecords.Count <> 0 Then

            CELayer.IsLocked(entDestination.Layer)

            Try
                entDestination.CreateExtensionDictionary()
            Catch ex As Runtime.Exception

            End Try

            Dim dictDest As DBDictionary = DirectCast(trans.GetObject(entDestination.ExtensionDictionary(), OpenMode.ForWrite, False), DBDictionary)
            Dim recDest As Xrecord
            Dim kvp As DBDictionaryEntry

            For Each de As DBDictionaryEntry In xrecords
                kvp = de
                Dim key As String = kvp.Key.ToString()

                sourceRecord = DirectCast(trans.GetObject(xrecords.GetAt(key), OpenMode.ForRead, False), Xrecord)

                ' Each destination entry is a new Xrecord with its own ObjectId holding the
                ' source's data, so later edits to one entity's record do not reach the other.
                recDest = New Xrecord
                recDest.Data = sourceRecord.Data

                dictDest.SetAt(key, recDest)
                trans.AddNewlyCreatedDBObject(recDest, True)

            Next
        End If
    End Sub

    ''' <summary>
    ''' Drops the key entry from a NOD subdictionary. When the subdictionary is missing the
    ''' transaction is aborted; when the key is missing, Remove throws and the method exits, and
    ''' disposing the uncommitted transaction discards it. In both cases the method returns quietly.
    ''' </summary>
    Public Shared Sub Remove_From_Dictionary(ByVal strDictionaryName As String, ByVal strDictionaryKey As String)

        If (strDictionaryName Is Nothing) OrElse (strDictionaryName.Length = 0) Then
            Throw New ArgumentNullException("Util.Remove_From_Dictionary.strDictionaryName")
        End If

        If (strDictionaryKey Is Nothing) OrElse (strDictionaryKey.Length = 0) Then
            Throw New ArgumentNullException("Util.Remove_From_Dictionary.strDictionaryKey")
        End If

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Using currTrans As Transaction = acCurDb.TransactionManager.StartTransaction
            Try

                Dim dictCMEDctnry As DBDictionary = DirectCast(currTrans.GetObject(acCurDb.NamedObjectsDictionaryId, OpenMode.ForWrite, False), DBDictionary)
                Dim GisDictionary As DBDictionary = Nothing

                Try
                    GisDictionary = DirectCast(currTrans.GetObject(dictCMEDctnry.GetAt(strDictionaryName), OpenMode.ForWrite, False), DBDictionary)
                Catch
                    currTrans.Abort()
                    Exit Sub
                End Try

                Try
                    GisDictionary.Remove(strDictionaryKey)
                Catch
                    Exit Sub
                End Try

                currTrans.Commit()

            Catch ex As Exception
                DebugProc.ddebug(1, "RemoveDict obj2: " + strDictionaryName + strDictionaryKey, ex)
                currTrans.Abort()
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Deletes a whole NOD subdictionary: each record is erased and removed first, then the
    ''' subdictionary is detached from the NOD and erased. A missing subdictionary returns silently,
    ''' and the check reuses the Remove_From_Dictionary parameter label.
    ''' </summary>
    Public Shared Sub Delete_A_Dictionary(ByVal strDictionaryName As String)

        If (strDictionaryName Is Nothing) OrElse (strDictionaryName.Length = 0) Then
            Throw New ArgumentNullException("Util.Remove_From_Dictionary.strDictionaryName")
        End If

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Using currTrans As Transaction = acCurDb.TransactionManager.StartTransaction

            Try
                Dim dictCMEDctnry As DBDictionary = DirectCast(currTrans.GetObject(acCurDb.NamedObjectsDictionaryId, OpenMode.ForWrite, False), DBDictionary)
                Dim GisDictionary As DBDictionary = Nothing

                Try
                    GisDictionary = DirectCast(currTrans.GetObject(dictCMEDctnry.GetAt(strDictionaryName), OpenMode.ForWrite, False), DBDictionary)
                Catch
                    currTrans.Abort()
                    Exit Sub
                End Try

                ' The entries are copied to a list first, so removing them does not change the
                ' collection being walked.
                For Each de As DBDictionaryEntry In GisDictionary.Cast(Of DBDictionaryEntry)().ToList()
                    Dim key As String = de.Key.ToString()
                    GisDictionary.GetAt(key)
                    ' Every entry is treated as an Xrecord; any other object type makes the
                    ' DirectCast throw, which the outer handler logs, aborting the transaction so
                    ' nothing is deleted.
                    Dim rec As Xrecord = DirectCast(currTrans.GetObject(GisDictionary.GetAt(key), OpenMode.ForWrite), Xrecord)
                    rec.Erase()
                    GisDictionary.Remove(key)
                Next

                ' The subdictionary is removed from its owner before being erased, so the NOD no
                ' longer lists a name pointing at an erased object.
                dictCMEDctnry.Remove(strDictionaryName)
                GisDictionary.Erase()

                currTrans.Commit()

            Catch ex As Exception
                DebugProc.ddebug(1, "RemoveDict obj2: " + strDictionaryName, ex)
                currTrans.Abort()
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Attaches a single string to an object as extended data under AppName, registering AppName in
    ''' the RegAppTable first when it is absent. Nothing here catches exceptions, so a failure
    ''' propagates to the caller and both transactions are discarded when disposed uncommitted.
    ''' </summary>
    Public Shared Sub WriteXData(ByVal MyOjbectID As ObjectId, ByVal AppName As String, ByVal MyData As String)

        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Using currTrans As Transaction = acDoc.TransactionManager.StartTransaction
            Dim glyphRefID As DBObject = currTrans.GetObject(MyOjbectID, OpenMode.ForWrite)

            Dim acCurDb As Database = acDoc.Database

            Dim resbuf As ResultBuffer

            ' The nested transaction commits the application registration before the XData below
            ' refers to it, since extended data must name a registered application.
            Using regAppTrans As Transaction = acDoc.TransactionManager.StartTransaction
                Dim regAppTblRcds As RegAppTable = DirectCast(regAppTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead, False), RegAppTable)

                If (Not regAppTblRcds.Has(AppName)) Then

                    regAppTblRcds.UpgradeOpen()
                    Dim regAppTblRcd As New RegAppTableRecord
                    regAppTblRcd.Name = AppName
                    regAppTblRcds.Add(regAppTblRcd)
                    regAppTrans.AddNewlyCreatedDBObject(regAppTblRcd, True)
                End If
                regAppTrans.Commit()
            End Using

            ' The buffer starts with the application name group and holds one ASCII string:
            ' AppName "APP" and MyData "abc" become (1001, "APP") then (1000, "abc").
            resbuf = New ResultBuffer(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), AppName),
                                          New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), MyData))

            ' Assigning XData under AppName replaces any earlier extended data stored under that
            ' same application name on this object.
            glyphRefID.XData = resbuf
            resbuf.Dispose()
            currTrans.Commit()
        End Using
    End Sub

End Class
