' Wraps a block table record as a Block, keeping its object id, name, first-attribute flag and a
' BlkTblRec space tag.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class BlockTblRec
    Inherits Block

    Public Sub New(ByVal blkObjId As ObjectId, ByVal name As String, Optional ByVal OnlyFirstAtt As Boolean = False)
        m_UseFirstAttOnly = OnlyFirstAtt
        m_ObjId = blkObjId
        m_Name = name
        m_Space = Block.BlkType.BlkTblRec.ToString
    End Sub


End Class
