Imports Autodesk.AutoCAD.ApplicationServices

''' <summary>
''' Keeps one export form per drawing and shows only the active drawing's form, hiding each one when
''' its drawing loses focus.
''' </summary>
Public Class ImportExportToExcelFormWatcher

    ''' <summary>
    ''' Keys are drawing paths compared exactly and case-sensitively, so callers must pass the same
    ''' string Database.Filename returns.
    ''' </summary>
    Private Shared formDictionary As New Dictionary(Of String, frmExportToExcel)
    Private Shared HasWatchForDocumentsStarted As Boolean = False

    Private Shared WithEvents docEvents As DocumentCollection

    Public Shared Sub AddFormToDictionary(ByRef drawingNameAndPath As String, ByRef formToAdd As frmExportToExcel)
        ' Check to see if this is the first document we need to watch in.
        If Not HasWatchForDocumentsStarted Then
            docEvents = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
            With Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
                AddHandler .DocumentDestroyed, AddressOf OnDocumentDestroyed
                AddHandler .DocumentActivated, AddressOf OnDocumentActivated
                AddHandler .DocumentToBeDeactivated, AddressOf OnDocumentDeactivated
            End With

            HasWatchForDocumentsStarted = True
        End If

        ' Now do we already have this file and need to replace or simply add it.
        Dim oldFormToClose As frmExportToExcel
        ' An existing form for the same drawing is closed first, so replacing it does not leave
        ' the old form open.
        If formDictionary.TryGetValue(drawingNameAndPath, oldFormToClose) Then
            ' We have a form. We need to close it and remove it before we add the new one.
            oldFormToClose.Close()
            formDictionary.Remove(drawingNameAndPath)
            formDictionary.Add(drawingNameAndPath, formToAdd)
        Else
            ' We are adding a form that does not exist in Dictionary.
            formDictionary.Add(drawingNameAndPath, formToAdd)
        End If

    End Sub

    Public Shared Sub RemoveFormFromDictionary(ByRef drawingNameAndPath As String)

        ' Check to see if it is actually in here
        If formDictionary.ContainsKey(drawingNameAndPath) Then
            formDictionary.Remove(drawingNameAndPath)
        End If

        ' Now check to see if we have removed all so we can stop watching.
        If formDictionary.Count = 0 Then
            RemoveWatches()
        End If

    End Sub

    Private Shared Sub RemoveWatches()
        With Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
            RemoveHandler .DocumentDestroyed, AddressOf OnDocumentDestroyed
            RemoveHandler .DocumentActivated, AddressOf OnDocumentActivated
            RemoveHandler .DocumentToBeDeactivated, AddressOf OnDocumentDeactivated
        End With
        HasWatchForDocumentsStarted = False
    End Sub

    Public Shared Sub OnDocumentDestroyed(sender As Object, e As DocumentDestroyedEventArgs)
        ' The form of the closed drawing, hidden when the drawing was deactivated, is closed too.
        Dim formToClose As frmExportToExcel
        If formDictionary.TryGetValue(e.FileName, formToClose) AndAlso Not formToClose.IsDisposed Then formToClose.Close()
        RemoveFormFromDictionary(e.FileName)
    End Sub

    Public Shared Sub OnDocumentActivated(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
        ' We need to start the new one.
        Dim formToShow As frmExportToExcel
        If formDictionary.TryGetValue(e.Document.Database.Filename, formToShow) Then
            ' A form the user has closed is disposed, so it is dropped from the dictionary instead
            ' of shown.
            If formToShow.IsDisposed Then
                RemoveFormFromDictionary(e.Document.Database.Filename)
            Else
                formToShow.Show()
            End If
        End If

    End Sub

    Public Shared Sub OnDocumentDeactivated(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
        ' We need to stop the one leaving.
        Dim formToHide As frmExportToExcel
        If formDictionary.TryGetValue(e.Document.Database.Filename, formToHide) Then
            If formToHide.IsDisposed Then
                RemoveFormFromDictionary(e.Document.Database.Filename)
            Else
                formToHide.Hide()
            End If
        End If

    End Sub

End Class
