' Exports the Civil 3D surface elevation and slope labels that the user selects to a text file,
' and recreates such labels from a file. Export hands each selected label to a per-type helper
' that appends its record to one growing string, which is then written in a single step. Import
' reads the whole file, rewrites surface names from the conversion list, and splits the text into
' records and fields. It fills the shared style dictionaries, builds one helper per record, copies
' missing label styles in from their source drawings, refreshes the dictionaries, and only then
' creates every label. Option Compare Text makes the = and Select Case string tests here
' case-insensitive.
Option Compare Text
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports CivilEssentials.SurfaceLabels
Imports CivilEssentials.Classes
Imports System.IO
Imports System.Text.RegularExpressions
Public Class SurfaceLabelsExportImport
    ''' <summary>
    ''' Positions in a record after splitting on "|"; empty fields are dropped by that split, so
    ''' these count only non-empty fields.
    ''' </summary>
    Private Const LabelTypeIndex As Integer = 0
    Private Const LabelTypeLabel As String = "LabelType:"
    Public Const SurfaceNameLabel As String = "SurfaceName:"
    Public Const StyleNameLabel As String = "StyleName:"
    Public Const SurfaceNameIndex As Integer = 1
    Public Const StyleNameIndex As Integer = 6
    ''' <summary>
    ''' Style name to id maps, filled during import before records are parsed and reloaded once
    ''' styles from other drawings have been copied in.
    ''' </summary>
    Public Shared SurfaceElevLabelStyleList As Dictionary(Of String, ObjectId)
    Public Shared SurfaceSlopeLabelStyleList As Dictionary(Of String, ObjectId)
    Public Shared SurfaceElevLabelStyleDefaultStyleId As ObjectId
    Public Shared SurfaceSlopeLabelStyleDefaultStyleId As ObjectId
    ''' <summary>
    ''' fileName is ByRef, so when the caller passes it empty, the caller gets back the default name
    ''' that was used.
    ''' </summary>
    Public Sub RunExportCommand(ByRef fileName As String)
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor

        ' Four entries bracket the two entity types with <OR and OR>, so a label of either type
        ' passes the filter.
        Dim criteria(3) As TypedValue
        criteria.SetValue(New TypedValue(DxfCode.Operator, "<OR"), 0)
        criteria.SetValue(New TypedValue(DxfCode.Start, "AECC_SURFACE_ELEVATION_LABEL"), 1)
        criteria.SetValue(New TypedValue(DxfCode.Start, "AECC_SURFACE_SLOPE_LABEL"), 2)
        criteria.SetValue(New TypedValue(DxfCode.Operator, "OR>"), 3)
        Dim filter As SelectionFilter = New SelectionFilter(criteria)
        Dim result As PromptSelectionResult = ed.GetSelection(filter)
        If result.Status = PromptStatus.OK Then
            Dim selectionSet As SelectionSet = result.Value
            Dim objectCollection As ObjectIdCollection = New ObjectIdCollection()
            objectCollection = New ObjectIdCollection(selectionSet.GetObjectIds)
            Dim DWGFileName As String = Application.DocumentManager.MdiActiveDocument.Database.OriginalFileName
            Dim labelInfo As String = ""
            ' Each helper receives the text gathered so far and returns it with its own record
            ' appended; a label that throws is skipped and the rest are still written.
            For Each objectId As ObjectId In objectCollection
                Try
                    Dim objectName As String = objectId.ObjectClass.Name
                    Select Case objectName
                        Case "AeccDbSurfaceElevLabel"
                            Dim surfaceLabelExportImport As ISurfaceLabelImportExport =
                                    New SurfaceElevationLabelExportImport()
                            labelInfo = surfaceLabelExportImport.GetLabelContentsToWrite(ed, objectId, labelInfo)

                        Case "AeccDbSurfaceSlopeLabel"
                            Dim surfaceLabelExportImport As ISurfaceLabelImportExport = New SurfaceSlopeLabelExportImport()
                            labelInfo = surfaceLabelExportImport.GetLabelContentsToWrite(ed, objectId, labelInfo)
                    End Select
                Catch ex As Exception
                End Try
            Next

            ' For a drawing saved as site.dwg, the result is site.dwg.exportSurfLabel.txt in the
            ' same folder.
            If String.IsNullOrEmpty(fileName) Then
                fileName = DWGFileName & ".exportSurfLabel.txt"
            End If
            SaveToFile(fileName, labelInfo)
        End If
    End Sub
    ''' <summary>
    ''' The file is processed in two passes: every record is parsed first, then the labels are
    ''' created, so missing styles can be fetched once for the whole file.
    ''' </summary>
    Public Sub RunImportCommand(ByRef fileName As String, ByRef conversions As List(Of ConversionValue))
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument.Editor.Document
        Dim surfaceLabelFilename As String
        Dim db As Database = doc.Database
        Dim civildoc As CivilDocument = CivilApplication.ActiveDocument
        Dim surfaces As Dictionary(Of String, Autodesk.Civil.DatabaseServices.Surface) = GetSurfaces()
        ' Without a name, a file dialog opens in the drawing's folder; despite its name,
        ' surfaceLabelFilename then holds the file's contents, not a path.
        If String.IsNullOrEmpty(fileName) Then
            surfaceLabelFilename = GetFile(Path.GetDirectoryName(Path.GetFullPath(db.OriginalFileName)), False)
        Else
            surfaceLabelFilename = GetFile(fileName, True)
        End If
        ' Empty means the dialog was cancelled, or the file is missing or empty.
        If String.IsNullOrEmpty(surfaceLabelFilename) Then
            Return
        End If

        For Each conversion As ConversionValue In conversions
            If conversion.ConversionType = "SurfaceName" Then
                ' Only a whole surface name is rewritten, so EG to FG leaves SurfaceName:EG2 as it is.
                Dim destination As String = SurfaceNameLabel + conversion.DestinationName
                ' The lambda inserts the destination literally, so a "$" in a surface name is not
                ' read as a group reference.
                surfaceLabelFilename = Regex.Replace(surfaceLabelFilename, Regex.Escape(SurfaceNameLabel + conversion.SourceName) & "(?=\s*(\||$))", Function(m) destination)
            End If
        Next
        ' Loaded before parsing so the helpers can resolve style names to ids.
        SurfaceElevLabelStyleList = civildoc.GetSurfaceElevationLabelStyles
        SurfaceSlopeLabelStyleList = civildoc.GetSurfaceSlopeLabelStyles()
        SurfaceElevLabelStyleDefaultStyleId = civildoc.GetSurfaceElevationDefaultStyleId
        SurfaceSlopeLabelStyleDefaultStyleId = civildoc.GetSurfaceSlopeDefaultStyleId
        Dim listSurfaceLabels As List(Of ISurfaceLabelImportExport) = New List(Of ISurfaceLabelImportExport)
        ' Each "StartLabel:" marker starts a record; any text before the first marker becomes an
        ' entry of its own and is skipped at 118 if it is too short.
        Dim labels As List(Of String) = surfaceLabelFilename.Split(New String() {("StartLabel:")},
                                                                   StringSplitOptions.RemoveEmptyEntries).ToList()
        For Each line As String In labels
            Try
                If Not String.IsNullOrEmpty(line.Trim()) Then
                    Dim values As List(Of String) = line.Trim().Split(New String() {"|"},
                                                                      StringSplitOptions.RemoveEmptyEntries).ToList()
                    Dim labelInfo As SurfaceLabelInformation = New SurfaceLabelInformation
                    labelInfo.ShouldAddLabel = True
                    ' For example "LabelType:AeccDbSurfaceElevLabel " becomes
                    ' "AeccDbSurfaceElevLabel".
                    labelInfo.LabelType = values(LabelTypeIndex).Replace(LabelTypeLabel, "").Trim
                    ' A record with fewer than seven fields throws here and is skipped by the
                    ' empty Catch.
                    labelInfo.StyleName = values(StyleNameIndex).Replace(StyleNameLabel, "").Trim
                    Select Case labelInfo.LabelType
                        Case "AeccDbSurfaceElevLabel"
                            Dim surfaceElevLabel As SurfaceElevationLabelExportImport =
                                    New SurfaceElevationLabelExportImport()
                            surfaceElevLabel.SurfaceLabelInfo = labelInfo
                            surfaceElevLabel.GetValuesToCreateLabel(values, surfaces)
                            ' The style name is replaced only after GetValuesToCreateLabel has
                            ' run, so that call still sees the name read from the file.
                            surfaceElevLabel.SurfaceLabelInfo.StyleName = labelInfo.CheckForSubstitution("ElevLabel", conversions)
                            listSurfaceLabels.Add(surfaceElevLabel)
                        Case "AeccDbSurfaceSlopeLabel"
                            Dim surfaceSlopeLabel As SurfaceSlopeLabelExportImport =
                                    New SurfaceSlopeLabelExportImport()
                            surfaceSlopeLabel.SurfaceLabelInfo = labelInfo
                            surfaceSlopeLabel.GetValuesToCreateLabel(values, surfaces)
                            surfaceSlopeLabel.SurfaceLabelInfo.StyleName = labelInfo.CheckForSubstitution("SlopeLabel", conversions)
                            listSurfaceLabels.Add(surfaceSlopeLabel)
                    End Select
                End If
            Catch ex As Exception
            End Try

        Next
        ' Must run before the lists are reloaded, so styles copied in by this call can be found
        ' when the labels are created.
        CheckForLabelsInDrawing(listSurfaceLabels)
        SurfaceElevLabelStyleList = civildoc.GetSurfaceElevationLabelStyles
        SurfaceSlopeLabelStyleList = civildoc.GetSurfaceSlopeLabelStyles()

        For Each labelInfo As ISurfaceLabelImportExport In listSurfaceLabels
            labelInfo.CreateSurfaceLabel()
        Next
    End Sub
    ''' <summary>
    ''' Same flow as the regular export, but it accepts only elevation labels and writes the record
    ''' from GetLabelNEZToWrite.
    ''' </summary>
    Public Sub RunExportNEZCommand(ByRef fileName As String)


        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor

        Dim criteria(0) As TypedValue
        criteria.SetValue(New TypedValue(DxfCode.Start, "AECC_SURFACE_ELEVATION_LABEL"), 0)
        Dim filter As SelectionFilter = New SelectionFilter(criteria)
        Dim result As PromptSelectionResult = ed.GetSelection(filter)
        If result.Status = PromptStatus.OK Then
            Dim selectionSet As SelectionSet = result.Value
            Dim objectCollection As ObjectIdCollection = New ObjectIdCollection()
            objectCollection = New ObjectIdCollection(selectionSet.GetObjectIds)
            Dim DWGFileName As String = Application.DocumentManager.MdiActiveDocument.Database.OriginalFileName
            Dim labelInfo As String = ""
            For Each objectId As ObjectId In objectCollection
                Try

                    Dim surfaceLabelExportImport As SurfaceElevationLabelExportImport =
                                    New SurfaceElevationLabelExportImport()
                    labelInfo = surfaceLabelExportImport.GetLabelNEZToWrite(ed, objectId, labelInfo)

                Catch ex As Exception
                End Try
            Next

            ' The default name is not the regular export's, so that export's file beside the
            ' drawing is left as it is.
            If String.IsNullOrEmpty(fileName) Then
                fileName = DWGFileName & ".exportSurfLabelNEZ.txt"
            End If
            SaveToFile(fileName, labelInfo)
        End If
    End Sub

    ''' <summary>
    ''' Collects the styles not yet in this drawing, once each by the equality of
    ''' DrawingSurfaceLabel, and asks the Civil document to import each source drawing's styles in
    ''' one call.
    ''' </summary>
    Private Sub CheckForLabelsInDrawing(ByVal labelsToCreate As List(Of ISurfaceLabelImportExport))
        Dim allDrawingStyles As List(Of DrawingSurfaceLabel) = New List(Of DrawingSurfaceLabel)
        For Each labelToCreate As ISurfaceLabelImportExport In labelsToCreate
            Dim drawingLabel As DrawingSurfaceLabel = New DrawingSurfaceLabel(labelToCreate.SurfaceLabelInfo.SurfaceFileName, labelToCreate.SurfaceLabelInfo.StyleName, labelToCreate.SurfaceLabelInfo.LabelType, labelToCreate.SurfaceLabelInfo.StyleObjId)
            If (drawingLabel.IsInDrawing = False) And (allDrawingStyles.Contains(drawingLabel) = False) Then
                allDrawingStyles.Add(drawingLabel)
            End If
        Next
        ' Distinct uses the default case-sensitive comparer, while the Where at 176 compares
        ' case-insensitively.
        Dim surfaces = (From s In allDrawingStyles Select s.DrawingName).Distinct
        Dim civildoc As CivilDocument = CivilApplication.ActiveDocument
        For Each surface As String In surfaces
            Dim surfaceStyles = (From s In allDrawingStyles Where s.DrawingName = surface Select s).Distinct.ToList
            civildoc.GetSurfaceLabelStylesFromDrawing(surfaceStyles)
        Next

    End Sub
    ''' <summary>
    ''' textOverrides alternates component name and override text, e.g. {"Elev", "12.3", "Note",
    ''' "X"} maps Elev to 12.3 and Note to X.
    ''' </summary>
    Public Shared Sub ApplyTextOverrides(ByRef textOverrides As List(Of String), ByRef label As Label)
        If textOverrides Is Nothing Then
            Return
        End If
        If textOverrides.Count = 0 Then
            Return
        End If
        Dim styleOverrides As Dictionary(Of String, String) = New Dictionary(Of String, String)
        ' The i += 1 together with the loop step advances by two; an odd count reads past the end
        ' and throws, and so does a repeated name in Add.
        For i = 0 To textOverrides.Count - 1
            styleOverrides.Add(textOverrides(i).Trim(), textOverrides(i + 1).Trim())
            i += 1
        Next

        ' Matching on the component name uses the dictionary's case-sensitive comparer; components
        ' not named in the list keep their text.
        For Each labelTextId As ObjectId In label.GetTextComponentIds()
            Dim textComponent As LabelStyleTextComponent =
                    labelTextId.GetObject(OpenMode.ForRead)
            If styleOverrides.ContainsKey(textComponent.Name) Then
                label.SetTextComponentOverride(textComponent.ObjectId, styleOverrides(textComponent.Name))
            End If
        Next
    End Sub


    ''' <summary>
    ''' FileMode.Create overwrites an existing file; WriteLine adds a trailing newline after the
    ''' last record.
    ''' </summary>
    Public Sub SaveToFile(ByRef filename As String, ByRef labelInfos As String)
        Dim fs As FileStream = New FileStream((filename), FileMode.Create)
        Dim w As StreamWriter = New StreamWriter((fs))
        w.WriteLine(labelInfos)
        ' Closing the writer first flushes its buffer into the stream before the stream is closed.
        w.Close()
        fs.Close()


    End Sub

    ''' <summary>
    ''' Returns an empty string for a missing file, which makes the import stop.
    ''' </summary>
    Private Shared Function ReadFile(ByRef filename As String) As String
        If Not File.Exists(filename) Then
            Return ""
        End If
        Dim files As StreamReader = File.OpenText((filename))
        Dim text As String = files.ReadToEnd()
        files.Close()
        Return text
    End Function

    ''' <summary>
    ''' Returns the file's text, not its path; when isFileNameProvided is True, drawingLocation is
    ''' read directly as the file path.
    ''' </summary>
    Private Shared Function GetFile(ByRef drawingLocation As String, ByRef isFileNameProvided As Boolean) As String
        Dim myStream As Stream = Nothing
        If Not isFileNameProvided Then
            Dim openFileDialog1 As New OpenFileDialog()

            openFileDialog1.InitialDirectory = drawingLocation
            openFileDialog1.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
            ' Filter indexes count from 1, so 2 preselects "All files".
            openFileDialog1.FilterIndex = 2
            openFileDialog1.RestoreDirectory = True

            If openFileDialog1.ShowDialog() = DialogResult.OK Then
                ' drawingLocation is ByRef, so the chosen path replaces the folder passed in.
                drawingLocation = openFileDialog1.FileName
            Else
                Return ""
            End If
        End If
        Try
            Return ReadFile(drawingLocation)
        Finally
            If myStream IsNot Nothing Then
                myStream.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Keys are surface names, matched case-sensitively by the default comparer; Add throws if two
    ''' surfaces share a name.
    ''' </summary>
    Public Function GetSurfaces() As Dictionary(Of String, Autodesk.Civil.DatabaseServices.Surface)
        Dim surfacelist As Dictionary(Of String, Autodesk.Civil.DatabaseServices.Surface) = New Dictionary(Of String, Autodesk.Civil.DatabaseServices.Surface)
        Dim civil3DDocument As CivilDocument = CivilApplication.ActiveDocument
        For Each surfaceId As ObjectId In civil3DDocument.GetSurfaceIds()
            Dim surface As Autodesk.Civil.DatabaseServices.Surface = surfaceId.GetObject(OpenMode.ForRead)
            surfacelist.Add(surface.Name, surface)
        Next
        Return surfacelist
    End Function

End Class
