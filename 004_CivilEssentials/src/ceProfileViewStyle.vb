' Wraps a Civil 3D COM profile view style to expose its name, and lists every style in the active
' document as wrappers.
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports AeccDbMgd
Imports Autodesk.AECC.Interop.Land
Public Class ceProfileViewStyle
    Private _COMProfileViewStyle As AeccProfileViewStyle
    Public ReadOnly Property Name As String
        Get
            Return _COMProfileViewStyle.Name
        End Get
    End Property
    Public Sub New(myProfileViewStyle As AeccProfileViewStyle)
        Me._COMProfileViewStyle = myProfileViewStyle
    End Sub
    ''' <summary>
    ''' Returns the styles in the document's collection order as untyped ArrayList elements, each a
    ''' ceProfileViewStyle that callers must cast.
    ''' </summary>
    Public Shared Function Get_All_ProfileViewStyle() As ArrayList
        Dim retVal As New ArrayList
        Dim doc As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument()
        For Each myVPS As AeccProfileViewStyle In doc.ProfileViewStyles
            Dim ms As New ceProfileViewStyle(myVPS)
            retVal.Add(ms)
        Next
        Return retVal
    End Function
End Class
