' Wraps a parameterless action and an optional Boolean predicate as a WPF ICommand; both
' CanExecute and Execute ignore the command parameter.
Option Explicit On
Option Strict On

Imports System.Windows.Input

Public Class RelayCommand
    Implements ICommand

    Private ReadOnly _methodToExecute As Action
    Private ReadOnly _canExecuteEvaluator As Func(Of Boolean)

    ''' <summary>
    ''' Handlers go to CommandManager.RequerySuggested only when a predicate exists, so WPF
    ''' re-queries CanExecute itself; without one, nothing subscribes and CanExecute stays True.
    ''' </summary>
    Public Custom Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged
        AddHandler(ByVal value As EventHandler)
            If Not IsNothing(_canExecuteEvaluator) Then
                AddHandler CommandManager.RequerySuggested, value
            End If
        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            If Not IsNothing(_canExecuteEvaluator) Then
                RemoveHandler CommandManager.RequerySuggested, value
            End If
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' The fields keep the delegates passed at construction, so reassigning the caller's ByRef
    ''' variables afterwards does not change the command.
    ''' </summary>
    Public Sub New(ByRef methodToExecute As Action, ByRef canExecuteEvaluator As Func(Of Boolean))
        _methodToExecute = methodToExecute
        _canExecuteEvaluator = canExecuteEvaluator
    End Sub

    Public Function CanExecute(ByVal parameter As Object) As Boolean Implements ICommand.CanExecute
        If IsNothing(_canExecuteEvaluator) Then
            Return True
        Else
            Return _canExecuteEvaluator.Invoke()
        End If
    End Function

    Public Sub Execute(ByVal parameter As Object) Implements ICommand.Execute
        _methodToExecute.Invoke()
    End Sub

End Class
