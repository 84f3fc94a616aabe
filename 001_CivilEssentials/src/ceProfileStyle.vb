' Lists the profile styles of the active drawing as wrappers. Get_All_ProfileStyle wraps each
' entry of the land database's profile style collection, and Name reads from the COM style on each
' call rather than caching it.
Imports Autodesk
Imports Autodesk.AutoCAD.Geometry
Public Class ceProfileStyle

    Private _COMProfileStyle As Autodesk.AECC.Interop.Land.AeccProfileStyle

    Public ReadOnly Property Name() As String
        Get
            Return _COMProfileStyle.Name
        End Get
    End Property

    Public Sub New(myProfileStyle As AECC.Interop.Land.AeccProfileStyle)
        _COMProfileStyle = myProfileStyle
    End Sub


    ''' <summary>
    ''' Returns an untyped list holding only ceProfileStyle items, in the collection's enumeration
    ''' order; it is empty when the database has no profile styles.
    ''' </summary>
    Public Shared Function Get_All_ProfileStyle() As ArrayList
        Dim out As New ArrayList

        Dim myAeccDatabase As Autodesk.AECC.Interop.Land.AeccDatabase = ceApp.AeccCOMApp.ActiveDocument.Database

        For Each _COMProfileStyle As Autodesk.AECC.Interop.Land.AeccProfileStyle In myAeccDatabase.LandProfileStyles
            Dim mecProfileStyle As New ceProfileStyle(_COMProfileStyle)
            out.Add(mecProfileStyle)
        Next

        Return out
    End Function

End Class
