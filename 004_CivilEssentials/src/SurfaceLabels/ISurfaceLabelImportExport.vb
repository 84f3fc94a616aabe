' Declares four members an implementing class must supply: a parameterless CreateSurfaceLabel, a
' step taking label component strings and surfaces keyed by string, a function returning text
' built from an editor, object id and input text, and a SurfaceLabelInformation property.
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports CivilEssentials.Classes.SurfaceLabelInformation

Namespace SurfaceLabels

Friend Interface ISurfaceLabelImportExport

    Sub CreateSurfaceLabel()

    Sub GetValuesToCreateLabel(ByRef labelComponents As List(Of String), surfaces As Dictionary(Of String, Autodesk.Civil.DatabaseServices.Surface))

    Function GetLabelContentsToWrite(acDocEd As Editor, qiDt As ObjectId, labelContentsToWrite As String) As String


    Property SurfaceLabelInfo() As CivilEssentials.Classes.SurfaceLabelInformation

End Interface

End Namespace
