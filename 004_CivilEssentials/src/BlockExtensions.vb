' Reads and writes block attribute values by tag, ignoring case; each call runs inside its own
' transaction on the active document's database.
Option Compare Text
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Module BlockExtensions

    <System.Runtime.CompilerServices.Extension()> _
    Public Function GetAttribute(ByVal blk As BlockReference, ByVal attName As String) As String
        Using trans As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            For Each id As ObjectId In blk.AttributeCollection
                Dim attRef As AttributeReference = id.GetObject(OpenMode.ForRead)
                ' Both sides are lowered, so "Dwg_No" matches "DWG_NO"; the first matching
                ' attribute wins.
                If attRef.Tag.ToLower = attName.ToLower Then
                    Return attRef.TextString
                End If
            Next
        End Using
        ' No matching tag gives an empty string, the same as an empty attribute value.
        Return ""
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Sub SetAttribute(ByVal blk As BlockReference, ByVal attName As String, ByVal attValue As String)
        Using trans As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            For Each id As ObjectId In blk.AttributeCollection
                Dim attRef As AttributeReference = id.GetObject(OpenMode.ForRead)
                If attRef.Tag.ToLower = attName.ToLower Then
                    attRef.UpgradeOpen()
                    attRef.TextString = attValue
                    ' Commit runs only on a match, after upgrading that one attribute to write;
                    ' otherwise the transaction is disposed without changes.
                    trans.Commit()
                    Return
                End If
            Next
        End Using
        Return
    End Sub

End Module
