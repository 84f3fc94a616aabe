' Records one label style from a named drawing, holding its name, object id and label type. The
' constructor sets IsInDrawing by looking the style name up in SurfaceLabelsExportImport's slope
' or elevation style list, so those lists must be filled before any instance is built. A single
' shared comparer treats two records as equal when the drawing name, style name and label type all
' match.
Imports Autodesk.AutoCAD.DatabaseServices
Imports CivilEssentials.ControlsUI

Namespace SurfaceLabels
Public Class DrawingSurfaceLabel

    Public Property DrawingName As String
    Public Property StyleName As String
    Public Property StyleObjId As ObjectId
    Public Property IsInDrawing As Boolean
    Public Property LabelType As String

    ''' <summary>
    ''' The ByRef arguments are only read. IsInDrawing is set only for the two type names below; any
    ''' other type leaves it False.
    ''' </summary>
    Public Sub New(ByRef dwgName As String, ByRef name As String, ByRef type As String, ByRef objId As ObjectId)
        DrawingName = dwgName
        StyleName = name
        StyleObjId = objId
        LabelType = type

        Select Case type
            Case "AeccDbSurfaceSlopeLabel"
                IsInDrawing = SurfaceLabelsExportImport.SurfaceSlopeLabelStyleList.ContainsKey(name)
            Case "AeccDbSurfaceElevLabel"
                IsInDrawing = SurfaceLabelsExportImport.SurfaceElevLabelStyleList.ContainsKey(name)
        End Select

    End Sub

#Region "Comparer"


    ''' <summary>
    ''' The comparer keeps no state, so one shared instance serves every caller.
    ''' </summary>
    Private Shared ReadOnly DrawingNameStyleNameLabelTypeComparerInstance As DrawingNameStyleNameLabelTypeEqualityComparer = New DrawingNameStyleNameLabelTypeEqualityComparer()

    Public Shared ReadOnly Property DrawingNameStyleNameLabelTypeComparer As IEqualityComparer(Of DrawingSurfaceLabel)
        Get
            Return DrawingNameStyleNameLabelTypeComparerInstance
        End Get
    End Property

    Private NotInheritable Class DrawingNameStyleNameLabelTypeEqualityComparer
        Implements IEqualityComparer(Of DrawingSurfaceLabel)


        Public Overloads Function Equals(x As DrawingSurfaceLabel, y As DrawingSurfaceLabel) As Boolean Implements IEqualityComparer(Of DrawingSurfaceLabel).Equals
            If ReferenceEquals(x, y) Then Return True
            If ReferenceEquals(x, Nothing) Then Return False
            If ReferenceEquals(y, Nothing) Then Return False
            ' Records of different runtime types never match, even when all three fields are
            ' equal.
            If (x.[GetType]() IsNot y.[GetType]()) Then Return False
            ' String.Equals is ordinal and case-sensitive, and two Nothing values count as equal.
            Return String.Equals(x.DrawingName, y.DrawingName) AndAlso String.Equals(x.StyleName, y.StyleName) AndAlso String.Equals(x.LabelType, y.LabelType)
        End Function

        Public Overloads Function GetHashCode(obj As DrawingSurfaceLabel) As Integer Implements IEqualityComparer(Of DrawingSurfaceLabel).GetHashCode
            Dim hashCode As Integer = 0
            ' Each non-null field multiplies the running hash by 397 in Long, reduces it modulo
            ' 2^31-1, then XORs in the field's hash. The first field starts from 0, so it
            ' contributes its own hash unchanged. Nothing fields are skipped, which keeps the hash
            ' consistent with Equals.
            If obj.DrawingName IsNot Nothing Then hashCode = CType((hashCode * CType(&H18D, Long)) Mod &H7FFFFFFF, Integer) Xor obj.DrawingName.GetHashCode()
            If obj.StyleName IsNot Nothing Then hashCode = CType((hashCode * CType(&H18D, Long)) Mod &H7FFFFFFF, Integer) Xor obj.StyleName.GetHashCode()
            If obj.LabelType IsNot Nothing Then hashCode = CType((hashCode * CType(&H18D, Long)) Mod &H7FFFFFFF, Integer) Xor obj.LabelType.GetHashCode()
            Return hashCode
        End Function
    End Class

#End Region

End Class
End Namespace
