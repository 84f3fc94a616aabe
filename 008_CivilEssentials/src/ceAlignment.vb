' Wraps a Civil 3D COM alignment object and keeps the object along with its name for later reads.
Imports Autodesk.AECC.Interop.Land
Public Class ceAlignment
    Private _Name As String
    Private _COMAlignment As AeccAlignment

    Private _ProfileViewCollection As ArrayList
    Private _ProfileCollection As ArrayList
    Public ReadOnly Property Name() As String
        Get
            Return _Name
        End Get
    End Property
    Public ReadOnly Property COMAlignment() As AeccAlignment
        Get
            Return _COMAlignment
        End Get
    End Property
    Public Sub New(ByVal myAlignment As AeccAlignment)
        _COMAlignment = myAlignment
        ' The name is copied once here, so a later rename of the alignment does not change Name.
        _Name = _COMAlignment.Name
    End Sub

End Class
