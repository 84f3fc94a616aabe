' Exposes Civil 3D drawing operations to AutoLISP and the command line. LISP-callable functions
' build ResultBuffer or TypedValue results from label geometry, from an external engine's text
' output, or from feature lines created through the COM land interop, and command methods wrap
' standalone helpers with error reporting. Each LISP entry point reads its arguments by position,
' and most open their own transaction on the working or active database. Many failures come back
' as nil, the text "error" or a message string instead of reaching the caller as exceptions.
' Option Compare Text makes = and <> string comparisons in this file case-insensitive.
Option Compare Text
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Acaddb = Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports CivEssi = Autodesk.Civil
Imports CivApp = Autodesk.Civil.ApplicationServices
Imports CivDB = Autodesk.Civil.DatabaseServices
Imports Cnt = Autodesk.Civil.DatabaseServices.Styles.CantViewStyleComponent
Imports Acad = Autodesk.AutoCAD
Imports Microsoft.Office.Interop
Imports Autodesk.AECC.Interop.Land
Partial Public Class CivilEssentialsEntryPoint

    ''' <summary>
    ''' Result type codes for the TypedValue entries handed back to LISP; each entry pairs one of
    ''' these codes with its value.
    ''' </summary>
    Public Const RTREAL As Integer = 5001
    Public Const RTPOINT As Integer = 5002
    Public Const RTENAME As Integer = 5006
    Public Const RT3DPOINT As Integer = 5009
    Public Const RTLB As Integer = 5016
    Public Const RTLE As Integer = 5017
    Public Const RTNIL As Integer = 5019

    'Gets all location information about a label. Returns a custom created resultBuffer.
    <LispFunction("NET_SeldadorLabelLocation")>
    Public Shared Function CET_LabelLocation(ByVal args As ResultBuffer) As ResultBuffer


        Try
            ' Only the first argument is read, and it must hold a label's ObjectId; with no
            ' arguments ToList(0) throws and the catch returns nil.
            Dim labelObjectID As ObjectId = args.AsArray.ToList(0).Value
            Using tran As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
                Dim results As New ResultBuffer
                Dim curveID As ObjectId

                ' TryCast yields Nothing for an entity that is not a label, so the member access
                ' that follows throws into the catch and callers get nil instead of a partial
                ' buffer.
                Dim Label As CivDB.Label = TryCast(labelObjectID.GetObject(OpenMode.ForRead), CivDB.Label)

                ' On success the anchor point is always the first item. What follows depends on
                ' the label's class, and a class matching neither branch returns only this point.
                results.Add(New TypedValue(RT3DPOINT, Label.AnchorInfo.Location))

                ' For a surface slope label the buffer continues with the slope type name, plus
                ' the second point when the type is TwoPoint, giving for example (anchor
                ' "TwoPoint" point2).
                If labelObjectID.ObjectClass.Name.ToUpper = "AECCDBSURFACESLOPELABEL" Then
                    Dim surfaceThing As CivDB.SurfaceSlopeLabel = TryCast(labelObjectID.GetObject(OpenMode.ForRead), CivDB.SurfaceSlopeLabel)
                    results.Add(New TypedValue(RTSTR, surfaceThing.SlopeLabelType.ToString))
                    If surfaceThing.SlopeLabelType = CivDB.SurfaceSlopeLabelType.TwoPoint Then
                        results.Add(New TypedValue(RT3DPOINT, surfaceThing.Location2))
                    End If
                ElseIf labelObjectID.ObjectClass.Name.ToUpper = "AECCDBGENERALLABEL" Then
                    ' General labels resolve the feature they are attached to, which must be a
                    ' Curve because segment vertices are read by curve parameter below.
                    curveID = Label.FeatureId
                    Dim curve As Acaddb.Curve = TryCast(curveID.GetObject(OpenMode.ForRead), Acaddb.Curve)
                    Dim currentUCS As Acad.Geometry.Matrix3d
                    currentUCS = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.CurrentUserCoordinateSystem
                    Dim ucsOrigin As Acad.Geometry.Point3d
                    Dim utilUCSMatrix As Acad.Geometry.CoordinateSystem3d
                    utilUCSMatrix = currentUCS.CoordinateSystem3d
                    Dim plane As Acad.Geometry.Plane
                    ' World XY plane. Only its normal is used, so GetClosestPointTo projects the
                    ' anchor along Z, and the anchor's elevation does not affect which point is
                    ' found.
                    plane = New Acad.Geometry.Plane(New Point3d(0, 0, 0), Vector3d.ZAxis)
                    ' firstEnd guards the End tag and secondEnd the Start tag. This keeps it to at
                    ' most one EndPoint pair and one StartPoint pair, even when several text
                    ' components contain the same phrase.
                    Dim firstEnd As Boolean = False
                    Dim secondEnd As Boolean = False

                    ' Tag/point pairs are appended in text-component order, so EndPoint may come
                    ' before StartPoint; callers should match on the tag string, not on position.
                    For Each id As acaddb.ObjectId In Label.GetTextComponentIds
                        Dim objID As ObjectId = id
                        Dim textComponent As CivDB.Styles.LabelStyleTextComponent = TryCast(objID.GetObject(OpenMode.ForRead), CivDB.Styles.LabelStyleTextComponent)
                        If textComponent.Text.Contents.Value.Contains("General Segment End") And firstEnd = False Then
                            Dim returnPoint As New Acad.Geometry.Point3d
                            Dim locationParam As Integer
                            ' Truncating the anchor's parameter gives the index of the segment it
                            ' lies on, and +1 gives the vertex that ends that segment. Example:
                            ' with EndParam 5 and the anchor at parameter 2.4, this gives 3, the
                            ' vertex at parameter 3. An anchor exactly at 5 gives 6, which exceeds
                            ' EndParam, so the else branch falls back to vertex 5.
                            locationParam = Math.Truncate(curve.GetParameterAtPoint(curve.GetClosestPointTo(Label.AnchorInfo.Location, plane.Normal, False))) + 1
                            results.Add(New TypedValue(RTSTR, "EndPoint"))
                            If locationParam <= curve.EndParam Then
                                results.Add(New TypedValue(RT3DPOINT, curve.GetPointAtParameter(locationParam)))
                            Else
                                results.Add(New TypedValue(RT3DPOINT, curve.GetPointAtParameter(locationParam - 1)))
                            End If
                            firstEnd = True
                        End If

                        If textComponent.Text.Contents.Value.Contains("General Segment Start") And secondEnd = False Then
                            Dim returnPoint As New Acad.Geometry.Point3d
                            Dim locationParam As Integer
                            ' Here the truncated parameter is the vertex that starts the anchor's
                            ' segment, so 2.4 gives vertex 2. An anchor exactly at EndParam would
                            ' name the last vertex, which starts no segment, so the check below
                            ' steps back to EndParam minus 1, the start of the last segment.
                            locationParam = Math.Truncate(curve.GetParameterAtPoint(curve.GetClosestPointTo(Label.AnchorInfo.Location, plane.Normal, False)))
                            results.Add(New TypedValue(RTSTR, "StartPoint"))
                            If locationParam = curve.EndParam Then
                                results.Add(New TypedValue(RT3DPOINT, curve.GetPointAtParameter(locationParam - 1)))
                            Else
                                results.Add(New TypedValue(RT3DPOINT, curve.GetPointAtParameter(locationParam)))
                            End If
                            secondEnd = True
                        End If
                    Next
                End If


                ' Objects are only opened for read here, so committing changes nothing in the
                ' drawing.
                tran.Commit()
                Return results

            End Using
        Catch ex As System.Exception

            ' Any exception, such as a wrong argument type or a feature that is not a Curve,
            ' returns nil so the LISP caller can test the result with a plain null check.
            Return New ResultBuffer(New TypedValue(RTNIL))
        End Try


    End Function

    'Takes multiple string arguments and passes string arguments into external BRANORIO engine.
    <LispFunction("NET_SeldadorBRANORIOOutput")>
    Public Shared Function CET_SeldadorBRANORIOOutput(ByVal args As ResultBuffer) As ResultBuffer


        Try
            ' Only the first argument is passed on. It is converted to String implicitly, so a
            ' value that cannot convert throws into the catch.
            Dim parameters As String = args.AsArray.ToList(0).Value
            Dim results As String

            results = BRANORIO.RunBRANORIO(parameters)

            Return New ResultBuffer(New TypedValue(RTSTR, results))


        Catch ex As System.Exception

            ' Any failure, including one inside RunBRANORIO, returns the text "error" rather than nil,
            ' so callers must compare the returned string.
            Return New ResultBuffer(New TypedValue(RTSTR, "error"))
        End Try

    End Function

    <LispFunction("NET_SeldadorSelectionSet")>
    Public Shared Function CET_SelectionSet(ByVal args As ResultBuffer) As ResultBuffer

        Try


            ' The first argument is turned into text with ToString and handed unchanged to the
            ' dialog's constructor.
            Dim options As String = args.AsArray.ToList(0).Value.ToString


            Using tran As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction

                SelectionSetHelper.CleanHelper()
                ' ShowModalDialog blocks until the form closes, with the transaction still open.
                ' Returning Nothing reaches LISP as nil, the same value the catch returns on
                ' failure.
                Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New frmSelectionSet(options))

                Return Nothing


            End Using
        Catch ex As System.Exception

            Return New ResultBuffer(New TypedValue(RTNIL))
        End Try

    End Function

    <CommandMethod("SurfToggle")>
    Public Sub SurfacesToggleCommand()
        ' Exceptions from the surface toggle are written to the command line instead of escaping
        ' the command.
        Try
            SurfacesToggle.RunCommand()
        Catch ex As System.Exception
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("Error in Toggling Surface Display: " & ex.Message)
        End Try
    End Sub

    '/////////////////////////////////////////////////////////////////////////

    <CommandMethod("peldeviktest")>
    Public Sub peldeviktest()
        Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
            Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor

            Try
                'Acad and ADT objects
                Dim civDoc = CType(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AECC.Interop.UiLand.AeccDocument)
                Dim pAeccDb = CType(ceApp.AeccCOMApp.ActiveDocument.Database, AeccDatabase)

                'Get 3D polyline
                Dim objIdFlSel As PromptEntityOptions = New PromptEntityOptions(vbCrLf & "Select a 3D Polyline : ")
                Dim objIdFl As PromptEntityResult = ed.GetEntity(objIdFlSel)
                ' A cancelled or missed pick ends the command with a message. The picked entity's
                ' type is not tested before the COM call.
                If objIdFl.Status <> PromptStatus.OK Then
                    ed.WriteMessage("Exiting! Try Again !")
                    Return
                End If
                Dim idFLine As ObjectId = objIdFl.ObjectId
                ' Uses the first site and the first feature line style, so the drawing must
                ' contain at least one of each. Otherwise the exception goes to the catch and
                ' Commit is skipped; the ObjectId's OldIdPtr is passed as a Long for the COM call.
                civDoc.Sites.Item(0).FeatureLines.AddFromPolyline(CType(idFLine.OldIdPtr, Long), pAeccDb.FeatureLineStyles.Item(0))
                tr.Commit()
            Catch ex As System.Exception
                ed.WriteMessage("Error : {0}", ex.Message & vbCrLf)
            End Try
        End Using
    End Sub

    '/////////////////////////////////////////////////////////////////////////

    <LispFunction("cet_addfrompolyline")>
    Public Function cet_addfrompolyline(args As ResultBuffer) As TypedValue

        ' Expects exactly three arguments: the polyline's ObjectId, a site name and a feature line
        ' style name. Validation failures return a text message instead of an entity, so callers
        ' must check the type of the result.
        Dim civDoc = CType(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AECC.Interop.UiLand.AeccDocument)
        Dim pAeccDb = CType(ceApp.AeccCOMApp.ActiveDocument.Database, AeccDatabase)


        If args.AsArray().Length <> 3 Then
            Return New TypedValue(LispDataType.Text, "Wrong Number of Arguments")
        End If
        If args.AsArray()(1).TypeCode <> LispDataType.Text Then
            Return New TypedValue(LispDataType.Text, "Site must be a string with Site Name")
        End If

        If args.AsArray()(2).TypeCode <> LispDataType.Text Then
            Return New TypedValue(LispDataType.Text, "Featureline Style must be string with name of the featureline style to use")
        End If

        ' Unlike the other two arguments, the first has no type-code test; its value is cast to
        ' ObjectId and its OldIdPtr widened to Int64 for the COM call.
        Dim pFLineID = CType(args.AsArray()(0).Value, ObjectId).OldIdPtr.ToInt64()
        Dim pFLine As AeccLandFeatureLine = Nothing
        Dim pFlines As AeccLandFeatureLines
        Dim pStyle As AeccFeatureLineStyle

        Try

            ' Looks up the site by name. Both the AutoCAD runtime exception and ArgumentException
            ' map to the same message.
            pFlines = civDoc.Sites.Item(args.AsArray()(1).Value).FeatureLines

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return New TypedValue(LispDataType.Text, "The requested site does not exist ")
        Catch ex As System.ArgumentException
            Return New TypedValue(LispDataType.Text, "The requested site does not exist ")
        End Try

        Try

            ' The style lookup by name follows the same pattern as the site lookup, with its own
            ' message.
            pStyle = pAeccDb.FeatureLineStyles.Item(args.AsArray()(2).Value)

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return New TypedValue(LispDataType.Text, "The requested featureline style does not exist ")
        Catch ex As System.ArgumentException
            Return New TypedValue(LispDataType.Text, "The requested featureline style does not exist ")
        End Try

        pFLine = pFlines.AddFromPolyline(pFLineID, pStyle)

        ' The COM object's ObjectID pointer is wrapped back into a managed ObjectId, so the result
        ' can be returned to LISP as an entity.
        Dim pFLineObj As New ObjectId(CType(pFLine.ObjectID, IntPtr))

        ' 5006 is the same value as RTENAME, so LISP receives the new feature line as an entity
        ' name.
        Return New TypedValue(5006, pFLineObj)


    End Function

    <CommandMethod("cet_WatershedAnalysis")>
    Public Sub cet_WatershedAnalysis()
        Try
            Call WatershedAreaDelineation.RunCommand()
        Catch ex As System.Exception
            ' The line feed comes first and {0} is filled with the exception message.
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & "Error in Watershed Analysis: {0}", ex.Message)
        End Try

    End Sub

    'ce_UpdateAddSegmentCurveLabelCommandSettings returns a message on failure and nil on success
    <LispFunction("ce_UpdateAddSegmentCurveLabelCommandSettings")>
    Public Function ce_UpdateAddSegmentCurveLabelCommandSettings(args As ResultBuffer) As TypedValue

        Dim civdoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
        Dim cived As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        ' Only the first argument is used as the style name; any further arguments are ignored.
        Dim oVarList As List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue) = args.AsArray.ToList
        Dim StyleName As String

        If oVarList.Count = 0 Then
            ' Every failure message in these four functions uses this same type code 1.
            Return New TypedValue(1, "No style names provided")
        End If

        StyleName = oVarList(0).Value.ToString

        ' This pair of functions uses SettingsCmdAddSegmentLabel, while the two ...Labels
        ' functions below use the separate SettingsCmdAddSegmentLabels object.
        Dim Settings As Autodesk.Civil.Settings.SettingsCmdAddSegmentLabel = civdoc.Settings.GetSettings(Of Autodesk.Civil.Settings.SettingsCmdAddSegmentLabel)()

        Using tran As Transaction = db.TransactionManager.StartTransaction

            ' The name is checked against the drawing's general curve label styles before it is
            ' written, so an unknown name leaves the setting unchanged. Returning here leaves the
            ' Using block, which disposes the transaction without Commit.
            If Not civdoc.Styles.LabelStyles.GeneralCurveLabelStyles.Contains(StyleName) Then
                Return New TypedValue(1, "Curve label style not found!")
            End If

            ' The setting stores the style by its name string, not by ObjectId.
            Settings.Styles.CurveLabel.Value = StyleName

            tran.Commit()

        End Using

        Return Nothing

    End Function

    'ce_UpdateAddSegmentLineLabelCommandSettings returns a message on failure and nil on success
    <LispFunction("ce_UpdateAddSegmentLineLabelCommandSettings")>
    Public Function ce_UpdateAddSegmentLineLabelCommandSettings(args As ResultBuffer) As TypedValue

        Dim civdoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
        Dim cived As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim oVarList As List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue) = args.AsArray.ToList
        Dim StyleName As String

        If oVarList.Count = 0 Then
            Return New TypedValue(1, "No style names provided")
        End If

        StyleName = oVarList(0).Value.ToString

        Dim Settings As Autodesk.Civil.Settings.SettingsCmdAddSegmentLabel = civdoc.Settings.GetSettings(Of Autodesk.Civil.Settings.SettingsCmdAddSegmentLabel)()

        Using tran As Transaction = db.TransactionManager.StartTransaction

            ' Same flow as the curve version, but the name is validated against the general line
            ' label styles and written to the LineLabel setting.
            If Not civdoc.Styles.LabelStyles.GeneralLineLabelStyles.Contains(StyleName) Then
                Return New TypedValue(1, "Line label style not found!")
            End If

            Settings.Styles.LineLabel.Value = StyleName

            tran.Commit()

        End Using

        Return Nothing

    End Function

    'ce_UpdateAddSegmentCurveLabelsCommandSettings returns a message on failure and nil on success
    <LispFunction("ce_UpdateAddSegmentCurveLabelsCommandSettings")>
    Public Function ce_UpdateAddSegmentCurveLabelsCommandSettings(args As ResultBuffer) As TypedValue

        Dim civdoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
        Dim cived As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim oVarList As List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue) = args.AsArray.ToList
        Dim StyleName As String

        If oVarList.Count = 0 Then
            Return New TypedValue(1, "No style names provided")
        End If

        StyleName = oVarList(0).Value.ToString

        ' The style check matches ce_UpdateAddSegmentCurveLabelCommandSettings, but the name is
        ' written to the separate SettingsCmdAddSegmentLabels object.
        Dim Settings As Autodesk.Civil.Settings.SettingsCmdAddSegmentLabels = civdoc.Settings.GetSettings(Of Autodesk.Civil.Settings.SettingsCmdAddSegmentLabels)()

        Using tran As Transaction = db.TransactionManager.StartTransaction


            If Not civdoc.Styles.LabelStyles.GeneralCurveLabelStyles.Contains(StyleName) Then
                Return New TypedValue(1, "Curve label style not found!")
            End If

            Settings.Styles.CurveLabel.Value = StyleName

            tran.Commit()

        End Using

        Return Nothing

    End Function

    'ce_UpdateAddSegmentLineLabelsCommandSettings returns a message on failure and nil on success
    <LispFunction("ce_UpdateAddSegmentLineLabelsCommandSettings")>
    Public Function ce_UpdateAddSegmentLineLabelsCommandSettings(args As ResultBuffer) As TypedValue

        Dim civdoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
        Dim cived As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim oVarList As List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue) = args.AsArray.ToList
        Dim StyleName As String

        If oVarList.Count = 0 Then
            Return New TypedValue(1, "No style names provided")
        End If

        StyleName = oVarList(0).Value.ToString

        Dim Settings As Autodesk.Civil.Settings.SettingsCmdAddSegmentLabels = civdoc.Settings.GetSettings(Of Autodesk.Civil.Settings.SettingsCmdAddSegmentLabels)()

        Using tran As Transaction = db.TransactionManager.StartTransaction

            ' Validates against the general line label styles before writing LineLabel on the
            ' SettingsCmdAddSegmentLabels object.
            If Not civdoc.Styles.LabelStyles.GeneralLineLabelStyles.Contains(StyleName) Then
                Return New TypedValue(1, "Line label style not found!")
            End If

            Settings.Styles.LineLabel.Value = StyleName

            tran.Commit()

        End Using

        Return Nothing

    End Function



End Class
