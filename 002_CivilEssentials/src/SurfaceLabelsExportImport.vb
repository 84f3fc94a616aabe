' Exports selected Civil 3D surface elevation and slope labels to a text file, and re-creates
' labels from such a file in the active drawing. The export commands prompt for a filtered
' selection, hand each label to a per-type exporter that appends its record to one growing string,
' and write that string beside the drawing by default. Import reads a file, applies surface-name
' renames, splits the text into records at "StartLabel:" and fields at "|", and builds a per-type
' label object for each record. It then brings in missing label styles and creates the labels. The
' shared style dictionaries and default style ids are loaded during import, so code reading them
' sees the state left by the latest import.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports CivilEssentials.Classes
Imports CivilEssentials.SurfaceLabels
Imports System.Text.RegularExpressions

Public Class SurfaceLabelsExportImport

    ''' <summary>
    ''' Style-name-to-id maps for the active drawing, loaded by RunImportCommand before records are
    ''' parsed and loaded again after missing styles are brought in.
    ''' </summary>
    Public Shared SurfaceElevLabelStyleList As Dictionary(Of String, ObjectId)
    Public Shared SurfaceSlopeLabelStyleList As Dictionary(Of String, ObjectId)
    ''' <summary>
    ''' The default style ids are read once per import and are not reloaded after styles are brought
    ''' in.
    ''' </summary>
    Public Shared SurfaceElevLabelStyleDefaultStyleId As ObjectId
    Public Shared SurfaceSlopeLabelStyleDefaultStyleId As ObjectId

    ''' <summary>
    ''' Records are split with RemoveEmptyEntries, so field positions count only non-empty fields.
    ''' Each field starts with its label text, which is stripped before the value is used.
    ''' </summary>
    Private Const LabelTypeIndex As Integer = 0
    Private Const LabelTypeLabel As String = "LabelType:"
    Public Const SurfaceNameLabel As String = "SurfaceName:"
    Public Const StyleNameLabel As String = "StyleName:"

    ''' <summary>
    ''' Position of the surface-name field among a record's non-empty fields; the style name is the
    ''' seventh field.
    ''' </summary>
    Public Const SurfaceNameIndex As Integer = 1
    Public Const StyleNameIndex As Integer = 6

    Public Sub RunExportCommand(ByRef fileName As String)
        Dim editor As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        ' The OR group lets elevation and slope labels come back in one selection. The four
        ' entries must keep the order of opening operator, the two types, then closing operator.
        Dim filterList(3) As TypedValue
        filterList.SetValue(New TypedValue(CType(DxfCode.Operator, Integer), "<OR"), 0)
        filterList.SetValue(New TypedValue(CType(DxfCode.Start, Integer), "AECC_SURFACE_ELEVATION_LABEL"), 1)
        filterList.SetValue(New TypedValue(CType(DxfCode.Start, Integer), "AECC_SURFACE_SLOPE_LABEL"), 2)
        filterList.SetValue(New TypedValue(CType(DxfCode.Operator, Integer), "OR>"), 3)
        Dim filter As SelectionFilter = New SelectionFilter(filterList)
        Dim psr As PromptSelectionResult = editor.GetSelection(filter)
        ' A cancelled or failed selection ends the command without writing any file.
        If psr.Status <> PromptStatus.OK Then Return
        Dim ss As SelectionSet = psr.Value
        Dim ids As ObjectIdCollection = New ObjectIdCollection()
        ids = New ObjectIdCollection(ss.GetObjectIds())
        ' The drawing's path is the base of the default output name, so site.dwg gives
        ' site.dwg.exportSurfLabel.txt in the same folder.
        Dim strFile As String = Application.DocumentManager.MdiActiveDocument.Database.OriginalFileName
        Dim strSummaryToWrite As String = ""
        For Each id As ObjectId In ids
            Try

                ' Dispatch is on the runtime class name. Each exporter receives the text so far
                ' and returns it with its own record appended, so the output follows selection
                ' order. A label that throws is reported and skipped, and the others are still
                ' written.
                Select Case id.ObjectClass.Name
                    Case "AeccDbSurfaceElevLabel"
                        Dim instance As New SurfaceLabels.SurfaceElevationLabelExportImport()
                        strSummaryToWrite = instance.GetLabelContentsToWrite(editor, id, strSummaryToWrite)
                    Case "AeccDbSurfaceSlopeLabel"
                        Dim instance As New SurfaceLabels.SurfaceSlopeLabelExportImport()
                        strSummaryToWrite = instance.GetLabelContentsToWrite(editor, id, strSummaryToWrite)
                End Select
            Catch ex As Exception
                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & ex.Message)
            End Try
        Next

        ' fileName is passed ByRef, so the caller sees the default name that was used.
        If String.IsNullOrEmpty(fileName) Then
            fileName = strFile & ".exportSurfLabel.txt"
        End If
        SaveToFile(fileName, strSummaryToWrite)
    End Sub


    Public Sub RunImportCommand(ByRef fileName As String, ByRef conversions As List(Of ConversionValue))
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim db = ed.Document.Database
        Dim civilDoc As CivilDocument = CivilApplication.ActiveDocument

        ' Surfaces are keyed by name so each record's surface can be found when its values are
        ' read.
        Dim surfaces As Dictionary(Of String, Autodesk.Civil.DatabaseServices.Surface) = GetSurfaces()

        Dim contents As String
        If String.IsNullOrEmpty(fileName) Then
            ' With no file name given, the dialog is shown and starts at the drawing's folder.
            contents = GetFile(IO.Path.GetDirectoryName(IO.Path.GetFullPath(db.OriginalFileName)), False)
        Else
            ' A given path is read directly; a missing file yields empty text, which stops the
            ' import below.
            contents = GetFile(fileName, True)
        End If

        'Abort if our data is bad
        If String.IsNullOrEmpty(contents) Then Exit Sub

        'Replace surface names
        For Each citem As ConversionValue In conversions
            ' Only "SurfaceName" conversions change the text here; other conversion types are
            ' passed on to CheckForSubstitution later.
            Select Case citem.ConversionType
                Case "SurfaceName"
                    Dim destination As String = SurfaceNameLabel & citem.DestinationName
                    ' The lookahead requires the name to end at optional spaces followed by "|" or
                    ' the end of the text, so renaming EG leaves SurfaceName:EG2 untouched. The
                    ' evaluator returns the destination literally, so a "$" in the new name is not
                    ' read as a substitution pattern.
                    contents = Regex.Replace(contents, Regex.Escape(SurfaceNameLabel & citem.SourceName) & "(?=\s*(\||$))", Function(m) destination)
                Case Else
            End Select
        Next


        '	Get all Label styles stored in the Drawing
        SurfaceElevLabelStyleList = civilDoc.GetSurfaceElevationLabelStyles()
        SurfaceSlopeLabelStyleList = civilDoc.GetSurfaceSlopeLabelStyles()
        SurfaceElevLabelStyleDefaultStyleId = civilDoc.GetSurfaceElevationDefaultStyleId
        SurfaceSlopeLabelStyleDefaultStyleId = civilDoc.GetSurfaceSlopeDefaultStyleId


        Dim labelsToCreate As New List(Of ISurfaceLabelImportExport)
        ' Any text before the first marker also forms a record of its own, and it is handled like
        ' the others.
        Dim sampleLst As List(Of String) = contents.Split(New String() {"StartLabel:"}, System.StringSplitOptions.RemoveEmptyEntries).ToList
        For Each sample As String In sampleLst
            Try
                If Not (String.IsNullOrEmpty(sample.Trim())) Then
                    ' Each field looks like "LabelType:AeccDbSurfaceElevLabel"; stripping the
                    ' prefix leaves "AeccDbSurfaceElevLabel".
                    Dim dataLst As List(Of String) = sample.Trim().Split(New String() {"|"}, System.StringSplitOptions.RemoveEmptyEntries).ToList

                    Dim tmpLabel As New Classes.SurfaceLabelInformation
                    tmpLabel.ShouldAddLabel = True
                    ' A record with fewer than seven fields throws on the style-name index and is
                    ' reported by the Catch below. A record whose type matches neither case adds
                    ' nothing.
                    tmpLabel.LabelType = dataLst(LabelTypeIndex).Replace(LabelTypeLabel, "").Trim()
                    tmpLabel.StyleName = dataLst(StyleNameIndex).Replace(StyleNameLabel, "").Trim()
                    Select Case tmpLabel.LabelType

                        Case "AeccDbSurfaceElevLabel"
                            Dim tmpLabelInstance As New SurfaceLabels.SurfaceElevationLabelExportImport()

                            tmpLabelInstance.SurfaceLabelInfo = tmpLabel
                            tmpLabelInstance.GetValuesToCreateLabel(dataLst, surfaces)
                            ' The style name taken from the record is passed through
                            ' CheckForSubstitution only after GetValuesToCreateLabel has read the
                            ' other values.
                            tmpLabelInstance.SurfaceLabelInfo.StyleName = tmpLabel.CheckForSubstitution("ElevLabel", conversions)
                            labelsToCreate.Add(tmpLabelInstance)


                        Case "AeccDbSurfaceSlopeLabel"
                            Dim tmpLabelInstance As New SurfaceLabels.SurfaceSlopeLabelExportImport()
                            tmpLabelInstance.SurfaceLabelInfo = tmpLabel
                            tmpLabelInstance.GetValuesToCreateLabel(dataLst, surfaces)
                            tmpLabelInstance.SurfaceLabelInfo.StyleName = tmpLabel.CheckForSubstitution("SlopeLabel", conversions)
                            labelsToCreate.Add(tmpLabelInstance)
                    End Select
                End If
            Catch ex As Exception
                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & ex.Message)
            End Try
        Next

        'Check for existing labels in drawing
        CheckForLabelsInDrawing(labelsToCreate)

        'Update Label Lists after creating new Styles in drawings
        SurfaceElevLabelStyleList = civilDoc.GetSurfaceElevationLabelStyles()
        SurfaceSlopeLabelStyleList = civilDoc.GetSurfaceSlopeLabelStyles()

        ' Create Labels
        For Each elevLabel As ISurfaceLabelImportExport In labelsToCreate
            ' Labels are created only after every record has been parsed and the missing styles
            ' have been brought in.
            elevLabel.CreateSurfaceLabel()
        Next
    End Sub

    ''' <summary>
    ''' Writes coordinate records for elevation labels only; the filter admits no other label type.
    ''' </summary>
    Public Sub RunExportNEZCommand(ByRef fileName As String)
        Dim editor As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim filterList(0) As TypedValue
        filterList.SetValue(New TypedValue(CType(DxfCode.Start, Integer), "AECC_SURFACE_ELEVATION_LABEL"), 0)
        Dim filter As SelectionFilter = New SelectionFilter(filterList)
        Dim psr As PromptSelectionResult = editor.GetSelection(filter)
        If psr.Status <> PromptStatus.OK Then Return
        Dim ss As SelectionSet = psr.Value
        Dim ids As ObjectIdCollection = New ObjectIdCollection()
        ids = New ObjectIdCollection(ss.GetObjectIds())
        Dim strFile As String = Application.DocumentManager.MdiActiveDocument.Database.OriginalFileName
        Dim strSummaryToWrite As String = ""
        For Each id As ObjectId In ids
            Try
                Dim instance As New SurfaceLabels.SurfaceElevationLabelExportImport()
                ' Each label's record is appended to the text so far, and a label that throws is
                ' reported and skipped.
                strSummaryToWrite = instance.GetLabelNEZToWrite(editor, id, strSummaryToWrite)
            Catch ex As Exception
                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & ex.Message)
            End Try
        Next
        ' The default name is not the label export's, so a label export of the same drawing is
        ' left as it is.
        If String.IsNullOrEmpty(fileName) Then
            fileName = strFile & ".exportSurfLabelNEZ.txt"
        End If
        SaveToFile(fileName, strSummaryToWrite)
    End Sub

    ''' <summary>
    ''' Collects the labels whose style is not yet in the drawing, groups them by the drawing they
    ''' name, and has the styles of each group brought in with one call per drawing.
    ''' </summary>
    Private Sub CheckForLabelsInDrawing(ByVal labelsToCreate As List(Of ISurfaceLabelImportExport))

        ' build drawing label class
        Dim uniqueLabels As New List(Of DrawingSurfaceLabel)
        For Each surfLabel As ISurfaceLabelImportExport In labelsToCreate
            Dim drawLabel As New DrawingSurfaceLabel(surfLabel.SurfaceLabelInfo.SurfaceFileName, surfLabel.SurfaceLabelInfo.StyleName, surfLabel.SurfaceLabelInfo.LabelType, surfLabel.SurfaceLabelInfo.StyleObjId)

            'add to list if doesn't exist
            If drawLabel.IsInDrawing = False And uniqueLabels.Contains(drawLabel) = False Then
                uniqueLabels.Add(drawLabel)
            End If
        Next

        ' get unique drawing names
        Dim drawingNames = uniqueLabels.Select(Function(f) f.DrawingName).Distinct()

        ' add entries and parents for this drawing
        Dim civilDoc As CivilDocument = CivilApplication.ActiveDocument
        For Each drawingName As String In drawingNames
            Dim labelsPerDrawing = uniqueLabels.Where(Function(f) f.DrawingName = drawingName).Select(Function(f) f).Distinct.ToList

            'Get all Label styles stored in the Drawing
            civilDoc.GetSurfaceLabelStylesFromDrawing(labelsPerDrawing)
        Next
    End Sub

    ''' <summary>
    ''' textOverrides alternates component name and value. For example, {"Elev", "12.5"} sets the
    ''' text component named Elev to 12.5. An odd count throws on the missing value, and a repeated
    ''' name throws in Dictionary.Add.
    ''' </summary>
    Public Shared Sub ApplyTextOverrides(ByRef textOverrides As List(Of String), ByRef label As Label)
        If textOverrides Is Nothing Then Return
        If textOverrides.Count = 0 Then Return
        Dim labDict As New Dictionary(Of String, String)
        For i As Integer = 0 To textOverrides.Count - 1 Step 2
            labDict.Add(textOverrides(i).Trim(), textOverrides(i + 1).Trim())
        Next
        For Each mId As ObjectId In label.GetTextComponentIds()
            ' GetObject needs an open transaction from the caller. Names match exactly and
            ' case-sensitively against the trimmed keys.
            Dim mLabSt As LabelStyleTextComponent = mId.GetObject(OpenMode.ForRead)
            If labDict.ContainsKey(mLabSt.Name) = True Then label.SetTextComponentOverride(mLabSt.ObjectId, labDict(mLabSt.Name))
        Next
    End Sub

    Public Sub SaveToFile(ByRef filename As String, ByRef labelInfos As String)
        ' FileMode.Create replaces any existing file of that name.
        Dim fs As New IO.FileStream(filename, IO.FileMode.Create)
        Dim w As IO.StreamWriter = New IO.StreamWriter(fs)
        With w
            ' WriteLine adds a trailing line break, and closing the writer also closes the
            ' underlying stream.
            .WriteLine(labelInfos)
            .Close()
        End With
        fs.Close()
    End Sub

    Private Shared Function ReadFile(ByRef filename As String) As String
        ' A missing file gives "", which the import treats as no data.
        If Not (IO.File.Exists(filename)) Then Return ""
        Dim r As IO.StreamReader = IO.File.OpenText(filename)
        Dim contents As String = r.ReadToEnd
        r.Close()
        Return contents
    End Function

    ''' <summary>
    ''' Displays Open File dialog window and returns the contents of the selected file.
    ''' </summary>
    ''' <param name="drawingLocation">[I/O] The file full path, or the initial folder of the Open File Dialog Window</param>
    ''' <param name="isFileNameProvided">If False, shows the Open File Dialog Window</param>
    ''' <returns>String</returns>
    Private Shared Function GetFile(ByRef drawingLocation As String, ByRef isFileNameProvided As Boolean) As String
        Dim myStream As IO.Stream = Nothing

        'Get the file from OpenFileDialog()
        If Not (isFileNameProvided) Then
            ' FilterIndex is 1-based, so "All files" is preselected. The dialog starts at
            ' drawingLocation.
            Dim openFileDialog1 As New System.Windows.Forms.OpenFileDialog With {.InitialDirectory = drawingLocation, .Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*", .FilterIndex = 2, .RestoreDirectory = True}
            If openFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                drawingLocation = openFileDialog1.FileName
            Else
                ' Cancelling the dialog returns "", which ends the import.
                Return ""
            End If
        End If

        Try
            Return ReadFile(drawingLocation)
        Catch Ex As Exception
            'Check for errors
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("" & vbLf & "Cannot read file from disk. Original error: " & Ex.Message)
        Finally
            'Release the file.
            If myStream IsNot Nothing Then myStream.Close()
        End Try
        ' A read error gives Nothing, and the caller's IsNullOrEmpty check treats it like empty
        ' text.
        Return Nothing
    End Function

    Public Function GetSurfaces() As Dictionary(Of String, Autodesk.Civil.DatabaseServices.Surface)
        Dim dicSurfaces As New Dictionary(Of String, Autodesk.Civil.DatabaseServices.Surface)
        Dim civDoc = CivilApplication.ActiveDocument

        For Each surfaceObjId As ObjectId In civDoc.GetSurfaceIds
            ' GetObject needs an open transaction from the caller.
            Dim surface As Autodesk.Civil.DatabaseServices.Surface = surfaceObjId.GetObject(OpenMode.ForRead)
            ' Two surfaces with the same name would make Add throw.
            dicSurfaces.Add(surface.Name, surface)
        Next

        Return dicSurfaces
    End Function

End Class
