' Wraps one Civil 3D COM alignment so the rest of the program can read its name and its profile
' views and profiles as lists of the program's own wrapper objects. The name is copied once in the
' constructor. Each list is built only on its first read, one wrapper per COM item, and cached in
' a field. Later reads return that same ArrayList, so profiles or views added to the drawing after
' the first read do not appear in it.
Imports Autodesk

Public Class ceAlignment

#Region "private variables"
    Private _Name As String
    Private _COMAlignment As AECC.Interop.Land.AeccAlignment
    Private _ProfileViewCollection As ArrayList
    Private _ProfileCollection As ArrayList
#End Region

#Region "Properties"
    Public ReadOnly Property Name As String
        Get
            Return _Name
        End Get
    End Property

    Public ReadOnly Property COMAlignment As AECC.Interop.Land.AeccAlignment
        Get
            Return _COMAlignment
        End Get
    End Property

    Public ReadOnly Property ProfileViewCollection() As ArrayList
        Get
            ' The field stays Nothing until the first read. When the alignment has no profile
            ' views, an empty list is cached, so the COM collection is not queried again.
            If _ProfileViewCollection Is Nothing Then
                ' Reached only when no COM alignment is held. The exception carries an empty
                ' message.
                If _COMAlignment Is Nothing Then Throw New ArgumentException("")
                _ProfileViewCollection = New ArrayList
                Dim COMProfileViews As AECC.Interop.Land.AeccProfileViews = _COMAlignment.ProfileViews
                If COMProfileViews.Count <> 0 Then
                    For Each COMProfileView As AECC.Interop.Land.AeccProfileView In COMProfileViews
                        Dim cePV As New ceProfileView(COMProfileView)
                        _ProfileViewCollection.Add(cePV)
                    Next
                End If
            End If
            Return _ProfileViewCollection
        End Get
    End Property

    Public ReadOnly Property ProfileCollection() As ArrayList
        Get
            ' Same lazy, build-once pattern as ProfileViewCollection, with one ceProfile per COM
            ' profile in collection order.
            If _ProfileCollection Is Nothing Then
                If _COMAlignment Is Nothing Then Throw New ArgumentException("")
                _ProfileCollection = New ArrayList
                Dim COMProfiles As AECC.Interop.Land.AeccProfiles = _COMAlignment.Profiles
                If COMProfiles.Count <> 0 Then
                    For Each COMProfile As AECC.Interop.Land.AeccProfile In COMProfiles
                        Dim ceP As New ceProfile(COMProfile)
                        _ProfileCollection.Add(ceP)
                    Next
                End If
            End If
            Return _ProfileCollection
        End Get
    End Property

#End Region

#Region "New"
    Public Sub New(ByVal myAlignment As AECC.Interop.Land.AeccAlignment)
        _COMAlignment = myAlignment
        ' Reading Name here means a Nothing argument fails in the constructor, before either list
        ' property is reached.
        _Name = _COMAlignment.Name
    End Sub

#End Region

End Class
