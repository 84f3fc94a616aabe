''' <summary>
''' Wraps a Civil 3D profile view style so its name can be read through the COM object.
''' Get_All_ProfileViewStyle builds a wrapper for each style in the active document's
''' ProfileViewStyles collection, in enumeration order, and returns an empty list when that
''' collection has none.
''' </summary>
Public Class ceProfileViewStyle

    Private _COMProfileViewStyle As Autodesk.AECC.Interop.Land.AeccProfileViewStyle

    Public ReadOnly Property Name As String
        Get
            Return _COMProfileViewStyle.Name
        End Get
    End Property

    Public Sub New(myProfileViewStyle As Autodesk.AECC.Interop.Land.AeccProfileViewStyle)
        _COMProfileViewStyle = myProfileViewStyle
    End Sub

    Public Shared Function Get_All_ProfileViewStyle() As ArrayList

        Dim All_ProfileViewStyles As ArrayList = New ArrayList
        Dim Acad_Doc As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        Dim tmp_ProfileViewStyle As ceProfileViewStyle

        For Each ProfileViewStyle As Autodesk.AECC.Interop.Land.AeccProfileViewStyle In Acad_Doc.ProfileViewStyles
            tmp_ProfileViewStyle = New ceProfileViewStyle(ProfileViewStyle)
            All_ProfileViewStyles.Add(tmp_ProfileViewStyle)
        Next

        Return All_ProfileViewStyles

    End Function

End Class
