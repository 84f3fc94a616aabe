' Shows, for each object handle, how many entries are recorded under the "ceReference" and
' "ceUpdate" named dictionaries, and shows the state of the shared reactor queue. The refresh
' button reads both dictionaries as name-value collections and adds one grid row per handle: first
' every handle on the update side, then handles that appear only on the reference side. A second
' routine builds the same grid straight from the drawing's named objects dictionary in two read
' transactions, then refreshes the status labels. The status labels are refreshed on load and on
' demand, and both closing events clear the shared open flag.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Public Class frmReactorProcess

    ''' <summary>
    ''' Each grid row holds the description, the handle, the reference count and the update count,
    ''' where a count is the number of values stored under that key (UBound + 1). For example, a
    ''' handle with three update values and no reference values gives the row (description, handle,
    ''' 0, 3). Rows are cleared first so repeated clicks do not duplicate them.
    ''' </summary>
    Private Sub Refresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRefreshObjectsWithRel.Click
        dgReference.Rows.Clear()

        Dim PropertyName As String

        Dim dicUpd As System.Collections.Specialized.NameValueCollection
        dicUpd = Util.Read_NameValueCollection_From_Dictionary("ceUpdate")

        Dim dicRef As System.Collections.Specialized.NameValueCollection
        dicRef = Util.Read_NameValueCollection_From_Dictionary("ceReference")

        For Each PropertyName In dicUpd.Keys

            Dim valUpd As String() = dicUpd.GetValues(PropertyName)
            ' GetValues returns Nothing when the key is absent from the reference side, and the
            ' check below turns that into a count of 0.
            Dim valRef As String() = dicRef.GetValues(PropertyName)

            Dim readableDescription As String
            readableDescription = CivilEssentials.Global_Relationship.HandleToReadableDescription(PropertyName)
            Dim lenParents As Integer
            Dim lenRef As Integer

            If valUpd IsNot Nothing Then
                lenParents = UBound(valUpd) + 1
            Else
                lenParents = 0
            End If
            If valRef IsNot Nothing Then
                lenRef = UBound(valRef) + 1
            Else
                lenRef = 0
            End If
            dgReference.Rows.Add(readableDescription, PropertyName, lenRef, lenParents)

        Next

        'this code will grab any entities that are references but were not updates

        For Each PropertyName In dicRef.Keys
            ' Only handles missing from the update side are added here, so no handle gets two
            ' rows, and the update count in this pass is always 0.
            If dicUpd.GetValues(PropertyName) Is Nothing Then
                Dim valUpd As String() = Nothing
                Dim valRef As String() = dicRef.GetValues(PropertyName)

                Dim readableDescription As String
                readableDescription = CivilEssentials.Global_Relationship.HandleToReadableDescription(PropertyName)
                Dim lenParents As Integer
                Dim lenRef As Integer

                If valUpd IsNot Nothing Then
                    lenParents = UBound(valUpd) + 1
                Else
                    lenParents = 0
                End If
                If valRef IsNot Nothing Then
                    lenRef = UBound(valRef) + 1
                Else
                    lenRef = 0
                End If
                dgReference.Rows.Add(readableDescription, PropertyName, lenRef, lenParents)
            End If

        Next
    End Sub
    ''' <summary>
    ''' Counts are keyed by handle in a Collection: each entry under "ceReference" adds to Ref and
    ''' each entry under "ceUpdate" adds to Upd. A handle present in both dictionaries ends with a
    ''' single element holding both counts.
    ''' </summary>
    Private Sub Refresh_Click2(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim myHandleStatus As New Collection
        Dim lst As New ArrayList
        Dim myT As Transaction = db.TransactionManager.StartTransaction

        Dim openUpdNOD As DBDictionary
        Dim dgReachUp As DBDictionary

        Try
            openUpdNOD = myT.GetObject(db.NamedObjectsDictionaryId, OpenMode.ForRead, False)
            dgReachUp = myT.GetObject(openUpdNOD.GetAt("ceReference"), OpenMode.ForRead, False)
            'bound early because LARGE speed increase
            Dim SubEnt As DBDictionaryEntry
            For Each SubEnt In dgReachUp
                Dim myRefElement As New RefElement
                Dim myHandleXRecord As DictionaryEntry = SubEnt
                Dim myHandleString As String = myHandleXRecord.Key.ToString
                myRefElement.Handle = myHandleString
                myRefElement.Ref = 1
                myRefElement.Upd = 0
                If myHandleStatus.Contains(myHandleString) = False Then
                    myHandleStatus.Add(myRefElement, myHandleString)
                Else
                    ' The existing element is fetched, changed, then removed and re-added under
                    ' the same key, so the collection keeps the changed counts.
                    myRefElement = CType(myHandleStatus.Item(myHandleString), RefElement)
                    myRefElement.Ref = myRefElement.Ref + 1 'we can use this value to determine if its a child or a parent 
                    myHandleStatus.Remove(myHandleString)
                    myHandleStatus.Add(myRefElement, myHandleString)
                    'if it has refs then it's a parent
                End If
            Next
        Catch ex As Exception
            DebugProc.ddebug(1, "Util.Read_From_Dictionary", ex)
        Finally
            ' The commit runs in Finally, so the transaction ends even when the dictionary lookup
            ' fails. Nothing is opened for write, so committing changes nothing.
            myT.Commit()
            myT.Dispose()
        End Try

        myT = db.TransactionManager.StartTransaction
        Dim openRefNOD As DBDictionary
        Dim dgReachRef As DBDictionary

        Try
            openRefNOD = myT.GetObject(db.NamedObjectsDictionaryId, OpenMode.ForRead, False)
            dgReachRef = myT.GetObject(openRefNOD.GetAt("ceUpdate"), OpenMode.ForRead, False)
            'bound early because LARGE speed increase
            Dim SubEnt As DBDictionaryEntry
            For Each SubEnt In dgReachRef
                Dim myRefElement As New RefElement
                Dim myHandleXRecord As DictionaryEntry = SubEnt
                Dim myHandleString As String = myHandleXRecord.Key.ToString
                myRefElement.Handle = myHandleString
                myRefElement.Ref = 0
                myRefElement.Upd = 1
                If myHandleStatus.Contains(myHandleString) = False Then
                    myHandleStatus.Add(myRefElement, myHandleString)
                Else
                    ' A handle already recorded from the reference pass keeps its Ref count and
                    ' only has Upd raised.
                    myRefElement = CType(myHandleStatus.Item(myHandleString), RefElement)
                    myRefElement.Upd = myRefElement.Upd + 1 'we can use this value to determine if its a child or a parent 
                    myHandleStatus.Remove(myHandleString)
                    myHandleStatus.Add(myRefElement, myHandleString)
                    'if it has refs then it's a parent
                End If
            Next
        Catch ex As Exception
            DebugProc.ddebug(1, "Util.Read_From_Dictionary", ex)
        Finally
            myT.Commit()
            myT.Dispose()
        End Try

        Try
            ' The Collection keeps insertion order, so handles seen in the reference pass are
            ' listed before update-only handles.
            For Each myRefElement As RefElement In myHandleStatus
                dgReference.Rows.Add(CivilEssentials.Global_Relationship.HandleToReadableDescription(myRefElement.Handle), myRefElement.Handle, myRefElement.Ref, myRefElement.Upd)
            Next
        Catch
        End Try
        ' The second transaction was already disposed in its Finally block, and this check keeps
        ' it from being disposed twice.
        If Not myT.IsDisposed Then myT.Dispose()
        StatusLabels()

    End Sub

    ''' <summary>
    ''' Both closing events reset the flag that records whether this form is open.
    ''' </summary>
    Private Sub frmReactorProcess_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Global_Relationship.myfrmReactorProcessOpen = False

    End Sub

    Private Sub frmReactorProcess_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Global_Relationship.myfrmReactorProcessOpen = False
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Only the processed tree is cleared. The grid and the labels are left as they are.
        treeProcessed.Nodes.Clear()

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        StatusLabels()
    End Sub

    Private Sub StatusLabels()
        lblCount.Text = CStr(Global_Relationship.myReactorQueue.Count)

        ' The active drawing's full path is the key looked up in the list of documents that have
        ' events attached.
        Dim currentDrawing As String = ceApp.AcadCOMApp.ActiveDocument.FullName

        If Global_Relationship.DocumentsWithEvents.Contains(currentDrawing) Then
            lblloaded.Text = "YES"
        Else
            lblloaded.Text = "NO"

        End If

        ' Tracking reads NO while adding to the queue is suspended, and processing reads NO while
        ' clearing the queue is suspended.
        If Global_Relationship.myReactorQueue.SuspendAddQueue Then
            lblTrack.Text = "NO"
        Else
            lblTrack.Text = "YES"
        End If

        If Global_Relationship.myReactorQueue.SuspendClearQueue Then
            lblProcess.Text = "NO"
        Else
            lblProcess.Text = "YES"
        End If

    End Sub

    Private Sub frmReactorProcess_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        StatusLabels()

    End Sub
End Class
