''' <summary>
''' Plain data holder for one parcel, with no logic; plpt is typed Object, so it accepts any value.
''' </summary>
Class ParcelInfo
    Public plpt As Object
    Public Depth As Double
    Public Name As String
    Public IsOverlpa As Boolean
    Public Number As String
End Class
