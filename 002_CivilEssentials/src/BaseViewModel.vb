' Base class for view models that notifies bound views when properties change. Setters go through
' SetProperty, which ignores unchanged values and raises PropertyChanged. Each instance also keeps
' a reference to a parent view model.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Public Class BaseViewModel
    Implements INotifyPropertyChanged

    Public Property Parent As BaseViewModel

    Public Sub New(ByRef _parent As BaseViewModel)
        Me.Parent = _parent
    End Sub

    Private _isSelected As Boolean
    Public Property IsSelected As Boolean
        Get
            Return _isSelected
        End Get
        Set(value As Boolean)
            SetProperty(_isSelected, value)
        End Set
    End Property

    ''' <summary>
    ''' CallerMemberName fills propertyName with the calling property's name, so the IsSelected
    ''' setter raises the event for "IsSelected". If the new value equals the stored one, nothing is
    ''' written or raised and the result is False.
    ''' </summary>
    Protected Function SetProperty(Of T)(ByRef storage As T, value As T, <CallerMemberName> Optional propertyName As String = "") As Boolean
        If EqualityComparer(Of T).Default.Equals(storage, value) Then Return False
        storage = value
        Me.NotifyPropertyChanged(propertyName)
        Return True
    End Function

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Sub NotifyPropertyChanged(<CallerMemberName> Optional propertyName As String = "")
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
End Class
