' Lists profiles in a Windows Forms list box, either as name items through Profiles or by binding
' ProfileCollection, shown by Name with COMProfile as the value.
Imports Autodesk.AECC.Interop.Land

Public Class ceProfileListBox
    Inherits System.Windows.Forms.ListBox

    Private _Profiles As AeccProfiles
    Private _ProfileCollection As ArrayList

    Public Property Profiles() As AeccProfiles
        Get
            Return _Profiles
        End Get
        Set(ByVal value As AeccProfiles)
            _Profiles = value
            ' Names are appended without clearing, so each assignment adds after the names already
            ' listed. Null or empty input adds nothing.
            If Not _Profiles Is Nothing AndAlso _Profiles.Count <> 0 Then
                For Each p As AeccProfile In _Profiles
                    Me.Items.Add(p.Name)
                Next
            End If
        End Set
    End Property


    Public Property ProfileCollection() As ArrayList
        Get
            Return _ProfileCollection
        End Get
        Set(ByVal value As ArrayList)
            ' Null or empty input is ignored, which keeps any earlier binding.
            If Not value Is Nothing AndAlso value.Count <> 0 Then
                _ProfileCollection = value
                Me.DataSource = _ProfileCollection
                Me.DisplayMember = "Name"
                Me.ValueMember = "COMProfile"
            End If
        End Set
    End Property
End Class
