Imports Autodesk.AutoCAD.ApplicationServices

''' <summary>
''' Keeps at most one export form per drawing, keyed by full path with the default case-sensitive
''' string comparison. Only the active drawing's form is shown.
''' </summary>
Public Class ImportExportToExcelFormWatcher
    Private Shared formDictionary As New Dictionary(Of String, frmExportToExcel)
    Private Shared WithEvents docEvents As DocumentCollection
    Private Shared HasWatchForDocumentsStarted As Boolean = False

    Public Shared Sub AddFormToDictionary(ByRef drawingNameAndPath As String, ByRef formToAdd As frmExportToExcel)
        ' Handlers are attached only once. A second subscription would run each handler twice per
        ' event.
        If Not HasWatchForDocumentsStarted Then
            docEvents = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
            With Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
                AddHandler .DocumentDestroyed, New Autodesk.AutoCAD.ApplicationServices.DocumentDestroyedEventHandler(AddressOf OnDocumentDestroyed)
                AddHandler .DocumentActivated, New Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventHandler(AddressOf OnDocumentActivated)
                AddHandler .DocumentToBeDeactivated, New Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventHandler(AddressOf OnDocumentDeactivated)
            End With
            HasWatchForDocumentsStarted = True
        End If

        Dim existingForm As frmExportToExcel
        ' The old form is closed before it is replaced, so a drawing never has two export windows
        ' open.
        If formDictionary.TryGetValue(drawingNameAndPath, existingForm) Then
            existingForm.Close()
            formDictionary.Remove(drawingNameAndPath)
            formDictionary.Add(drawingNameAndPath, formToAdd)
        Else
            formDictionary.Add(drawingNameAndPath, formToAdd)
        End If
    End Sub

    Public Shared Sub RemoveFormFromDictionary(ByRef drawingNameAndPath As String)
        If formDictionary.ContainsKey(drawingNameAndPath) Then
            formDictionary.Remove(drawingNameAndPath)
        End If

        If formDictionary.Count = 0 Then RemoveWatches() 'we have no forms to watch, remove the watches
    End Sub

    Private Shared Sub RemoveWatches()
        With Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
            ' RemoveHandler with a new delegate still works because delegates to the same shared
            ' method compare equal. Removing a handler that was never added does nothing.
            ' Resetting the flag lets the next add subscribe again.
            RemoveHandler .DocumentDestroyed, New Autodesk.AutoCAD.ApplicationServices.DocumentDestroyedEventHandler(AddressOf OnDocumentDestroyed)
            RemoveHandler .DocumentActivated, New Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventHandler(AddressOf OnDocumentActivated)
            RemoveHandler .DocumentToBeDeactivated, New Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventHandler(AddressOf OnDocumentDeactivated)
        End With
        HasWatchForDocumentsStarted = False
    End Sub

    Public Shared Sub OnDocumentDestroyed(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentDestroyedEventArgs)
        ' e.FileName must match the Database.Filename string used as the key, or the entry
        ' outlives its drawing. The form of the closed drawing is closed too.
        Dim targetForm As frmExportToExcel
        If formDictionary.TryGetValue(e.FileName, targetForm) AndAlso Not targetForm.IsDisposed Then targetForm.Close()
        RemoveFormFromDictionary(e.FileName)
    End Sub
    Public Shared Sub OnDocumentActivated(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
        Dim targetForm As frmExportToExcel

        'did we get a drawing filename and path?
        If formDictionary.TryGetValue(e.Document.Database.Filename, targetForm) Then
            ' A form the user closed is disposed but stays in the dictionary until its drawing is
            ' next activated or deactivated. Calling Show on it would throw.
            If targetForm.IsDisposed Then
                RemoveFormFromDictionary(e.Document.Database.Filename) ' remove the dead form from the dictionary
            Else
                targetForm.Show() 'drawing activated, the form for this drawing should be shown
            End If
        End If
    End Sub

    Public Shared Sub OnDocumentDeactivated(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
        Dim targetForm As frmExportToExcel

        'did we get a drawing filename and path?
        If formDictionary.TryGetValue(e.Document.Database.Filename, targetForm) Then
            If targetForm.IsDisposed Then
                RemoveFormFromDictionary(e.Document.Database.Filename) ' remove the dead form from the dictionary
            Else
                targetForm.Hide() 'drawing deactivated, the form for this drawing should be hidden
            End If
        End If
    End Sub


End Class
