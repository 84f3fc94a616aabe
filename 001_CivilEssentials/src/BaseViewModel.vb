Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Public Class BaseViewModel
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' The parent of this Tree View Model.
    ''' </summary>
    Public Property Parent As BaseViewModel
    ''' <summary>
    ''' Parent is stored as given; Nothing (the default) marks a root.
    ''' </summary>
    Public Sub New(Optional ByRef _parent As BaseViewModel = Nothing)
        Parent = _parent
    End Sub
    ''' <summary>
    ''' gets/sets whether this Tree View Model is selected in the UI or not
    ''' </summary>
    Public Overridable Property IsSelected As Boolean
        Get
            Return _isSelected
        End Get
        Set(ByVal value As Boolean)
            ' The name is passed explicitly and must match the property name for bindings to
            ' refresh.
            SetProperty(_isSelected, value, "IsSelected")
        End Set
    End Property
    ''' <summary>
    ''' Sets and raises the <see cref="E:PropertyChanged"/> event if needed.
    ''' </summary>
    ''' <typeparam name="T">The type of the property that changed.</typeparam>
    ''' <param name="storage">The field storing the property's value.</param>
    ''' <param name="value">The property's value after the change occurred.</param>
    ''' <param name="propertyName">(optional) The name of the property that changed.</param>
    ''' <returns><c>True</c> if the value was changed, <c>false</c> if the existing value matched the
    ''' desired value.</returns>
    Protected Function SetProperty(Of T)(ByRef storage As T, value As T, <CallerMemberName> Optional propertyName As String = "") As Boolean
        If EqualityComparer(Of T).Default.Equals(storage, value) Then
            Return False
        End If

        storage = value
        NotifyPropertyChanged(propertyName)
        Return True
    End Function

    ''' <summary>
    ''' Occurs when a property value changes.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises the <see cref="E:PropertyChanged"/> event.
    ''' </summary>
    ''' <param name="propertyName">(optional) The name of the property that changed.</param>
    Protected Sub NotifyPropertyChanged(<CallerMemberName> Optional propertyName As String = "")
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    '-----------------------------------------------------------------------------------
    '-- Private variables
    '-----------------------------------------------------------------------------------
    Private _isSelected As Boolean
End Class
