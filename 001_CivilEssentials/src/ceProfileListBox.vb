''' <summary>
''' A list box that shows profiles either as plain names copied from an AeccProfiles collection, or
''' by data binding to an ArrayList whose items display Name and yield COMProfile as the selected
''' value.
''' </summary>
Public Class ceProfileListBox
    Inherits ListBox

    Public Property Profiles() As Autodesk.AECC.Interop.Land.AeccProfiles
        Get
            Return _Profiles
        End Get
        Set(ByVal value As Autodesk.AECC.Interop.Land.AeccProfiles)
            Me._Profiles = value
            If Not Me._Profiles Is Nothing Then
                ' Names are appended without clearing Items, so each assignment adds to whatever
                ' the box already lists.
                If Me._Profiles.Count <> 0 Then
                    For Each _CivilDocumentProfile As Autodesk.AECC.Interop.Land.AeccProfile In Me._Profiles
                        Me.Items.Add(_CivilDocumentProfile.Name)
                    Next
                End If
            End If
        End Set
    End Property
    Public Property ProfileCollection As ArrayList
        Get
            Return _ProfileCollection
        End Get
        Set(value As ArrayList)
            If Not value Is Nothing Then
                ' A null or empty list changes nothing; the box keeps its earlier binding and
                ' stored collection.
                If value.Count <> 0 Then
                    _ProfileCollection = value
                    Me.DataSource = _ProfileCollection
                    Me.DisplayMember = "Name"
                    Me.ValueMember = "COMProfile"
                End If
            End If
        End Set
    End Property
    Private _Profiles As Autodesk.AECC.Interop.Land.AeccProfiles
    Private _ProfileCollection As ArrayList

End Class
