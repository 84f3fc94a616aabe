' Holds one Civil 3D COM alignment, copies its name when constructed, and exposes its profile
' views and profiles as lists of ceProfileView and ceProfile objects built from each COM item.
' Each list is built on the first read of its property and kept in a private field. Later reads
' return that same ArrayList, so profiles or views added to the drawing afterwards do not appear
' in it.
Imports Autodesk
Imports System.ComponentModel

Public Class ceAlignment

    Public ReadOnly Property Name As String

    Public ReadOnly Property COMAlignment As AECC.Interop.Land.AeccAlignment

    Private _ProfileViewCollection As ArrayList
    Public ReadOnly Property ProfileViewCollection As ArrayList
        Get

            If _ProfileViewCollection Is Nothing Then
                ' Throws ArgumentException when no COM alignment is held, before any list is
                ' allocated, so the cached field stays Nothing.
                If _COMAlignment Is Nothing Then
                    Throw New ArgumentException("")
                End If
                _ProfileViewCollection = New ArrayList
                Dim ProfileViews As AECC.Interop.Land.AeccProfileViews = _COMAlignment.ProfileViews
                ' An empty COM collection still leaves a non-Nothing empty list cached, so the
                ' build is not repeated on later reads.
                If ProfileViews.Count <> 0 Then
                    For Each ProfileView As AECC.Interop.Land.AeccProfileView In ProfileViews
                        Dim ceProfileView As New ceProfileView(ProfileView)
                        _ProfileViewCollection.Add(ceProfileView)
                    Next
                End If
            End If
            Return _ProfileViewCollection
        End Get
    End Property

    Private _ProfileCollection As ArrayList
    Public ReadOnly Property ProfileCollection As ArrayList
        Get

            If _ProfileCollection Is Nothing Then
                If _COMAlignment Is Nothing Then
                    Throw New ArgumentException("")
                End If
                _ProfileCollection = New ArrayList
                Dim Profiles As AECC.Interop.Land.AeccProfiles = _COMAlignment.Profiles
                If Profiles.Count <> 0 Then
                    For Each Profile As AECC.Interop.Land.AeccProfile In Profiles
                        Dim ceProfile As New ceProfile(Profile)
                        _ProfileCollection.Add(ceProfile)
                    Next
                End If
            End If
            Return _ProfileCollection
        End Get
    End Property

    Public Sub New(ByVal myAlignment As AECC.Interop.Land.AeccAlignment)
        _COMAlignment = myAlignment
        _Name = _COMAlignment.Name
    End Sub
End Class
