' Wraps a Civil 3D COM profile. Its name is copied once at construction, so Name keeps the old
' value if the profile is later renamed, while COMProfile stays the live object.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports System.ComponentModel
Imports Autodesk.AutoCAD.Interop

Public Class ceProfile
    Private _Name As String
    Private _COMProfile As Autodesk.AECC.Interop.Land.AeccProfile

    Public ReadOnly Property Name() As String
        Get
            Return (_Name)
        End Get
    End Property
    Public ReadOnly Property COMProfile() As Autodesk.AECC.Interop.Land.AeccProfile
        Get
            Return (_COMProfile)
        End Get
    End Property

    ''' <summary>
    ''' Reads Name right away, so a Nothing argument fails here rather than later.
    ''' </summary>
    Public Sub New(ByVal myProfile As Autodesk.AECC.Interop.Land.AeccProfile)
        _COMProfile = myProfile
        _Name = _COMProfile.Name
    End Sub

End Class
