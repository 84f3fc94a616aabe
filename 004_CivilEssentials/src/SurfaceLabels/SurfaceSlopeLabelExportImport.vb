' Turns a Civil 3D surface slope label into a block of pipe-prefixed text lines and builds a new
' label from such a block. GetLabelContentsToWrite reads a label, fills 23 fixed slots (0 to 22)
' and then appends override pairs. GetValuesToCreateLabel reads a component list, using the same
' slot indices, into the shared SurfaceLabelInfo, and it must run before CreateSurfaceLabel, which
' consumes those values. SurfaceLabelInfo is never constructed here, so it has to be assigned
' first. Option Compare Text makes the `=` string tests below case-insensitive.
Option Compare Text

Imports System.IO
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports CivilEssentials.Classes
Imports CivilEssentials.CustomExtensions
Imports OSGeo.MapGuide


Namespace SurfaceLabels
 
Public Class SurfaceSlopeLabelExportImport
    Implements ISurfaceLabelImportExport
    '
    Private Const LabelTypeLabel As String = "LabelType:"
    Private Const LabelTypeSlopeLabel As String = "LabelTypeSlope:"
    Private Const SurfaceFileLabel As String = "SurfaceFileName:"
    Private Const NorthingLabel As String = "Northing:"
    Private Const EastingLabel As String = "Easting:"
    Private Const Northing1Label As String = "Northing1:"
    Private Const Easting1Label As String = "Easting1:"
    Private Const IsPinnedLabel As String = "IsPinned:"
    Private Const RotationAngleLabel As String = "RotationAngle:"
    Private Const IsReversedLabel As String = "IsReversed:"
    Private Const LayerLabel As String = "Layer:"
    Private Const LayerColorLabel As String = "LayerColor:"
    Private Const LayerLineTypeLabel As String = "LayerLineType:"
    Private Const LayerIsFrozenLabel As String = "IsLayerFrozen:"
    Private Const LayerIsOffLabel As String = "IsLayerOff:"
    Private Const LayerIsLockedLabel As String = "IsLayerLocked:"
    Private Const IsDraggedLabel As String = "IsDragged:"
    Private Const DraggedOffsetXLabel As String = "DraggedOffsetX:"
    Private Const DraggedOffsetYLabel As String = "DraggedOffsetY:"
    Private Const DraggedOffsetZLabel As String = "DraggedOffsetZ:"
    Private Const DraggedOffsetLengthLabel As String = "DraggedOffsetLength:"
    '
    Private Const LabelTypeIndex As Integer = 0
    ''' <summary>
    ''' The one-point/two-point kind is kept in the last fixed slot, after the second point at 20
    ''' and 21.
    ''' </summary>
    Private Const LabelTypeSlopeIndex As Integer = 22
    Private Const SurfaceFileIndex As Integer = 2
    Private Const NorthingIndex As Integer = 3
    Private Const EastingIndex As Integer = 4
    Private Const NorthingIndex1 As Integer = 20
    Private Const EastingIndex1 As Integer = 21
    Private Const IsPinnedIndex As Integer = 5
    ''' <summary>
    ''' Slot 7 is written with no prefix and no value, so reading it leaves an empty string.
    ''' </summary>
    Private Const RotationAngleIndex As Integer = 7
    Private Const IsReversedIndex As Integer = 8
    Private Const LayerIndex As Integer = 9
    Private Const LayerColorIndex As Integer = 15
    Private Const LayerLineTypeIndex As Integer = 16
    Private Const LayerIsFrozenIndex As Integer = 17
    Private Const LayerIsOffIndex As Integer = 18
    Private Const LayerIsLockedIndex As Integer = 19
    Private Const IsDraggedIndex As Integer = 10
    Private Const DraggedOffsetXIndex As Integer = 11
    Private Const DraggedOffsetYIndex As Integer = 12
    Private Const DraggedOffsetZIndex As Integer = 13
    Private Const DraggedOffsetLengthIndex As Integer = 14
    ''' <summary>
    ''' This equals the count of fixed slots (0 to 22), so Skip(LastIndexNumber) starts at the first
    ''' override line.
    ''' </summary>
    Private Const LastIndexNumber As Integer = 23
    '
    Public Property SurfaceLabelInfo As SurfaceLabelInformation Implements ISurfaceLabelImportExport.SurfaceLabelInfo
    '
    Public Sub CreateSurfaceLabel() Implements ISurfaceLabelImportExport.CreateSurfaceLabel
        '
        Dim labelObjId As ObjectId
        '
        Dim labelstyleObjId As ObjectId
        ' Because the property is passed ByRef, VB copies the out value back into StyleObjId, so a
        ' style name missing from the list leaves it at the default ObjectId.
        If SurfaceLabelsExportImport.SurfaceSlopeLabelStyleList.TryGetValue(SurfaceLabelInfo.StyleName, SurfaceLabelInfo.StyleObjId) Then
            labelstyleObjId = SurfaceLabelInfo.StyleObjId
        Else
            ' An unknown style name falls back to the shared default slope label style.
            labelstyleObjId = SurfaceLabelsExportImport.SurfaceSlopeLabelStyleDefaultStyleId
        End If
        '
        'To create a surface slope label
        If SurfaceLabelInfo.LabelSlopeType = "1" Then
            ' Point2d takes X from Easting and Y from Northing, which undoes the writer's mapping
            ' of Location.Y to Northing and Location.X to Easting.
            labelObjId =
                SurfaceSlopeLabel.Create(SurfaceLabelInfo.Surface.ObjectId,
                                         New Point2d(SurfaceLabelInfo.Easting,
                                                      SurfaceLabelInfo.Northing),
                                         New Point2d(SurfaceLabelInfo.Easting1,
                                                      SurfaceLabelInfo.Northing1))
        Else
            ' Easting1 and Northing1 are ignored here, which matches the zeros the writer stores
            ' for one-point labels.
            labelObjId =
                SurfaceSlopeLabel.Create(SurfaceLabelInfo.Surface.ObjectId,
                                         New Point2d(SurfaceLabelInfo.Easting,
                                                      SurfaceLabelInfo.Northing))
        End If
        '
        'Get the surface slope label created so that we can modify its properties
        Dim newSurfaceSlopeLabel As SurfaceSlopeLabel =
            labelObjId.GetObject(OpenMode.ForWrite)
        '
        'Apply StyleId
        newSurfaceSlopeLabel.StyleId = labelstyleObjId
        '
        'Apply LayerId
        newSurfaceSlopeLabel.LayerId = SurfaceLabelInfo.LayerId
        '
        'To include "Overriding contents" in the created surface slope label
        SurfaceLabelsExportImport.ApplyTextOverrides(SurfaceLabelInfo.TextOverrides, newSurfaceSlopeLabel)
    End Sub
    '
    Public Function GetLabelContentsToWrite(ByVal acDocEd As Editor, ByVal qiDt As ObjectId, ByVal labelContentsToWrite As String) As String Implements ISurfaceLabelImportExport.GetLabelContentsToWrite
        '
        'Not to use error handling command given by autodesk but the reason is not known to throw Uncaught exception but handled it
        Dim labelContentsOnEntry As String = labelContentsToWrite
        ' The "StartLabel:" line is also appended inside the Try, so any failure discards it
        ' together with the slots.
        Try
            Dim labelToWrite As SurfaceSlopeLabel = qiDt.GetObject(OpenMode.ForRead)
            '
            'initiating list so that its content can be indexed
            Dim ls As New List(Of String) From {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
            ' When the object is not a slope label, nothing is appended, not even "StartLabel:".
            If labelToWrite IsNot Nothing Then
                '
                'If label doesn't have a Feature ID then old styles will throw error
                Dim surfaceObjId As ObjectId = labelToWrite.FeatureId
                ' The surface is opened only to record its name in slot 1.
                Dim labelSurface As Surface = surfaceObjId.GetObject(OpenMode.ForRead)
                'routine to save the contents of the label into a string
                '.GetRXClass.Name refers to Object Class e.g. GradeElevationLabel
                Dim sLabelType As String = labelToWrite.GetRXClass.Name
                'Setting the SlopeLabelType
                labelContentsToWrite = labelContentsToWrite & "StartLabel:" & Environment.NewLine
                ' Each slot holds "|" + prefix + value + newline. Slots are joined in index order,
                ' not in the order they are assigned, so slot 22 is written after the layer
                ' attributes.
                ls(LabelTypeIndex) = "|" & LabelTypeLabel & sLabelType & Environment.NewLine
                ' This slot uses a literal prefix, and the reader strips the same literal.
                ls(1) = "|" & "SurfaceName:" & labelSurface.Name & Environment.NewLine
                ' The drawing's OriginalFileName is stored as the surface file; CreateSurfaceLabel
                ' does not use it.
                ls(SurfaceFileIndex) = "|" & SurfaceFileLabel & acDocEd.Document.Database.OriginalFileName & Environment.NewLine
                ' Example: a label at X=1000, Y=2000 writes "Northing:2000" here and
                ' "Easting:1000" on the next line.
                ls(NorthingIndex) = "|" & NorthingLabel & labelToWrite.Location.Y & Environment.NewLine
                ls(EastingIndex) = "|" & EastingLabel & labelToWrite.Location.X & Environment.NewLine
                ' Concatenation turns the enum into text, and CreateSurfaceLabel tests that text
                ' against "1".
                ls(LabelTypeSlopeIndex) = "|" & LabelTypeSlopeLabel & labelToWrite.SlopeLabelType & Environment.NewLine
                If labelToWrite.SlopeLabelType = SurfaceSlopeLabelType.TwoPoint Then
                    ls(NorthingIndex1) = "|" & Northing1Label & labelToWrite.Location2.Y & Environment.NewLine
                    ls(EastingIndex1) = "|" & Easting1Label & labelToWrite.Location2.X & Environment.NewLine
                Else
                    ' One-point labels still write zeros, so the reader finds a number in slots 20
                    ' and 21 and the count of fixed slots stays at 23.
                    ls(NorthingIndex1) = "|" & Northing1Label & "0" & Environment.NewLine
                    ls(EastingIndex1) = "|" & Easting1Label & "0" & Environment.NewLine
                End If
                ' IsPinned is written with an empty value.
                ls(IsPinnedIndex) = "|" & IsPinnedLabel & Environment.NewLine
                ls(6) = "|" & "StyleName:" & labelToWrite.StyleName & Environment.NewLine
                ' Slot 7 carries no RotationAngle prefix or value.
                ls(7) = "|" & Environment.NewLine
                ' Under Option Compare Text this test ignores case. Only a class name equal to
                ' PlaceHolder writes the label's actual Reversed value; every other label writes
                ' False.
                If sLabelType = "PlaceHolder" Then
                    ls(8) = "|" & IsReversedLabel & labelToWrite.Reversed & Environment.NewLine
                Else
                    ls(8) = "|" & IsReversedLabel & False & Environment.NewLine
                End If
                ls(LayerIndex) = "|" & LayerLabel & labelToWrite.Layer & Environment.NewLine
                ' The label's LabelLocation X and Y go into the drag-offset slots. Z is always 0
                ' and the length is left empty.
                ls(IsDraggedIndex) = "|" & IsDraggedLabel & labelToWrite.Dragged() & Environment.NewLine
                ls(DraggedOffsetXIndex) = "|" & DraggedOffsetXLabel & labelToWrite.LabelLocation.X & Environment.NewLine
                ls(DraggedOffsetYIndex) = "|" & DraggedOffsetYLabel & labelToWrite.LabelLocation.Y & Environment.NewLine
                ls(DraggedOffsetZIndex) = "|" & DraggedOffsetZLabel & "0" & Environment.NewLine
                ls(DraggedOffsetLengthIndex) = "|" & DraggedOffsetLengthLabel & Environment.NewLine
                ' The label's layer record supplies the color index, linetype name and the frozen,
                ' off and locked flags for slots 15 to 19.
                Dim acLyrTblRec As LayerTableRecord = labelToWrite.LayerId.GetObject(OpenMode.ForRead)
                ls(LayerColorIndex) = "|" & LayerColorLabel & acLyrTblRec.Color.ColorIndex & Environment.NewLine
                ls(LayerLineTypeIndex) = "|" & LayerLineTypeLabel & CType(acLyrTblRec.LinetypeObjectId.GetObject(OpenMode.ForRead), LinetypeTableRecord).Name & Environment.NewLine
                ls(LayerIsFrozenIndex) = "|" & LayerIsFrozenLabel & acLyrTblRec.IsFrozen.ToString & Environment.NewLine
                ls(LayerIsOffIndex) = "|" & LayerIsOffLabel & acLyrTblRec.IsOff.ToString & Environment.NewLine
                ls(LayerIsLockedIndex) = "|" & LayerIsLockedLabel & acLyrTblRec.IsLocked.ToString & Environment.NewLine
                '
                labelContentsToWrite &= String.Join("", ls)
                'To collect the overridden contents & style names
                For Each item In labelToWrite.GetTextComponentIds()
                    'Check if the label is an Overriden component
                    If labelToWrite.IsTextComponentOverriden(CType(item, ObjectId)) Then
                        'If yes, then get this ObjectId
                        Dim textObjId As LabelStyleTextComponent =
                            TryCast(CType(item, ObjectId).GetObject(OpenMode.ForRead), LabelStyleTextComponent)
                        'Get the Overriden contents & style names
                        labelContentsToWrite =
                            $"{labelContentsToWrite}|OverrideContent:{textObjId.Text.Contents.Value}{Environment.NewLine}"
                        ' Each overridden component adds a content line followed by its
                        ' component-name line, after all fixed slots. The reader passes every line
                        ' from index 23 onward into TextOverrides.
                        labelContentsToWrite =
                            $"{labelContentsToWrite}|OverrideComponentName:{textObjId.General.Name}{Environment.NewLine}"
                    End If
                Next
            End If
        Catch ex As Exception
            labelContentsToWrite = labelContentsOnEntry
        End Try
        ' The parameter is passed ByVal. If an exception occurs, the contents as passed in are
        ' returned, so no partial record is written.
        Return labelContentsToWrite
    End Function

    ''' <summary>
    ''' Each value is taken from its slot by deleting the prefix with Replace. The list is expected
    ''' in the same slot order that GetLabelContentsToWrite writes.
    ''' </summary>
    Public Sub GetValuesToCreateLabel(ByRef labelComponents As List(Of String), ByVal surfaces As Dictionary(Of String, Surface)) Implements ISurfaceLabelImportExport.GetValuesToCreateLabel
        '
        SurfaceLabelInfo.LabelSlopeType = labelComponents(LabelTypeSlopeIndex).Replace(LabelTypeSlopeLabel, "").Trim
        'Get the name of the surface file that was used to produce the label in the .txt file and assign it to SurfaceFileName
        SurfaceLabelInfo.SurfaceFileName = labelComponents(SurfaceFileIndex).Replace(SurfaceFileLabel, "").Trim
        'Get the surface name from the .txt file
        SurfaceLabelInfo.SurfaceName = labelComponents(1).Replace("SurfaceName:", "").Trim
        'Look up the surface by its name and assign it to Surface
        surfaces.TryGetValue(SurfaceLabelInfo.SurfaceName, SurfaceLabelInfo.Surface)
        'Get the remaining components from the .txt file
        SurfaceLabelInfo.Northing = labelComponents(NorthingIndex).Replace(NorthingLabel, "").ToDouble
        SurfaceLabelInfo.Easting = labelComponents(EastingIndex).Replace(EastingLabel, "").ToDouble
        ' For one-point labels these read back the zeros written by the writer.
        SurfaceLabelInfo.Northing1 = labelComponents(NorthingIndex1).Replace(Northing1Label, "").ToDouble
        SurfaceLabelInfo.Easting1 = labelComponents(EastingIndex1).Replace(Easting1Label, "").ToDouble
        SurfaceLabelInfo.IsPinned = labelComponents(IsPinnedIndex).Replace(IsPinnedLabel, "").ToBool
        SurfaceLabelInfo.StyleName = labelComponents(6).Replace("StyleName:", "").Trim
        SurfaceLabelInfo.Layer = labelComponents(LayerIndex).Replace(LayerLabel, "").Trim
        ' Color and linetype are not trimmed, unlike the name fields.
        SurfaceLabelInfo.LayerColor = labelComponents(LayerColorIndex).Replace(LayerColorLabel, "")
        SurfaceLabelInfo.LayerLineType = labelComponents(LayerLineTypeIndex).Replace(LayerLineTypeLabel, "")
        SurfaceLabelInfo.IsLayerFrozen = labelComponents(LayerIsFrozenIndex).Replace(LayerIsFrozenLabel, "").ToBool
        SurfaceLabelInfo.IsLayerOff = labelComponents(LayerIsOffIndex).Replace(LayerIsOffLabel, "").ToBool
        SurfaceLabelInfo.IsLayerLocked = labelComponents(LayerIsLockedIndex).Replace(LayerIsLockedLabel, "").ToBool
        ' The returned id becomes the label's LayerId in CreateSurfaceLabel; LayerLineType is read
        ' but not passed here.
        SurfaceLabelInfo.LayerId =
            CELayer.IsExisted(SurfaceLabelInfo.Layer,
                                   SurfaceLabelInfo.LayerColor,
                                   SurfaceLabelInfo.IsLayerFrozen,
                                   SurfaceLabelInfo.IsLayerOff,
                                   SurfaceLabelInfo.IsLayerLocked)
        ' Rotation, reversal, pin and drag values are stored, but CreateSurfaceLabel applies none
        ' of them.
        SurfaceLabelInfo.RotationAngle = labelComponents(RotationAngleIndex).Replace(RotationAngleLabel, "").ToDouble
        SurfaceLabelInfo.IsReversed = labelComponents(IsReversedIndex).Replace(IsReversedLabel, "").ToBool
        SurfaceLabelInfo.IsDragged = labelComponents(IsDraggedIndex).Replace(IsDraggedLabel, "").ToBool
        SurfaceLabelInfo.DraggedOffsetX = labelComponents(DraggedOffsetXIndex).Replace(DraggedOffsetXLabel, "").ToDouble
        SurfaceLabelInfo.DraggedOffsetY = labelComponents(DraggedOffsetYIndex).Replace(DraggedOffsetYLabel, "").ToDouble
        SurfaceLabelInfo.DraggedOffsetZ = labelComponents(DraggedOffsetZIndex).Replace(DraggedOffsetZLabel, "").ToDouble
        SurfaceLabelInfo.DraggedOffsetLength = labelComponents(DraggedOffsetLengthIndex).Replace(DraggedOffsetLengthLabel, "").ToDouble
        ' Example: a list with 27 entries gives four override lines, that is, two content/name
        ' pairs.
        SurfaceLabelInfo.TextOverrides = labelComponents.Skip(LastIndexNumber).ToList
    End Sub

End Class
End Namespace
