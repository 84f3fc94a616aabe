Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

''' <summary>
''' Subclass to build CompBldr in the current space
''' </summary>
Public Class CompBldrCurSpace
    Inherits CompBldr
    Public Sub New(ByVal db As Database)
        MyBase.New(db)
    End Sub
    ''' <summary>
    ''' Opens whichever space is current, model or a paper layout, for writing. It needs _trans to
    ''' be started already.
    ''' </summary>
    Protected Overrides Sub SetCurrentBlkTblRec()
        Debug.Assert(_trans <> Nothing)
        m_blkRec = _trans.GetObject(_db.CurrentSpaceId, OpenMode.ForWrite, False)
    End Sub
End Class
