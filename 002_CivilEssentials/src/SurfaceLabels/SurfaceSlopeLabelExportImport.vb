' Writes Civil 3D surface slope labels out as blocks of "|"-prefixed text lines and rebuilds
' labels from such lines. On export, GetLabelContentsToWrite reads the label, its surface and its
' layer and fills a 23-slot list by the index constants. It joins the list under a "StartLabel:"
' line, then appends lines for any overridden text components. On import, the caller passes a list
' of component strings laid out in the same slot order to GetValuesToCreateLabel, which fills
' SurfaceLabelInfo. CreateSurfaceLabel then builds the label from that state, so the two import
' calls must run in that order on the same SurfaceLabelInfo.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports CivilEssentials.Classes

Namespace SurfaceLabels
    Public Class SurfaceSlopeLabelExportImport
        Implements ISurfaceLabelImportExport

#Region "Constants"
        Const LabelTypeLabel As String = "LabelType:"
        Const LabelTypeSlopeLabel As String = "LabelTypeSlope:"
        Const SurfaceFileLabel As String = "SurfaceFileName:"
        Const NorthingLabel As String = "Northing:"
        Const EastingLabel As String = "Easting:"
        Const Northing1Label As String = "Northing1:"
        Const Easting1Label As String = "Easting1:"
        Const IsPinnedLabel As String = "IsPinned:"
        Const RotationAngleLabel As String = "RotationAngle:"
        Const IsReversedLabel As String = "IsReversed:"
        Const LayerLabel As String = "Layer:"
        Const LayerColorLabel As String = "LayerColor:"
        Const LayerLineTypeLabel As String = "LayerLineType:"
        Const LayerIsFrozenLabel As String = "IsLayerFrozen:"
        Const LayerIsOffLabel As String = "IsLayerOff:"
        Const LayerIsLockedLabel As String = "IsLayerLocked:"
        Const IsDraggedLabel As String = "IsDragged:"
        Const DraggedOffsetXLabel As String = "DraggedOffsetX:"
        Const DraggedOffsetYLabel As String = "DraggedOffsetY:"
        Const DraggedOffsetZLabel As String = "DraggedOffsetZ:"
        Const DraggedOffsetLengthLabel As String = "DraggedOffsetLength:"

        Const LabelTypeIndex As Integer = 0
        ''' <summary>
        ''' The slope-specific slots 20–22 sit after the contour-style slots 0–19, so the shared
        ''' fields keep the same positions as in the contour record.
        ''' </summary>
        Const LabelTypeSlopeIndex As Integer = 22
        Const SurfaceFileIndex As Integer = 2
        Const NorthingIndex As Integer = 3
        Const EastingIndex As Integer = 4
        Const NorthingIndex1 As Integer = 20
        Const EastingIndex1 As Integer = 21
        Const IsPinnedIndex As Integer = 5
        Const RotationAngleIndex As Integer = 7
        Const IsReversedIndex As Integer = 8
        Const LayerIndex As Integer = 9
        Const LayerColorIndex As Integer = 15
        Const LayerLineTypeIndex As Integer = 16
        Const LayerIsFrozenIndex As Integer = 17
        Const LayerIsOffIndex As Integer = 18
        Const LayerIsLockedIndex As Integer = 19
        Const IsDraggedIndex As Integer = 10
        Const DraggedOffsetXIndex As Integer = 11
        Const DraggedOffsetYIndex As Integer = 12
        Const DraggedOffsetZIndex As Integer = 13
        Const DraggedOffsetLengthIndex As Integer = 14
        ''' <summary>
        ''' 23 is one past the last fixed slot (22), so import treats every entry from position 23
        ''' on as text-override data.
        ''' </summary>
        Const LastIndexNumber As Integer = 23
#End Region

#Region "Properties"
        ''' <summary>
        ''' This is the state shared by the import methods, and it must be assigned before either
        ''' import method runs, because both dereference it directly.
        ''' </summary>
        Public Property SurfaceLabelInfo As Classes.SurfaceLabelInformation

#End Region

#Region "Methods"
        ''' <summary>
        ''' Builds a slope label from SurfaceLabelInfo as filled by GetValuesToCreateLabel.
        ''' GetObject opens through the database's current top transaction, so the caller must have
        ''' one running.
        ''' </summary>
        Public Sub CreateSurfaceLabel() _
            Implements ISurfaceLabelImportExport.CreateSurfaceLabel
            Dim labelId As ObjectId
            Dim styleId As ObjectId = Nothing

            ' When the style name is found, TryGetValue writes the style id back into
            ' SurfaceLabelInfo.StyleObjId through the ByRef property argument. Otherwise the
            ' shared default slope style is used.
            If SurfaceLabelsExportImport.SurfaceSlopeLabelStyleList.TryGetValue(SurfaceLabelInfo.StyleName, SurfaceLabelInfo.StyleObjId) Then
                styleId = SurfaceLabelInfo.StyleObjId
            Else
                styleId = SurfaceLabelsExportImport.SurfaceSlopeLabelStyleDefaultStyleId
            End If

            ' LabelSlopeType is the string parsed from slot 22, and export writes the enum as an
            ' integer there. Only "1" produces the two-point overload using Easting1/Northing1;
            ' any other text, including an empty slot, makes a one-point label.
            If SurfaceLabelInfo.LabelSlopeType = "1" Then
                labelId = SurfaceSlopeLabel.Create(SurfaceLabelInfo.Surface.ObjectId, New Point2d(SurfaceLabelInfo.Easting, SurfaceLabelInfo.Northing), New Point2d(SurfaceLabelInfo.Easting1, SurfaceLabelInfo.Northing1))
            Else
                ' SurfaceLabelInfo.Surface is Nothing when the surface name was not in the
                ' dictionary passed to GetValuesToCreateLabel, and then this call has no surface
                ' to read ObjectId from.
                labelId = SurfaceSlopeLabel.Create(SurfaceLabelInfo.Surface.ObjectId, New Point2d(SurfaceLabelInfo.Easting, SurfaceLabelInfo.Northing))
            End If
            Dim label As SurfaceSlopeLabel = labelId.GetObject(OpenMode.ForWrite)
            label.StyleId = styleId
            label.LayerId = SurfaceLabelInfo.LayerId
            SurfaceLabelsExportImport.ApplyTextOverrides(SurfaceLabelInfo.TextOverrides, label)
        End Sub

        ''' <summary>
        ''' Appends one "StartLabel:" block to labelContentsToWrite and returns it. If any step
        ''' throws, the message goes to the editor and the text as passed in is returned.
        ''' </summary>
        Public Function GetLabelContentsToWrite(acDocEd As Editor, _
                                                qiDt As ObjectId, _
                                                labelContentsToWrite As String) As String _
                                           Implements ISurfaceLabelImportExport.GetLabelContentsToWrite
            ' A "StartLabel:" line is appended before later steps that can throw, so this snapshot
            ' lets the catch block discard a half-written block.
            Dim labelContentsOnEntry As String = labelContentsToWrite
            Try
                Dim slopeLabel As SurfaceSlopeLabel = qiDt.GetObject(OpenMode.ForRead)
                ' There are 23 empty slots (0–22). Each slot is filled by index and then joined in
                ' index order, so the text order follows the slot numbers, not the order of
                ' assignment. For example, LabelTypeSlope, set early but stored at 22, is the last
                ' fixed line.
                Dim labelcontents As New List(Of String)({"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""})

                ' When the id does not give a slope label, nothing is appended and the input text
                ' is returned unchanged.
                If slopeLabel <> Nothing Then
                    Dim surface As Autodesk.Civil.DatabaseServices.Surface = slopeLabel.FeatureId.GetObject(OpenMode.ForRead)
                    Dim labelTypeName As String = slopeLabel.GetRXClass().Name
                    labelContentsToWrite &= "StartLabel:" & Environment.NewLine
                    labelcontents(LabelTypeIndex) = "|" & LabelTypeLabel & labelTypeName & Environment.NewLine
                    labelcontents(1) = "|SurfaceName:" & surface.Name() & Environment.NewLine
                    labelcontents(SurfaceFileIndex) = "|" & SurfaceFileLabel & acDocEd.Document.Database.OriginalFileName & Environment.NewLine
                    labelcontents(NorthingIndex) = "|" & NorthingLabel & slopeLabel.Location.Y & Environment.NewLine
                    labelcontents(EastingIndex) = "|" & EastingLabel & slopeLabel.Location.X & Environment.NewLine
                    ' The slope type is written as its integer value, and CreateSurfaceLabel later
                    ' compares that text with "1".
                    labelcontents(LabelTypeSlopeIndex) = "|" & LabelTypeSlopeLabel & CInt(slopeLabel.SlopeLabelType) & Environment.NewLine

                    ' Only type 1 has a second location. Other types still write Northing1 and
                    ' Easting1 with "0", so slots 20 and 21 are always present and import can
                    ' index them.
                    If slopeLabel.SlopeLabelType = 1 Then
                        labelcontents(NorthingIndex1) = "|" & Northing1Label & slopeLabel.Location2.Y & Environment.NewLine
                        labelcontents(EastingIndex1) = "|" & Easting1Label & slopeLabel.Location2.X & Environment.NewLine
                    Else
                        labelcontents(NorthingIndex1) = "|" & Northing1Label & "0" & Environment.NewLine
                        labelcontents(EastingIndex1) = "|" & Easting1Label & "0" & Environment.NewLine
                    End If

                    ' The pinned slot is written with the prefix but no value; it keeps position 5
                    ' occupied.
                    labelcontents(IsPinnedIndex) = "|" & IsPinnedLabel & Environment.NewLine
                    labelcontents(6) = "|" & "StyleName:" & slopeLabel.StyleName & Environment.NewLine
                    ' The rotation slot is only "|" with no prefix or value, which keeps slot 7
                    ' present so later positions do not shift.
                    labelcontents(RotationAngleIndex) = "|" & Environment.NewLine

                    If labelTypeName = "PlaceHolder" Then
                        labelcontents(IsReversedIndex) = "|" & IsReversedLabel & slopeLabel.Reversed & Environment.NewLine
                    Else
                        labelcontents(IsReversedIndex) = "|" & IsReversedLabel & False & Environment.NewLine
                    End If

                    labelcontents(LayerIndex) = "|" & LayerLabel & slopeLabel.Layer & Environment.NewLine
                    labelcontents(10) = "|" & IsDraggedLabel & slopeLabel.Dragged & Environment.NewLine
                    ' The dragged X and Y values are taken from the label's LabelLocation, Z is
                    ' always written as "0", and the length slot is left empty.
                    labelcontents(11) = "|" & DraggedOffsetXLabel & slopeLabel.LabelLocation.X & Environment.NewLine
                    labelcontents(12) = "|" & DraggedOffsetYLabel & slopeLabel.LabelLocation.Y & Environment.NewLine
                    labelcontents(13) = "|" & DraggedOffsetZLabel & "0" & Environment.NewLine
                    labelcontents(14) = "|" & DraggedOffsetLengthLabel & Environment.NewLine

                    'for write data of layer properties
                    Dim layerTableRec As LayerTableRecord = slopeLabel.LayerId.GetObject(OpenMode.ForRead)
                    ' The colour is written as its ACI colour index number, and import passes that
                    ' text on as LayerColor.
                    labelcontents(LayerColorIndex) = "|" & LayerColorLabel & layerTableRec.Color.ColorIndex & Environment.NewLine
                    ' The linetype name is read by opening the layer's linetype record, which also
                    ' happens inside the try block.
                    labelcontents(LayerLineTypeIndex) = "|" & LayerLineTypeLabel & CType(layerTableRec.LinetypeObjectId.GetObject(OpenMode.ForRead), SymbolTableRecord).Name & Environment.NewLine
                    labelcontents(LayerIsFrozenIndex) = "|" & LayerIsFrozenLabel & layerTableRec.IsFrozen.ToString() & Environment.NewLine
                    labelcontents(LayerIsOffIndex) = "|" & LayerIsOffLabel & layerTableRec.IsOff.ToString() & Environment.NewLine
                    labelcontents(LayerIsLockedIndex) = "|" & LayerIsLockedLabel & layerTableRec.IsLocked.ToString() & Environment.NewLine

                    ' Entries are joined with no separator because each one already ends in a
                    ' newline. Any slot left unset would add nothing.
                    labelContentsToWrite &= String.Join("", labelcontents)

                    ' Override lines come after the fixed block as content/name pairs, so on
                    ' import they land at position 23 and above.
                    For Each id As ObjectId In slopeLabel.GetTextComponentIds
                        If slopeLabel.IsTextComponentOverriden(id) Then
                            Dim labelTextComponent As LabelStyleTextComponent = TryCast(id.GetObject(OpenMode.ForRead), LabelStyleTextComponent)
                            labelContentsToWrite &= "|OverrideContent:" & labelTextComponent.Text.Contents.Value & Environment.NewLine
                            labelContentsToWrite &= "|OverrideComponentName:" & labelTextComponent.General.Name & Environment.NewLine
                        End If
                    Next 'for each text component
                End If

            Catch ex As System.Exception
                ' The error goes to the active document's editor, not to the acDocEd passed in.
                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & ex.Message)
                labelContentsToWrite = labelContentsOnEntry
            End Try
            Return labelContentsToWrite
        End Function

        ''' <summary>
        ''' Reads each field by its slot constant and strips the prefix. The list must hold at least
        ''' 23 entries, or the indexer throws for slots 20–22.
        ''' </summary>
        Public Sub GetValuesToCreateLabel(ByRef labelComponents As List(Of String), _
                                          surfaces As Dictionary(Of String, Autodesk.Civil.DatabaseServices.Surface)) _
                                     Implements ISurfaceLabelImportExport.GetValuesToCreateLabel
            SurfaceLabelInfo.LabelSlopeType = labelComponents(LabelTypeSlopeIndex).Replace(LabelTypeSlopeLabel, "").Trim()
            SurfaceLabelInfo.SurfaceFileName = labelComponents(SurfaceFileIndex).Replace(SurfaceFileLabel, "").Trim()
            SurfaceLabelInfo.SurfaceName = labelComponents(1).Replace("SurfaceName:", "").Trim()

            ' On a miss, TryGetValue sets SurfaceLabelInfo.Surface to Nothing through the ByRef
            ' property argument. It does not keep any earlier value.
            surfaces.TryGetValue(SurfaceLabelInfo.SurfaceName, SurfaceLabelInfo.Surface)

            SurfaceLabelInfo.Northing = labelComponents(NorthingIndex).Replace(NorthingLabel, "").ToDouble()
            SurfaceLabelInfo.Easting = labelComponents(EastingIndex).Replace(EastingLabel, "").ToDouble()
            SurfaceLabelInfo.Northing1 = labelComponents(NorthingIndex1).Replace(Northing1Label, "").ToDouble()
            SurfaceLabelInfo.Easting1 = labelComponents(EastingIndex1).Replace(Easting1Label, "").ToDouble()
            SurfaceLabelInfo.IsPinned = labelComponents(IsPinnedIndex).Replace(IsPinnedLabel, "").ToBool()
            SurfaceLabelInfo.StyleName = labelComponents(6).Replace("StyleName:", "").Trim()
            SurfaceLabelInfo.Layer = labelComponents(LayerIndex).Replace(LayerLabel, "").Trim()

            ' The colour and linetype stay as raw strings after the prefix is removed, with no
            ' trimming.
            SurfaceLabelInfo.LayerColor = labelComponents(LayerColorIndex).Replace(LayerColorLabel, "")
            SurfaceLabelInfo.LayerLineType = labelComponents(LayerLineTypeIndex).Replace(LayerLineTypeLabel, "")
            SurfaceLabelInfo.IsLayerFrozen = labelComponents(LayerIsFrozenIndex).Replace(LayerIsFrozenLabel, "").ToBool()
            SurfaceLabelInfo.IsLayerOff = labelComponents(LayerIsOffIndex).Replace(LayerIsOffLabel, "").ToBool()
            SurfaceLabelInfo.IsLayerLocked = labelComponents(LayerIsLockedIndex).Replace(LayerIsLockedLabel, "").ToBool()
            ' The layer id used later by CreateSurfaceLabel comes from here, built from the layer
            ' name, colour and frozen/off/locked flags parsed above.
            SurfaceLabelInfo.LayerId = CELayer.IsExisted(SurfaceLabelInfo.Layer,
                                                         SurfaceLabelInfo.LayerColor,
                                                         SurfaceLabelInfo.IsLayerFrozen,
                                                         SurfaceLabelInfo.IsLayerOff,
                                                         SurfaceLabelInfo.IsLayerLocked)

            SurfaceLabelInfo.RotationAngle = labelComponents(RotationAngleIndex).Replace(RotationAngleLabel, "").ToDouble()
            SurfaceLabelInfo.IsReversed = labelComponents(IsReversedIndex).Replace(IsReversedLabel, "").ToBool()
            SurfaceLabelInfo.IsDragged = labelComponents(IsDraggedIndex).Replace(IsDraggedLabel, "").ToBool()
            SurfaceLabelInfo.DraggedOffsetX = labelComponents(DraggedOffsetXIndex).Replace(DraggedOffsetXLabel, "").ToDouble()
            SurfaceLabelInfo.DraggedOffsetY = labelComponents(DraggedOffsetYIndex).Replace(DraggedOffsetYLabel, "").ToDouble()
            SurfaceLabelInfo.DraggedOffsetZ = labelComponents(DraggedOffsetZIndex).Replace(DraggedOffsetZLabel, "").ToDouble()
            SurfaceLabelInfo.DraggedOffsetLength = labelComponents(DraggedOffsetLengthIndex).Replace(DraggedOffsetLengthLabel, "").ToDouble()

            ' Everything from slot 23 on becomes the override list. For example, a 27-entry list
            ' gives four entries (slots 23–26), which are the two content/name pairs written for
            ' two overridden components.
            SurfaceLabelInfo.TextOverrides = labelComponents.Skip(LastIndexNumber).ToList()
        End Sub
#End Region

    End Class
End Namespace
