Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports DBObjectCollection = Autodesk.AutoCAD.DatabaseServices.DBObjectCollection
Imports Autodesk.AutoCAD.DatabaseServices
Imports CivilEssentials.Classes
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace SurfaceLabels
''' <summary>
''' Writes one surface elevation label as a block of twenty '|'-prefixed lines, then its overridden
''' texts. It also reads such a block back to rebuild the label. Each label constant below is paired
''' with the index of its line in that block.
''' </summary>
Public Class SurfaceElevationLabelExportImport
    Implements ISurfaceLabelImportExport
    ''' <summary>
    ''' Filled by GetValuesToCreateLabel and read by CreateSurfaceLabel, so the read must run first
    ''' for each label. The read indexes labelComponents up to entry 19 and throws if the list is
    ''' shorter.
    ''' </summary>
    Public Property SurfaceLabelInfo As Classes.SurfaceLabelInformation
    ' Define labels for each line
    Private Const LabelTypeLabel As String = "LabelType:"
    Private Const SurfaceFileLabel As String = "SurfaceFileName:"
    Private Const NorthingLabel As String = "Northing:"
    Private Const EastingLabel As String = "Easting:"
    Private Const IsPinnedLabel As String = "IsPinned:"
    Private Const RotationAngleLabel As String = "RotationAngle:"
    Private Const IsReversedLabel As String = "IsReversed:"
    Private Const LayerLabel As String = "Layer:"

    'Add digit for layer information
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

    ' Define indices for each line

    Private Const LabelTypeIndex As Integer = 0
    Private Const SurfaceFileIndex As Integer = 2
    Private Const NorthingIndex As Integer = 3
    Private Const EastingIndex As Integer = 4
    Private Const IsPinnedIndex As Integer = 5
    Private Const RotationAngleIndex As Integer = 7
    Private Const IsReversedIndex As Integer = 8
    Private Const LayerIndex As Integer = 9

    'Add digit for layer information
    Private Const LayerColorIndex As Integer = 15
    Private Const LayerLineTypeIndex As Integer = 16
    Private Const LayerIsFrozenIndex As Integer = 17
    Private Const LayerIsOffIndex As Integer = 18
    Private Const LayerIsLockedIndex As Integer = 19
    ''' <summary>
    ''' Drag values sit at 10 to 14, ahead of the layer values at 15 to 19, so the block follows the
    ''' index values and not the declaration order.
    ''' </summary>
    Private Const IsDraggedIndex As Integer = 10
    Private Const DraggedOffsetXIndex As Integer = 11
    Private Const DraggedOffsetYIndex As Integer = 12
    Private Const DraggedOffsetZIndex As Integer = 13
    Private Const DraggedOffsetLengthIndex As Integer = 14

    ''' <summary>
    ''' This is the highest fixed index. Every line after it in a block is treated as a text
    ''' override, so adding a fixed line means raising this and the twenty-entry list in
    ''' GetLabelContentsToWrite together.
    ''' </summary>
    Private Const LastIndexNumber As Integer = 19

    'Extract line information for labels
    Public Overridable Sub GetValuesToCreateLabel(ByRef labelComponents As List(Of String), surfaces As Dictionary(Of String, Autodesk.Civil.DatabaseServices.Surface)) Implements ISurfaceLabelImportExport.GetValuesToCreateLabel
        'Get Surface File Name
        SurfaceLabelInfo.SurfaceFileName = labelComponents(SurfaceFileIndex).Replace(SurfaceFileLabel, "").Trim
        'Get Surface Name
        SurfaceLabelInfo.SurfaceName = labelComponents(1).Replace("SurfaceName:", "").Trim
        ' When the name is not a key, TryGetValue sets Surface to Nothing, and CreateSurfaceLabel
        ' later reads Surface.ObjectId.
        surfaces.TryGetValue(SurfaceLabelInfo.SurfaceName, SurfaceLabelInfo.Surface)
        'Modify Label Info
        SurfaceLabelInfo.Northing = labelComponents(NorthingIndex).Replace(NorthingLabel, "").ToDouble
        SurfaceLabelInfo.Easting = labelComponents(EastingIndex).Replace(EastingLabel, "").ToDouble
        'Part of Create Elevation Label
        SurfaceLabelInfo.IsPinned = labelComponents(IsPinnedIndex).Replace(IsPinnedLabel, "").ToBool
        'Part of Create Elevation Label
        SurfaceLabelInfo.StyleName = labelComponents(6).Replace("StyleName:", "").Trim

        'Part of Create Elevation Label
        SurfaceLabelInfo.Layer = labelComponents(LayerIndex).Replace(LayerLabel, "").Trim
        'Part of Create Elevation Label, add digit for layer information
        SurfaceLabelInfo.LayerColor = labelComponents(LayerColorIndex).Replace(LayerColorLabel, "")
        'Part of Create Elevation Label
        SurfaceLabelInfo.LayerLineType = labelComponents(LayerLineTypeIndex).Replace(LayerLineTypeLabel, "")
        'Part of Create Elevation Label
        SurfaceLabelInfo.IsLayerFrozen = labelComponents(LayerIsFrozenIndex).Replace(LayerIsFrozenLabel, "").ToBool
        'Part of Create Elevation Label
        SurfaceLabelInfo.IsLayerOff = labelComponents(LayerIsOffIndex).Replace(LayerIsOffLabel, "").ToBool
        'Part of Create Elevation Label
        SurfaceLabelInfo.IsLayerLocked = labelComponents(LayerIsLockedIndex).Replace(LayerIsLockedLabel, "").ToBool
        'Part of Create Elevation Label
        SurfaceLabelInfo.LayerId = CELayer.IsExisted(SurfaceLabelInfo.Layer, SurfaceLabelInfo.LayerColor,
                                                      SurfaceLabelInfo.IsLayerFrozen, SurfaceLabelInfo.IsLayerOff,
                                                      SurfaceLabelInfo.IsLayerLocked)
        'Part of Create Elevation Label
        SurfaceLabelInfo.RotationAngle = labelComponents(RotationAngleIndex).Replace(RotationAngleLabel, "").ToDouble
        'Part of Create Elevation Label
        SurfaceLabelInfo.IsReversed = labelComponents(IsReversedIndex).Replace(IsReversedLabel, "").ToBool
        'Part of Create Elevation Label
        SurfaceLabelInfo.IsDragged = labelComponents(IsDraggedIndex).Replace(IsDraggedLabel, "").ToBool
        ' X and Y hold the label's LabelLocation as written on export, which is an absolute point
        ' and not a difference from Location. Z is always written as 0.
        SurfaceLabelInfo.DraggedOffsetX = labelComponents(DraggedOffsetXIndex).Replace(DraggedOffsetXLabel, "").ToDouble
        SurfaceLabelInfo.DraggedOffsetY = labelComponents(DraggedOffsetYIndex).Replace(DraggedOffsetYLabel, "").ToDouble
        SurfaceLabelInfo.DraggedOffsetZ = labelComponents(DraggedOffsetZIndex).Replace(DraggedOffsetZLabel, "").ToDouble
        SurfaceLabelInfo.DraggedOffsetLength = labelComponents(DraggedOffsetLengthIndex).Replace(DraggedOffsetLengthLabel, "").ToDouble
        'Part of Create Elevation Label
        SurfaceLabelInfo.TextOverrides = labelComponents.Skip(LastIndexNumber + 1).ToList
    End Sub
    ''' <summary>
    ''' Get values to write the label information to a text file
    ''' </summary>
    Public Overridable Function GetLabelContentsToWrite(acDocEd As Editor, qiDt As ObjectId, labelContentsToWrite As String) As String Implements ISurfaceLabelImportExport.GetLabelContentsToWrite
        ' Anything thrown here is reported on the active document's command line, and the string
        ' is returned as passed in, so no partial record is written. The GetObject calls need
        ' an open transaction.
        Dim labelContentsOnEntry As String = labelContentsToWrite
        Try
            'Get label object from ObjectId
            Dim surfaceLabel As SurfaceElevationLabel = qiDt.GetObject(OpenMode.ForRead)
            'Create a list to later add all line by line of the information
            Dim contentList As New List(Of String) From {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}

            'Check if the object is a label
            If surfaceLabel IsNot Nothing Then
                'Get the surface object of the label
                Dim surface As Autodesk.Civil.DatabaseServices.Surface = surfaceLabel.FeatureId.GetObject(OpenMode.ForRead)
                Dim LabelType As String = surfaceLabel.GetRXClass.Name
                'Make a line to indicate where a new label information begins.
                labelContentsToWrite &= "StartLabel:" & Environment.NewLine
                contentList(0) = "|" & LabelTypeLabel & LabelType & Environment.NewLine
                contentList(1) = "|SurfaceName:" & surface.Name & Environment.NewLine
                contentList(2) = "|" & SurfaceFileLabel & acDocEd.Document.Database.OriginalFileName & Environment.NewLine
                ' Northing is the Y and Easting the X of the label's anchor, and
                ' CreateSurfaceLabel rebuilds the point as (Easting, Northing). Doubles joined
                ' with & use the current culture's number format.
                contentList(NorthingIndex) = "|" & NorthingLabel & surfaceLabel.Location.Y & Environment.NewLine
                contentList(EastingIndex) = "|" & EastingLabel & surfaceLabel.Location.X & Environment.NewLine
                contentList(IsPinnedIndex) = "|" & IsPinnedLabel & surfaceLabel.Pinned.ToString & Environment.NewLine
                contentList(6) = "|StyleName:" & surfaceLabel.StyleName & Environment.NewLine
                contentList(RotationAngleIndex) = "|" & RotationAngleLabel & surfaceLabel.RotationAngle.ToString & Environment.NewLine
                ' Reversed is taken from the label only when the class name equals "PlaceHolder".
                ' For any other class the line is always False.
                If LabelType = "PlaceHolder" Then
                    contentList(IsReversedIndex) = "|" & IsReversedLabel & surfaceLabel.Reversed & Environment.NewLine
                Else
                    contentList(IsReversedIndex) = "|" & IsReversedLabel & False & Environment.NewLine
                End If
                contentList(LayerIndex) = "|" & LayerLabel & surfaceLabel.Layer & Environment.NewLine
                contentList(IsDraggedIndex) = "|" & IsDraggedLabel & surfaceLabel.Dragged & Environment.NewLine
                ' LabelLocation is written whether or not the label is dragged, and the import
                ' applies it only when IsDragged is True.
                contentList(DraggedOffsetXIndex) = "|" & DraggedOffsetXLabel & surfaceLabel.LabelLocation.X & Environment.NewLine
                contentList(DraggedOffsetYIndex) = "|" & DraggedOffsetYLabel & surfaceLabel.LabelLocation.Y & Environment.NewLine
                contentList(DraggedOffsetZIndex) = "|" & DraggedOffsetZLabel & "0" & Environment.NewLine
                contentList(DraggedOffsetLengthIndex) = "|" & DraggedOffsetLengthLabel & surfaceLabel.DraggedOffset.Length & Environment.NewLine
                'Get Layer Name
                Dim labelLayer As LayerTableRecord = surfaceLabel.LayerId.GetObject(OpenMode.ForRead)
                'Get Layer Information and add to the contentList
                contentList(LayerColorIndex) = "|" & LayerColorLabel & labelLayer.Color.ColorIndex & Environment.NewLine
                contentList(LayerLineTypeIndex) = "|" & LayerLineTypeLabel & CType(labelLayer.LinetypeObjectId.GetObject(OpenMode.ForRead), LinetypeTableRecord).Name & Environment.NewLine
                contentList(LayerIsFrozenIndex) = "|" & LayerIsFrozenLabel & labelLayer.IsFrozen.ToString & Environment.NewLine
                contentList(LayerIsOffIndex) = "|" & LayerIsOffLabel & labelLayer.IsOff.ToString & Environment.NewLine
                contentList(LayerIsLockedIndex) = "|" & LayerIsLockedLabel & labelLayer.IsLocked.ToString & Environment.NewLine


                'Add information in the contentList to the whole string, each line is seperated with line break (Environment.NewLine)
                labelContentsToWrite &= String.Join("", contentList)

                'Get label text information
                For Each labelTextCpnId As ObjectId In surfaceLabel.GetTextComponentIds()
                    'Check if the text is override
                    If surfaceLabel.IsTextComponentOverriden(labelTextCpnId) Then
                        'If override, add the text
                        Dim labelTextCpn As LabelStyleTextComponent = TryCast(labelTextCpnId.GetObject(OpenMode.ForRead), LabelStyleTextComponent)
                        ' Each overridden component adds two lines after the twenty fixed lines,
                        ' content first and then component name. Components that are not
                        ' overridden are not written.
                        labelContentsToWrite &= "|" & "OverrideContent:" & labelTextCpn.Text.Contents.Value & Environment.NewLine
                        labelContentsToWrite &= "|" & "OverrideComponentName:" & labelTextCpn.General.Name & Environment.NewLine
                    End If
                Next
            End If
        Catch ex As System.Exception
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & ex.Message)
            labelContentsToWrite = labelContentsOnEntry
        End Try
        Return labelContentsToWrite
    End Function

    ''' <summary>
    ''' Prepare the coordinate information for sorting
    ''' </summary>
    Public Overridable Function GetLabelNEZToWrite(acDocEd As Editor, qiDt As ObjectId, labelContentsToWrite As String) As String Implements ISurfaceLabelImportExport.GetLabelNEZToWrite
        Try
            'Get the label object from the ObjectId
            Dim surfaceLabel As SurfaceElevationLabel = qiDt.GetObject(OpenMode.ForRead)
            Dim contentList As New List(Of String) From {"", "", ""}

            'Check if the object is a label
            If surfaceLabel IsNot Nothing Then
                'Get the surface object of the label
                Dim surface As Autodesk.Civil.DatabaseServices.Surface = surfaceLabel.FeatureId.GetObject(OpenMode.ForRead)
                ' Each record is a newline followed by northing,easting,elevation, e.g.
                ' 5000.5,2000.25,101.3. The newline is appended before the values, so an exception
                ' from FindElevationAtXY leaves an empty line in the result.
                labelContentsToWrite &= Environment.NewLine
                contentList(0) = surfaceLabel.Location.Y
                contentList(1) = "," & surfaceLabel.Location.X
                contentList(2) = "," & surface.FindElevationAtXY(surfaceLabel.Location.X, surfaceLabel.Location.Y)
                labelContentsToWrite &= String.Join("", contentList)
            End If
        Catch ex As System.Exception
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & ex.Message)
        End Try
        Return labelContentsToWrite
    End Function

    ''' <summary>
    ''' Rebuilds a label from SurfaceLabelInfo. It needs an open transaction because the new label
    ''' is opened for write.
    ''' </summary>
    Public Overridable Sub CreateSurfaceLabel() Implements ISurfaceLabelImportExport.CreateSurfaceLabel
        'Give labelStyleId as labelStyle
        Dim labelStyleId As ObjectId
        ' A style name missing from this drawing falls back to the default elevation label style.
        ' On a miss, TryGetValue also resets StyleObjId to ObjectId.Null.
        If SurfaceLabelsExportImport.SurfaceElevLabelStyleList.TryGetValue(SurfaceLabelInfo.StyleName, SurfaceLabelInfo.StyleObjId) Then
            labelStyleId = SurfaceLabelInfo.StyleObjId
        Else
            labelStyleId = SurfaceLabelsExportImport.SurfaceElevLabelStyleDefaultStyleId
        End If
        Dim LabelId As ObjectId = SurfaceElevationLabel.Create(SurfaceLabelInfo.Surface.ObjectId, New Point2d(SurfaceLabelInfo.Easting, SurfaceLabelInfo.Northing))

        Dim elevationLabel As SurfaceElevationLabel = LabelId.GetObject(OpenMode.ForWrite)
        elevationLabel.StyleId = labelStyleId
        ' Without IsDragged, the label stays where Create placed it and the stored location is
        ' ignored.
        If Me.SurfaceLabelInfo.IsDragged = True Then
            elevationLabel.LabelLocation = New Point3d(Me.SurfaceLabelInfo.DraggedOffsetX, Me.SurfaceLabelInfo.DraggedOffsetY, Me.SurfaceLabelInfo.DraggedOffsetZ)
        End If

        SurfaceLabelsExportImport.ApplyTextOverrides(SurfaceLabelInfo.TextOverrides, elevationLabel)
        elevationLabel.LayerId = Me.SurfaceLabelInfo.LayerId
        ' A rotation within 0.0001 of zero counts as none, so the label keeps the rotation it was
        ' created with.
        If Math.Abs(Me.SurfaceLabelInfo.RotationAngle - 0) > 0.0001 Then
            elevationLabel.RotationAngle = Me.SurfaceLabelInfo.RotationAngle
        End If
    End Sub

End Class
End Namespace
