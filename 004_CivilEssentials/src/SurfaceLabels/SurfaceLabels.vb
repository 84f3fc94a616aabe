' Exports Civil 3D surface elevation labels as text records and rebuilds them from those records,
' and keeps a list entry for each label style found in a drawing. GetLabelContentsToWrite writes a
' "StartLabel:" block of twenty fixed "|Key:value" lines, followed by one content/name line pair
' for each overridden text component. GetValuesToCreateLabel reads a split record back into
' SurfaceLabelInfo by fixed slot, taking the surface from the supplied dictionary and the layer
' from CELayer.IsExisted. CreateSurfaceLabel then builds the label from that filled
' SurfaceLabelInfo, so it has to run after GetValuesToCreateLabel. The style dictionaries shared
' on SurfaceLabelsExportImport decide which style is applied and whether a style counts as
' present. Option Compare Text makes "=" and Select Case string tests case-insensitive, but not
' String.Equals or String.Replace.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices

Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.Civil.ApplicationServices
Imports CivilEssentials.Classes


Namespace SurfaceLabels
''' <summary>
''' Holds three plain strings, a source name, a destination name and a conversion type, with no
''' logic attached to them in this file.
''' </summary>
Public Class ConversionValue
    Public Property SourceName As String
    Public Property DestinationName As String
    Public Property ConversionType As String
End Class


''' <summary>
''' Records one label style as found in a drawing, and whether a style of that name already exists
''' in the shared style lists for its label type.
''' </summary>
Public Class DrawingSurfaceLabel

    Public Property DrawingName As String
    Public Property StyleName As String
    Public Property StyleObjId As ObjectId
    Public Property IsInDrawing As Boolean
    ''' <summary>
    ''' Holds the runtime class name of the label, such as "AeccDbSurfaceSlopeLabel", which selects
    ''' the style list that the constructor checks.
    ''' </summary>
    Public Property LabelType As String

    ''' <summary>
    ''' Constructor of the DrawingSurfaceLabel class
    ''' </summary>
    ''' <param name="dwgName">Name of the associated surface</param>
    ''' <param name="name">Name of the label style</param>
    ''' <param name="type">Type of the label</param>
    ''' <param name="objId">ObjectId of the label style</param>
    Public Sub New(ByRef dwgName As String,
                   ByRef name As String,
                   ByRef type As String,
                   ByRef objId As ObjectId)
        DrawingName = dwgName
        StyleName = name
        StyleObjId = objId
        LabelType = type
        ' Matching ignores case under Option Compare Text; any other type leaves IsInDrawing at
        ' its default of False. ContainsKey uses the comparer of the dictionary itself, not Option
        ' Compare.
        Select Case type
            Case "AeccDbSurfaceSlopeLabel"
                IsInDrawing = SurfaceLabelsExportImport.SurfaceSlopeLabelStyleList.ContainsKey(name)
            Case "AeccDbSurfaceElevLabel"
                IsInDrawing = SurfaceLabelsExportImport.SurfaceElevLabelStyleList.ContainsKey(name)
        End Select
    End Sub
    ''' <summary>
    ''' Exposes one shared comparer that treats two entries as equal when DrawingName, StyleName and
    ''' LabelType all match, so StyleObjId and IsInDrawing play no part, for example in Distinct or
    ''' as dictionary keys.
    ''' </summary>
    Public Shared ReadOnly Property DrawingNameStyleNameLabelTypeComparer As IEqualityComparer(Of DrawingSurfaceLabel)
        Get

            Return DrawingNameStyleNameLabelTypeComparerInstance
        End Get
    End Property
    Private Shared ReadOnly DrawingNameStyleNameLabelTypeComparerInstance As New DrawingNameStyleNameLabelTypeEqualityComparer()

    Private NotInheritable Class DrawingNameStyleNameLabelTypeEqualityComparer
        Implements IEqualityComparer(Of DrawingSurfaceLabel)

        Public Overloads Function Equals(x As DrawingSurfaceLabel, y As DrawingSurfaceLabel) As Boolean Implements IEqualityComparer(Of DrawingSurfaceLabel).Equals
            If ReferenceEquals(x, y) Then Return True
            If ReferenceEquals(x, Nothing) Then Return False
            If ReferenceEquals(y, Nothing) Then Return False
            ' Requires exactly the same runtime type, so an instance of a derived class never
            ' equals a base instance with the same names.
            If x.[GetType]() IsNot y.[GetType]() Then Return False
            ' String.Equals is ordinal and case-sensitive whatever Option Compare says; two
            ' Nothing names count as equal.
            Return String.Equals(x.DrawingName, y.DrawingName) AndAlso
                   String.Equals(x.StyleName, y.StyleName) AndAlso
                   String.Equals(x.LabelType, y.LabelType)

        End Function

        ''' <summary>
        ''' Folds the three names together with a multiplier of 397. Each product is taken in Long
        ''' and reduced Mod 2147483647 before CInt, so it always fits an Integer, negative values
        ''' included. For example, a running hash of 5 becomes 1985 before the XOR. A Nothing name
        ''' is skipped, which agrees with Equals treating two Nothing values as equal.
        ''' </summary>
        Public Overloads Function GetHashCode(obj As DrawingSurfaceLabel) As Integer Implements IEqualityComparer(Of DrawingSurfaceLabel).GetHashCode
            Dim hashCode As Integer = 0
            If obj.DrawingName IsNot Nothing Then
                hashCode = CInt((hashCode * 397L) Mod 2147483647L) Xor obj.DrawingName.GetHashCode()
            End If
            If obj.StyleName IsNot Nothing Then
                hashCode = CInt((hashCode * 397L) Mod 2147483647L) Xor obj.StyleName.GetHashCode()
            End If
            If obj.LabelType IsNot Nothing Then
                hashCode = CInt((hashCode * 397L) Mod 2147483647L) Xor obj.LabelType.GetHashCode()
            End If
            Return hashCode
        End Function
    End Class

End Class
''' <summary>
''' Class to handle the export and set labels routine of the label type SurfaceElevationLabel
''' This class implements the ISurfaceLabelImportExport interface
''' </summary>
Public Class SurfaceElevationLabelExportImport
    Implements ISurfaceLabelImportExport
    ''' <summary>
    ''' Must be non-Nothing before GetValuesToCreateLabel runs, because that method writes straight
    ''' into its fields and CreateSurfaceLabel reads them back.
    ''' </summary>
    Public Property SurfaceLabelInfo As SurfaceLabelInformation Implements ISurfaceLabelImportExport.SurfaceLabelInfo
    ''' <summary>
    ''' Each key matches the text after the leading "|" that GetLabelContentsToWrite writes, so
    ''' stripping the key leaves only the value.
    ''' </summary>
    Private Const LabelTypeLabel As String = "LabelType:"
    Private Const SurfaceFileLabel As String = "SurfaceFileName:"
    Private Const NorthingLabel As String = "Northing:"
    Private Const EastingLabel As String = "Easting:"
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
    ''' <summary>
    ''' Each value is a slot in the twenty-entry record. SurfaceName uses slot 1 and StyleName slot
    ''' 6 as literals. The drag slots (10–14) come before the layer slots (15–19) even though they
    ''' are declared after them.
    ''' </summary>
    Private Const LabelTypeIndex As Integer = 0
    Private Const SurfaceFileIndex As Integer = 2
    Private Const NorthingIndex As Integer = 3
    Private Const EastingIndex As Integer = 4
    Private Const IsPinnedIndex As Integer = 5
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
    ''' Marks the last fixed slot; everything after it is read as text overrides.
    ''' </summary>
    Private Const LastIndexNumber As Integer = 19

    ''' <summary>
    ''' Needs at least twenty components in slot order, and a shorter list throws on indexing. The
    ''' surface is looked up by name in the supplied dictionary.
    ''' </summary>
    Public Overridable Sub GetValuesToCreateLabel(ByRef labelComponents As List(Of String), ByVal surfaces As Dictionary(Of String, Surface)) Implements ISurfaceLabelImportExport.GetValuesToCreateLabel


        SurfaceLabelInfo.SurfaceFileName = labelComponents(SurfaceFileIndex).Replace(SurfaceFileLabel, "").Trim()
        SurfaceLabelInfo.SurfaceName = labelComponents(1).Replace("SurfaceName:", "").Trim()
        ' Passing the property ByRef copies the result back, so Surface becomes Nothing when the
        ' name is missing from the dictionary.
        surfaces.TryGetValue(SurfaceLabelInfo.SurfaceName, SurfaceLabelInfo.Surface)
        SurfaceLabelInfo.Northing = labelComponents(NorthingIndex).Replace(NorthingLabel, "").ToDouble
        SurfaceLabelInfo.Easting = labelComponents(EastingIndex).Replace(EastingLabel, "").ToDouble
        SurfaceLabelInfo.IsPinned = labelComponents(IsPinnedIndex).Replace(IsPinnedLabel, "").ToBool
        SurfaceLabelInfo.StyleName = labelComponents(6).Replace("StyleName:", "").Trim()
        ''---------CeLayer information-------''
        SurfaceLabelInfo.Layer = labelComponents(LayerIndex).Replace(LayerLabel, "").Trim
        SurfaceLabelInfo.LayerColor = labelComponents(LayerColorIndex).Replace(LayerColorLabel, "")
        SurfaceLabelInfo.LayerLineType = labelComponents(LayerLineTypeIndex).Replace(LayerLineTypeLabel, "")
        SurfaceLabelInfo.IsLayerFrozen = labelComponents(LayerIsFrozenIndex).Replace(LayerIsFrozenLabel, "").ToBool
        SurfaceLabelInfo.IsLayerOff = labelComponents(LayerIsOffIndex).Replace(LayerIsOffLabel, "").ToBool
        SurfaceLabelInfo.IsLayerLocked = labelComponents(LayerIsLockedIndex).Replace(LayerIsLockedLabel, "").ToBool
        ' Runs only after colour and all three state flags have been parsed, because
        ' CELayer.IsExisted receives them to produce the layer id. The line type is read but not
        ' passed.
        SurfaceLabelInfo.LayerId = CELayer.IsExisted(SurfaceLabelInfo.Layer, SurfaceLabelInfo.LayerColor, SurfaceLabelInfo.IsLayerFrozen, SurfaceLabelInfo.IsLayerOff, SurfaceLabelInfo.IsLayerLocked)
        SurfaceLabelInfo.RotationAngle = labelComponents(RotationAngleIndex).Replace(RotationAngleLabel, "").ToDouble
        SurfaceLabelInfo.IsReversed = labelComponents(IsReversedIndex).Replace(IsReversedLabel, "").ToBool
        SurfaceLabelInfo.IsDragged = labelComponents(IsDraggedIndex).Replace(IsDraggedLabel, "").ToBool
        SurfaceLabelInfo.DraggedOffsetX = labelComponents(DraggedOffsetXIndex).Replace(DraggedOffsetXLabel, "").ToDouble
        SurfaceLabelInfo.DraggedOffsetY = labelComponents(DraggedOffsetYIndex).Replace(DraggedOffsetYLabel, "").ToDouble
        SurfaceLabelInfo.DraggedOffsetZ = labelComponents(DraggedOffsetZIndex).Replace(DraggedOffsetZLabel, "").ToDouble
        SurfaceLabelInfo.DraggedOffsetLength = labelComponents(DraggedOffsetLengthIndex).Replace(DraggedOffsetLengthLabel, "").ToDouble
        ' Takes every component from slot 20 onward, which are the
        ' OverrideContent/OverrideComponentName pairs. The list is empty when the label had no
        ' overrides.
        SurfaceLabelInfo.TextOverrides = labelComponents.Skip(LastIndexNumber + 1).ToList

    End Sub

    ''' <summary>
    ''' Appends one StartLabel record to the incoming text and returns it. Exceptions are swallowed;
    ''' the incoming text is returned, with no partial record.
    ''' </summary>
    Public Overridable Function GetLabelContentsToWrite(acDocEd As Editor, qiDt As ObjectId, labelContentsToWrite As String) As String Implements ISurfaceLabelImportExport.GetLabelContentsToWrite
        Dim lblObj As SurfaceElevationLabel
        Dim labelPropertiesToWrite As List(Of String)
        Dim qSurface As Surface
        Dim labelType As String
        Dim labelContentsOnEntry As String = labelContentsToWrite
        Try
            ' ObjectId.GetObject needs an open top transaction from the caller. If the object is
            ' not a SurfaceElevationLabel, the implicit cast throws and the catch returns the
            ' entry text.
            lblObj = qiDt.GetObject(OpenMode.ForRead)
            ' There are twenty empty slots, one for each fixed key. Joining them later emits the
            ' keys in index order, whatever order they were filled in.
            labelPropertiesToWrite = New List(Of String) From {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
            If lblObj IsNot Nothing Then
                qSurface = lblObj.FeatureId.GetObject(OpenMode.ForRead)
                labelType = lblObj.GetRXClass().Name


                ' Appended before the fields are read; if anything below throws, the catch
                ' restores the entry text, so no half-written block remains.
                labelContentsToWrite &= "StartLabel:" & Environment.NewLine

                labelPropertiesToWrite(LabelTypeIndex) = "|LabelType:" & labelType & Environment.NewLine
                labelPropertiesToWrite(1) = "|SurfaceName:" & qSurface.Name & Environment.NewLine
                labelPropertiesToWrite(SurfaceFileIndex) = "|SurfaceFileName:" & acDocEd.Document.Database.OriginalFileName & Environment.NewLine
                ' Northing stores Y and Easting stores X, and CreateSurfaceLabel rebuilds
                ' Point2d(Easting, Northing) to restore X,Y. Doubles concatenated with & are
                ' formatted in the current culture.
                labelPropertiesToWrite(NorthingIndex) = "|Northing:" & lblObj.Location.Y & Environment.NewLine
                labelPropertiesToWrite(EastingIndex) = "|Easting:" & lblObj.Location.X & Environment.NewLine
                labelPropertiesToWrite(IsPinnedIndex) = "|IsPinned:" & lblObj.Pinned.ToString() & Environment.NewLine
                labelPropertiesToWrite(6) = "|StyleName:" & lblObj.StyleName & Environment.NewLine
                labelPropertiesToWrite(RotationAngleIndex) = "|RotationAngle:" & lblObj.RotationAngle.ToString() & Environment.NewLine
                ' Reversed is read only when the class name equals "PlaceHolder", ignoring case.
                ' Otherwise False is written, so slot 8 always holds a boolean.
                If labelType = "PlaceHolder" Then
                    labelPropertiesToWrite(IsReversedIndex) = "|IsReversed:" & lblObj.Reversed & Environment.NewLine
                Else
                    'SurfaceElevation labels do not have the reversed property
                    labelPropertiesToWrite(IsReversedIndex) = "|IsReversed:" & False & Environment.NewLine

                End If
                labelPropertiesToWrite(LayerIndex) = "|Layer:" & lblObj.Layer & Environment.NewLine
                labelPropertiesToWrite(IsDraggedIndex) = "|IsDragged:" & lblObj.Dragged & Environment.NewLine
                ' These are the absolute X/Y of LabelLocation, not an offset; CreateSurfaceLabel
                ' assigns them back to LabelLocation directly.
                labelPropertiesToWrite(DraggedOffsetXIndex) = "|DraggedOffsetX:" & lblObj.LabelLocation.X & Environment.NewLine
                labelPropertiesToWrite(DraggedOffsetYIndex) = "|DraggedOffsetY:" & lblObj.LabelLocation.Y & Environment.NewLine
                ' Z is always written as 0 and becomes the Z of the restored LabelLocation.
                labelPropertiesToWrite(DraggedOffsetZIndex) = "|DraggedOffsetZ:0" & Environment.NewLine
                labelPropertiesToWrite(DraggedOffsetLengthIndex) = "|DraggedOffsetLength:" & lblObj.DraggedOffset.Length & Environment.NewLine

                ''---------------------Label Layer --------------''
                Dim qLayer As LayerTableRecord
                ' Opens the layer record of the label to record its colour index, line type name
                ' and frozen/off/locked state, which the reader passes to CELayer.IsExisted.
                qLayer = lblObj.LayerId.GetObject(OpenMode.ForRead)
                labelPropertiesToWrite(LayerColorIndex) = "|LayerColor:" & qLayer.Color.ColorIndex & Environment.NewLine
                labelPropertiesToWrite(LayerLineTypeIndex) = "|LayerLineType:" & DirectCast(qLayer.LinetypeObjectId.GetObject(OpenMode.ForRead), LinetypeTableRecord).Name & Environment.NewLine
                labelPropertiesToWrite(LayerIsFrozenIndex) = "|IsLayerFrozen:" & qLayer.IsFrozen.ToString() & Environment.NewLine
                labelPropertiesToWrite(LayerIsOffIndex) = "|IsLayerOff:" & qLayer.IsOff.ToString() & Environment.NewLine
                labelPropertiesToWrite(LayerIsLockedIndex) = "|IsLayerLocked:" & qLayer.IsLocked.ToString() & Environment.NewLine
                ''------------------Record Label information--------------''
                labelContentsToWrite &= String.Join("", labelPropertiesToWrite)

                ' Only overridden components are written, each as a content line followed by a
                ' name line, after the fixed block. If a component is not a
                ' LabelStyleTextComponent, the dereference throws and the whole record is dropped.
                For Each textComponentIdsoverrides As ObjectId In lblObj.GetTextComponentIds()
                    If lblObj.IsTextComponentOverriden(textComponentIdsoverrides) Then
                        Dim textOverride = TryCast(textComponentIdsoverrides.GetObject(OpenMode.ForRead), LabelStyleTextComponent)
                        labelContentsToWrite &= "|OverrideContent:" & textOverride.Text.Contents.Value & Environment.NewLine
                        labelContentsToWrite &= "|OverrideComponentName:" & textOverride.[General].Name & Environment.NewLine
                    End If
                Next
            End If
        Catch ex As Exception
            ' Rolls back to the text held on entry, discarding the StartLabel header and any
            ' fields already appended.
            labelContentsToWrite = labelContentsOnEntry
        End Try
        Return labelContentsToWrite
    End Function

    ''' <summary>
    ''' Appends a newline and then "northing,easting,elevation" for the label point; for example, a
    ''' location of (1000.5, 2000.25) yields "2000.25,1000.5," followed by the surface elevation
    ''' there. Errors are swallowed with no rollback, so if FindElevationAtXY throws, the newline
    ''' has already been appended.
    ''' </summary>
    Public Overridable Function GetLabelNEZToWrite(acDocEd As Editor, qiDt As ObjectId, labelContentsToWrite As String) As String
        Try

            Dim lblObj As SurfaceElevationLabel = qiDt.GetObject(OpenMode.ForRead)
            Dim labelPropertiesToWrite As New List(Of String) From {"", "", ""}
            If lblObj IsNot Nothing Then
                Dim qSurface As Surface = lblObj.FeatureId.GetObject(OpenMode.ForRead)
                labelContentsToWrite &= Environment.NewLine
                labelPropertiesToWrite(0) = lblObj.Location.Y
                labelPropertiesToWrite(1) = "," & lblObj.Location.X
                labelPropertiesToWrite(2) = "," & qSurface.FindElevationAtXY(lblObj.Location.X, lblObj.Location.Y)
                labelContentsToWrite &= String.Join("", labelPropertiesToWrite)
            End If
        Catch ex As Exception
        End Try
        Return labelContentsToWrite
    End Function

    ''' <summary>
    ''' Builds the label from the fields filled by GetValuesToCreateLabel, inside the caller's
    ''' transaction.
    ''' </summary>
    Public Overridable Sub CreateSurfaceLabel() Implements ISurfaceLabelImportExport.CreateSurfaceLabel
        Dim labelStyleObjId As ObjectId
        Dim labelObjId As ObjectId
        Dim surfaceLabel As SurfaceElevationLabel

        ' On a hit, the matching style id is written into SurfaceLabelInfo.StyleObjId; a missing
        ' name falls back to the default elevation style id.
        If SurfaceLabelsExportImport.SurfaceElevLabelStyleList.TryGetValue(SurfaceLabelInfo.StyleName, SurfaceLabelInfo.StyleObjId) Then
            labelStyleObjId = SurfaceLabelInfo.StyleObjId
        Else
            labelStyleObjId = SurfaceLabelsExportImport.SurfaceElevLabelStyleDefaultStyleId
        End If

        'Create a annotation
        labelObjId = SurfaceElevationLabel.Create(SurfaceLabelInfo.Surface.ObjectId, New Point2d(SurfaceLabelInfo.Easting, SurfaceLabelInfo.Northing))

        ' Opened for write, and the style is assigned before the drag position, text overrides,
        ' layer and rotation are applied.
        surfaceLabel = labelObjId.GetObject(OpenMode.ForWrite)
        surfaceLabel.StyleId = labelStyleObjId

        'Calculate the dragged offset location
        If SurfaceLabelInfo.IsDragged Then
            ' Applied only for dragged labels, using the absolute point that was exported from
            ' LabelLocation.
            surfaceLabel.LabelLocation = New Point3d(SurfaceLabelInfo.DraggedOffsetX, SurfaceLabelInfo.DraggedOffsetY, SurfaceLabelInfo.DraggedOffsetZ)
        End If
        ''---------Set Override Text COntent-----------''
        SurfaceLabelsExportImport.ApplyTextOverrides(SurfaceLabelInfo.TextOverrides, surfaceLabel)
        ' Uses the id resolved by CELayer.IsExisted while the record was read.
        surfaceLabel.LayerId = SurfaceLabelInfo.LayerId

        'if the rotation angle is difference from 0--> does override and change the rotation angle
        If Math.Abs(SurfaceLabelInfo.RotationAngle - 0) > 0.0001 Then
            ' Angles within 0.0001 of zero keep the angle the label was created with; for example
            ' 0.00005 is ignored, while 0.5 is applied.
            surfaceLabel.RotationAngle = SurfaceLabelInfo.RotationAngle
        End If

    End Sub

End Class


End Namespace
