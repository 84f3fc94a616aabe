''' <summary>
''' Wraps a Civil 3D COM profile and reads its name once in the constructor, so Name keeps that
''' value while COMProfile returns the object it was built from.
''' </summary>
Public Class ceProfile
    'Get these by COM API
    Private _Name As String
    Public ReadOnly Property Name As String
        Get
            Return _Name
        End Get
    End Property

    Private _COMProfile As Autodesk.AECC.Interop.Land.AeccProfile
    Public ReadOnly Property COMProfile() As Autodesk.AECC.Interop.Land.AeccProfile
        Get
            Return _COMProfile
        End Get
    End Property


    'Constructor
    Public Sub New(ByVal myProfile As Autodesk.AECC.Interop.Land.AeccProfile)
        _COMProfile = myProfile
        _Name = _COMProfile.Name
    End Sub

End Class
