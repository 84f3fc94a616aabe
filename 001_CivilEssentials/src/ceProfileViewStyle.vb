' Lists the profile view styles of the active document as wrappers. Get_All_ProfileViewStyle wraps
' each item of the document's ProfileViewStyles collection, and Name reads from the COM style on
' every call.
Imports Autodesk
Imports Microsoft.Office.Interop.Excel
Imports System.Security.Cryptography
Imports Autodesk.AutoCAD.Geometry

Public Class ceProfileViewStyle
    Private _COMProfileViewStyle As AECC.Interop.Land.AeccProfileViewStyle
    Public ReadOnly Property Name() As String
        Get
            Return _COMProfileViewStyle.Name
        End Get
    End Property

    Public Sub New(ByVal myProfileViewStyle As AECC.Interop.Land.AeccProfileViewStyle)
        _COMProfileViewStyle = myProfileViewStyle
    End Sub

    ''' <summary>
    ''' Reads the styles from the UiLand document rather than from the land database, and returns an
    ''' empty list when the document has no profile view styles.
    ''' </summary>
    Public Shared Function Get_All_ProfileViewStyle() As ArrayList
        Dim out As New ArrayList

        Dim myDocument As AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument

        For Each _COMProfileViewStyle As AECC.Interop.Land.AeccProfileViewStyle In myDocument.ProfileViewStyles
            Dim proStyle As New ceProfileViewStyle(_COMProfileViewStyle)
            out.Add(proStyle)
        Next

        Return out
    End Function

End Class
