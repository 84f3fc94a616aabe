' Exposes AutoLISP functions and commands that connect Lisp code to the active Civil document.
' They read a label's anchor and reference points, add feature lines from picked or passed
' entities through the Civil COM objects, open a selection dialog, and write default label style
' names into several command settings. Lisp functions read their arguments by projecting each
' TypedValue's Value and taking the first or an indexed item. Most of them work inside a
' transaction on the active database and return a ResultBuffer or TypedValue. Many failures come
' back to Lisp as a nil buffer, a message string or an editor message, and the commands hand their
' work to RunCommand on other classes.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.Civil.Settings

Partial Public Class CivilEssentialsEntryPoint

    ''' <summary>
    ''' When no exception occurs, returns a buffer whose first item is the label's anchor point.
    ''' Slope labels add their slope type name and, for two-point labels, the second point. General
    ''' labels add a tag and a vertex point for the first segment-end and the first segment-start
    ''' text component found. Any exception yields a buffer holding only RTNIL.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("NET_SeldadorLabelLocation")>
    Public Shared Function CET_LabelLocation(args As ResultBuffer) As ResultBuffer
        Try
            ' The query is deferred, so First throws on an empty buffer and the Catch returns the
            ' RTNIL result. A first argument that is not an ObjectId fails the DirectCast in the
            ' same way.
            Dim trans = From x As TypedValue In args Select x.Value
            Dim CivilLabel = DirectCast(trans.First, ObjectId)
            Dim doc = Application.DocumentManager.MdiActiveDocument
            Dim db = doc.Database

            Using acTrans As Transaction = db.TransactionManager.StartTransaction()
                Dim out As New ResultBuffer()
                Dim lab = TryCast(CivilLabel.GetObject(OpenMode.ForWrite), Label)

                out.Add(New TypedValue(RT3DPOINT, lab.AnchorInfo.Location))
                ' The class name is upper-cased so the comparison ignores case. Labels of any
                ' other class return only the anchor point.
                If CivilLabel.ObjectClass.Name.ToUpper = "AECCDBSURFACESLOPELABEL" Then
                    Dim surfLabel = DirectCast(CivilLabel.GetObject(OpenMode.ForRead), SurfaceSlopeLabel)
                    out.Add(New TypedValue(RTSTR, surfLabel.SlopeLabelType.ToString))
                    If surfLabel.SlopeLabelType = SurfaceSlopeLabelType.TwoPoint Then
                        out.Add(New TypedValue(RT3DPOINT, surfLabel.Location2))
                    End If
                ElseIf CivilLabel.ObjectClass.Name.ToUpper = "AECCDBGENERALLABEL" Then
                    ' FeatureId is the entity the general label annotates. It is read as a Curve
                    ' so that vertex positions can be found by parameter.
                    Dim entId = lab.FeatureId

                    Dim crv = TryCast(entId.GetObject(OpenMode.ForRead), Curve) 'Cast the generating entity as a curve.
                    'Sort out the label location on the reference curve.
                    Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
                    Dim worldtoucs = ed.CurrentUserCoordinateSystem.CoordinateSystem3d
                    ' Only this plane's normal is used: the world Z axis, which is the direction
                    ' the closest-point calls below project along.
                    Dim UcsNormal As New Plane(New Point3d(0, 0, 0), Vector3d.ZAxis)
                    ' These flags let only the first matching text component of each kind add an
                    ' output pair, even when several components contain the same phrase.
                    Dim have_sego As Boolean = False
                    Dim have_segs As Boolean = False
                    For Each id As ObjectId In lab.GetTextComponentIds
                        Dim TextComponent = TryCast(id.GetObject(OpenMode.ForRead), LabelStyleTextComponent)
                        ' For a polyline, whole parameter values fall on vertices, so truncating
                        ' the anchor's parameter and adding one gives the vertex that ends the
                        ' labelled segment. Example: param 2.4 gives 3, and with EndParam 5 the
                        ' point at parameter 3 is output. An anchor on the last vertex gives param
                        ' 5.0 and therefore 6, which is beyond EndParam, so the point at 5 is used
                        ' instead.
                        If TextComponent.Text.Contents.Value.Contains("General Segment End") And have_sego = False Then
                            Dim param As Double = crv.GetParameterAtPoint(crv.GetClosestPointTo(lab.AnchorInfo.Location, UcsNormal.Normal, False))
                            Dim labLocusOn As Integer = Math.Truncate(param) + 1
                            out.Add(New TypedValue(RTSTR, "EndPoint"))
                            If labLocusOn <= crv.EndParam Then
                                out.Add(New TypedValue(RT3DPOINT, crv.GetPointAtParameter(labLocusOn)))
                            Else
                                out.Add(New TypedValue(RT3DPOINT, crv.GetPointAtParameter(labLocusOn - 1)))
                            End If
                            have_sego = True
                        End If
                        ' Truncation gives the vertex that starts the labelled segment, e.g. param
                        ' 2.4 gives 2. An anchor exactly on the last vertex (param 5.0 with
                        ' EndParam 5) would name a vertex with no segment after it, so vertex 4 is
                        ' output instead.
                        If TextComponent.Text.Contents.Value.Contains("General Segment Start") And have_segs = False Then
                            Dim param As Double = crv.GetParameterAtPoint(crv.GetClosestPointTo(lab.AnchorInfo.Location, UcsNormal.Normal, False))
                            Dim labLocusOn As Integer = Math.Truncate(param)
                            out.Add(New TypedValue(RTSTR, "StartPoint"))
                            If labLocusOn = crv.EndParam Then
                                out.Add(New TypedValue(RT3DPOINT, crv.GetPointAtParameter(labLocusOn - 1)))
                            Else
                                out.Add(New TypedValue(RT3DPOINT, crv.GetPointAtParameter(labLocusOn)))
                            End If
                            have_segs = True
                        End If
                    Next
                End If
                ' The buffer holds only values read inside the transaction, so it can be returned
                ' after the commit.
                acTrans.Commit()
                Return out
            End Using
        Catch ex As Exception
            Return New ResultBuffer(New TypedValue(RTNIL)) 'For now output a null return if lisp crashes.
        End Try
    End Function

    ''' <summary>
    ''' Passes the first argument, which must be a string, to BRANORIO.RunBRANORIO and returns its
    ''' string result. On any failure the message is written to the command line and the string
    ''' "error" is returned, so Lisp callers test for that value rather than nil.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("NET_SeldadorBRANORIOOutput")>
    Public Shared Function CET_SeldadorBRANORIOOutput(args As ResultBuffer) As ResultBuffer
        Try
            Dim trans = From x As TypedValue In args Select x.Value
            Dim firstarg = DirectCast(trans.First, String)
            Dim im As String = BRANORIO.RunBRANORIO(firstarg)
            Return New ResultBuffer(New TypedValue(RTSTR, im))
        Catch ex As Exception
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf + ex.Message)
            Return New ResultBuffer(New TypedValue(RTSTR, "error"))
        End Try

    End Function
    ''' <summary>
    ''' Clears SelectionSetHelper, then shows frmSelectionSet modally with the first argument's text
    ''' as the style type. Returns Nothing once the dialog closes; the transaction is disposed
    ''' without a commit, which aborts it.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("NET_SeldadorSelectionSet")>
    Public Shared Function CET_SelectionSet(args As ResultBuffer) As ResultBuffer
        Try
            Dim trans = From x As TypedValue In args Select x.Value
            Dim styleType = trans.First.ToString
            Dim doc = Application.DocumentManager.MdiActiveDocument
            Dim db = doc.Database

            Using acTrans As Transaction = db.TransactionManager.StartTransaction()
                SelectionSetHelper.CleanHelper()
                Dim frm As New frmSelectionSet(styleType)
                Application.ShowModalDialog(frm)
                Return Nothing
            End Using
        Catch ex As Exception
            Return New ResultBuffer(New TypedValue(RTNIL))
        End Try
    End Function
    ''' <summary>
    ''' Runs the surface display toggle and reports any exception on the command line instead of
    ''' letting it reach AutoCAD.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.CommandMethod("SurfToggle")>
    Public Sub SurfacesToggleCommand()
        Try
            SurfacesToggle.RunCommand()
        Catch ex As Exception
            Dim ed = Application.DocumentManager.MdiActiveDocument.Editor
            ed.WriteMessage("Error in Toggling Surface Display: " + ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Turns a picked entity into a feature line on the site at index 0, using the feature line
    ''' style at index 0, through the Civil COM objects. The COM AddFromPolyline call identifies the
    ''' entity by its old-style id as a Long, hence the OldIdPtr conversion.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.CommandMethod("peldeviktest")>
    Public Sub peldeviktest()
        Using acTrans As Transaction = _
           HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
            Dim ed = Application.DocumentManager.MdiActiveDocument.Editor
            Try
                'bind AeccOBjects
                Dim Civildoc = CType(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AECC.Interop.UiLand.AeccDocument)
                Dim database = CType(ceApp.AeccCOMApp.ActiveDocument.Database, Autodesk.AECC.Interop.Land.AeccDatabase)
                'select an object in autocad-------- can be done without editor as well 
                Dim options As New PromptEntityOptions(vbCrLf + "Select a 3D Polyline : ")
                Dim result As PromptEntityResult = ed.GetEntity(options)
                ' Cancelling or a failed pick leaves through Exit Sub, and the Using block then
                ' disposes the uncommitted transaction.
                If result.Status <> PromptStatus.OK Then
                    ed.WriteMessage("Exiting! Try Again !")
                    Exit Sub
                End If
                'get obj id of the selected autocad pline into Objid
                Dim Objid As ObjectId = result.ObjectId
                'Declaring an AeccFeatureline
                Dim featureline As Autodesk.AECC.Interop.Land.AeccLandFeatureLine = Nothing
                'get the aecc by passing the autocad by using the COM interface method AddFromPolyline
                featureline = Civildoc.Sites.Item(0).FeatureLines.AddFromPolyline(CLng(Objid.OldIdPtr), database.FeatureLineStyles(0))
                acTrans.Commit()
            Catch ex As Exception
                ' COM failures land here, for example when Sites has no item at index 0. The
                ' message fills the {0} placeholder.
                ed.WriteMessage("Error : {0}", ex.Message + vbCrLf)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Expects exactly three arguments: an entity name, a site name and a feature line style name.
    ''' Argument problems and unknown names come back as a descriptive string rather than an error,
    ''' so Lisp callers must check the returned type. Success returns the new feature line as an
    ''' entity name.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("cet_addfrompolyline")> 'Usage: (cet_addfrompolyline PlineId "site" "featurelineStyle")
    Public Function cet_addfrompolyline(ByVal args As ResultBuffer) As TypedValue
        Dim Civildoc = CType(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AECC.Interop.UiLand.AeccDocument)
        Dim database = CType(ceApp.AeccCOMApp.ActiveDocument.Database, Autodesk.AECC.Interop.Land.AeccDatabase)
        ' The count is checked first, so indexing the array below cannot go out of range. The
        ' first argument's type is not checked, and a value that is not an ObjectId makes the
        ' CType throw.
        If args.AsArray.Length <> 3 Then
            Return New TypedValue(RTSTR, "Wrong Number of Arguments")
        End If
        If args.AsArray()(1).TypeCode <> RTSTR Then
            Return New TypedValue(RTSTR, "Site must be a string with Site Name")
        End If
        If args.AsArray()(2).TypeCode <> RTSTR Then
            Return New TypedValue(RTSTR, "Featureline Style must be string with name of the featureline style to use")
        End If
        Dim tval As TypedValue = args.AsArray()(0)
        Dim Objid As ObjectId
        Objid = CType(tval.Value, ObjectId)
        ' The COM method takes the source entity's old-style id as a 64-bit integer.
        Dim pline_name As Long = Objid.OldIdPtr.ToInt64

        Dim featureline As Autodesk.AECC.Interop.Land.AeccLandFeatureLine = Nothing
        Dim flines As Autodesk.AECC.Interop.Land.AeccLandFeatureLines
        Dim fstyle As Autodesk.AECC.Interop.Land.AeccFeatureLineStyle
        ' Both lookups catch only AutoCAD runtime and argument exceptions; any other failure
        ' propagates to the Lisp caller.
        Try
            flines = Civildoc.Sites.Item(args.AsArray()(1).Value).FeatureLines
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return New TypedValue(RTSTR, "The requested site does not exist ")
        Catch ex As ArgumentException
            Return New TypedValue(RTSTR, "The requested site does not exist ")
        End Try
        Try
            fstyle = database.FeatureLineStyles(args.AsArray()(2).Value)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return New TypedValue(RTSTR, "The requested featureline style does not exist ")
        Catch ex As ArgumentException
            Return New TypedValue(RTSTR, "The requested featureline style does not exist ")
        End Try
        'get the aecc by passing the autocad by using the COM interface method AddFromPolyline
        featureline = flines.AddFromPolyline(pline_name, fstyle)
        ' The COM object's ObjectID value is wrapped in a managed ObjectId so it can go back to
        ' Lisp as an entity name.
        Dim outid As New ObjectId(featureline.ObjectID)
        Return New TypedValue(RTENAME, outid)
    End Function
    ''' <summary>
    ''' Runs the watershed delineation and reports failures on the command line, with the exception
    ''' message in the {0} placeholder.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.CommandMethod("cet_WatershedAnalysis")>
    Public Sub cet_WatershedAnalysis()
        Try
            WatershedAreaDelineation.RunCommand()
        Catch ex As Exception
            Dim ed = Application.DocumentManager.MdiActiveDocument.Editor
            ed.WriteMessage(vbLf + "Error in Watershed Analysis: {0}", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the default curve label style of the add segment label command to the style named by
    ''' the first argument. Returns Nothing on success. Otherwise it returns a TypedValue with type
    ''' code 1 and a message, when no argument is given or no general curve label style has that
    ''' name. Extra arguments are ignored.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("ce_UpdateAddSegmentCurveLabelCommandSettings")>
    Public Function ce_UpdateAddSegmentCurveLabelCommandSettings(ByVal args As ResultBuffer) As TypedValue
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim docCE = CivilApplication.ActiveDocument
        Dim ed = doc.Editor
        Dim db = doc.Database

        Dim lst = From x As TypedValue In args Select x.Value
        ' Count enumerates the query, so an empty buffer stops here before First could throw.
        If lst.Count = 0 Then
            Return New TypedValue(1, "No style names provided")
        End If
        Dim labelName As String = lst.First.ToString
        Dim settings = docCE.Settings.GetSettings(Of SettingsCmdAddSegmentLabel)

        ' Returning from inside the Using disposes the transaction without a commit, which aborts
        ' it. The settings stay untouched when the name is unknown.
        Using lock = db.TransactionManager.StartTransaction()
            If Not docCE.Styles.LabelStyles.GeneralCurveLabelStyles.Contains(labelName) Then
                Return New TypedValue(1, "Curve label style not found!")
            End If
            ' The style is stored by name: exactly the string Lisp passed, already checked by
            ' Contains above.
            settings.Styles.CurveLabel.Value = labelName
            lock.Commit()
        End Using
        Return Nothing
    End Function
    ''' <summary>
    ''' Same flow as the curve variant, but it checks the general line label styles and sets the
    ''' line label default of the same single-segment command settings.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("ce_UpdateAddSegmentLineLabelCommandSettings")>
    Public Function ce_UpdateAddSegmentLineLabelCommandSettings(ByVal args As ResultBuffer) As TypedValue
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim docCE = CivilApplication.ActiveDocument
        Dim ed = doc.Editor
        Dim db = doc.Database

        Dim lst = From x As TypedValue In args Select x.Value
        If lst.Count = 0 Then
            Return New TypedValue(1, "No style names provided")
        End If
        Dim labelName As String = lst.First.ToString
        Dim settings = docCE.Settings.GetSettings(Of SettingsCmdAddSegmentLabel)

        Using lock = db.TransactionManager.StartTransaction()
            If Not docCE.Styles.LabelStyles.GeneralLineLabelStyles.Contains(labelName) Then
                Return New TypedValue(1, "Line label style not found!")
            End If
            settings.Styles.LineLabel.Value = labelName
            lock.Commit()
        End Using
        Return Nothing
    End Function

    ''' <summary>
    ''' Plural-command counterpart: writes the curve label default into SettingsCmdAddSegmentLabels
    ''' after checking the name among the general curve label styles.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("ce_UpdateAddSegmentCurveLabelsCommandSettings")>
    Public Function ce_UpdateAddSegmentCurveLabelsCommandSettings(ByVal args As ResultBuffer) As TypedValue
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim docCE = CivilApplication.ActiveDocument
        Dim ed = doc.Editor
        Dim db = doc.Database

        Dim lst = From x As TypedValue In args Select x.Value
        If lst.Count = 0 Then
            Return New TypedValue(1, "No style names provided")
        End If
        Dim labelName As String = lst.First.ToString
        Dim settings = docCE.Settings.GetSettings(Of SettingsCmdAddSegmentLabels)

        Using lock = db.TransactionManager.StartTransaction()
            If Not docCE.Styles.LabelStyles.GeneralCurveLabelStyles.Contains(labelName) Then
                Return New TypedValue(1, "Curve label style not found!")
            End If
            settings.Styles.CurveLabel.Value = labelName
            lock.Commit()
        End Using
        Return Nothing
    End Function
    ''' <summary>
    ''' Writes the line label default into SettingsCmdAddSegmentLabels after checking the name among
    ''' the general line label styles; return values match the other settings functions.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("ce_UpdateAddSegmentLineLabelsCommandSettings")>
    Public Function ce_UpdateAddSegmentLineLabelsCommandSettings(ByVal args As ResultBuffer) As TypedValue
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim docCE = CivilApplication.ActiveDocument
        Dim ed = doc.Editor
        Dim db = doc.Database

        Dim lst = From x As TypedValue In args Select x.Value
        If lst.Count = 0 Then
            Return New TypedValue(1, "No style names provided")
        End If
        Dim labelName As String = lst.First.ToString
        Dim settings = docCE.Settings.GetSettings(Of SettingsCmdAddSegmentLabels)

        Using lock = db.TransactionManager.StartTransaction()
            If Not docCE.Styles.LabelStyles.GeneralLineLabelStyles.Contains(labelName) Then
                Return New TypedValue(1, "Line label style not found!")
            End If
            settings.Styles.LineLabel.Value = labelName
            lock.Commit()
        End Using
        Return Nothing
    End Function

    ''' <summary>
    ''' Sets the station offset label style in the alignment offset label command settings, after
    ''' checking the name among the alignment station offset label styles. An empty argument list or
    ''' unknown name returns a type-1 message, as in the other settings functions.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("ce_UpdateAddStationOffsetLabelCommandSettings")>
    Public Function ce_UpdateAddStationOffsetLabelCommandSettings(ByVal args As ResultBuffer) As TypedValue
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim docCE = CivilApplication.ActiveDocument
        Dim ed = doc.Editor
        Dim db = doc.Database

        Dim lst = From x As TypedValue In args Select x.Value
        If lst.Count = 0 Then
            Return New TypedValue(1, "No style names provided")
        End If
        Dim labelName As String = lst.First.ToString
        Dim settings = docCE.Settings.GetSettings(Of SettingsCmdAddAlignmentOffLbl)

        Using lock = db.TransactionManager.StartTransaction()
            If Not docCE.Styles.LabelStyles.AlignmentLabelStyles.StationOffsetLabelStyles.Contains(labelName) Then
                Return New TypedValue(1, "Curve label style not found!")
            End If
            Dim test = settings.StyleSettings.StationOffsetLabelStyle.Value
            settings.StyleSettings.StationOffsetLabelStyle.Value = labelName
            lock.Commit()
        End Using
        Return Nothing
    End Function

End Class
