' Shared helpers for an AutoCAD and Civil 3D add-in. They write to the command line and show
' message boxes, and they keep Xrecord data either in named dictionaries under the named objects
' dictionary or in entity extension dictionaries, including copying and deleting that data. They
' also write xdata, load linetypes, and read areas and related values from polylines, parcels and
' catchments. Most database helpers open their own transaction on the working database or active
' document; a few take a Database or the caller's Transaction instead. Writers create a missing
' dictionary or record before storing data, and most readers swallow AutoCAD exceptions and return
' an empty collection, Nothing or a default. Option Compare Text makes every = and Select Case
' string test here case-insensitive.
Option Compare Text

Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.ApplicationServices

''' <summary>
''' Static helper class whose only state is the ApplicationName constant, which titles every message
''' box shown here.
''' </summary>
Public Class Util

    ''' <summary>
    ''' Name of all Civil Essentials Applications.
    ''' </summary>
    Public Const ApplicationName As String = "Civil Essentials"

#Region "MessageBox"
    ''' <summary>
    ''' Writes to the active document's editor. An empty string is rejected with ArgumentException
    ''' before any AutoCAD call is made.
    ''' </summary>
    Public Shared Sub Print_To_Command_Line(ByVal message As String)
        '-----User input-----
        If message.Length = 0 Then Throw New ArgumentException("Util.Print_To_Command_Line")

        ' Only Autodesk runtime exceptions are caught, and the message is then dropped without
        ' telling the caller.
        Try
            ' MdiActiveDocument is the drawing that has focus, so the output goes to whichever
            ' drawing is current at call time.
            Dim edActive As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor

            ' Puts each message on its own command-line line: "Done" becomes vbCrLf & "Done",
            ' while a message already starting with vbCrLf is written unchanged.
            If Not message.StartsWith(vbCrLf, StringComparison.Ordinal) Then message = vbCrLf & message

            edActive.WriteMessage(message)
        Catch earx As Autodesk.AutoCAD.Runtime.Exception
            '-----error handling------ no ed
        End Try
    End Sub

    Public Shared Sub MessageBoxError(ByVal message As String)
        ' Error icon with a single OK button, titled with ApplicationName.
        MessageBox.Show(message, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Public Shared Sub MessageBoxInfo(ByVal message As String)
        MessageBox.Show(message, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Public Shared Sub MessageBoxExclamation(ByVal message As String)
        MessageBox.Show(message, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    ''' <summary>
    ''' Only Yes and No buttons are offered, so the result is DialogResult.Yes or DialogResult.No.
    ''' </summary>
    Public Shared Function MessageBoxQuestion(ByVal message As String) As DialogResult
        Return MessageBox.Show(message, ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
    End Function

    ''' <summary>
    ''' Goes through AutoCAD's Application.ShowModalDialog instead of Form.ShowDialog, so the form
    ''' is modal to the AutoCAD main window; this method does not dispose the form.
    ''' </summary>
    Public Shared Function ShowModalDialog(ByVal formToShow As Form) As DialogResult
        Return Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(formToShow)
    End Function
#End Region

#Region "Dictionary And XData"
    ''' <summary>
    ''' Stores one scalar under dictionaryKey in a named dictionary of the named objects dictionary,
    ''' creating the dictionary and the Xrecord when absent and overwriting the record's data when
    ''' present. All four arguments are checked before the database is touched.
    ''' </summary>
    Public Shared Sub Write_To_Dictionary(ByVal dictionaryName As String, ByVal dictionaryKey As String, ByVal infoType As String, ByVal dictionaryValue As Object)
        If dictionaryName Is Nothing OrElse dictionaryName.Length = 0 Then Throw New ArgumentNullException("dictionaryName")
        If dictionaryKey Is Nothing OrElse dictionaryKey.Length = 0 Then Throw New ArgumentNullException("dictionaryKey")
        If infoType Is Nothing OrElse infoType.Length = 0 Then Throw New ArgumentNullException("infoType")
        If dictionaryValue Is Nothing Then Throw New ArgumentNullException("dictionaryValue")

        ' The buffer is built before any transaction starts, so an unknown infoType throws without
        ' opening anything.
        Dim rbValue As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer

        ' Because of Option Compare Text the labels match case-insensitively, so "Double" picks
        ' the double branch. For example ("Settings","Scale","double",2.5) stores one typed value
        ' with the code used for "double".
        Select Case infoType
            Case "string"
                rbValue.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1, dictionaryValue))
            Case "integer"
                rbValue.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(90, dictionaryValue))
            Case "double"
                rbValue.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(40, dictionaryValue))
            ' This overload accepts only "string", "integer" and "double"; anything else throws
            ' before a transaction exists.
            Case Else
                Throw New ArgumentNullException("infoType")
        End Select

        ' Always the working database, not a caller-supplied one.
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
        Dim trans As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
        Try
            'Open NOD to get the named items dictionary
            Dim nameDictionary As Autodesk.AutoCAD.DatabaseServices.DBDictionary = trans.GetObject(db.NamedObjectsDictionaryId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
            Dim coolDict As Autodesk.AutoCAD.DatabaseServices.DBDictionary

            ' DBDictionary.GetAt throws when the name is absent, so the catch branch is the path
            ' that creates the dictionary on a first write.
            Try    'if the ctEssentials dictionary doesn't exist 
                coolDict = trans.GetObject(nameDictionary.GetAt(dictionaryName), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                nameDictionary.UpgradeOpen() 'open it for write

                ' SetAt puts the new dictionary into the database through its parent; only after
                ' that can AddNewlyCreatedDBObject register it with the transaction.
                coolDict = New Autodesk.AutoCAD.DatabaseServices.DBDictionary()
                'Add the new objects to the dictionaries
                nameDictionary.SetAt(dictionaryName, coolDict)
                trans.AddNewlyCreatedDBObject(coolDict, True) 'this says add dictionary to the db, not to a dictionary
            End Try

            ' An existing key keeps its Xrecord and object id, and only its data is replaced; a
            ' missing key makes GetAt throw, and a new Xrecord is added under that key.
            Try ' find if the passed key already exists in the dictionary
                Dim myRecord As Autodesk.AutoCAD.DatabaseServices.Xrecord = trans.GetObject(coolDict.GetAt(dictionaryKey), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                myRecord.Data = rbValue
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Dim myRecord As New Autodesk.AutoCAD.DatabaseServices.Xrecord
                myRecord.Data = rbValue
                coolDict.SetAt(dictionaryKey, myRecord)
                trans.AddNewlyCreatedDBObject(myRecord, True)
            End Try

            ' Nothing is saved before this commit. An AutoCAD exception anywhere above aborts
            ' every change, including a newly created dictionary, and is not rethrown.
            trans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            trans.Abort()
        Finally
            trans.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the scalar overload, but the caller's ResultBuffer is stored as it is, so one
    ''' record can hold several typed values.
    ''' </summary>
    Public Shared Sub Write_To_Dictionary(ByVal dictionaryName As String, ByVal dictionaryKey As String, ByVal dataValue As Autodesk.AutoCAD.DatabaseServices.ResultBuffer)
        If dictionaryName Is Nothing OrElse dictionaryName.Length = 0 Then Throw New ArgumentNullException("dictionaryName")
        If dictionaryKey Is Nothing OrElse dictionaryKey.Length = 0 Then Throw New ArgumentNullException("dictionaryKey")
        If dataValue Is Nothing Then Throw New ArgumentNullException("dictionaryValue")

        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
        Dim trans As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
        Try
            'Open NOD to get the named items dictionary
            Dim nameDictionary As Autodesk.AutoCAD.DatabaseServices.DBDictionary = trans.GetObject(db.NamedObjectsDictionaryId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
            Dim coolDict As Autodesk.AutoCAD.DatabaseServices.DBDictionary

            Try    'if the ctEssentials dictionary doesn't exist 
                coolDict = trans.GetObject(nameDictionary.GetAt(dictionaryName), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                nameDictionary.UpgradeOpen() 'open it for write

                coolDict = New Autodesk.AutoCAD.DatabaseServices.DBDictionary()
                'Add the new objects to the dictionaries
                nameDictionary.SetAt(dictionaryName, coolDict)
                trans.AddNewlyCreatedDBObject(coolDict, True) 'this says add dictionary to the db, not to a dictionary
            End Try

            Try ' find if the passed key already exists in the dictionary
                ' TryCast yields Nothing when the key holds something other than an Xrecord.
                ' Assigning Data then throws NullReferenceException, which the broad catch below
                ' turns into a new Xrecord stored under the same key by SetAt.
                Dim myRecord As Autodesk.AutoCAD.DatabaseServices.Xrecord = TryCast(trans.GetObject(coolDict.GetAt(dictionaryKey), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.Xrecord)
                myRecord.Data = dataValue
            Catch ex As Exception
                Dim myRecord As New Autodesk.AutoCAD.DatabaseServices.Xrecord
                myRecord.Data = dataValue
                coolDict.SetAt(dictionaryKey, myRecord)
                trans.AddNewlyCreatedDBObject(myRecord, True)
            End Try

            trans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            trans.Abort()
        Finally
            trans.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Stores a value in the extension dictionary of the entity oid, creating the extension
    ''' dictionary and the Xrecord as needed. This overload accepts more infoType values than the
    ''' named-dictionary one.
    ''' </summary>
    Public Shared Sub Write_To_Dictionary(ByVal oid As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByVal dictionaryKey As String, ByVal infoType As String, ByVal dictionaryValue As Object)
        If oid.IsNull Then Throw New ArgumentNullException("Util.Write_To_Dictionary.oid")
        If dictionaryKey Is Nothing OrElse dictionaryKey.Length = 0 Then Throw New ArgumentNullException("Util.Write_To_Dictionary.dictionaryKey")
        If infoType Is Nothing OrElse infoType.Length = 0 Then Throw New ArgumentNullException("Util.Write_To_Dictionary.infoType")
        If dictionaryValue Is Nothing Then Throw New ArgumentNullException("Util.Write_To_Dictionary.dictionaryValue")

        Dim rbValue As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer

        Select Case infoType
            Case "string"
                rbValue.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1, dictionaryValue))
            Case "integer"
                rbValue.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(90, dictionaryValue))
            ' "long" is written with the same type code as "double".
            Case "long"
                rbValue.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(40, dictionaryValue))
            Case "double"
                rbValue.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(40, dictionaryValue))
            ' The caller's buffer replaces the empty one built above and is stored unchanged, so
            ' dictionaryValue must be a ResultBuffer here or the implicit conversion fails at run
            ' time.
            Case "resultbuffer"
                rbValue = dictionaryValue
            ' A "handle" value must already be a Handle instance; a hex string is rejected with
            ' ArgumentNullException.
            Case "handle"
                If TypeOf dictionaryValue Is Autodesk.AutoCAD.DatabaseServices.Handle Then
                    rbValue.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5, dictionaryValue))
                Else
                    Throw New ArgumentNullException("Util.Write_To_Dictionary.infoType_handle")
                End If
            Case Else
                Throw New ArgumentNullException("Util.Write_To_Dictionary.infoType")
        End Select

        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
        Dim trans As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
        Try
            ' Opened for write because CreateExtensionDictionary modifies the entity.
            Dim ent As Autodesk.AutoCAD.DatabaseServices.Entity = trans.GetObject(oid, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
            CELayer.IsLocked(ent.Layer)
            ' Any AutoCAD exception from CreateExtensionDictionary is ignored, and the method goes
            ' on with whatever extension dictionary the entity then has, new or existing.
            Try
                ent.CreateExtensionDictionary()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try
            Dim createdDict As Autodesk.AutoCAD.DatabaseServices.DBDictionary = trans.GetObject(ent.ExtensionDictionary, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

            ' Same replace-or-create logic as the named-dictionary overloads, applied to the
            ' entity's own dictionary.
            Try ' find if the passed key already exists in the dictionary
                Dim myRecord As Autodesk.AutoCAD.DatabaseServices.Xrecord = trans.GetObject(createdDict.GetAt(dictionaryKey), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                myRecord.Data = rbValue
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Dim myRecord As New Autodesk.AutoCAD.DatabaseServices.Xrecord
                myRecord.Data = rbValue
                createdDict.SetAt(dictionaryKey, myRecord)
                trans.AddNewlyCreatedDBObject(myRecord, True)
            End Try

            ' On an AutoCAD exception the whole write is aborted, including a just-created
            ' extension dictionary, and the caller is not told.
            trans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            trans.Abort()
        Finally
            trans.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' ResultBuffer variant of the entity overload; the buffer is stored with no type conversion.
    ''' </summary>
    Public Shared Sub Write_To_Dictionary(ByVal oid As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByVal dictionaryKey As String, ByVal dataValue As Autodesk.AutoCAD.DatabaseServices.ResultBuffer)
        If oid.IsNull Then Throw New ArgumentNullException("Util.Write_To_Dictionary.oid")
        If dictionaryKey Is Nothing OrElse dictionaryKey.Length = 0 Then Throw New ArgumentNullException("Util.Write_To_Dictionary.dictionaryKey")
        If dataValue Is Nothing Then Throw New ArgumentNullException("Util.Write_To_Dictionary.dataValue")

        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
        Dim trans As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
        Try
            Dim ent As Autodesk.AutoCAD.DatabaseServices.Entity = trans.GetObject(oid, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
            CELayer.IsLocked(ent.Layer)
            Try
                ent.CreateExtensionDictionary()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try

            Dim createdDict As Autodesk.AutoCAD.DatabaseServices.DBDictionary = trans.GetObject(ent.ExtensionDictionary, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

            ' An existing record keeps its object id; only the data it holds changes.
            Try ' find if the passed key already exists in the dictionary
                Dim myRecord As Autodesk.AutoCAD.DatabaseServices.Xrecord = trans.GetObject(createdDict.GetAt(dictionaryKey), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                myRecord.Data = dataValue
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Dim myRecord As New Autodesk.AutoCAD.DatabaseServices.Xrecord
                myRecord.Data = dataValue
                createdDict.SetAt(dictionaryKey, myRecord)
                trans.AddNewlyCreatedDBObject(myRecord, True)
            End Try

            trans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            trans.Abort()
        Finally
            trans.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Reads every Xrecord of one named dictionary into a NameValueCollection.
    ''' NameValueCollection.Add appends to an existing key, so a record with three typed values
    ''' becomes one key holding three values: GetValues returns them in order and Get joins them
    ''' with commas.
    ''' </summary>
    Public Shared Function Read_NameValueCollection_From_Dictionary(ByVal dictionaryName As String) As System.Collections.Specialized.NameValueCollection
        Dim ValueCollection As New System.Collections.Specialized.NameValueCollection

        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
        Dim trans As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
        Try
            'Open NOD to get the named items dictionary
            Dim nameDictionary As Autodesk.AutoCAD.DatabaseServices.DBDictionary = trans.GetObject(db.NamedObjectsDictionaryId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

            ' A missing dictionaryName makes GetAt throw, and the catch then returns the
            ' still-empty collection.
            Dim GardenDictionary As Autodesk.AutoCAD.DatabaseServices.DBDictionary = trans.GetObject(nameDictionary.GetAt(dictionaryName), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

            For Each entry As Autodesk.AutoCAD.DatabaseServices.DBDictionaryEntry In GardenDictionary
                ' The key is read through the DictionaryEntry conversion, and the record is then
                ' looked up again by that key.
                Dim key As String = CType(entry, DictionaryEntry).Key.ToString                               'get the key of all items in Garden
                Dim myRecord As Autodesk.AutoCAD.DatabaseServices.Xrecord = trans.GetObject(GardenDictionary.GetAt(key), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead) 'open to recieve the value
                ' A record without data still gets an entry with an empty string value, so the
                ' keys match the dictionary's keys.
                If myRecord.Data Is Nothing Then
                    ValueCollection.Add(key, "")
                Else
                    Dim dataValue As String
                    Dim i As Integer
                    ' UBound gives the last index, so a record with n typed values adds n values.
                    ' Each value goes through ToString, so numbers arrive as text formatted by the
                    ' current culture.
                    For i = 0 To UBound(myRecord.Data.AsArray)
                        dataValue = myRecord.Data.AsArray(i).Value.ToString
                        ValueCollection.Add(key, dataValue)
                    Next
                End If
            Next
            trans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Values gathered before the failure are still returned after the exception is passed
            ' to DebugProc.ddebug.
            trans.Abort()
            DebugProc.ddebug(1, "Util.Read_From_Dictionary", ex)
        Finally
            trans.Dispose()
        End Try
        Return ValueCollection
    End Function

    ''' <summary>
    ''' Returns a VB Collection of each record's ResultBuffer keyed by entry name, so callers can
    ''' fetch one record's data by name. Items are the Xrecord data objects and may be Nothing.
    ''' </summary>
    Public Shared Function Read_ArrayList_From_Dictionary(ByVal dictionaryName As String) As Collection
        Dim ValueCollection As New Collection

        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
        Dim trans As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
        Try
            'Open NOD to get the named items dictionary
            Dim nameDictionary As Autodesk.AutoCAD.DatabaseServices.DBDictionary = trans.GetObject(db.NamedObjectsDictionaryId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

            Dim GardenDictionary As Autodesk.AutoCAD.DatabaseServices.DBDictionary = trans.GetObject(nameDictionary.GetAt(dictionaryName), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

            For Each entry As Autodesk.AutoCAD.DatabaseServices.DBDictionaryEntry In GardenDictionary
                Dim key As String = CType(entry, DictionaryEntry).Key.ToString                               'get the key of all items in Garden
                Dim myRecord As Autodesk.AutoCAD.DatabaseServices.Xrecord = trans.GetObject(GardenDictionary.GetAt(key), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead) 'open to recieve the value

                ' Collection.Add takes the item first and the key second.
                ValueCollection.Add(myRecord.Data, key)

            Next
            trans.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            trans.Abort()
            DebugProc.ddebug(1, "Util.Read_From_Dictionary", ex)
        Finally
            trans.Dispose()
        End Try
        Return ValueCollection
    End Function

    ''' <summary>
    ''' Collects the data of every extension-dictionary record on oid whose key begins with
    ''' dictionaryKey. With keys "Pipe1", "PIPE_A" and "Pip", a dictionaryKey of "Pipe" returns the
    ''' first two, since Option Compare Text makes the prefix test case-insensitive.
    ''' </summary>
    Public Shared Function Read_ArrayList_From_Dictionary(ByVal oid As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByVal dictionaryKey As String) As Collection
        If oid.IsNull Then Throw New ArgumentNullException("oid")
        If dictionaryKey Is Nothing OrElse dictionaryKey.Length = 0 Then Throw New ArgumentNullException("dictionaryKey")

        Dim ValueCollection As New Collection
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
        Dim trans As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
        Try

            Dim ent As Autodesk.AutoCAD.DatabaseServices.Entity = trans.GetObject(oid, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            CELayer.IsLocked(ent.Layer)
            ' An entity without an extension dictionary has a null ExtensionDictionary id, so
            ' GetObject throws here. The error goes to DebugProc.ddebug and an empty collection is
            ' returned.
            Dim OurDictionary As Autodesk.AutoCAD.DatabaseServices.DBDictionary = trans.GetObject(ent.ExtensionDictionary, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)


            For Each entry As Autodesk.AutoCAD.DatabaseServices.DBDictionaryEntry In OurDictionary
                Dim key As String = CType(entry, DictionaryEntry).Key.ToString                               'get the key of all items in Garden
                ' The length test comes first, so Substring never asks for more characters than
                ' the key has.
                If key.Length >= dictionaryKey.Length AndAlso key.Substring(0, dictionaryKey.Length) = dictionaryKey Then
                    Dim myRecord As Autodesk.AutoCAD.DatabaseServices.Xrecord = trans.GetObject(OurDictionary.GetAt(key), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead) 'open to recieve the value

                    ValueCollection.Add(myRecord.Data, key)
                End If
            Next
            trans.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            trans.Abort()
            DebugProc.ddebug(1, "Util.Read_From_Dictionary:", ex)
        Finally
            trans.Dispose()
        End Try

        Return ValueCollection
    End Function

    ''' <summary>
    ''' Prefix-filtered variant that reads a named dictionary under the named objects dictionary
    ''' instead of an entity. An unknown dictionaryName ends in the catch, which returns an empty
    ''' result.
    ''' </summary>
    Public Shared Function Read_ArrayList_From_Dictionary(ByVal dictionaryName As String, ByVal dictionaryKey As String) As Collection
        If dictionaryKey Is Nothing OrElse dictionaryKey.Length = 0 Then Throw New ArgumentNullException("dictionaryKey")

        Dim ValueCollection As New Collection
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
        Dim trans As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
        Try
            'Open NOD to get the named items dictionary
            Dim nameDictionary As Autodesk.AutoCAD.DatabaseServices.DBDictionary = trans.GetObject(db.NamedObjectsDictionaryId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

            Dim cEssentialsDictionary As Autodesk.AutoCAD.DatabaseServices.DBDictionary = trans.GetObject(nameDictionary.GetAt(dictionaryName), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)


            For Each entry As Autodesk.AutoCAD.DatabaseServices.DBDictionaryEntry In cEssentialsDictionary
                Dim key As String = CType(entry, DictionaryEntry).Key.ToString                               'get the key of all items in Garden
                If key.Length >= dictionaryKey.Length AndAlso key.Substring(0, dictionaryKey.Length) = dictionaryKey Then
                    Dim myRecord As Autodesk.AutoCAD.DatabaseServices.Xrecord = trans.GetObject(cEssentialsDictionary.GetAt(key), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead) 'open to recieve the value

                    ValueCollection.Add(myRecord.Data, key)
                End If
            Next
            trans.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            trans.Abort()
            DebugProc.ddebug(1, "Util.Read_From_Dictionary:", ex)
        Finally
            trans.Dispose()
        End Try

        Return ValueCollection
    End Function

    ''' <summary>
    ''' Returns the whole ResultBuffer of one record. It returns Nothing when the dictionary or key
    ''' is missing or the record holds no data.
    ''' </summary>
    Public Shared Function Read_From_Dictionary(ByVal dictionaryName As String, ByVal dictionaryKey As String) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        If dictionaryName Is Nothing OrElse dictionaryName.Length = 0 Then Throw New ArgumentNullException("dictionaryName")
        If dictionaryKey Is Nothing OrElse dictionaryKey.Length = 0 Then Throw New ArgumentNullException("dictionaryKey")

        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
        Dim trans As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
        ' Declared outside the Try so the Finally block can reach it.
        Dim nameDictionary As Autodesk.AutoCAD.DatabaseServices.DBDictionary = Nothing
        Try
            'Open NOD to get the named items dictionary
            nameDictionary = trans.GetObject(db.NamedObjectsDictionaryId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

            Dim GardenDictionary As Autodesk.AutoCAD.DatabaseServices.DBDictionary = trans.GetObject(nameDictionary.GetAt(dictionaryName), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

            Dim myRecord As Autodesk.AutoCAD.DatabaseServices.Xrecord = trans.GetObject(GardenDictionary.GetAt(dictionaryKey), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)


            ' The function name serves as the return variable, so Exit Function returns whatever
            ' it holds at that point.
            Read_From_Dictionary = myRecord.Data
            ' A record without data aborts the transaction and returns Nothing; the Finally block
            ' still runs.
            If Read_From_Dictionary Is Nothing Then trans.Abort() : Exit Function

            trans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            trans.Abort()
            ' GetAt throws for a missing name or a missing key, so both cases end here with
            ' Nothing.
            Return Nothing
        Finally
            trans.Dispose()
            nameDictionary.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns the Value of the first typed value in one named-dictionary record, which suits
    ''' single-value records written by the scalar Write_To_Dictionary overload.
    ''' </summary>
    Public Shared Function Read_From_Dictionary_Value(ByVal dictionaryName As String, ByVal dictionaryKey As String) As Object
        If dictionaryName Is Nothing OrElse dictionaryName.Length = 0 Then Throw New ArgumentNullException("dictionaryName")
        If dictionaryKey Is Nothing OrElse dictionaryKey.Length = 0 Then Throw New ArgumentNullException("dictionaryKey")

        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
        Dim trans As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
        Dim nameDictionary As Autodesk.AutoCAD.DatabaseServices.DBDictionary = Nothing
        Try
            'Open NOD to get the named items dictionary
            nameDictionary = trans.GetObject(db.NamedObjectsDictionaryId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

            Dim GardenDictionary As Autodesk.AutoCAD.DatabaseServices.DBDictionary = trans.GetObject(nameDictionary.GetAt(dictionaryName), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

            Dim myRecord As Autodesk.AutoCAD.DatabaseServices.Xrecord = trans.GetObject(GardenDictionary.GetAt(dictionaryKey), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)


            Read_From_Dictionary_Value = myRecord.Data
            If Read_From_Dictionary_Value Is Nothing Then trans.Abort() : Exit Function

            ' AsArray gives the buffer's typed values as an array so the first one can be read by
            ' index.
            Dim tv As Autodesk.AutoCAD.DatabaseServices.TypedValue() = Read_From_Dictionary_Value.AsArray
            ' The earlier assignment is replaced only when the array is non-empty, so a record
            ' whose buffer has no typed values returns the ResultBuffer object itself.
            If tv.Length > 0 Then Read_From_Dictionary_Value = tv(0).Value

            trans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            trans.Abort()
            Return Nothing
        Finally
            trans.Dispose()
            nameDictionary.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' A missing dictionary, key or data gives 0. Otherwise CDbl converts the stored value, so a
    ''' stored string "12.5" becomes 12.5 under the current culture.
    ''' </summary>
    Public Shared Function Read_From_Dictionary_Value_Double(ByVal dictionaryName As String, ByVal dictionaryKey As String) As Double
        Dim value As Object = Read_From_Dictionary_Value(dictionaryName, dictionaryKey)
        If value Is Nothing Then Return 0
        Return CDbl(value)
    End Function

    ''' <summary>
    ''' A missing value gives False. CBool turns a stored integer 0 into False and any other integer
    ''' into True.
    ''' </summary>
    Public Shared Function Read_From_Dictionary_Value_Boolean(ByVal dictionaryName As String, ByVal dictionaryKey As String) As Boolean
        Dim value As Object = Read_From_Dictionary_Value(dictionaryName, dictionaryKey)
        If value Is Nothing Then Return False
        Return CBool(value)
    End Function

    ''' <summary>
    ''' A missing value gives an empty string; any other value is returned through ToString.
    ''' </summary>
    Public Shared Function Read_From_Dictionary_Value_String(ByVal dictionaryName As String, ByVal dictionaryKey As String) As String
        Dim value As Object = Read_From_Dictionary_Value(dictionaryName, dictionaryKey)
        If value Is Nothing Then Return ""
        Return value.ToString
    End Function

    ''' <summary>
    ''' Reads the first typed value of an entity's extension-dictionary record in the given database
    ''' instead of the working database. It returns Nothing when the record is empty or an AutoCAD
    ''' exception occurs, and passes that exception to DebugProc.ddebug.
    ''' </summary>
    Public Shared Function Read_From_Dictionary(ByVal oid As ObjectId, ByVal dictionaryKey As String, ByVal db As Database) As Object
        If oid.IsNull Then Throw New ArgumentNullException("oid")
        If dictionaryKey Is Nothing OrElse dictionaryKey.Length = 0 Then Throw New ArgumentNullException("dictionaryKey")
        Dim result As Object = Nothing

        Dim trans As Transaction = db.TransactionManager.StartTransaction
        Try

            Dim ent As Entity = trans.GetObject(oid, OpenMode.ForRead)
            CELayer.IsLocked(ent.Layer)
            Dim extDictionary As DBDictionary = trans.GetObject(ent.ExtensionDictionary, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            ' The record is cast to Xrecord to reach its Data; a missing key makes GetAt throw
            ' into the catch below.
            Dim rb As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = CType(trans.GetObject(extDictionary.GetAt(dictionaryKey), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Xrecord).Data
            If rb IsNot Nothing Then
                Dim tv As TypedValue() = rb.AsArray
                ' Only the first typed value is returned; any later values in the record are
                ' ignored.
                If tv.Length > 0 Then result = tv(0).Value
            End If
            trans.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            trans.Abort()
            DebugProc.ddebug(1, "Util.Read_From_Dictionary:", ex)
        Finally
            trans.Dispose()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Works inside a transaction the caller owns and neither commits, aborts nor disposes trans,
    ''' so the caller must keep it open for the duration. Returns Nothing when the key is absent or
    ''' the record is empty.
    ''' </summary>
    Public Shared Function Read_From_Dictionary(ByVal ent As Autodesk.AutoCAD.DatabaseServices.Entity, ByVal dictionaryKey As String, ByVal trans As Autodesk.AutoCAD.DatabaseServices.Transaction) As Object
        If ent Is Nothing Then Throw New ArgumentNullException("ent")
        If dictionaryKey Is Nothing OrElse dictionaryKey.Length = 0 Then Throw New ArgumentNullException("dictionaryKey")
        Read_From_Dictionary = Nothing
        Try
            ' Sends a trace message to DebugProc.ddebug on every call, before the lookup.
            DebugProc.ddebug(1, "Util.Read_From_Dictionary" & GetType(Autodesk.AutoCAD.DatabaseServices.Entity).ToString)

            CELayer.IsLocked(ent.Layer)
            Dim extDictionary As DBDictionary = trans.GetObject(ent.ExtensionDictionary, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            Dim rb As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = CType(trans.GetObject(extDictionary.GetAt(dictionaryKey), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Xrecord).Data
            If rb IsNot Nothing Then
                Dim tv As TypedValue() = rb.AsArray
                If tv.Length > 0 Then Read_From_Dictionary = tv(0).Value
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' The exception goes to DebugProc.ddebug and is swallowed, leaving the result as
            ' Nothing; the caller's transaction is left untouched.
            DebugProc.ddebug(1, "Util.Read_From_Dictionary:", ex)
        End Try
    End Function

    ''' <summary>
    ''' Opens both entities for write in its own transaction and hands the copy to the transaction
    ''' overload, committing only when no AutoCAD exception occurs.
    ''' </summary>
    Public Shared Sub Copy_Dictionary(ByVal oidSource As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByVal oidDestination As Autodesk.AutoCAD.DatabaseServices.ObjectId)
        If oidSource.IsNull Then Throw New ArgumentNullException("Util.Copy_Dictionary.oidSource")
        If oidDestination.IsNull Then Throw New ArgumentNullException("Util.Copy_Dictionary.oidDestination")

        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
        Dim trans As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
        Try
            Dim entSource As Autodesk.AutoCAD.DatabaseServices.Entity = trans.GetObject(oidSource, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
            Dim entDestination As Autodesk.AutoCAD.DatabaseServices.Entity = trans.GetObject(oidDestination, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

            Copy_Dictionary(entSource, entDestination, trans)

            trans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            trans.Abort()
        Finally
            trans.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Copies every Xrecord of the source's extension dictionary into the destination's extension
    ''' dictionary inside the caller's transaction. Destination keys that also exist in the source
    ''' are overwritten, destination keys the source lacks are kept, and committing is left to the
    ''' caller.
    ''' </summary>
    Public Shared Sub Copy_Dictionary(ByVal entSource As Autodesk.AutoCAD.DatabaseServices.Entity, ByVal entDestination As Autodesk.AutoCAD.DatabaseServices.Entity, ByVal trans As Autodesk.AutoCAD.DatabaseServices.Transaction)
        If entSource Is Nothing Then Throw New ArgumentNullException("Util.Copy_Dictionary.entSource")
        If entDestination Is Nothing Then Throw New ArgumentNullException("Util.Copy_Dictionary.entDestination")
        If trans Is Nothing Then Throw New ArgumentNullException("Util.Copy_Dictionary.trans")

        Dim dictionarySource As Autodesk.AutoCAD.DatabaseServices.DBDictionary
        ' An entity with no extension dictionary has a null id here, so GetObject throws and the
        ' method returns without touching the destination.
        Try
            dictionarySource = trans.GetObject(entSource.ExtensionDictionary, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Exit Sub
        End Try

        ' An empty source dictionary also leaves the destination untouched, and no extension
        ' dictionary is created for it.
        If dictionarySource.Count <> 0 Then
            CELayer.IsLocked(entDestination.Layer)
            ' Exceptions from CreateExtensionDictionary are ignored, so an existing destination
            ' dictionary is reused.
            Try
                entDestination.CreateExtensionDictionary()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            End Try
            Dim dictionaryDestination As Autodesk.AutoCAD.DatabaseServices.DBDictionary = trans.GetObject(entDestination.ExtensionDictionary, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

            For Each entry As Autodesk.AutoCAD.DatabaseServices.DBDictionaryEntry In dictionarySource
                Dim key As String = entry.Key.ToString
                Dim recordSource As Autodesk.AutoCAD.DatabaseServices.Xrecord = trans.GetObject(dictionarySource.GetAt(key), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                ' Each destination entry is a new Xrecord; the source records are only read and
                ' are not moved.
                Dim recordDestination As New Autodesk.AutoCAD.DatabaseServices.Xrecord
                recordDestination.Data = recordSource.Data
                ' SetAt replaces an entry already stored under the same key, which is why matching
                ' destination values are overwritten.
                dictionaryDestination.SetAt(key, recordDestination)
                trans.AddNewlyCreatedDBObject(recordDestination, True)
            Next

        End If

    End Sub

    ''' <summary>
    ''' Removes one key from a named dictionary of the named objects dictionary. A missing
    ''' dictionary or key ends the method without committing and without an error reaching the
    ''' caller.
    ''' </summary>
    Public Shared Sub Remove_From_Dictionary(ByVal strDictionaryName As String, ByVal strDictionaryKey As String)
        If strDictionaryName Is Nothing OrElse strDictionaryName.Length = 0 Then Throw New ArgumentNullException("Util.Remove_From_Dictionary.strDictionaryName")
        If strDictionaryKey Is Nothing OrElse strDictionaryKey.Length = 0 Then Throw New ArgumentNullException("Util.Remove_From_Dictionary.strDictionaryKey")

        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
        Dim trans As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
        Try
            'Open NOD to get the named items dictionary
            Dim nameDictionary As Autodesk.AutoCAD.DatabaseServices.DBDictionary = trans.GetObject(db.NamedObjectsDictionaryId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
            Dim GardenDictionary As Autodesk.AutoCAD.DatabaseServices.DBDictionary = Nothing

            Try
                GardenDictionary = trans.GetObject(nameDictionary.GetAt(strDictionaryName), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
            Catch
                ' The transaction is aborted here, and the Finally block still disposes it.
                trans.Abort() : Exit Sub
            End Try
            Try
                ' Remove throws for an absent key, and the method then leaves before Commit; the
                ' Finally block disposes the uncommitted transaction, which discards it. Only the
                ' entry is removed here, whereas Delete_A_Dictionary also erases each Xrecord.
                GardenDictionary.Remove(strDictionaryKey)
            Catch
                Exit Sub
            End Try
            trans.Commit()

        Catch ex As Exception
            DebugProc.ddebug(1, "RemoveDict obj2: " & strDictionaryName & strDictionaryKey, ex)
            trans.Abort()
        Finally
            trans.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' This deletes the Dictionary itself and all key/value pairs.
    ''' </summary>
    ''' <param name="strDictionaryName"></param>
    ''' <remarks></remarks>
    Public Shared Sub Delete_A_Dictionary(ByVal strDictionaryName As String)
        ' Each record is erased and its key removed before the dictionary itself is removed from
        ' the named objects dictionary and erased, all in one transaction.
        If strDictionaryName Is Nothing OrElse strDictionaryName.Length = 0 Then Throw New ArgumentNullException("Util.Remove_From_Dictionary.strDictionaryName")

        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
        Dim trans As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
        Try
            'Open NOD to get the named items dictionary
            Dim nameDictionary As Autodesk.AutoCAD.DatabaseServices.DBDictionary = trans.GetObject(db.NamedObjectsDictionaryId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
            Dim GardenDictionary As Autodesk.AutoCAD.DatabaseServices.DBDictionary = Nothing

            Try
                GardenDictionary = trans.GetObject(nameDictionary.GetAt(strDictionaryName), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
            Catch
                ' With no dictionary of that name there is nothing to delete, so the transaction
                ' is aborted.
                trans.Abort() : Exit Sub
            End Try

            ' Entries are copied to a list first because the loop below removes keys from
            ' GardenDictionary, which must not happen while that dictionary is being enumerated.
            Dim entries As New List(Of Autodesk.AutoCAD.DatabaseServices.DBDictionaryEntry)
            For Each entry As Autodesk.AutoCAD.DatabaseServices.DBDictionaryEntry In GardenDictionary
                entries.Add(entry)
            Next
            For Each entry As Autodesk.AutoCAD.DatabaseServices.DBDictionaryEntry In entries
                Dim key As String = CType(entry, DictionaryEntry).Key.ToString                               'get the key of all items in Garden
                GardenDictionary.GetAt(key)
                ' Each record is erased before its key is removed, so neither the object nor the
                ' entry survives the commit.
                CType(trans.GetObject(GardenDictionary.GetAt(key), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.Xrecord).Erase()
                GardenDictionary.Remove(key)
            Next
            ' The dictionary is detached from the named objects dictionary before being erased.
            nameDictionary.Remove(strDictionaryName)
            GardenDictionary.Erase()
            ' An entry that is not an Xrecord makes the CType above throw, and the abort in the
            ' catch then leaves the dictionary and every record as they were.
            trans.Commit()

        Catch ex As Exception
            DebugProc.ddebug(1, "RemoveDict obj2: " & strDictionaryName, ex)
            trans.Abort()
        Finally
            trans.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Replaces the object's xdata for AppName with a single string, first registering AppName in
    ''' the RegAppTable when needed. It uses the active document's transaction manager and database,
    ''' so MyOjbectID must belong to that document.
    ''' </summary>
    Public Shared Sub WriteXData(ByVal MyOjbectID As ObjectId, ByVal AppName As String, ByVal MyData As String)
        Dim AcadDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Using myTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = AcadDoc.TransactionManager.StartTransaction
            ' Opened as a DBObject, so any database object that can carry xdata may be passed, not
            ' only entities.
            Dim myEnt As Autodesk.AutoCAD.DatabaseServices.DBObject = myTrans.GetObject(MyOjbectID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
            Dim DB As Autodesk.AutoCAD.DatabaseServices.Database = AcadDoc.Database()

            ' A nested transaction commits the application registration before the xdata is
            ' assigned, because AutoCAD rejects xdata under an unregistered application name.
            Using rcTransaction As Autodesk.AutoCAD.DatabaseServices.Transaction = AcadDoc.TransactionManager.StartTransaction

                Dim appTable As Autodesk.AutoCAD.DatabaseServices.RegAppTable = rcTransaction.GetObject(DB.RegAppTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                ' Has is checked on the read-open table, and UpgradeOpen is called only when a new
                ' record must be added.
                If appTable.Has(AppName) = False Then
                    appTable.UpgradeOpen() 'open it for write

                    Dim appRecord As New Autodesk.AutoCAD.DatabaseServices.RegAppTableRecord
                    appRecord.Name = AppName

                    appTable.Add(appRecord)
                    ' Same order as for dictionaries above: the record joins its table first and
                    ' is registered with the transaction afterwards.
                    rcTransaction.AddNewlyCreatedDBObject(appRecord, True)

                End If

                rcTransaction.Commit()
            End Using

            ' The application-name item with code 1001 comes first and one item holding MyData
            ' follows, matching the xdata layout that GetAreaFromPlineHangle scans below.
            Dim MyDataBuffer As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer(New Autodesk.AutoCAD.DatabaseServices.TypedValue(1001, AppName), New Autodesk.AutoCAD.DatabaseServices.TypedValue(1000, MyData))

            ' Assigning XData replaces only the data held under AppName; xdata of other
            ' applications on the object stays.
            myEnt.XData = MyDataBuffer

            MyDataBuffer.Dispose()
            myTrans.Commit()
        End Using

    End Sub

#End Region

    ''' <summary>
    ''' Returns the ObjectId of LinetypeName in the working database, first loading it from
    ''' filenameLinetype when the linetype table lacks it. Returns ObjectId.Null when the load or
    ''' the lookup raises an AutoCAD exception.
    ''' </summary>
    Public Shared Function isLinetypeExisted(ByVal LinetypeName As String, ByVal filenameLinetype As String) As ObjectId
        'isLinetypeExisted is used to check whether the linetype is loaded to db or not
        If LinetypeName Is Nothing OrElse LinetypeName.Length = 0 Then Throw New ArgumentNullException("Util.isLinetypeExisted.LinetypeName")

        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
        Dim trans As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
        Dim oidLinetype As ObjectId = ObjectId.Null
        Try
            ' Opened for write, although the load itself is done by Database.LoadLineTypeFile.
            Dim lDtableId As Autodesk.AutoCAD.DatabaseServices.LinetypeTable = trans.GetObject(db.LinetypeTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
            If Not lDtableId.Has(LinetypeName) Then
                db.LoadLineTypeFile(LinetypeName, filenameLinetype)
            End If
            ' Read after a possible load, so a name the file does not define throws, in the load
            ' or here, and ObjectId.Null is returned.
            oidLinetype = lDtableId.Item(LinetypeName)
            trans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            trans.Abort()
            DebugProc.ddebug(1, "Util.isLinetypeExisted:", ex)
        Finally
            trans.Dispose()
        End Try
        Return oidLinetype
    End Function

    ''' <summary>
    ''' Get area in um from PL-HANDLE BMPPOLY or pipe network property HANDLENUM 
    ''' </summary>
    ''' <param name="plineHangle"></param>
    ''' <param name="infoBlkObjId"></param>
    ''' <param name="optionalValues"></param>
    ''' <param name="nextXDataCoeff"> This is the "Coeff" xdata from the previous pipe reading loop. </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetAreaFromPlineHangle(ByVal plineHangle As String, ByRef infoBlkObjId As ObjectId, ByRef optionalValues As PipeImportExportOptionalValues, ByVal nextXDataCoeff As Object) As Double
        'Purpose: Get area in um from PL-HANDLE BMPPOLY  
        'Note:Polyline2D must be closed
        'PL-HANDLE |Str| Object Handle in hexadecimal
        'BMPPOLY |Str| None, 1 or "Yes"

        'get area from xdata of C3D parcel or AutoCAD polyline
        If plineHangle Is Nothing OrElse plineHangle.Length = 0 Then Throw New ArgumentNullException("Util.GetAreaFromPlineHangle.plineHangle")
        ' Stays 0 for any entity type not handled below.
        Dim area As Double = 0

        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
        Dim trans As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
        Try
            ' The handle text is hexadecimal: "1A2B" parses to 6699, which GetObjectId resolves in
            ' the working database without creating a new id.
            Dim ObjHandleLine As Autodesk.AutoCAD.DatabaseServices.Handle = New Autodesk.AutoCAD.DatabaseServices.Handle(Long.Parse(plineHangle, System.Globalization.NumberStyles.HexNumber))
            Dim plineObjId As ObjectId = db.GetObjectId(False, ObjHandleLine, 0)
            ' A handle that resolves to a null or erased object makes the function return 0
            ' without reading anything.
            If plineObjId.IsNull Or plineObjId.IsErased Then trans.Dispose() : Exit Function

            Dim ent As Entity = trans.GetObject(plineObjId, OpenMode.ForRead)
            ' XData is Nothing for an object without xdata, and the scan below is then skipped.
            Dim rb As ResultBuffer = ent.XData
            'Read xdata to get area name
            Dim isThisAreaAdded As Boolean = False
            Dim linetypeFound As Boolean = False
            If rb IsNot Nothing Then
                ' Scans the xdata in order. A 1001 item turns isThisAreaAdded on only when its
                ' application name is "LDS" and off for any other application. Each 1000 item that
                ' follows an LDS marker is parsed as the hex handle of an info block, so the last
                ' such string wins.
                For Each tv As TypedValue In rb
                    If tv.TypeCode = 1001 Then 'application name
                        isThisAreaAdded = tv.Value.ToString.ToUpper = "LDS"
                    End If
                    If tv.TypeCode = 1000 And isThisAreaAdded Then
                        Dim strBlkHandle As Autodesk.AutoCAD.DatabaseServices.Handle = New Autodesk.AutoCAD.DatabaseServices.Handle(Long.Parse(CStr(tv.Value), System.Globalization.NumberStyles.HexNumber))
                        infoBlkObjId = db.GetObjectId(False, strBlkHandle, 0)
                        linetypeFound = True
                    End If
                Next
                ' Only a message to DebugProc.ddebug when no LDS block handle was found; the area
                ' is still computed.
                If Not isThisAreaAdded Or Not linetypeFound Then
                    DebugProc.ddebug(1, "Util.GetAreaFromPlineHangle:InsertBlockNotFound")
                End If
            End If

            ' For Polyline and Polyline2d entities the area comes from Curve.Area, and the
            ' coefficient starts as nextXDataCoeff, which the block attributes further down may
            ' override.
            If TypeOf ent Is Autodesk.AutoCAD.DatabaseServices.Polyline Then
                Dim pline As Autodesk.AutoCAD.DatabaseServices.Polyline = TryCast(ent, Autodesk.AutoCAD.DatabaseServices.Polyline)
                area = CType(pline, Autodesk.AutoCAD.DatabaseServices.Curve).Area
                optionalValues.Coeff = Convert.ToDouble(nextXDataCoeff)
            End If
            If TypeOf ent Is Autodesk.AutoCAD.DatabaseServices.Polyline2d Then
                Dim pline As Autodesk.AutoCAD.DatabaseServices.Polyline2d = TryCast(ent, Autodesk.AutoCAD.DatabaseServices.Polyline2d)
                area = CType(pline, Autodesk.AutoCAD.DatabaseServices.Curve).Area
                optionalValues.Coeff = Convert.ToDouble(nextXDataCoeff)
            End If
            ' For a Civil 3D parcel, the area and name come from the parcel itself. People, Coeff
            ' and Ppha are taken from its user-defined properties when those hold numeric text,
            ' and non-numeric or empty properties leave the earlier values in optionalValues.
            If TypeOf ent Is Autodesk.Civil.DatabaseServices.Parcel Then
                Dim parcel As Autodesk.Civil.DatabaseServices.Parcel = TryCast(ent, Autodesk.Civil.DatabaseServices.Parcel)
                ' The COM object is kept because GetParcelUDP reads user-defined properties
                ' through the interop API.
                Dim parcelOrg As Autodesk.AECC.Interop.Land.AeccParcel = ent.AcadObject
                area = CType(parcel, Autodesk.AutoCAD.DatabaseServices.Curve).Area
                optionalValues.AreaName = CType(parcel, Autodesk.Civil.DatabaseServices.Entity).Name
                Dim strValue As String
                'people from user define parcel UDP
                strValue = GetParcelUDP(parcelOrg, "People")
                If IsNumeric(strValue) Then
                    optionalValues.People = Convert.ToDouble(strValue)
                End If
                'coef from user define parcel UDP
                strValue = GetParcelUDP(parcelOrg, "Coef")
                If IsNumeric(strValue) Then
                    optionalValues.Coeff = Convert.ToDouble(strValue)
                End If

                'pressure pipe density from user define parcel UDP
                strValue = GetParcelUDP(parcelOrg, "PPHA")
                If IsNumeric(strValue) Then
                    optionalValues.Ppha = Convert.ToDouble(strValue)
                End If

            End If

            ' Block attributes apply only when an LDS info-block handle was found. A numeric
            ' PEOPLE resets Coeff to 0 before CO-EF is read, so PEOPLE "12" with CO-EF "abc" gives
            ' People 12 and Coeff 0. Ppha is set to 0 for every polyline.
            If TypeOf ent Is Autodesk.AutoCAD.DatabaseServices.Polyline Or TypeOf ent Is Autodesk.AutoCAD.DatabaseServices.Polyline2d Then
                Dim strValue As String
                Dim BlockObj As Autodesk.AutoCAD.DatabaseServices.BlockReference
                If linetypeFound Then
                    ' ObjectId.GetObject opens through the top transaction of the database, which
                    ' here is trans.
                    BlockObj = infoBlkObjId.GetObject(OpenMode.ForRead)
                    optionalValues.AreaName = BlockObj.GetAttribute("AREA#")
                    strValue = BlockObj.GetAttribute("PEOPLE")
                    If IsNumeric(strValue) Then
                        optionalValues.People = Convert.ToDouble(strValue)
                        optionalValues.Coeff = 0
                    End If
                    strValue = BlockObj.GetAttribute("CO-EF")
                    If IsNumeric(strValue) Then
                        optionalValues.Coeff = Convert.ToDouble(strValue)
                    End If
                End If
                optionalValues.Ppha = 0
            End If

            If TypeOf ent Is Autodesk.Civil.DatabaseServices.Catchment Then
                Dim db_Civil As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
                Dim cat As Autodesk.Civil.DatabaseServices.Catchment = TryCast(ent, Autodesk.Civil.DatabaseServices.Catchment)
                If db_Civil.IsMetricDrawing Then
                    area = Convert.ToDouble(cat.GetTextOverrideValue("<[2D Area of Catchment(Usq_m|P8|RN|AP|GC|UN|Sn|OF)]>"))
                Else
                    area = Convert.ToDouble(cat.GetTextOverrideValue("<[2D Area of Catchment(Usq_ft|P8|RN|AP|GC|UN|Sn|OF)]>"))
                End If
                optionalValues.AreaName = CType(cat, Autodesk.Civil.DatabaseServices.Entity).Name
                optionalValues.Coeff = Convert.ToDouble(cat.GetTextOverrideValue("<[Runoff Coefficient(P3|RN|AP|GC|UN|OF)]>"))
            End If

            trans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' The exception goes to DebugProc.ddebug, and whatever area was set before the
            ' failure, or 0, is still returned; optionalValues may already be partly updated.
            trans.Abort()
            DebugProc.ddebug(1, "Util.isLinetypeExisted:", ex)
        Finally
            trans.Dispose()
        End Try
        Return area
    End Function

    ''' <summary>
    ''' Return a String of the UDP assoc
    ''' String.Empty if not found or UDP is an empty string.
    ''' </summary>
    ''' <param name="parcel"></param>
    ''' <param name="udp"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetParcelUDP(ByRef parcel As Autodesk.AECC.Interop.Land.AeccParcel, ByRef udp As String) As String
        ' Any exception from the COM call yields an empty string, as does a property value of
        ' Nothing.
        Try
            Dim tempStr As Object = parcel.GetUserDefinedPropertyValue(udp)
            If tempStr IsNot Nothing Then Return tempStr.ToString Else Return ""
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Get the XData of an object.
    ''' </summary>
    ''' <param name="objId"></param>
    ''' <returns>ResultBuffer</returns>
    ''' <remarks></remarks>
    Public Shared Function GetResultBufferFromObjId(ByVal objId As ObjectId) As ResultBuffer
        ' A null id returns a new, empty ResultBuffer instead of Nothing.
        If objId <> ObjectId.Null Then
            ' The transaction only serves as the top transaction for ObjectId.GetObject. It ends
            ' with the Using block without a commit, which aborts it.
            Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
                ' The False argument keeps erased objects from being opened.
                Dim ent As Autodesk.AutoCAD.DatabaseServices.Entity = objId.GetObject(OpenMode.ForRead, False)
                ' XData is Nothing when the entity has none, and returning from inside Using still
                ' disposes the transaction.
                Return ent.XData
            End Using
        Else
            Return New ResultBuffer()
        End If
    End Function

End Class
