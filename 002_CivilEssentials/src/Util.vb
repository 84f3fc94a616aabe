' Static helpers for an AutoCAD and Civil 3D add-in: command-line and message-box output under one
' caption, Xrecord storage in named dictionaries under the drawing's named objects dictionary or
' in an entity's extension dictionary, XData writing, linetype loading, and reading areas and
' vertices from polylines, parcels and catchments. Most database helpers open their own
' transaction on the working database, commit on success and abort on an AutoCAD exception. For a
' missing dictionary, key or object the result is then no change, or a Nothing, zero or empty
' value, rather than an error. Overloads that take an Entity and a Transaction work inside the
' caller's transaction and leave committing to the caller. Writers create the named or extension
' dictionary on first use. The typed Read_From_Dictionary_Value_* readers all go through
' Read_From_Dictionary_Value, which yields the first value stored in the Xrecord.
Imports System.Collections.Specialized
Imports System.Globalization
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.Civil.ApplicationServices
''' <summary>
''' All members are Shared; the class keeps no state besides the caption constant.
''' </summary>
Public Class Util
    ''' <summary>
    ''' Caption passed to each message box helper below, so every dialog from the add-in carries the
    ''' same title.
    ''' </summary>
    Public Const ApplicationName As String = "Civil Essentials"
    ''' <summary>
    ''' Writes a message to the command line of the active document's editor.
    ''' </summary>
    Public Shared Sub Print_To_Command_Line(ByVal message As String)
        ' An empty message is rejected before any AutoCAD object is touched.
        If message.Length = 0 Then Throw New ArgumentException("Util.Print_To_Command_Line")
        ' AutoCAD exceptions raised while writing are swallowed, so a failed message never
        ' interrupts the calling command.
        Try
            Dim adoc As Autodesk.AutoCAD.ApplicationServices.Document = AcApp.DocumentManager.MdiActiveDocument
            Dim aed As Editor = adoc.Editor
            ' Prefixing a newline makes each message start on its own line instead of running on
            ' after the prompt; a message that already starts with one is left alone, so it never
            ' gets a blank line.
            If Not message.StartsWith(vbNewLine, StringComparison.Ordinal) Then message = vbNewLine + message
            aed.WriteMessage(message)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Error dialog (Hand icon) with a single OK button.
    ''' </summary>
    Public Shared Sub MessageBoxError(ByVal message As String)
        MessageBox.Show(message, ApplicationName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand)
    End Sub
    ''' <summary>
    ''' Information dialog (Asterisk icon) with a single OK button.
    ''' </summary>
    Public Shared Sub MessageBoxInfo(ByVal message As String)
        MessageBox.Show(message, ApplicationName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk)
    End Sub
    ''' <summary>
    ''' Warning dialog (Exclamation icon) with a single OK button.
    ''' </summary>
    Public Shared Sub MessageBoxExclamation(ByVal message As String)
        MessageBox.Show(message, ApplicationName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
    End Sub
    ''' <summary>
    ''' Asks a yes/no question; callers compare the result with DialogResult.Yes or DialogResult.No.
    ''' </summary>
    Public Shared Function MessageBoxQuestion(ByVal message As String) As DialogResult
        Return MessageBox.Show(message, ApplicationName, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question)
    End Function

    ''' <summary>
    ''' Shows the form through AutoCAD's own ShowModalDialog, so AutoCAD owns the form as a modal
    ''' child of its main window rather than as a free-standing window.
    ''' </summary>
    Public Shared Function ShowModalDialog(ByVal formToShow As Form) As DialogResult
        Return Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(formToShow)
    End Function

#Region "Xrecord manipulation"

    ''' <summary>
    ''' Stores one typed value as an Xrecord under dictionaryKey inside the named dictionary
    ''' dictionaryName, which lives in the drawing's named objects dictionary. The named dictionary
    ''' is created if it is missing, and an existing record under the key is overwritten.
    ''' </summary>
    Public Shared Sub Write_To_Dictionary(ByVal dictionaryName As String, ByVal dictionaryKey As String, ByVal infoType As String, ByVal dictionaryValue As Object)
        If dictionaryName Is Nothing OrElse dictionaryName.Length = 0 Then Throw New ArgumentNullException("dictionaryName")
        If dictionaryKey Is Nothing OrElse dictionaryKey.Length = 0 Then Throw New ArgumentNullException("dictionaryKey")
        If infoType Is Nothing OrElse infoType.Length = 0 Then Throw New ArgumentNullException("infoType")
        If dictionaryValue Is Nothing Then Throw New ArgumentNullException("dictionaryValue")

        Dim modifiedResbf As New ResultBuffer
        ' infoType picks the DXF group code: "string" becomes Text, "integer" Int32 and "double"
        ' Real. For example ("integer", 5) is stored as a single TypedValue(Int32, 5).
        Select Case infoType
            Case "string"
                modifiedResbf.Add(New TypedValue(CType(DxfCode.Text, Integer), dictionaryValue))
            Case "integer"
                modifiedResbf.Add(New TypedValue(CType(DxfCode.Int32, Integer), dictionaryValue))
            Case "double"
                modifiedResbf.Add(New TypedValue(CType(DxfCode.Real, Integer), dictionaryValue))
            ' Any other infoType throws here, before a transaction is opened, so nothing is
            ' written.
            Case Else
                Throw New ArgumentNullException("infoType")
        End Select

        'Get the current database
        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        ' Start a transaction
        Dim myT As Transaction = acCurDb.TransactionManager.StartTransaction

        Try

            ' The named objects dictionary is opened for write because a new named dictionary may
            ' have to be added to it.
            Dim acDatabTable As DBDictionary = myT.GetObject(acCurDb.NamedObjectsDictionaryId, OpenMode.ForWrite)
            Dim acReleaseDict As DBDictionary
            Dim acReleaseRec As Xrecord

            ' GetAt throws when the name is missing, so the catch is the path that creates the
            ' named dictionary.
            Try
                acReleaseDict = myT.GetObject(acDatabTable.GetAt(dictionaryName), OpenMode.ForWrite)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acDatabTable.UpgradeOpen()
                acReleaseDict = New DBDictionary
                ' SetAt must come before AddNewlyCreatedDBObject, because the new dictionary needs
                ' its owner and database before the transaction can take it.
                acDatabTable.SetAt(dictionaryName, acReleaseDict)
                myT.AddNewlyCreatedDBObject(acReleaseDict, True)
            End Try

            ' When the key already exists, the record's whole Data is replaced and nothing is
            ' appended. A missing key throws, and the catch adds a new Xrecord instead.
            Try
                acReleaseRec = myT.GetObject(acReleaseDict.GetAt(dictionaryKey), OpenMode.ForWrite)
                acReleaseRec.Data = modifiedResbf
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acReleaseRec = New Xrecord
                acReleaseRec.Data = modifiedResbf
                acReleaseDict.SetAt(dictionaryKey, acReleaseRec)
                myT.AddNewlyCreatedDBObject(acReleaseRec, True)
            End Try

            ' Save the new object to the database
            myT.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Only AutoCAD exceptions are caught, and the transaction is aborted without any
            ' message, so a failed write leaves the drawing unchanged and the caller is not told.
            myT.Abort()
        Finally
            myT.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Same as the typed overload, but stores a ready-made ResultBuffer, so a record can hold
    ''' several typed values at once.
    ''' </summary>
    Public Shared Sub Write_To_Dictionary(ByVal dictionaryName As String, ByVal dictionaryKey As String, ByVal dataValue As ResultBuffer)
        If dictionaryName Is Nothing OrElse dictionaryName.Length = 0 Then Throw New ArgumentNullException("dictionaryName")
        If dictionaryKey Is Nothing OrElse dictionaryKey.Length = 0 Then Throw New ArgumentNullException("dictionaryKey")
        If dataValue Is Nothing Then Throw New ArgumentNullException("dictionaryValue")

        'Get the current database
        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        ' Start a transaction
        Dim myT As Transaction = acCurDb.TransactionManager.StartTransaction

        Try

            Dim acDatabTable As DBDictionary = myT.GetObject(acCurDb.NamedObjectsDictionaryId, OpenMode.ForWrite)
            Dim acReleaseDict As DBDictionary
            Dim acReleaseRec As Xrecord

            Try
                acReleaseDict = myT.GetObject(acDatabTable.GetAt(dictionaryName), OpenMode.ForWrite)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acDatabTable.UpgradeOpen()
                acReleaseDict = New DBDictionary
                acDatabTable.SetAt(dictionaryName, acReleaseDict)
                myT.AddNewlyCreatedDBObject(acReleaseDict, True)
            End Try

            Try
                ' If the key holds an object that is not an Xrecord, TryCast yields Nothing and
                ' the next line throws. The System.Exception catch then puts a new Xrecord in that
                ' entry's place through SetAt.
                acReleaseRec = TryCast(myT.GetObject(acReleaseDict.GetAt(dictionaryKey), OpenMode.ForWrite), Xrecord)
                acReleaseRec.Data = dataValue
            Catch ex As System.Exception
                acReleaseRec = New Xrecord
                acReleaseRec.Data = dataValue
                acReleaseDict.SetAt(dictionaryKey, acReleaseRec)
                myT.AddNewlyCreatedDBObject(acReleaseRec, True)
            End Try


            ' Save the new object to the database
            myT.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myT.Abort()
        Finally
            myT.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Stores one value as an Xrecord in the entity's extension dictionary instead of a named
    ''' dictionary. It accepts more infoType choices than the named-dictionary overload.
    ''' </summary>
    Public Shared Sub Write_To_Dictionary(ByVal oid As ObjectId, ByVal dictionaryKey As String, ByVal infoType As String, ByVal dictionaryValue As Object)
        If oid.IsNull Then Throw New ArgumentNullException("Util.Write_To_Dictionary.oid")
        If dictionaryKey Is Nothing OrElse dictionaryKey.Length = 0 Then Throw New ArgumentNullException("Util.Write_To_Dictionary.dictionaryKey")
        If infoType Is Nothing OrElse infoType.Length = 0 Then Throw New ArgumentNullException("Util.Write_To_Dictionary.infoType")
        If dictionaryValue Is Nothing Then Throw New ArgumentNullException("Util.Write_To_Dictionary.dictionaryValue")

        Dim modifiedResbf As New ResultBuffer

        Select Case infoType
            Case "string"
                modifiedResbf.Add(New TypedValue(CType(DxfCode.Text, Integer), dictionaryValue))
            Case "integer"
                modifiedResbf.Add(New TypedValue(CType(DxfCode.Int32, Integer), dictionaryValue))
            Case "long"
                modifiedResbf.Add(New TypedValue(CType(DxfCode.Real, Integer), dictionaryValue))
            Case "double"
                modifiedResbf.Add(New TypedValue(CType(DxfCode.Real, Integer), dictionaryValue))
            Case "resultbuffer"
                ' "resultbuffer" uses the caller's buffer as is, dropping the empty buffer created
                ' above. dictionaryValue must then be a ResultBuffer, or the cast throws before
                ' any transaction starts.
                modifiedResbf = CType(dictionaryValue, ResultBuffer)
            Case "handle"
                ' "handle" accepts only a Handle instance; anything else is rejected here, before
                ' the transaction opens.
                If TypeOf dictionaryValue Is Handle Then
                    modifiedResbf.Add(New TypedValue(CType(DxfCode.Handle, Integer), dictionaryValue))
                Else
                    Throw New ArgumentNullException("Util.Write_To_Dictionary.infoType_handle")
                End If
            Case Else
                Throw New ArgumentNullException("Util.Write_To_Dictionary.infoType")
        End Select

        'Get the current database
        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        ' Start a transaction
        Dim myT As Transaction = acCurDb.TransactionManager.StartTransaction

        Try

            ' The target is opened for write because an extension dictionary may have to be
            ' created on it.
            Dim OjTarget As Entity = CType(myT.GetObject(oid, OpenMode.ForWrite), Entity)
            Dim locked As Boolean = CELayer.IsLocked(OjTarget.Layer)

            ' Add the extension dictionary to the target object
            Try
                ' CreateExtensionDictionary throws when the entity already has one. The exception
                ' is ignored, so the existing dictionary is reused and the next line can always
                ' open it.
                OjTarget.CreateExtensionDictionary()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            End Try

            ' Get the extension dictionary
            Dim treatedDictionary As DBDictionary = myT.GetObject(OjTarget.ExtensionDictionary, OpenMode.ForWrite)
            Dim treatedXrecord As Xrecord

            ' Overwrites the Data of an existing record under the key. A missing key throws, and
            ' the catch adds a new Xrecord.
            Try
                treatedXrecord = CType(myT.GetObject(treatedDictionary.GetAt(dictionaryKey), OpenMode.ForWrite), Xrecord)
                treatedXrecord.Data = modifiedResbf
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                treatedXrecord = New Xrecord() With {.Data = modifiedResbf}
                treatedDictionary.SetAt(dictionaryKey, treatedXrecord)
                myT.AddNewlyCreatedDBObject(treatedXrecord, True)
            End Try

            ' Save the new object to the database
            myT.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myT.Abort()
        Finally
            myT.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' Buffer-taking form of the extension-dictionary writer. It follows the same steps: create or
    ''' reuse the dictionary, then replace or add the record.
    ''' </summary>
    Public Shared Sub Write_To_Dictionary(ByVal oid As ObjectId, ByVal dictionaryKey As String, ByVal dataValue As ResultBuffer)
        If oid.IsNull Then Throw New ArgumentNullException("Util.Write_To_Dictionary.oid")
        If dictionaryKey Is Nothing OrElse dictionaryKey.Length = 0 Then Throw New ArgumentNullException("Util.Write_To_Dictionary.dictionaryKey")
        If dataValue Is Nothing Then Throw New ArgumentNullException("Util.Write_To_Dictionary.dataValue")

        'Get the current database
        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        ' Start a transaction
        Dim myT As Transaction = acCurDb.TransactionManager.StartTransaction

        Try
            Dim OjTarget As Entity = CType(myT.GetObject(oid, OpenMode.ForWrite), Entity)
            Dim locked As Boolean = CELayer.IsLocked(OjTarget.Layer)

            ' Add the extension dictionary to the target object
            Try
                OjTarget.CreateExtensionDictionary()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            End Try

            ' Get the extension dictionary
            Dim treatedDictionary As DBDictionary = myT.GetObject(OjTarget.ExtensionDictionary, OpenMode.ForWrite)
            Dim treatedXrecord As Xrecord

            Try
                treatedXrecord = CType(myT.GetObject(treatedDictionary.GetAt(dictionaryKey), OpenMode.ForWrite), Xrecord)
                treatedXrecord.Data = dataValue
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                treatedXrecord = New Xrecord() With {.Data = dataValue}
                treatedDictionary.SetAt(dictionaryKey, treatedXrecord)
                myT.AddNewlyCreatedDBObject(treatedXrecord, True)
            End Try

            myT.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myT.Abort()
        Finally
            myT.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Reads every record of a named dictionary into a NameValueCollection keyed by record name. A
    ''' missing dictionary gives an empty collection, and the error is logged through DebugProc.
    ''' </summary>
    Public Shared Function Read_NameValueCollection_From_Dictionary(ByVal dictionaryName As String) As NameValueCollection
        Dim ncol As New NameValueCollection
        'Get the current database
        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase

        ' Start a transaction
        Dim myT As Transaction = acCurDb.TransactionManager.StartTransaction

        Try
            Dim acDatabTable As DBDictionary = myT.GetObject(acCurDb.NamedObjectsDictionaryId, OpenMode.ForRead)
            ' GetAt throws for a missing name; the outer catch then aborts and logs, and ncol is
            ' returned empty.
            Dim acReleaseDict As DBDictionary = myT.GetObject(acDatabTable.GetAt(dictionaryName), OpenMode.ForRead)

            For Each dictentry As DBDictionaryEntry In acReleaseDict

                Dim keyentstr = dictentry.Key.ToString()
                Dim acReleaseRec As Xrecord = myT.GetObject(acReleaseDict.GetAt(keyentstr), OpenMode.ForRead)
                Dim tempstr As String

                ' A record without data still shows up, as its key with an empty string.
                If acReleaseRec.Data Is Nothing Then
                    ncol.Add(keyentstr, "")
                Else
                    ' Each value in the record is added under the same key, and
                    ' NameValueCollection joins them with commas. A record holding "A" and 3
                    ' therefore reads back as ncol("key") = "A,3".
                    For i = 0 To UBound(acReleaseRec.Data.AsArray)
                        tempstr = acReleaseRec.Data.AsArray()(i).Value.ToString()
                        ncol.Add(keyentstr, tempstr)
                    Next
                End If

            Next

            ' Commit the transaction
            myT.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myT.Abort()
            DebugProc.ddebug(1, "Util.Read_From_Dictionary", ex)
        Finally
            myT.Dispose()
        End Try
        Return ncol
    End Function

    ''' <summary>
    ''' Returns the raw ResultBuffer of every record in a named dictionary, in a VB Collection keyed
    ''' by record name, so callers can fetch a record either by key or by position.
    ''' </summary>
    Public Shared Function Read_ArrayList_From_Dictionary(ByVal dictionaryName As String) As Collection
        Dim arrl As New Microsoft.VisualBasic.Collection
        'Get the current database
        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase

        ' Start a transaction
        Dim myT As Transaction = acCurDb.TransactionManager.StartTransaction

        Try
            Dim acDatabTable As DBDictionary = myT.GetObject(acCurDb.NamedObjectsDictionaryId, OpenMode.ForRead)
            Dim acReleaseDict As DBDictionary = myT.GetObject(acDatabTable.GetAt(dictionaryName), OpenMode.ForRead)

            For Each dictentry As DBDictionaryEntry In acReleaseDict

                Dim keyentstr = dictentry.Key.ToString()
                Dim acReleaseRec As Xrecord = myT.GetObject(acReleaseDict.GetAt(keyentstr), OpenMode.ForRead)

                ' Each record's Data goes in with its dictionary key as the Collection key, so
                ' callers can look a record up by name. A record with no data adds Nothing.
                arrl.Add(acReleaseRec.Data, keyentstr)
            Next

            ' Commit the transaction
            myT.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myT.Abort()
            DebugProc.ddebug(1, "Util.Read_From_Dictionary", ex)
        Finally
            myT.Dispose()
        End Try
        Return arrl
    End Function


    ''' <summary>
    ''' Collects the records of an entity's extension dictionary whose keys start with
    ''' dictionaryKey. If the entity has no extension dictionary, opening it fails, the error is
    ''' logged and the collection comes back empty.
    ''' </summary>
    Public Shared Function Read_ArrayList_From_Dictionary(ByVal oid As ObjectId, ByVal dictionaryKey As String) As Collection
        If oid.IsNull Then Throw New ArgumentNullException("oid")
        If dictionaryKey Is Nothing OrElse dictionaryKey.Length = 0 Then Throw New ArgumentNullException("dictionaryKey")

        Dim arrl As New Microsoft.VisualBasic.Collection

        'Get the current database
        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase

        ' Start a transaction
        Dim myT As Transaction = acCurDb.TransactionManager.StartTransaction

        Try

            Dim OjTarget As Entity = CType(myT.GetObject(oid, OpenMode.ForRead), Entity)
            Dim locked As Boolean = CELayer.IsLocked(OjTarget.Layer)

            ' Get the extension dictionary
            Dim treatedDictionary As DBDictionary = CType(myT.GetObject(OjTarget.ExtensionDictionary, OpenMode.ForRead), DBDictionary)

            For Each dictentry As DBDictionaryEntry In treatedDictionary

                Dim keyentstr = dictentry.Key.ToString()
                ' The prefix test is ordinal and case-sensitive: with dictionaryKey "PIPE", the
                ' keys "PIPE1" and "PIPE_A" match but "pipe1" does not.
                If keyentstr.StartsWith(dictionaryKey, StringComparison.Ordinal) Then
                    Dim treatedXrecord As Xrecord = CType(myT.GetObject(treatedDictionary.GetAt(keyentstr), OpenMode.ForRead), Xrecord)
                    arrl.Add(treatedXrecord.Data, keyentstr)
                End If

            Next

            ' Commit the transaction
            myT.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myT.Abort()
            DebugProc.ddebug(1, "Util.Read_From_Dictionary:", ex)
        Finally
            myT.Dispose()
        End Try
        Return arrl
    End Function

    ''' <summary>
    ''' Same prefix filter as the entity overload, applied to a named dictionary under the named
    ''' objects dictionary.
    ''' </summary>
    Public Shared Function Read_ArrayList_From_Dictionary(ByVal dictionaryName As String, ByVal dictionaryKey As String) As Collection
        If dictionaryKey Is Nothing OrElse dictionaryKey.Length = 0 Then Throw New ArgumentNullException("dictionaryKey")
        Dim arrl As New Microsoft.VisualBasic.Collection

        'Get the current database
        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase

        ' Start a transaction
        Dim myT As Transaction = acCurDb.TransactionManager.StartTransaction

        Try
            Dim acDatabTable As DBDictionary = myT.GetObject(acCurDb.NamedObjectsDictionaryId, OpenMode.ForRead)
            Dim acReleaseDict As DBDictionary = myT.GetObject(acDatabTable.GetAt(dictionaryName), OpenMode.ForRead)

            For Each dictentry As DBDictionaryEntry In acReleaseDict

                Dim keyentstr = dictentry.Key.ToString()
                ' Ordinal prefix match, so the whole dictionary is scanned once and only keys
                ' beginning with dictionaryKey are read.
                If keyentstr.StartsWith(dictionaryKey, StringComparison.Ordinal) Then
                    Dim acReleaseRec As Xrecord = myT.GetObject(acReleaseDict.GetAt(keyentstr), OpenMode.ForRead)
                    arrl.Add(acReleaseRec.Data, keyentstr)
                End If

            Next

            ' Commit the transaction
            myT.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myT.Abort()
            DebugProc.ddebug(1, "Util.Read_From_Dictionary:", ex)
        Finally
            myT.Dispose()
        End Try
        Return arrl
    End Function

    ''' <summary>
    ''' Returns the whole ResultBuffer stored under a key of a named dictionary. The result is
    ''' Nothing when the dictionary or key is missing or the record has no data.
    ''' </summary>
    Public Shared Function Read_From_Dictionary(ByVal dictionaryName As String, ByVal dictionaryKey As String) As ResultBuffer

        If dictionaryName Is Nothing OrElse dictionaryName.Length = 0 Then Throw New ArgumentNullException("dictionaryName")
        If dictionaryKey Is Nothing OrElse dictionaryKey.Length = 0 Then Throw New ArgumentNullException("dictionaryKey")

        'Get the current database
        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        ' Start a transaction
        Dim myT As Transaction = acCurDb.TransactionManager.StartTransaction
        Dim acDatabTable As DBDictionary = Nothing
        Try
            acDatabTable = myT.GetObject(acCurDb.NamedObjectsDictionaryId, OpenMode.ForRead)
            Dim acReleaseDict As DBDictionary = myT.GetObject(acDatabTable.GetAt(dictionaryName), OpenMode.ForRead)
            Dim acReleaseRec As Xrecord = myT.GetObject(acReleaseDict.GetAt(dictionaryKey), OpenMode.ForRead)
            Dim result As ResultBuffer = acReleaseRec.Data

            ' A record with no data counts as absent: the transaction is aborted and Nothing
            ' returned, the same result as a missing key.
            If result Is Nothing Then
                myT.Abort()
                Return Nothing
            End If

            myT.Commit()
            Return result
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myT.Abort()
            Return Nothing
        Finally
            myT.Dispose()
            acDatabTable.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns only the first TypedValue's Value from a named-dictionary record. This is the value
    ''' written by the single-value Write_To_Dictionary overload.
    ''' </summary>
    Public Shared Function Read_From_Dictionary_Value(ByVal dictionaryName As String, ByVal dictionaryKey As String) As Object

        If dictionaryName Is Nothing OrElse dictionaryName.Length = 0 Then Throw New ArgumentNullException("dictionaryName")
        If dictionaryKey Is Nothing OrElse dictionaryKey.Length = 0 Then Throw New ArgumentNullException("dictionaryKey")
        Dim returnResbufpt As Object
        'Get the current database
        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        ' Start a transaction
        Dim myT As Transaction = acCurDb.TransactionManager.StartTransaction
        Dim acDatabTable As DBDictionary = Nothing
        Try
            acDatabTable = myT.GetObject(acCurDb.NamedObjectsDictionaryId, OpenMode.ForRead)
            Dim acReleaseDict As DBDictionary = myT.GetObject(acDatabTable.GetAt(dictionaryName), OpenMode.ForRead)
            Dim acReleaseRec As Xrecord = myT.GetObject(acReleaseDict.GetAt(dictionaryKey), OpenMode.ForRead)
            returnResbufpt = acReleaseRec.Data

            ' No data means no value; the caller receives Nothing, just as for a missing
            ' dictionary or key.
            If returnResbufpt Is Nothing Then
                myT.Abort()
                Return Nothing
            End If

            Dim typedValueArray As TypedValue() = returnResbufpt.AsArray

            ' For a record holding (Real 2.5, Text "x") the result is 2.5. When the buffer has no
            ' entries, returnResbufpt still holds the buffer itself.
            If typedValueArray.Length > 0 Then returnResbufpt = typedValueArray(0).Value
            myT.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myT.Abort()

            Return Nothing
        Finally
            myT.Dispose()
            acDatabTable.Dispose()
        End Try
        Return returnResbufpt
    End Function

    ''' <summary>
    ''' Numeric wrapper: a missing entry reads as 0.
    ''' </summary>
    Public Shared Function Read_From_Dictionary_Value_Double(ByVal dictionaryName As String, ByVal dictionaryKey As String) As Double

        Dim returnResbufpt As Object
        returnResbufpt = Read_From_Dictionary_Value(dictionaryName, dictionaryKey)
        If returnResbufpt Is Nothing Then
            Return 0
        Else
            ' CType on an Object converts at run time, so a stored Real 2.5 gives 2.5 and a stored
            ' Int32 3 gives 3.0.
            Return CType(returnResbufpt, Double)
        End If
    End Function

    ''' <summary>
    ''' Boolean wrapper: a missing entry reads as False. A stored Int32 converts by VB rules, so 0
    ''' gives False and any other number gives True.
    ''' </summary>
    Public Shared Function Read_From_Dictionary_Value_Boolean(ByVal dictionaryName As String, ByVal dictionaryKey As String) As Boolean

        Dim returnResbufpt As Object
        returnResbufpt = Read_From_Dictionary_Value(dictionaryName, dictionaryKey)
        If returnResbufpt Is Nothing Then
            Return False
        Else
            Return CType(returnResbufpt, Boolean)
        End If
    End Function

    ''' <summary>
    ''' String wrapper: a missing entry reads as an empty string, and any other value is turned into
    ''' text with ToString.
    ''' </summary>
    Public Shared Function Read_From_Dictionary_Value_String(ByVal dictionaryName As String, ByVal dictionaryKey As String) As String

        Dim returnResbufpt As Object
        returnResbufpt = Read_From_Dictionary_Value(dictionaryName, dictionaryKey)
        If returnResbufpt Is Nothing Then
            Return ""
        Else
            Return returnResbufpt.ToString
        End If
    End Function

    ''' <summary>
    ''' Reads the first value of an extension-dictionary record from the database passed in, not the
    ''' working database, so it also works on a drawing that is not current. Any AutoCAD failure is
    ''' logged and Nothing returned.
    ''' </summary>
    Public Shared Function Read_From_Dictionary(ByVal oid As ObjectId, ByVal dictionaryKey As String, ByVal db As Database) As Object
        If oid.IsNull Then Throw New ArgumentNullException("oid")
        If dictionaryKey Is Nothing OrElse dictionaryKey.Length = 0 Then Throw New ArgumentNullException("dictionaryKey")
        Dim returnResbufpt As Object = Nothing

        ' Start a transaction
        Using myT As Transaction = db.TransactionManager.StartTransaction
            Try
                Dim OjTarget As Entity = CType(myT.GetObject(oid, OpenMode.ForRead), Entity)
                Dim locked As Boolean = CELayer.IsLocked(OjTarget.Layer)

                ' Get the extension dictionary
                Dim treatedDictionary As DBDictionary = CType(myT.GetObject(OjTarget.ExtensionDictionary, OpenMode.ForRead), DBDictionary)
                Dim treatedXrecord As Xrecord = CType(myT.GetObject(treatedDictionary.GetAt(dictionaryKey), OpenMode.ForRead), Xrecord)
                Dim result As ResultBuffer = treatedXrecord.Data
                If result IsNot Nothing Then
                    Dim typedValueArray = result.AsArray
                    ' Only the first TypedValue is returned; a record with no data, or with an
                    ' empty buffer, leaves the result as Nothing.
                    If typedValueArray.Length > 0 Then returnResbufpt = typedValueArray(0).Value
                End If
                myT.Commit()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                myT.Abort()
                DebugProc.ddebug(1, "Util.Read_From_Dictionary:", ex)

            End Try
        End Using

        Return returnResbufpt
    End Function

    ''' <summary>
    ''' Reads the first value of an extension-dictionary record inside the caller's transaction. It
    ''' neither commits nor aborts, and AutoCAD errors such as a missing dictionary or key are
    ''' logged and give Nothing.
    ''' </summary>
    Public Shared Function Read_From_Dictionary(ByVal ent As Entity, ByVal dictionaryKey As String, ByVal trans As Transaction) As Object
        If ent Is Nothing Then Throw New ArgumentNullException("ent")
        If dictionaryKey Is Nothing OrElse dictionaryKey.Length = 0 Then Throw New ArgumentNullException("dictionaryKey")
        Dim returnResbufpt As Object = Nothing

        Try
            ' Writes a trace line through DebugProc on every call, before the read starts.
            DebugProc.ddebug(1, "Util.Read_From_Dictionary" + GetType(Entity).ToString)

            Dim locked As Boolean = CELayer.IsLocked(ent.Layer)

            ' Get the extension dictionary
            Dim treatedDictionary As DBDictionary = CType(trans.GetObject(ent.ExtensionDictionary, OpenMode.ForRead), DBDictionary)
            Dim treatedXrecord As Xrecord = CType(trans.GetObject(treatedDictionary.GetAt(dictionaryKey), OpenMode.ForRead), Xrecord)
            Dim result As ResultBuffer = treatedXrecord.Data
            If result IsNot Nothing Then
                Dim typedValueArray = result.AsArray
                If typedValueArray.Length > 0 Then returnResbufpt = typedValueArray(0).Value
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            DebugProc.ddebug(1, "Util.Read_From_Dictionary:", ex)

        Finally

        End Try
        Return returnResbufpt
    End Function

    ''' <summary>
    ''' Copies the extension-dictionary records of one entity onto another, by ObjectId, in a
    ''' transaction of its own. The work itself is done by the Entity overload.
    ''' </summary>
    Public Shared Sub Copy_Dictionary(ByVal oidSource As ObjectId, ByVal oidDestination As ObjectId)
        'if you need to verify that Autocad actually completed the association correctly us ocd and ogd to see the extension dictionary on the objects in acad
        If oidSource.IsNull Then Throw New ArgumentNullException("Util.Copy_Dictionary.oidSource")
        If oidDestination.IsNull Then Throw New ArgumentNullException("Util.Copy_Dictionary.oidDestination")

        'Get the current database
        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        ' Start a transaction
        Dim myT As Transaction = acCurDb.TransactionManager.StartTransaction

        Try
            Dim entSource As Entity = CType(myT.GetObject(oidSource, OpenMode.ForWrite), Entity)
            ' The destination is opened for write because it may need a new extension dictionary
            ' and new records.
            Dim entDestination As Entity = CType(myT.GetObject(oidDestination, OpenMode.ForWrite), Entity)

            ' Failures inside the shared copy abort this whole transaction, so the destination
            ' gets either all copied records or none.
            Util.Copy_Dictionary(entSource, entDestination, myT)

            ' Save the new object to the database
            myT.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myT.Abort()
        Finally
            myT.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Copies each record of the source's extension dictionary into the destination's extension
    ''' dictionary within the caller's transaction. The caller is responsible for committing.
    ''' </summary>
    Public Shared Sub Copy_Dictionary(ByVal entSource As Entity, ByVal entDestination As Entity, ByVal trans As Transaction)

        If entSource Is Nothing Then Throw New ArgumentNullException("Util.Copy_Dictionary.entSource")
        If entDestination Is Nothing Then Throw New ArgumentNullException("Util.Copy_Dictionary.entDestination")
        If trans Is Nothing Then Throw New ArgumentNullException("Util.Copy_Dictionary.trans")

        Dim dictSource As DBDictionary
        ' If the source has no extension dictionary, opening its id throws, and the method returns
        ' without changing the destination.
        Try
            dictSource = CType(trans.GetObject(entSource.ExtensionDictionary, OpenMode.ForWrite), DBDictionary)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return
        End Try
        ' An empty source dictionary also returns early, so no extension dictionary is created on
        ' the destination for nothing.
        If dictSource.Count = 0 Then Return
        Dim locked As Boolean = CELayer.IsLocked(entDestination.Layer)

        Try
            ' Throws when the destination already has an extension dictionary; that exception is
            ' ignored so the existing one is reused and merged into.
            entDestination.CreateExtensionDictionary()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        Dim dictDestination As DBDictionary = CType(trans.GetObject(entDestination.ExtensionDictionary, OpenMode.ForWrite), DBDictionary)


        ' SetAt on a key the destination already has replaces that entry, so source records win
        ' over destination records with the same key.
        For Each dictentry As DBDictionaryEntry In dictSource
            Dim keyent = dictentry.Key.ToString
            Dim originalXrecord As Xrecord = CType(trans.GetObject(dictSource.GetAt(keyent), OpenMode.ForRead), Xrecord)
            Dim treatedXrecord As New Xrecord
            ' Each key gets a new Xrecord of its own with the source's Data, so the two entities
            ' never share a record object.
            treatedXrecord.Data = originalXrecord.Data
            ' Add the Xrecord to the extension dictionary
            dictDestination.SetAt(keyent, treatedXrecord)
            trans.AddNewlyCreatedDBObject(treatedXrecord, True)
        Next

    End Sub

    ''' <summary>
    ''' Deletes one key from a named dictionary. A missing dictionary or key is not an error; it
    ''' just leaves the drawing unchanged.
    ''' </summary>
    Public Shared Sub Remove_From_Dictionary(ByVal strDictionaryName As String, ByVal strDictionaryKey As String)
        If strDictionaryName Is Nothing OrElse strDictionaryName.Length = 0 Then Throw New ArgumentNullException("Util.Remove_From_Dictionary.strDictionaryName")
        If strDictionaryKey Is Nothing OrElse strDictionaryKey.Length = 0 Then Throw New ArgumentNullException("Util.Remove_From_Dictionary.strDictionaryKey")

        'Get the current database
        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        ' Start a transaction
        Dim myT As Transaction = acCurDb.TransactionManager.StartTransaction

        Try
            Dim acDatabTable As DBDictionary = myT.GetObject(acCurDb.NamedObjectsDictionaryId, OpenMode.ForWrite)
            Dim acReleaseDict As DBDictionary = Nothing
            ' A missing dictionary throws from GetAt; the transaction is aborted and the method
            ' returns quietly.
            Try
                acReleaseDict = myT.GetObject(acDatabTable.GetAt(strDictionaryName), OpenMode.ForWrite)
            Catch ex As System.Exception
                myT.Abort()
                Return
            End Try
            ' Removing a missing key throws. Returning here skips Commit, and the Finally disposes
            ' the uncommitted transaction, so nothing is changed.
            Try
                acReleaseDict.Remove(strDictionaryKey)
            Catch ex As System.Exception
                Return
            End Try

            ' Commit is reached only when the key was actually removed.
            myT.Commit()

        Catch ex As System.Exception
            DebugProc.ddebug(1, "RemoveDict obj2: " & strDictionaryName & strDictionaryKey, ex)
            myT.Abort()
        Finally
            myT.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Erases every record of a named dictionary and then the dictionary itself. A missing
    ''' dictionary is not an error: the method returns without changes.
    ''' </summary>
    Public Shared Sub Delete_A_Dictionary(ByVal strDictionaryName As String)
        If strDictionaryName Is Nothing OrElse strDictionaryName.Length = 0 Then Throw New ArgumentNullException("Util.Remove_From_Dictionary.strDictionaryName")

        'Get the current database
        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        ' Start a transaction
        Dim myT As Transaction = acCurDb.TransactionManager.StartTransaction

        Try
            Dim acDatabTable As DBDictionary = myT.GetObject(acCurDb.NamedObjectsDictionaryId, OpenMode.ForWrite)
            Dim acReleaseDict As DBDictionary = Nothing

            Try
                acReleaseDict = myT.GetObject(acDatabTable.GetAt(strDictionaryName), OpenMode.ForWrite)
            Catch ex As System.Exception
                myT.Abort()
                Return
            End Try
            ' The entries are copied into a list first, so records can be removed from the
            ' dictionary without changing the collection that is being enumerated.
            Dim entries As New System.Collections.Generic.List(Of DBDictionaryEntry)
            For Each dictentry As DBDictionaryEntry In acReleaseDict
                entries.Add(dictentry)
            Next
            For Each dictentry As DBDictionaryEntry In entries

                Dim keyentstr = dictentry.Key.ToString()
                Dim keyentoid As ObjectId = acReleaseDict.GetAt(keyentstr)
                Dim acReleaseRec As Xrecord = myT.GetObject(acReleaseDict.GetAt(keyentstr), OpenMode.ForWrite)
                ' Each record is erased and then its entry removed, so no orphaned Xrecord stays
                ' in the drawing.
                acReleaseRec.Erase()
                acReleaseDict.Remove(keyentstr)

            Next

            ' Once its records are gone, the dictionary is unlinked from the named objects
            ' dictionary and erased, as Remove only detaches it.
            acDatabTable.Remove(strDictionaryName)
            acReleaseDict.Erase()

            myT.Commit()

        Catch ex As System.Exception
            DebugProc.ddebug(1, "RemoveDict obj2: " & strDictionaryName, ex)
            myT.Abort()
        Finally
            myT.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Attaches one string of XData under AppName to an object in the active document, registering
    ''' AppName in the RegApp table first if needed.
    ''' </summary>
    Public Shared Sub WriteXData(ByVal MyOjbectID As ObjectId, ByVal AppName As String, ByVal MyData As String)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = AcApp.DocumentManager.MdiActiveDocument
        Using acTrans As Transaction = acDoc.TransactionManager.StartTransaction()
            Dim Obj As DBObject = acTrans.GetObject(MyOjbectID, OpenMode.ForWrite)
            Dim acCurDb As Database = acDoc.Database

            ' Check the application name and create it if not present
            Using acTransAction As Transaction = acDoc.TransactionManager.StartTransaction()
                ' Registration runs in a transaction nested inside the outer one; committing it
                ' makes the new application name visible to the outer transaction.
                Dim acRegAppTbl As RegAppTable = acTransAction.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead, False)

                ' AutoCAD only accepts XData whose application name is registered, so the record
                ' is added only when the table lacks it. The table is upgraded to write only in
                ' that case.
                If Not acRegAppTbl.Has(AppName) Then
                    acRegAppTbl.UpgradeOpen()
                    Dim acRegAppTblRec As New RegAppTableRecord()

                    acRegAppTblRec.Name = AppName
                    acRegAppTbl.Add(acRegAppTblRec)
                    acTransAction.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                End If

                acTransAction.Commit()
            End Using


            ' Create the XData and set it to the object
            Dim rb As New ResultBuffer(New TypedValue(1001, AppName), New TypedValue(1000, MyData))
            ' Group 1001 carries the application name and must come first; group 1000 carries the
            ' string. Assigning XData replaces any earlier XData of this application on the
            ' object.
            Obj.XData = rb
            ' The buffer is disposed as soon as it has been assigned, because the object keeps its
            ' own copy of the data.
            rb.Dispose()

            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Returns the ObjectId of a linetype, loading it from filenameLinetype when the drawing lacks
    ''' it. ObjectId.Null means the lookup or the load failed.
    ''' </summary>
    Public Shared Function isLinetypeExisted(ByVal LinetypeName As String, ByVal filenameLinetype As String) As ObjectId
        If LinetypeName Is Nothing OrElse LinetypeName.Length = 0 Then Throw New ArgumentNullException("Util.isLinetypeExisted.LinetypeName")

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Dim AcTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

        Dim Ltid As ObjectId = ObjectId.Null

        Try
            Dim AcLtypeT As LinetypeTable = CType(AcTrans.GetObject(acCurDb.LinetypeTableId, OpenMode.ForWrite, False), LinetypeTable)
            ' LoadLineTypeFile adds the definition to the drawing; the table then has the name,
            ' and the next line can read its id.
            If Not AcLtypeT.Has(LinetypeName) Then acCurDb.LoadLineTypeFile(LinetypeName, filenameLinetype)

            Ltid = AcLtypeT(LinetypeName)
            AcTrans.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception 'just assume the line type isnt there
            ' Any AutoCAD failure, such as a name missing from the file, is aborted and logged,
            ' and Ltid stays ObjectId.Null.
            AcTrans.Abort()
            DebugProc.ddebug(1, "Util.isLinetypeExisted:", ex)
        Finally
            AcTrans.Dispose()
        End Try

        Return Ltid

    End Function

    ''' <summary>
    ''' Resolves a hexadecimal handle string to an entity and returns its area. Along the way it
    ''' fills optionalValues with name, people, coefficient and people-per-hectare values that
    ''' depend on the entity type. For polylines it also returns, through infoBlkObjId, the block
    ''' linked in the entity's XData.
    ''' </summary>
    Public Shared Function GetAreaFromPlineHangle(ByVal plineHangle As String, ByRef infoBlkObjId As ObjectId, ByRef optionalValues As PipeImportExportOptionalValues, ByVal nextXDataCoeff As Object) As Double
        If plineHangle Is Nothing OrElse plineHangle.Length = 0 Then Throw New ArgumentNullException("Util.GetAreaFromPlineHangle.plineHangle")
        Dim area As Double = 0
        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase

        Dim AcTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
        Try
            ' The string is parsed as hexadecimal: "1A2F" gives Handle 6703. A string that is not
            ' hex makes Long.Parse throw a FormatException, and the AutoCAD catch below does not
            ' handle it.
            Dim objID As Handle = New Handle(Long.Parse(plineHangle, NumberStyles.HexNumber))
            Dim objetId As ObjectId = acCurDb.GetObjectId(False, objID, 0)
            ' A handle with no live object returns area 0 before anything is read.
            If objetId.IsNull Or objetId.IsErased Then
                AcTrans.Dispose()
                Return area
            End If
            Dim ent As Entity = AcTrans.GetObject(objetId, OpenMode.ForRead)

            Dim rb As ResultBuffer = ent.XData
            Dim foundldsXdata As Boolean = False
            Dim foundblkSwitch As Boolean = False

            If rb IsNot Nothing Then

                ' foundldsXdata is reset at every application-name entry. Only string entries
                ' after an "LDS" name, and before the next name, are read as block handles, and
                ' the last such handle wins.
                For Each rbItem As TypedValue In rb
                    If rbItem.TypeCode = DxfCode.ExtendedDataRegAppName Then
                        ' The application name is compared in upper case, so "lds" and "Lds" also
                        ' match.
                        foundldsXdata = (rbItem.Value.ToString.ToUpper = "LDS")
                    End If

                    If rbItem.TypeCode = DxfCode.ExtendedDataAsciiString And foundldsXdata Then

                        Dim objIDI As Handle = New Handle(Long.Parse(rbItem.Value, NumberStyles.HexNumber))
                        infoBlkObjId = acCurDb.GetObjectId(False, objIDI, 0)
                        foundblkSwitch = True
                    End If
                Next


                ' Only logs the missing block; the area is still worked out below.
                If Not (foundldsXdata) Or Not (foundblkSwitch) Then
                    DebugProc.ddebug(1, "Util.GetAreaFromPlineHangle:InsertBlockNotFound")
                End If


            End If

            ' Select Case True runs the first Case whose TypeOf test holds, which makes it a type
            ' switch.
            Select Case True
                Case TypeOf ent Is Polyline


                    Dim pl As Polyline = TryCast(ent, Polyline)
                    area = pl.Area
                    ' For polylines the coefficient comes from the caller's nextXDataCoeff; the
                    ' info block, when there is one, may override it below.
                    optionalValues.Coeff = Convert.ToDouble(nextXDataCoeff)
                Case TypeOf ent Is Polyline2d
                    Dim pl2d As Polyline2d = TryCast(ent, Polyline2d)
                    area = pl2d.Area
                    optionalValues.Coeff = Convert.ToDouble(nextXDataCoeff)
                Case TypeOf ent Is Autodesk.Civil.DatabaseServices.Parcel

                    Dim pc As Autodesk.Civil.DatabaseServices.Parcel = TryCast(ent, Autodesk.Civil.DatabaseServices.Parcel)
                    ' The parcel's COM object is needed because user-defined properties are read
                    ' through the interop API.
                    Dim aeparc As Autodesk.AECC.Interop.Land.AeccParcel = CType(ent.AcadObject, Autodesk.AECC.Interop.Land.AeccParcel)

                    area = pc.Area
                    optionalValues.AreaName = pc.Name
                    Dim strup As String
                    Dim udp As String = "People"
                    strup = GetParcelUDP(aeparc, udp)
                    ' A property that is missing or not numeric leaves the earlier value in
                    ' optionalValues untouched.
                    If IsNumeric(strup) Then optionalValues.People = Convert.ToDouble(strup)
                    udp = "Coef"
                    strup = GetParcelUDP(aeparc, udp)
                    If IsNumeric(strup) Then optionalValues.Coeff = Convert.ToDouble(strup)
                    udp = "PPHA"
                    strup = GetParcelUDP(aeparc, udp)
                    If IsNumeric(strup) Then optionalValues.Ppha = Convert.ToDouble(strup)
            End Select

            ' For polylines the info block found in this entity's XData, when there is one,
            ' overrides the values set above.
            If TypeOf ent Is Polyline Or TypeOf ent Is Polyline2d Then
                If foundblkSwitch Then
                    Dim blkref As BlockReference = infoBlkObjId.GetObject(OpenMode.ForRead)

                    ' Attributes are read from the linked block. A numeric PEOPLE value sets Coeff
                    ' to 0, so a count given as people wins unless CO-EF is also numeric.
                    optionalValues.AreaName = BlockExtensions.GetAttribute(blkref, "AREA#")
                    Dim strup As String = BlockExtensions.GetAttribute(blkref, "PEOPLE")
                    If IsNumeric(strup) Then
                        optionalValues.People = Convert.ToDouble(strup)
                        optionalValues.Coeff = 0
                    End If
                    strup = BlockExtensions.GetAttribute(blkref, "CO-EF")

                    If IsNumeric(strup) Then optionalValues.Coeff = Convert.ToDouble(strup)
                End If
                ' People per hectare is always cleared for polylines, whether or not an info block
                ' was found.
                optionalValues.Ppha = 0

            End If


            ' Catchments take their area and runoff coefficient from Civil 3D text expressions
            ' instead of geometry. Because this check follows the Select, it sets area itself.
            If TypeOf ent Is Autodesk.Civil.DatabaseServices.Catchment Then
                Dim DWGTST As CivilDocument = CivilApplication.ActiveDocument
                Dim cm As Autodesk.Civil.DatabaseServices.Catchment = TryCast(ent, Autodesk.Civil.DatabaseServices.Catchment)
                ' The metric or imperial area expression is chosen to match the drawing's units,
                ' so the returned number is in that drawing's area unit.
                If CivilDocumentExtensions.IsMetricDrawing(DWGTST) Then
                    area = Convert.ToDouble(CatchmentExtensions.GetTextOverrideValue(cm, "<[2D Area of Catchment(Usq_m|P8|RN|AP|GC|UN|Sn|OF)]>"))
                Else
                    area = Convert.ToDouble(CatchmentExtensions.GetTextOverrideValue(cm, "<[2D Area of Catchment(Usq_ft|P8|RN|AP|GC|UN|Sn|OF)]>"))
                End If

                optionalValues.AreaName = cm.Name
                optionalValues.Coeff = Convert.ToDouble(CatchmentExtensions.GetTextOverrideValue(cm, "<[Runoff Coefficient(P3|RN|AP|GC|UN|OF)]>"))

            End If

            ' Only read operations are done, so Commit just ends the transaction.
            AcTrans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            AcTrans.Abort()
            DebugProc.ddebug(1, "Util.isLinetypeExisted:", ex)

        Finally
            AcTrans.Dispose()
        End Try

        ' Area is 0 for unsupported entity types, for a missing or erased handle, and after any
        ' caught AutoCAD error.
        Return area
    End Function

    ''' <summary>
    ''' Reads a parcel's user-defined property as text. An empty string covers both a missing value
    ''' and any exception from the COM call.
    ''' </summary>
    Public Shared Function GetParcelUDP(ByRef parcel As Autodesk.AECC.Interop.Land.AeccParcel, ByRef udp As String) As String
        Dim retVal As Object

        Dim perbuildtext As String = ""
        Try

            ' Every exception is caught, including COM errors for an unknown property name, so
            ' callers only ever test the returned string.
            retVal = parcel.GetUserDefinedPropertyValue(udp)
            If retVal IsNot Nothing Then
                perbuildtext = retVal.ToString
            Else
                'was not able to determine person-per-building
                Return ""
            End If
        Catch
            'was not able to determine person-per-building
            Return ""
        End Try
        Return perbuildtext
    End Function

    ''' <summary>
    ''' Returns the XData of an entity, or a new empty buffer for a null id. An entity with no XData
    ''' yields Nothing.
    ''' </summary>
    Public Shared Function GetResultBufferFromObjId(ByVal objId As ObjectId) As ResultBuffer

        If objId <> ObjectId.Null Then

            Dim acCurDb As Database = HostApplicationServices.WorkingDatabase

            ' Start a transaction
            Using Tx As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' objId.GetObject uses the transaction started just above as the top transaction;
                ' returning inside the Using disposes that transaction after the read.
                Dim ent As Entity = CType(objId.GetObject(OpenMode.ForRead, False), Entity)
                Return ent.XData
            End Using

        End If
        Return New ResultBuffer
    End Function

    ''' <summary>
    ''' Flattens a polyline's vertices into one array of X, Y, Z triples, handling lightweight, 2D
    ''' and 3D polylines.
    ''' </summary>
    Public Shared Function GetVectexListFromPline(ByVal oidPline As ObjectId) As Double()
        If oidPline.IsNull Then Throw New ArgumentNullException("Util.GetVectexListFromPline.ObjectId")

        ' Preset to 12 zeros. This array is returned unchanged if an AutoCAD error happens before
        ' a ReDim.
        Dim vlist As Double() = New Double(11) {}

        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        ' Start a transaction
        Using myT As Transaction = acCurDb.TransactionManager.StartTransaction

            Try
                Dim ent As Entity = Nothing
                ent = CType(myT.GetObject(oidPline, OpenMode.ForRead), Entity)
                If TypeOf ent Is Polyline Then
                    Dim index As Integer

                    Dim pl As Polyline = TryCast(ent, Polyline)
                    ' Three slots per vertex: a 4-vertex polyline gives 12 elements, and the Y of
                    ' vertex 2 sits at 3*2+1 = 7.
                    ReDim vlist(pl.NumberOfVertices * 3 - 1) 'is zerobased is loop always starts at 0

                    For index = 0 To pl.NumberOfVertices - 1

                        vlist(3 * index) = pl.GetPoint3dAt(index).X
                        vlist(3 * index + 1) = pl.GetPoint3dAt(index).Y
                        vlist(3 * index + 2) = pl.GetPoint3dAt(index).Z

                    Next

                ElseIf TypeOf ent Is Polyline2d Then
                    Dim pl2d As Polyline2d = TryCast(ent, Polyline2d)

                    ' 2D and 3D polylines own their vertices as separate objects, so the points
                    ' are collected first and the array is sized once the count is known.
                    Dim pointsCol As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection
                    For Each iD As ObjectId In pl2d
                        Dim acPLVer As Entity = CType(myT.GetObject(iD, OpenMode.ForRead), Entity)

                        If TypeOf acPLVer Is Vertex2d Then
                            Dim accPLVer2d As Vertex2d = TryCast(acPLVer, Vertex2d)
                            Dim ap As Point3d = accPLVer2d.Position
                            pointsCol.Add(ap)
                        End If

                    Next
                    ' Only Vertex2d children are counted, so the array matches the collected
                    ' points exactly.
                    ReDim vlist(pointsCol.Count * 3 - 1)

                    Dim i As Integer = 0
                    For Each point As Object In pointsCol
                        vlist(3 * i) = point.X
                        vlist(3 * i + 1) = point.Y
                        vlist(3 * i + 2) = point.Z
                        i += 1
                    Next

                ElseIf TypeOf ent Is Polyline3d Then
                    Dim pl3d As Polyline3d = TryCast(ent, Polyline3d)

                    Dim pointsCol As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection
                    For Each iD As ObjectId In pl3d
                        Dim acPLVer As Entity = CType(myT.GetObject(iD, OpenMode.ForRead), Entity)

                        If TypeOf acPLVer Is PolylineVertex3d Then
                            Dim accPLVer3d As PolylineVertex3d = TryCast(acPLVer, PolylineVertex3d)
                            Dim ap As Point3d = accPLVer3d.Position
                            pointsCol.Add(ap)
                        End If

                    Next

                    ReDim vlist(pointsCol.Count * 3 - 1)

                    Dim i As Integer = 0
                    For Each point In pointsCol
                        vlist(3 * i) = point.X
                        vlist(3 * i + 1) = point.Y
                        vlist(3 * i + 2) = point.Z
                        i += 1
                    Next


                Else
                    ' Other entity types throw an ArgumentNullException. Being a System exception,
                    ' it is not caught by the AutoCAD catch, so it reaches the caller after the
                    ' Using disposes the transaction.
                    Throw New ArgumentNullException("Util.GetVectexListFromPline.ObjectId not correct polyline type")
                End If


                myT.Commit()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                myT.Abort()
                DebugProc.ddebug(1, "Util.GetVectexListFromPline:", ex)
            End Try
        End Using
        ' X, Y and Z of vertex i sit at 3*i, 3*i+1 and 3*i+2.
        Return vlist

    End Function

#End Region 'Xrecord manipulation

End Class
