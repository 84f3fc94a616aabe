Imports Autodesk
Public Class ceProfileListBox
    'CLASS ceprofileListBox
    '   Displays the Profile Names of a
    '      Profile Object in a ListBox
    'End CLASS ceprofileListBox

#Region "Properties"
    Private _Profiles As AECC.Interop.Land.AeccProfiles
    Private _ProfileCollection As ArrayList
#End Region 'Properties

#Region "Methods"

    ''' <summary>
    ''' Retrieves or assigns all of the AeccProfiles in the Drawing
    ''' </summary>
    ''' <remarks>Used to Add the Profile Names to the ListBox when assigned</remarks>
    Public Property Profiles() As AECC.Interop.Land.AeccProfiles
        Get
            Return _Profiles
        End Get
        Set(ByVal Value As AECC.Interop.Land.AeccProfiles)
            Dim objProfile As AECC.Interop.Land.AeccProfile  'Object Variable to Hold Current Profile
            _Profiles = Value 'set the internal collection to assigned value
            If _Profiles Is Nothing Then Exit Property 'Exit Property if no Assignment is made
            If _Profiles.Count = 0 Then Exit Property 'Exit Property if no Profiles in DWG
            'Add the names of the Profiles to the ListBox
            For Each objProfile In _Profiles
                Me.Items.Add(objProfile.Name)
            Next objProfile
        End Set
    End Property

    Public Property ProfileCollection() As ArrayList
        Get
            Return _ProfileCollection
        End Get
        Set(value As ArrayList)
            If value Is Nothing Then Exit Property
            If value.Count = 0 Then Exit Property
            _ProfileCollection = value
            Me.DataSource = _ProfileCollection
            Me.DisplayMember = "Name"
            Me.ValueMember = "COMProfile"
        End Set
    End Property
#End Region 'Methods
End Class
