Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' The attributes of a block: the attribute references of a block reference, or the attribute
''' definitions of a block table record, as id, tag and value; optionally only the first one.
''' </summary>
Public Class Attributes

    Private ReadOnly m_Ids As New List(Of ObjectId)
    Private ReadOnly m_Tags As New List(Of String)
    Private ReadOnly m_Values As New List(Of String)
    Private ReadOnly m_UseFirstAttOnly As Boolean

    Public Property SearchAttValue As String = ""

    Public Sub New(blkObjId As ObjectId, blockName As String, useFirstAttOnly As Boolean)
        m_UseFirstAttOnly = useFirstAttOnly
        If blkObjId.IsNull Then Exit Sub
        Using tr As Transaction = blkObjId.Database.TransactionManager.StartTransaction()
            Dim obj As DBObject = tr.GetObject(blkObjId, OpenMode.ForRead)
            Dim ids As IEnumerable(Of ObjectId) = Nothing
            If TypeOf obj Is BlockReference Then
                ids = CType(obj, BlockReference).AttributeCollection
            ElseIf TypeOf obj Is BlockTableRecord Then
                ids = CType(obj, BlockTableRecord)
            End If
            If ids IsNot Nothing Then
                For Each id As ObjectId In ids
                    Dim att As DBObject = tr.GetObject(id, OpenMode.ForRead)
                    If TypeOf att Is AttributeReference Then
                        AddAtt(id, CType(att, AttributeReference).Tag, CType(att, AttributeReference).TextString)
                    ElseIf TypeOf att Is AttributeDefinition Then
                        AddAtt(id, CType(att, AttributeDefinition).Tag, CType(att, AttributeDefinition).TextString)
                    End If
                Next
            End If
            tr.Commit()
        End Using
    End Sub

    ''' <summary>Adds one attribute; with UseFirstAttOnly only the first is kept.</summary>
    Public Sub AddAtt(attObjId As ObjectId, tag As String, value As String)
        If m_UseFirstAttOnly AndAlso m_Ids.Count > 0 Then Exit Sub
        m_Ids.Add(attObjId)
        m_Tags.Add(tag)
        m_Values.Add(value)
    End Sub

    ''' <summary>The tag of the first attribute, or "" when there is none.</summary>
    Public ReadOnly Property FirstAttTag As String
        Get
            If m_Tags.Count = 0 Then Return ""
            Return m_Tags(0)
        End Get
    End Property

    ''' <summary>True when one of the attributes holds the value.</summary>
    Public Function BlkRefHasAtt(value As String) As Boolean
        Return m_Values.Contains(value)
    End Function

End Class

''' <summary>One attribute (definition or reference) of a block, read by its id.</summary>
Public Class Attribute

    Public ReadOnly Property AttTag As String = ""
    Public ReadOnly Property AttValue As String = ""

    Public Sub New(attObjId As ObjectId, blockName As String)
        Dim txt As DBText = TryCast(attObjId.GetObject(OpenMode.ForRead), DBText)
        If TypeOf txt Is AttributeDefinition Then
            AttTag = CType(txt, AttributeDefinition).Tag
        ElseIf TypeOf txt Is AttributeReference Then
            AttTag = CType(txt, AttributeReference).Tag
        End If
        If txt IsNot Nothing Then AttValue = txt.TextString
    End Sub

End Class
