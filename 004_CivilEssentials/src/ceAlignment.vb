' Wraps one Civil 3D COM alignment, keeping its name from construction and turning its profile
' views and profiles into lists of ceProfileView and ceProfile wrappers on first request. Each
' collection property builds its list once and keeps it. Every later read therefore returns the
' same ArrayList and does not show profiles or profile views added to the drawing afterwards.
Option Explicit On
Option Infer Off

Imports AeccLand = Autodesk.AECC.Interop.Land

Public Class ceAlignment
#Region "Private backing Fields"
    Private _Name As String
    Private _COMAlignment As AeccLand.AeccAlignment
    Private _ProfileViewCollection As ArrayList
    Private _ProfileCollection As ArrayList
#End Region
#Region "Properties"
    Public ReadOnly Property Name() As String
        Get
            Return _Name
        End Get
    End Property
    Public ReadOnly Property COMAlignment() As AeccLand.AeccAlignment
        Get
            Return _COMAlignment
        End Get
    End Property

    Public ReadOnly Property ProfileViewCollection() As ArrayList
        Get
            If _ProfileViewCollection Is Nothing Then
                If _COMAlignment Is Nothing Then
                    Throw New ArgumentException("")
                Else
                    _ProfileViewCollection = New ArrayList
                    Dim mycoms As AeccLand.AeccProfileViews
                    mycoms = _COMAlignment.ProfileViews
                    ' Count is tested as a Boolean, so any nonzero count enters the loop; a zero
                    ' count leaves the new list empty, and that empty list is cached just like a
                    ' filled one.
                    If mycoms.Count Then
                        For Each proElem As AeccLand.AeccProfileView In mycoms
                            Dim myprof As ceProfileView = New ceProfileView(proElem)
                            _ProfileViewCollection.Add(myprof)
                        Next
                    End If
                End If
            End If
            Return _ProfileViewCollection
        End Get
    End Property
    Public ReadOnly Property ProfileCollection() As ArrayList
        Get
            ' Follows the same lazy, build-once pattern as ProfileViewCollection, but over the COM
            ' Profiles collection.
            If _ProfileCollection Is Nothing Then
                If _COMAlignment Is Nothing Then
                    Throw New ArgumentException("")
                Else
                    _ProfileCollection = New ArrayList
                    Dim mycoms As AeccLand.AeccProfiles
                    mycoms = _COMAlignment.Profiles
                    If mycoms.Count Then
                        For Each proElem As AeccLand.AeccProfile In mycoms
                            Dim myprof As ceProfile = New ceProfile(proElem)
                            _ProfileCollection.Add(myprof)
                        Next
                    End If
                End If
            End If
            Return _ProfileCollection
        End Get
    End Property


#End Region

    Public Sub New(myAlignment As AeccLand.AeccAlignment)
        _COMAlignment = myAlignment
        ' Name is copied once here, so renaming the alignment in the drawing later does not change
        ' this property.
        _Name = _COMAlignment.Name
    End Sub
End Class
