' Rotates the selected Civil 3D COGO points about a picked base point by an angle typed in
' degrees. The prompts run in order: point selection, base point, then angle. Cancelling any of
' them ends the command with nothing changed. A single rotation about the Z axis is then applied
' to every selected point in one transaction.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices

''' <summary>
''' Rotates the project's points: the COGO points the user selects turn about a picked base point by an
''' angle typed in degrees (counter-clockwise).
''' </summary>
Public Class rotator

    Public Sub RotPoint()
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = acDoc.Editor

        Dim pso As New PromptSelectionOptions()
        pso.MessageForAdding = "Select the points to rotate"
        ' The DXF start-name filter lets only COGO points into the selection, so the CogoPoint
        ' cast below holds.
        Dim psr As PromptSelectionResult = ed.GetSelection(pso, New SelectionFilter(New TypedValue() {New TypedValue(CInt(DxfCode.Start), "AECC_COGO_POINT")}))
        If psr.Status <> PromptStatus.OK Then Exit Sub

        Dim ppr As PromptPointResult = ed.GetPoint(vbLf & "Base point of the rotation: ")
        If ppr.Status <> PromptStatus.OK Then Exit Sub

        Dim pdr As PromptDoubleResult = ed.GetDouble(vbLf & "Rotation angle in degrees: ")
        If pdr.Status <> PromptStatus.OK Then Exit Sub

        ' Degrees are converted to radians. For example, 90 becomes about 1.5708, which turns a
        ' point at (10,0) about the origin to (0,10).
        Dim rotation As Matrix3d = Matrix3d.Rotation(pdr.Value * Math.PI / 180.0, Vector3d.ZAxis, ppr.Value)
        Using tr As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            For Each id As ObjectId In psr.Value.GetObjectIds()
                Dim pt As CogoPoint = CType(tr.GetObject(id, OpenMode.ForWrite), CogoPoint)
                pt.TransformBy(rotation)
            Next
            ' Without Commit, the transformations are rolled back when the transaction is
            ' disposed.
            tr.Commit()
        End Using
        ed.WriteMessage(vbLf & psr.Value.Count & " point(s) rotated" & vbLf)
    End Sub

End Class
