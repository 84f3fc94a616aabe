' Keeps at most one export form per drawing, keyed by the drawing's file name, and hides or shows
' each form as its drawing loses or gains focus. Adding the first form hooks three
' document-manager events, and removing the last entry unhooks them, so the handlers run only
' while some form is tracked. When a drawing is destroyed, its form is closed and dropped. Forms
' the user has already disposed are dropped later, the next time their drawing is activated or
' deactivated.
Imports Autodesk.AutoCAD.ApplicationServices

Public Class ImportExportToExcelFormWatcher

    ''' <summary>
    ''' Keys must match Database.Filename and DocumentDestroyedEventArgs.FileName exactly, because
    ''' the handlers look forms up by those values; a path formatted any other way is never found
    ''' again.
    ''' </summary>
    Private Shared formDictionary As New Dictionary(Of String, frmExportToExcel)
    ''' <summary>
    ''' Guards against attaching the handlers twice; RemoveWatches resets it so a later add attaches
    ''' them again.
    ''' </summary>
    Private Shared HasWatchForDocumentsStarted As Boolean = False
    Private Shared WithEvents docEvents As DocumentCollection

    Public Shared Sub AddFormToDictionary(ByRef drawingNameAndPath As String, ByRef formToAdd As frmExportToExcel)
        Dim existingForm As frmExportToExcel = Nothing

        If Not HasWatchForDocumentsStarted Then
            docEvents = Core.Application.DocumentManager
            Dim docManager As DocumentCollection = Core.Application.DocumentManager
            AddHandler docManager.DocumentDestroyed, AddressOf OnDocumentDestroyed
            AddHandler docManager.DocumentActivated, AddressOf OnDocumentActivated
            AddHandler docManager.DocumentToBeDeactivated, AddressOf OnDocumentDeactivated
            HasWatchForDocumentsStarted = True
        End If

        ' A second form for the same drawing replaces the first, and the old one is closed so only
        ' one stays on screen.
        If formDictionary.TryGetValue(drawingNameAndPath, existingForm) Then
            existingForm.Close()
            formDictionary.Remove(drawingNameAndPath)
            formDictionary.Add(drawingNameAndPath, formToAdd)
        Else
            formDictionary.Add(drawingNameAndPath, formToAdd)
        End If
    End Sub

    Public Shared Sub RemoveFormFromDictionary(ByRef drawingNameAndPath As String)
        If formDictionary.ContainsKey(drawingNameAndPath) Then formDictionary.Remove(drawingNameAndPath)
        ' Unhooking once the dictionary is empty stops event traffic while no form exists; the
        ' next AddFormToDictionary call re-attaches the handlers.
        If formDictionary.Count = 0 Then RemoveWatches()
    End Sub

    Private Shared Sub RemoveWatches()
        Dim docManager As DocumentCollection = Core.Application.DocumentManager
        RemoveHandler docManager.DocumentDestroyed, AddressOf OnDocumentDestroyed
        RemoveHandler docManager.DocumentActivated, AddressOf OnDocumentActivated
        RemoveHandler docManager.DocumentToBeDeactivated, AddressOf OnDocumentDeactivated
        HasWatchForDocumentsStarted = False
    End Sub

    Public Shared Sub OnDocumentDestroyed(sender As Object, e As DocumentDestroyedEventArgs)
        Dim destroyedForm As frmExportToExcel = Nothing
        ' The IsDisposed check avoids calling Close on a form the user already closed; the entry
        ' is removed in either case.
        If formDictionary.TryGetValue(e.FileName, destroyedForm) AndAlso Not destroyedForm.IsDisposed Then destroyedForm.Close()
        RemoveFormFromDictionary(e.FileName)
    End Sub

    Public Shared Sub OnDocumentActivated(sender As Object, e As DocumentCollectionEventArgs)
        Dim activatedForm As frmExportToExcel = Nothing
        If formDictionary.TryGetValue(e.Document.Database.Filename, activatedForm) Then
            ' A form closed by the user stays in the dictionary until its drawing is next
            ' activated or deactivated, when it is found disposed and removed.
            If activatedForm.IsDisposed Then
                RemoveFormFromDictionary(e.Document.Database.Filename)
            Else
                activatedForm.Show()
            End If
        End If
    End Sub

    Public Shared Sub OnDocumentDeactivated(sender As Object, e As DocumentCollectionEventArgs)
        Dim deactivatedForm As frmExportToExcel = Nothing
        If formDictionary.TryGetValue(e.Document.Database.Filename, deactivatedForm) Then
            If deactivatedForm.IsDisposed Then
                RemoveFormFromDictionary(e.Document.Database.Filename)
            Else
                deactivatedForm.Hide()
            End If
        End If
    End Sub

End Class
