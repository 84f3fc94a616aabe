' Lists every object handle stored as a key in the drawing's "ceReference" and "ceUpdate"
' collections, with a readable description and how many reference and update values each holds,
' and reports the state of the shared reactor queue. The wired refresh reads both collections
' through Util and fills the grid in two passes so each handle appears once. Refresh_Click2 has no
' Handles clause; it opens the named dictionaries itself inside transactions and merges their keys
' into one keyed collection before filling the grid. StatusLabels reads only shared state in
' Global_Relationship and ceApp, and runs on load, on Button2 and after Refresh_Click2.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports System.Collections.Specialized


Public Class frmReactorProcess

    Private Sub Refresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRefreshObjectsWithRel.Click

        ' Clearing first keeps repeated clicks from stacking duplicate rows.
        dgReference.Rows.Clear()

        Dim Update As System.Collections.Specialized.NameValueCollection
        Dim Reference As System.Collections.Specialized.NameValueCollection

        Update = Util.Read_NameValueCollection_From_Dictionary("ceUpdate")
        Reference = Util.Read_NameValueCollection_From_Dictionary("ceReference")


        Dim sHandle As String
        Dim ValuesUpd() As String
        Dim ValuesRef() As String

        ' GetValues returns Nothing for a key the collection lacks, so that side's count falls to
        ' 0; a handle with three update values and no reference entry gives refCount 0 and
        ' updCount 3.
        For Each sHandle In Update.Keys
            ValuesUpd = Update.GetValues(sHandle)
            ValuesRef = Reference.GetValues(sHandle)
            Dim sName As String = Global_Relationship.HandleToReadableDescription(sHandle)

            Dim refCount As Integer
            Dim updCount As Integer
            If Not ValuesUpd Is Nothing Then
                ' UBound of an n-element array is n - 1, so adding 1 gives the value count.
                updCount = UBound(ValuesUpd) + 1
            Else
                updCount = 0
            End If
            If Not ValuesRef Is Nothing Then
                refCount = UBound(ValuesRef) + 1
            Else
                refCount = 0
            End If

            dgReference.Rows.Add(New Object() {sName, sHandle, refCount, updCount})
        Next

        ' This second pass adds only handles missing from Update, since those found there already
        ' got a row above; updCount is therefore always 0 here.
        For Each sHandle In Reference.Keys
            If Update.GetValues(sHandle) Is Nothing Then
                ValuesUpd = Nothing
                ValuesRef = Reference.GetValues(sHandle)
                Dim sName As String = Global_Relationship.HandleToReadableDescription(sHandle)

                Dim refCount As Integer
                Dim updCount As Integer
                If Not ValuesUpd Is Nothing Then
                    updCount = UBound(ValuesUpd) + 1
                Else
                    updCount = 0
                End If
                If Not ValuesRef Is Nothing Then
                    refCount = UBound(ValuesRef) + 1
                Else
                    refCount = 0
                End If

                dgReference.Rows.Add(New Object() {sName, sHandle, refCount, updCount})
            End If


        Next

    End Sub

    ''' <summary>
    ''' Within one dictionary the keys are unique, so each handle ends with Ref 1 if it is in
    ''' "ceReference" and Upd 1 if it is in "ceUpdate"; a handle in both shows 1 and 1.
    ''' </summary>
    Private Sub Refresh_Click2(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Collections must iterate via for each, otherwise some stuff gets weird.

        Dim CurDb As Database = HostApplicationServices.WorkingDatabase
        ' graph is keyed by the handle string, which lets the second dictionary's pass find and
        ' merge entries made by the first.
        Dim graph As New Microsoft.VisualBasic.Collection
        Dim list As New ArrayList
        Dim tr As Transaction
        tr = CurDb.TransactionManager.StartTransaction()
        Try
            Dim NamedObjDict As Autodesk.AutoCAD.DatabaseServices.DBDictionary
            Dim DocRefDict As Autodesk.AutoCAD.DatabaseServices.DBDictionary

            NamedObjDict = tr.GetObject(CurDb.NamedObjectsDictionaryId, OpenMode.ForRead, False)
            DocRefDict = tr.GetObject(NamedObjDict.GetAt("ceReference"), OpenMode.ForRead, False)


            ' Using a foreach statement must done for iterating DBDictionaries now           
            For Each DictEntry As DBDictionaryEntry In DocRefDict
                Dim REKey As DictionaryEntry
                Dim RE As RefElement
                Dim KeyAsString As String
                REKey = CType(DictEntry, System.Collections.DictionaryEntry)
                KeyAsString = REKey.Key.ToString
                Dim DrawingReference As RefElement
                DrawingReference.Handle = KeyAsString
                DrawingReference.Ref = 1
                DrawingReference.Upd = 0
                If Not graph.Contains(KeyAsString) Then
                    ' The handle string is both the element's Handle and the collection key.
                    graph.Add(DrawingReference, KeyAsString)
                Else
                    RE = CType(graph.Item(KeyAsString), RefElement)
                    RE.Ref = RE.Ref + 1
                    ' The counted element is removed and added again under the same key so the
                    ' stored entry carries the new count; this also moves it to the end of the
                    ' collection's order.
                    graph.Remove(KeyAsString)
                    graph.Add(RE, KeyAsString)
                End If


            Next
        Catch ex As Exception
            ' Any failure, such as a missing dictionary, is logged and the loop ends early, but
            ' the Finally block still commits and disposes the transaction.
            DebugProc.ddebug(1, "Util.Read_From_Dictionary", ex)
        Finally
            tr.Commit()
            tr.Dispose()
        End Try

        ' A separate transaction reads "ceUpdate" into the same graph, so counts gathered from
        ' "ceReference" are kept.
        tr = CurDb.TransactionManager.StartTransaction()
        Try
            Dim NamedObjDict As Autodesk.AutoCAD.DatabaseServices.DBDictionary
            Dim DocUpdDict As Autodesk.AutoCAD.DatabaseServices.DBDictionary

            NamedObjDict = tr.GetObject(CurDb.NamedObjectsDictionaryId, OpenMode.ForRead, False)
            DocUpdDict = tr.GetObject(NamedObjDict.GetAt("ceUpdate"), OpenMode.ForRead, False)
            For Each DictEntry As DBDictionaryEntry In DocUpdDict
                Dim REKey As DictionaryEntry
                Dim RE As RefElement
                Dim KeyAsString As String
                REKey = CType(DictEntry, System.Collections.DictionaryEntry)
                KeyAsString = REKey.Key.ToString
                Dim DrawingReference As RefElement
                DrawingReference.Handle = KeyAsString
                DrawingReference.Ref = 0
                DrawingReference.Upd = 1
                If Not graph.Contains(KeyAsString) Then
                    graph.Add(DrawingReference, KeyAsString)
                Else
                    RE = CType(graph.Item(KeyAsString), RefElement)
                    RE.Upd = RE.Upd + 1
                    graph.Remove(KeyAsString)
                    graph.Add(RE, KeyAsString)
                End If
            Next
        Catch ex As Exception
            DebugProc.ddebug(1, "Util.Read_From_Dictionary", ex)
        Finally
            tr.Commit()
            tr.Dispose()
        End Try
        Try

            Dim mine As New RefElement

            ' Rows appear in collection order: first-seen handles in insertion order, with merged
            ' ones moved to the end.
            For Each item As RefElement In graph
                mine = item
                Me.dgReference.Rows.Add(Global_Relationship.HandleToReadableDescription(mine.Handle), mine.Handle, mine.Ref, mine.Upd)
            Next


        Catch
        Finally

        End Try

        ' Both transactions are already disposed in their Finally blocks, so this check keeps a
        ' second Dispose from running.
        If Not tr.IsDisposed Then
            tr.Dispose()
        End If

        ' Labels are refreshed after the grid so both reflect the same moment.
        StatusLabels()

    End Sub
    Private Sub frmReactorProcess_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Resets the shared flag in Global_Relationship when the form has closed.
        Global_Relationship.myfrmReactorProcessOpen = False
    End Sub

    Private Sub frmReactorProcess_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The same flag is also cleared as closing begins.
        Global_Relationship.myfrmReactorProcessOpen = False
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Only the processed-items tree is cleared; the reference grid is left as it is.
        treeProcessed.Nodes.Clear()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        StatusLabels()
    End Sub

    ''' <summary>
    ''' Each flag label reads YES when the matching Suspend setting is off, so "Track" follows
    ''' SuspendAddQueue and "Process" follows SuspendClearQueue.
    ''' </summary>
    Private Sub StatusLabels()

        lblCount.Text = Global_Relationship.myReactorQueue.Count

        ' The active document is matched by its full path against the documents that have events
        ' attached.
        Dim myDoc As String = ceApp.AcadCOMApp.ActiveDocument.FullName
        If Global_Relationship.DocumentsWithEvents.Contains(myDoc) Then
            lblloaded.Text = "YES"
        Else
            lblloaded.Text = "NO"
        End If

        If Global_Relationship.myReactorQueue.SuspendAddQueue = True Then
            lblTrack.Text = "NO"
        Else
            lblTrack.Text = "YES"
        End If

        If Global_Relationship.myReactorQueue.SuspendClearQueue = True Then
            lblProcess.Text = "NO"
        Else
            lblProcess.Text = "YES"
        End If

    End Sub

    Private Sub frmReactorProcess_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Status shows at once on load, while the grid stays empty until a refresh.
        StatusLabels()
    End Sub
End Class
