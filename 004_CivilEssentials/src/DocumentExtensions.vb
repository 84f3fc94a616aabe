Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Module DocumentExtensions
    <Runtime.CompilerServices.Extension()>
    Public Function IsInLayout(ByVal doc As Document) As Boolean
        ' Any layout tab counts, whether paper space or a floating viewport is active.
        Return Not doc.IsInModel()
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function IsInModel(ByVal doc As Document) As Boolean
        ' TileMode is true only on the Model tab.
        Return doc.Database.TileMode
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function IsInLayoutPaper(ByVal doc As Document) As Boolean
        ' True only on a layout tab whose current viewport is the paper space viewport; false
        ' inside a floating viewport.
        Dim bIsInLayoutPaper As Boolean = True
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        ' Must be in layout AND be in Paper Space
        If db.TileMode = True Then ' In Model-Layout[TileMode = true]
            bIsInLayoutPaper = False
        Else ' In Paper Layout [TileMode = false]
            'Check if in Paper Space via Current Viewport 
            If db.PaperSpaceVportId = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null Then
                bIsInLayoutPaper = False
            ElseIf ed.CurrentViewportObjectId = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null Then 'No view ports
                bIsInLayoutPaper = False
            ElseIf (ed.CurrentViewportObjectId = doc.Database.PaperSpaceVportId) Then ' In Paper Space via Current Viewport
                bIsInLayoutPaper = True
            Else 'In Model Space
                bIsInLayoutPaper = False
            End If
        End If
        Return bIsInLayoutPaper
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function IsInLayoutViewport(ByVal doc As Document) As Boolean
        ' And evaluates both sides; true only on a layout tab with a floating viewport active.
        Return doc.IsInLayout() And Not doc.IsInLayoutPaper()
    End Function
End Module
