' Wraps common AutoCAD operations on the active drawing: setting the current view to frame a
' rectangle, listing every layer and text style name through a read-only transaction, and
' prompting the user for a point. Each routine fetches MdiActiveDocument itself, so it acts on
' whichever drawing is active when called and needs an open document. The three point prompts
' differ only in whether a base point is shown and in how a cancelled prompt is reported to the
' caller.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry

Module qM_AutoCADcommands
    Public Sub solleRen_Zoom(pMin As Point3d, pMax As Point3d)

        ' Absolute differences give the box size whichever corner is larger, but the centre below
        ' is measured from pMin, so pMin is expected to be the lower-left corner.
        Dim dblDifX As Double = Math.Abs(pMax.X - pMin.X)
        Dim dblDifY As Double = Math.Abs(pMax.Y - pMin.Y)

        Dim ptCenter As New Point2d(pMin.X + (dblDifX / 2), pMin.Y + (dblDifY / 2))

        Dim viewNew As New ViewTableRecord
        ' Compares the new record's default height-to-width ratio with the box's. A box relatively
        ' taller than that view, such as 10 wide by 40 high (ratio 4), gets its height fitted;
        ' otherwise its width is fitted, so the whole box stays visible. A box of zero width but
        ' non-zero height gives an infinite ratio under Double division and takes the height
        ' branch.
        If viewNew.Height / viewNew.Width < dblDifY / dblDifX Then
            viewNew.Height = dblDifY
        Else
            viewNew.Width = dblDifX
        End If


        viewNew.CenterPoint = ptCenter
        ' Looking along +Z gives a plan view of the XY plane, centred on the box midpoint.
        viewNew.ViewDirection = New Vector3d(0, 0, 1)
        Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SetCurrentView(viewNew)

    End Sub


    Public Function solleRen_GetAllLayers() As List(Of String)
        Dim ret_lstLayers As New List(Of String)
        Dim objDB As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

        ' Names are gathered in the table's enumeration order. The transaction only reads, and
        ' committing ends it without changes.
        Using objTrans As Transaction = objDB.TransactionManager.StartTransaction
            Dim objLayerTable As Autodesk.AutoCAD.DatabaseServices.LayerTable
            objLayerTable = CType(objTrans.GetObject(objDB.LayerTableId, OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.LayerTable)
            For Each objLayerId As ObjectId In objLayerTable
                Dim objLayer As LayerTableRecord
                objLayer = CType(objTrans.GetObject(objLayerId, OpenMode.ForRead), LayerTableRecord)
                ret_lstLayers.Add(objLayer.Name)
            Next
            objTrans.Commit()
        End Using

        Return ret_lstLayers
    End Function

    Public Function solleRen_GetAllTextStyles() As List(Of String)
        Dim ret_lstTextStyles As New List(Of String)
        Dim objDB As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

        Using objTrans As Transaction = objDB.TransactionManager.StartTransaction
            Dim objTableStyle As TextStyleTable
            objTableStyle = CType(objTrans.GetObject(objDB.TextStyleTableId, OpenMode.ForRead), TextStyleTable)
            For Each objStyleId As ObjectId In objTableStyle
                Dim objStyle As TextStyleTableRecord
                objStyle = CType(objTrans.GetObject(objStyleId, OpenMode.ForRead), TextStyleTableRecord)
                ret_lstTextStyles.Add(objStyle.Name)
            Next
            objTrans.Commit()
        End Using

        Return ret_lstTextStyles

    End Function

    Public Function solleRen_GetPoint(q_Message As String) As Point3d
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Dim getPointOptions As New PromptPointOptions("")
        getPointOptions.Message = vbLf & q_Message

        Dim ptRes As PromptPointResult = acDoc.Editor.GetPoint(getPointOptions)
        ' Value is read before the status check, and only Cancel is handled specially, so any
        ' other non-OK status still returns whatever Value holds.
        Dim ptWcsLl As Point3d = ptRes.Value

        If ptRes.Status = PromptStatus.Cancel Then
            ' Point3d is a structure, so Nothing here yields its default value, the origin.
            ' Callers cannot tell this apart from a picked origin, which is what
            ' solleRen_GetPointOrNull avoids.
            Return Nothing
        End If

        Return ptWcsLl
    End Function

    Public Function qF_GetPoint(q_Message As String, q_ptBase As Point3d) As Point3d
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Dim getPointOptions As New PromptPointOptions("")

        ' With a base point set, the editor draws a rubber-band line from q_ptBase while the user
        ' picks.
        getPointOptions.UseBasePoint = True
        getPointOptions.BasePoint = q_ptBase

        getPointOptions.Message = vbLf & q_Message

        Dim ptRes As PromptPointResult = acDoc.Editor.GetPoint(getPointOptions)
        Dim ptWcsLl As Point3d = ptRes.Value

        If ptRes.Status = PromptStatus.Cancel Then
            Return Nothing
        End If

        Return ptWcsLl
    End Function

    Public Function solleRen_GetPointOrNull(q_Message As String) As Point3d?
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Dim getPointOptions As New PromptPointOptions("")
        getPointOptions.Message = vbLf & q_Message

        Dim ptRes As PromptPointResult = acDoc.Editor.GetPoint(getPointOptions)
        Dim ptWcsLl As Point3d = ptRes.Value

        If ptRes.Status = PromptStatus.Cancel Then
            ' The return type is nullable, so Nothing here is a real null that callers can test
            ' with HasValue.
            Return Nothing
        End If

        Return ptWcsLl
    End Function

End Module
