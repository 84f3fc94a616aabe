''' <summary>
''' Plain record of one structure, read by CreateNetworks.CreateNetwork. That method places it at
''' (dX, dY, Rim), sets its rim and sump elevations from Rim and Sump, and indexes it by Name so
''' pipe records can refer to it. Values are stored without checks.
''' </summary>
Public Class StructureInformation
    Private _Name As String
    Private _dX As Double
    Private _dY As Double
    Private _Sump As Double
    Private _Rim As Double

    Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
    Property dX() As Double
        Get
            Return _dX
        End Get
        Set(ByVal value As Double)
            _dX = value
        End Set
    End Property
    Property dY() As Double
        Get
            Return _dY
        End Get
        Set(ByVal value As Double)
            _dY = value
        End Set
    End Property
    Property Sump() As Double
        Get
            Return _Sump
        End Get
        Set(ByVal value As Double)
            _Sump = value
        End Set
    End Property
    Property Rim() As Double
        Get
            Return _Rim
        End Get
        Set(ByVal value As Double)
            _Rim = value
        End Set
    End Property
End Class
