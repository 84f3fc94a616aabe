' Stores a block table record id and name as a Block, with its space set to the record kind.
Imports Autodesk.AutoCAD.DatabaseServices
Public Class BlockTblRec
    Inherits Block

    Sub New(ByVal blkObjId As ObjectId, ByVal name As String, Optional ByVal OnlyFirstAtt As Boolean = False)
        m_UseFirstAttOnly = OnlyFirstAtt
        m_ObjId = blkObjId
        m_Name = name
        ' Space holds the enum member's name as text, so string filters on Space can match this
        ' kind.
        m_Space = BlkType.BlkTblRec.ToString
    End Sub

End Class
