' Defines records of surface label styles per drawing, with an equality rule for them. A
' DrawingSurfaceLabel is flagged at construction by whether its style name appears in the shared
' slope or elevation style lists of SurfaceLabelsExportImport. Its shared comparer matches records
' on drawing name, style name and label type alone, so collections can deduplicate by those
' fields.
Imports Autodesk.AutoCAD.DatabaseServices

Namespace SurfaceLabels
Public Class ConversionValue
    Public Property SourceName As String
    Public Property DestinationName As String
    Public Property ConversionType As String
End Class
Public Class DrawingSurfaceLabel
    ''' <summary>
    ''' Always returns the same shared comparer instance; its equality ignores StyleObjId and
    ''' IsInDrawing.
    ''' </summary>
    Public Shared ReadOnly Property DrawingNameStyleNameLabelTypeComparer As Collections.Generic.IEqualityComparer(Of DrawingSurfaceLabel)
        Get
            Return DrawingNameStyleNameLabelTypeComparerInstance
        End Get
    End Property

    Private Shared ReadOnly DrawingNameStyleNameLabelTypeComparerInstance As New DrawingNameStyleNameLabelTypeEqualityComparer
    Public Property DrawingName As String
    Public Property StyleName As String
    Public Property StyleObjId As ObjectId
    Public Property IsInDrawing As Boolean
    Public Property LabelType As String

    ''' <summary>
    ''' The ByRef parameters are only read. Only the two listed type strings set IsInDrawing from a
    ''' lookup; any other type leaves it False. The flag reflects the lists' contents at
    ''' construction time.
    ''' </summary>
    Public Sub New(ByRef dwgName As String, ByRef name As String, ByRef type As String, ByRef objId As ObjectId)
        DrawingName = dwgName
        StyleName = name
        StyleObjId = objId
        LabelType = type
        Select Case type
            Case "AeccDbSurfaceSlopeLabel"
                If SurfaceLabelsExportImport.SurfaceSlopeLabelStyleList.ContainsKey(name) Then
                    IsInDrawing = True
                Else
                    IsInDrawing = False
                End If
            Case "AeccDbSurfaceElevLabel"
                If SurfaceLabelsExportImport.SurfaceElevLabelStyleList.ContainsKey(name) Then
                    IsInDrawing = True
                Else
                    IsInDrawing = False
                End If
        End Select

    End Sub

    Private NotInheritable Class DrawingNameStyleNameLabelTypeEqualityComparer
        Implements Collections.Generic.IEqualityComparer(Of DrawingSurfaceLabel)

        Public Overloads Function Equals(x As DrawingSurfaceLabel, y As DrawingSurfaceLabel) As Boolean Implements Collections.Generic.IEqualityComparer(Of DrawingSurfaceLabel).Equals
            If ReferenceEquals(x, y) Then
                Return True
            End If

            If ReferenceEquals(x, Nothing) Then
                Return False
            End If

            If ReferenceEquals(y, Nothing) Then
                Return False
            End If

            ' String.Equals here is ordinal and case-sensitive, and the runtime types must also
            ' match.
            Return x.GetType() Is y.GetType() AndAlso
                   String.Equals(x.DrawingName, y.DrawingName) AndAlso
                   String.Equals(x.StyleName, y.StyleName) AndAlso
                   String.Equals(x.LabelType, y.LabelType)
        End Function

        Public Overloads Function GetHashCode(obj As DrawingSurfaceLabel) As Integer Implements Collections.Generic.IEqualityComparer(Of DrawingSurfaceLabel).GetHashCode
            Dim hashCode As Integer = 0
            If obj.DrawingName IsNot Nothing Then
                ' Multiplying in Long and reducing modulo 2147483647 keeps the value in Integer
                ' range for CInt; for example 10000000 * 397 = 3970000000 becomes 1822516353. Null
                ' fields are skipped.
                hashCode = CInt((hashCode * 397L) Mod 2147483647L) Xor obj.DrawingName.GetHashCode()
            End If

            If obj.StyleName IsNot Nothing Then
                hashCode = CInt((hashCode * 397L) Mod 2147483647L) Xor obj.StyleName.GetHashCode()
            End If

            If obj.LabelType IsNot Nothing Then
                hashCode = CInt((hashCode * 397L) Mod 2147483647L) Xor obj.LabelType.GetHashCode()
            End If

            Return hashCode
        End Function
    End Class
End Class
End Namespace
