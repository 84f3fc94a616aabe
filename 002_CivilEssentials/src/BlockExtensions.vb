' Reads and writes attribute text on a block reference in the active drawing, matching tags
' without regard to case. Each method opens its own transaction on the active document's database
' and acts only on the first matching attribute.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices

Module BlockExtensions

    <System.Runtime.CompilerServices.Extension>
    Public Function GetAttribute(blk As BlockReference, attName As String) As String

        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        Dim currDb As Database
        currDb = doc.Database

        Using trans As Transaction = currDb.TransactionManager.StartTransaction
            For Each attId As ObjectId In blk.AttributeCollection
                Dim attRef As AttributeReference = attId.GetObject(OpenMode.ForRead)
                If attRef.Tag.ToLower = attName.ToLower Then
                    Return attRef.TextString
                End If
            Next
        End Using

        ' Empty is returned both when no tag matches and when the match has empty text.
        Return "" 'Return empty string

    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Sub SetAttribute(blk As BlockReference, attName As String, attValue As String)

        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        Dim currDb As Database
        currDb = doc.Database

        Using trans As Transaction = currDb.TransactionManager.StartTransaction
            For Each attId As ObjectId In blk.AttributeCollection
                Dim attRef As AttributeReference = attId.GetObject(OpenMode.ForRead)
                If attRef.Tag.ToLower = attName.ToLower Then
                    ' The attribute was opened for read, so it must be upgraded before its text
                    ' can change.
                    attRef.UpgradeOpen()
                    attRef.TextString = attValue
                    ' Commit happens only on a match; otherwise the transaction is disposed
                    ' uncommitted and nothing changes.
                    trans.Commit()
                    Exit For
                End If
            Next
        End Using

    End Sub

End Module
