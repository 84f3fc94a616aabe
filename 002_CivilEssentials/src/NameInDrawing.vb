' Holds one drawing object's name, DXF class name, display name and ObjectId. GetHumanName maps
' known Civil 3D and block DXF names to readable type names, and ToString uses the HumanName
' property as set by the caller.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class NameInDrawing

    Public Property Name As String
    Public Property DxfName As String
    Public Property HumanName As String
    Public Property ObjId As ObjectId

    ''' <summary>
    ''' The match ignores case, so "AECC_PIPE" gives "Pipe". Any unlisted name comes back unchanged,
    ''' and a Nothing DxfName throws at ToLower.
    ''' </summary>
    Public Function GetHumanName() As String
        Dim result As String = DxfName

        Select Case DxfName.ToLower
            Case "aecc_alignment"
                result = "Alignment"
            Case "aecc_profile"
                result = "Profile"
            Case "aecc_tin_surface"
                result = "Surface"
            Case "insert"
                result = "Block"
            Case "aecc_profile_view"
                result = "Profile View"
            Case "aecc_parcel"
                result = "Parcel"
            Case "aecc_network"
                result = "Pipe Network"
            Case "aecc_graph_profile_network_part"
                result = "Profile View Part"
            Case "aecc_pipe"
                result = "Pipe"
            Case "aecc_structure"
                result = "Structure"
            Case Else
                result = DxfName
        End Select

        Return result
    End Function

    Public Overrides Function ToString() As String
        ' If HumanName was never set, this gives the name followed by empty braces.
        Return Name & "  {" & HumanName & "}"
    End Function

End Class
