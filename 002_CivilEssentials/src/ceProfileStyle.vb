' Wraps a Civil 3D COM profile style and lists every profile style in the active document. Unlike
' ceProfile, Name is read from the COM object on each call rather than cached.
Imports System.Collections
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime

Public Class ceProfileStyle
    Private _COMProfileStyle As Autodesk.AECC.Interop.Land.AeccProfileStyle
    Public ReadOnly Property Name() As String
        Get
            Return (_COMProfileStyle.Name)
        End Get
    End Property
    Public Sub New(myProfileStyle As Autodesk.AECC.Interop.Land.AeccProfileStyle)
        _COMProfileStyle = myProfileStyle
    End Sub

    ''' <summary>
    ''' Casts the active document's Database to AeccDatabase and enumerates its LandProfileStyles.
    ''' It returns a new ArrayList with one ceProfileStyle per style, which is empty when the
    ''' document has none.
    ''' </summary>
    Public Shared Function Get_All_ProfileStyle() As ArrayList
        Dim MyProfileCollection As New ArrayList
        Dim docCOM = CType(ceApp.AeccCOMApp.ActiveDocument.Database, Autodesk.AECC.Interop.Land.AeccDatabase)
        Dim allFilters As Autodesk.AECC.Interop.Land.AeccProfileStyles = docCOM.LandProfileStyles
        Dim cProfilestyle As Autodesk.AECC.Interop.Land.AeccProfileStyle
        For Each cProfilestyle In allFilters
            Dim ProfileStyle As New ceProfileStyle(cProfilestyle)
            MyProfileCollection.Add(ProfileStyle)
        Next

        Return (MyProfileCollection)
    End Function
End Class
