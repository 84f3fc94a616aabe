' Builds into whichever space is current by opening the database's current space block record for
' write.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class CompBldrCurSpace
	Inherits CompBldr

	Public Sub New(db As Database)
		MyBase.New(db)
	End Sub

	Protected Overrides Sub SetCurrentBlkTblRec()
		m_blkRec = DirectCast(_trans.GetObject(_db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
	End Sub
End Class
