' Shows, per object handle, how many entries the drawing's "ceReference" and "ceUpdate"
' dictionaries hold, and shows the reactor queue's state. The wired refresh button reads both
' dictionaries as name/value collections. It lists every handle from the update side, then adds
' handles found only on the reference side. Refresh_Click2 counts dictionary entries directly in
' two transactions and merges the counts per handle in a keyed collection. Status labels read the
' shared reactor queue and the list of documents with events, and the form clears a shared open
' flag when it closes.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Collections.Specialized

Public Class frmReactorProcess
    ''' <summary>
    ''' Clearing first keeps repeated refreshes from stacking duplicate rows.
    ''' </summary>
    Private Sub Refresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdRefreshObjectsWithRel.Click
        dgReference.Rows.Clear()

        Dim myUpdates As NameValueCollection = Read_NameValueCollection_From_Dictionary("ceUpdate")
        Dim myReferences As NameValueCollection = Read_NameValueCollection_From_Dictionary("ceReference")
        Dim myKey As String
        Dim myUpValues, myRefValues As String()

        ' Each handle in the update collection gets one row, with its reference count looked up
        ' under the same key. For example, 2 update values and 3 reference values give the row
        ' description, handle, 3, 2.
        For Each myKey In myUpdates.Keys
            myUpValues = myUpdates.GetValues(myKey)
            myRefValues = myReferences.GetValues(myKey)

            Dim description As String = HandleToReadableDescription(myKey)

            Dim myUpCount As Integer
            ' GetValues returns Nothing for a key with no values, so that case counts as zero;
            ' otherwise UBound plus one is the array length.
            If myUpValues Is Nothing Then : myUpCount = 0 : Else : myUpCount = UBound(myUpValues) + 1 : End If
            Dim myRefCount As Integer
            If myRefValues Is Nothing Then : myRefCount = 0 : Else : myRefCount = UBound(myRefValues) + 1 : End If
            dgReference.Rows.Add(description, myKey, myRefCount, myUpCount)
        Next
        ' This pass adds only handles that have no update values, so no handle is listed twice and
        ' these rows always show an update count of zero.
        For Each myKey In myReferences.Keys
            If myUpdates.GetValues(myKey) Is Nothing Then
                myUpValues = Nothing
                myRefValues = myReferences.GetValues(myKey)
                Dim description As String = HandleToReadableDescription(myKey)
                Dim myUpCount As Integer
                If myUpValues Is Nothing Then : myUpCount = 0 : Else : myUpCount = UBound(myUpValues) + 1 : End If
                Dim myRefCount As Integer
                If myRefValues Is Nothing Then : myRefCount = 0 : Else : myRefCount = UBound(myRefValues) + 1 : End If
                dgReference.Rows.Add(description, myKey, myRefCount, myUpCount)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Builds the same grid as Refresh_Click by enumerating the dictionary entries in two separate
    ''' read transactions, then refreshes the status labels.
    ''' </summary>
    Private Sub Refresh_Click2(ByVal sender As Object, ByVal e As EventArgs)
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim myMGDRelationships As New Collection
        Dim myNODRelationships As New ArrayList
        Dim tran As Transaction = db.TransactionManager.StartTransaction
        Try
            Dim myDCT As DBDictionary = tran.GetObject(db.NamedObjectsDictionaryId, OpenMode.ForRead, False)
            'handle stores in update dictionary, relationship object stored in reference dictionary,
            'they are linked using the common handle.
            Dim myUpdateDCT As DBDictionary = tran.GetObject(myDCT.GetAt("ceReference"), OpenMode.ForRead, False)
            Dim myEntity As DictionaryEntry
            Dim myHandleString As String
            ' Each entry's key is taken as the handle string, and the keyed Collection holds one
            ' RefElement per handle.
            For Each myDCTEntry As DBDictionaryEntry In myUpdateDCT
                Dim myElement = New RefElement
                myEntity = CType(myDCTEntry, DictionaryEntry)
                myHandleString = myEntity.Key.ToString
                myElement.Handle = myHandleString
                myElement.Ref = 1
                myElement.Upd = 0

                ' A repeated handle replaces its stored element with the incremented one under the
                ' same key, so the key always maps to the current counts.
                If Not myMGDRelationships.Contains(myHandleString) Then
                    myMGDRelationships.Add(myElement, myHandleString)

                Else
                    myElement = CType(myMGDRelationships(myHandleString), RefElement)
                    myElement.Ref += 1
                    myMGDRelationships.Remove(myHandleString)
                    myMGDRelationships.Add(myElement, myHandleString)
                End If

            Next
        Catch ex As Exception
            DebugProc.ddebug(1, "Util.Read_From_Dictionary", ex)
        Finally
            ' Commit and Dispose sit in Finally, so the transaction ends even when an exception
            ' has been logged.
            tran.Commit()
            tran.Dispose()
        End Try
        tran = db.TransactionManager.StartTransaction
        Try
            Dim myDCT As DBDictionary = tran.GetObject(db.NamedObjectsDictionaryId, OpenMode.ForRead, False)
            ' This pass adds to the same collection, so a handle seen once in each dictionary ends
            ' up with Ref 1 and Upd 1.
            Dim myUpdateDCT As DBDictionary = tran.GetObject(myDCT.GetAt("ceUpdate"), OpenMode.ForRead, False)
            Dim myEntity As DictionaryEntry
            Dim myHandleString As String
            For Each myDCTEntry As DBDictionaryEntry In myUpdateDCT
                Dim myElement = New RefElement
                myEntity = CType(myDCTEntry, DictionaryEntry)
                myHandleString = myEntity.Key.ToString
                myElement.Handle = myHandleString
                myElement.Ref = 0
                myElement.Upd = 1

                If Not myMGDRelationships.Contains(myHandleString) Then
                    myMGDRelationships.Add(myElement, myHandleString)

                Else
                    myElement = CType(myMGDRelationships(myHandleString), RefElement)
                    myElement.Upd += 1
                    myMGDRelationships.Remove(myHandleString)
                    myMGDRelationships.Add(myElement, myHandleString)
                End If

            Next

        Catch ex As Exception
            DebugProc.ddebug(1, "Util.Read_From_Dictionary", ex)
        Finally
            tran.Commit()
            tran.Dispose()
        End Try
        Try
            Dim tmp As New RefElement
            ' The Collection enumerates in insertion order, so handles first met in "ceReference"
            ' are listed before update-only handles.
            For Each item As RefElement In myMGDRelationships
                tmp = item

                dgReference.Rows.Add(HandleToReadableDescription(tmp.Handle), tmp.Handle, tmp.Ref, tmp.Upd)
            Next
        Catch
        End Try

        ' The Finally block above has already disposed the transaction, and the check keeps it
        ' from being disposed again.
        If Not tran.IsDisposed Then
            tran.Dispose()
        End If
        StatusLabels()
    End Sub

    Private Sub frmReactorProcess_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Clears the shared flag so other code can tell the form is no longer open.
        myfrmReactorProcessOpen = False
    End Sub

    Private Sub frmReactorProcess_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Sets the same flag as FormClosed, so the flag is already cleared while the form is still
        ' closing.
        myfrmReactorProcessOpen = False
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        treeProcessed.Nodes.Clear()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        StatusLabels()
    End Sub

    Private Sub StatusLabels()
        ' Shows the number of items currently waiting in the shared reactor queue.
        lblCount.Text = myReactorQueue.Count

        Dim myActive As String = AcadCOMApp.ActiveDocument.FullName
        ' The active document counts as loaded only when its full path is among the documents that
        ' have events attached.
        If DocumentsWithEvents.Contains(myActive) Then
            lblloaded.Text = "YES"
        Else
            lblloaded.Text = "NO"
        End If

        ' The suspend flags are shown inverted: a suspended add queue reads NO for tracking, and a
        ' suspended clear queue reads NO for processing.
        If myReactorQueue.SuspendAddQueue Then
            lblTrack.Text = "NO"
        Else
            lblTrack.Text = "YES"
        End If

        If myReactorQueue.SuspendClearQueue Then
            lblProcess.Text = "NO"
        Else
            lblProcess.Text = "YES"
        End If

    End Sub

    Private Sub frmReactorProcess_Load(sender As Object, e As EventArgs) Handles Me.Load
        StatusLabels()
    End Sub
End Class
