''' <summary>
''' Holds a drawing object's name, its DXF class name, a readable type name and its ObjectId, and
''' formats them for display. GetHumanName maps known DXF names to readable labels, but ToString
''' reads the HumanName property instead, so HumanName must be assigned before ToString is used. If
''' it is not assigned, the braces come out empty.
''' </summary>
Public Class NameInDrawing
    Public Property Name As String
    Public Property DxfName As String
    Public Property HumanName As String
    Public Property ObjId As Autodesk.AutoCAD.DatabaseServices.ObjectId

    ''' <summary>
    ''' Get the human readable name of this object
    ''' </summary>
    Public Function GetHumanName() As String
        Dim ret As String = Me.DxfName
        ' Lowercasing makes the match case-insensitive, so "AECC_PIPE" gives "Pipe". Any name not
        ' listed falls to Case Else and is returned unchanged in its original case. A Nothing
        ' DxfName throws here.
        Dim nameLower As String = Me.DxfName.ToLower
        Select Case nameLower
            Case "aecc_alignment"
                ret = "Alignment"
            Case "aecc_profile"
                ret = "Profile"
            Case "aecc_tin_surface"
                ret = "Surface"
            Case "insert"
                ret = "Block"
            Case "aecc_profile_view"
                ret = "Profile View"
            Case "aecc_parcel"
                ret = "Parcel"
            Case "aecc_network"
                ret = "Pipe Network"
            Case "aecc_graph_profile_network_part"
                ret = "Profile View Part"
            Case "aecc_pipe"
                ret = "Pipe"
            Case "aecc_structure"
                ret = "Structure"
            Case Else
                ret = Me.DxfName
        End Select
        Return ret
    End Function

    Public Overrides Function ToString() As String
        ' For example, Name "EG" with HumanName "Surface" gives "EG  {Surface}", with two spaces
        ' before the brace.
        Return Name & "  {" & HumanName & "}"
    End Function
End Class
