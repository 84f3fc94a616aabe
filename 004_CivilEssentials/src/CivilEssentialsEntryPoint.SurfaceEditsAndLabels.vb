' Holds the AutoLISP and command entry points for surface breaklines, surface output points, the
' offset, borehole and surface dialogs, surface label export, import and relabeling, points to
' profile, the pipe depth report and the pipe editor. Each LISP function reads its arguments by
' position from the ResultBuffer and hands the work to Civil 3D COM objects, .NET surface and
' label objects, or a Windows form. Results go back as ResultBuffers built in an order the LISP
' caller depends on. With Option Compare Text, the = and <> string tests below ignore case, so a
' ReturnCode of "ok" still counts as "OK".
Option Compare Text

Imports CivilEssentials.SurfaceLabels

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.DatabaseServices

Partial Public Class CivilEssentialsEntryPoint
    ''' <summary>
    ''' These match the AutoLISP result type codes for a real, an entity name, nil and T, and are
    ''' used to tag the values sent back to LISP.
    ''' </summary>
    Public Const RTREAL As Integer = 5001
    Public Const RTENAME As Integer = 5006
    Public Const RTNIL As Integer = 5019
    Public Const RTT As Integer = 5021

    <LispFunction("NET_AddBreaklinesToSurface")>
    Public Function NET_AddBreaklinesToSurface(ByVal args As ResultBuffer) As ResultBuffer
        ' (type) str surfacename, (string) breakname, [(type) ent, (String Choice), [... ent, choice ]... ]

        Dim breakname As String = "NewBreaklines"
        ' This variable is reused for each argument that is read, first the surface name, then the
        ' optional breakline name, then each entity.
        Dim myTedValue As TypedValue

        myTedValue = args.AsArray()(0)
        Dim surfaceName As String = myTedValue.Value

        Dim surface As Autodesk.AECC.Interop.Land.AeccTinSurface
        surface = ceApp.AeccCOMApp.ActiveDocument.Surfaces.Item(surfaceName)

        Dim argcount As Integer
        ' The second argument is optional. If it is a string it becomes the breakline name prefix
        ' and entities start at index 2. Otherwise entities start at index 1 and the default
        ' prefix is kept.
        myTedValue = args.AsArray()(1)
        If myTedValue.TypeCode = RTSTR Then
            breakname = myTedValue.Value
            argcount = 2
        Else
            argcount = 1
        End If

        Dim ename As Long
        Dim breaklineObj As Object
        ' This one-element array is refilled for each entity, so each entity becomes its own
        ' breakline instead of all of them forming one.
        Dim objectsToAdd(0) As Autodesk.AutoCAD.Interop.Common.AcadEntity
        For i As Integer = argcount To UBound(args.AsArray())
            myTedValue = args.AsArray()(i)
            ' Only entity-name arguments are used. Any string choices between entities are
            ' skipped.
            If myTedValue.TypeCode = RTENAME Then
                Dim objid As ObjectId = myTedValue.Value
                ' The COM document finds objects by the old-style numeric id, so the .NET ObjectId
                ' is turned into that Int64 first.
                ename = objid.OldIdPtr.ToInt64

                breaklineObj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(ename)
                objectsToAdd(0) = breaklineObj

                ' The breakline is named by joining the prefix and the numeric id, so with prefix
                ' "Ridge" and id 123456 the name is "Ridge123456", one per entity.
                surface.Breaklines.AddStandardBreakline(objectsToAdd, breakname.ToString & ename.ToString, 1)

            End If

        Next i

        ' Returns nil to LISP in every case where no exception is raised.
        Return Nothing
    End Function
    <LispFunction("NET_GetOutputPoints")>
    Public Function NET_GetOutputPoints(ByVal args As ResultBuffer) As ResultBuffer
        ' (Civil:Surface:GetOutputPoints SurfaceEntityName) 
        Try
            ' The first argument is the surface entity name, which arrives as an ObjectId.
            Dim surfaceId As ObjectId = args.AsArray().ToList()(0).Value
            Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
            Dim result As New ResultBuffer
            ' ObjectId.GetObject opens through the top transaction, so the transaction must be
            ' started before the surface is opened.
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim surface As TinSurface = TryCast(surfaceId.GetObject(OpenMode.ForRead), TinSurface)
                ' The point list itself is built by GetOutputPointsResultBuffer, which receives
                ' the open transaction.
                result = surface.GetOutputPointsResultBuffer(tr)
                tr.Commit()
            End Using

            Return result

        Catch ex As System.Exception
            Dim returMessage As New ResultBuffer({New TypedValue(Convert.ToInt32(RTSTR), "Error")})
            ' Any exception reaches LISP as a single string holding its message instead of the
            ' point list.
            Return New ResultBuffer({New TypedValue(Convert.ToInt32(RTSTR), ex.Message)})
        End Try
    End Function
    <LispFunction("NET_GetOutputPointsOverUnder")>
    Public Function NET_GetOutputPointsOverUnder(ByVal args As ResultBuffer) As ResultBuffer
        ' (Civil:Surface:GetOutputPoints SurfaceEntityName) 
        Try
            Dim inputs = args.AsArray().ToList()
            Dim surfaceId As ObjectId = inputs(0).Value
            ' The second argument names the surface to compare against. Both ids are opened under
            ' the same transaction.
            Dim surfaceCompare As ObjectId = inputs(1).Value

            Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
            Dim result As New ResultBuffer
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim surface As TinSurface = TryCast(surfaceId.GetObject(OpenMode.ForRead), TinSurface)
                Dim surface2 As TinSurface = TryCast(surfaceCompare.GetObject(OpenMode.ForRead), TinSurface)
                ' The compared surface is passed as the second argument of
                ' GetOutputPointsOverUnderResultBuffer.
                result = surface.GetOutputPointsOverUnderResultBuffer(tr, surface2)
                tr.Commit()
            End Using

            Return result

        Catch ex As System.Exception
            Dim returMessage As New ResultBuffer({New TypedValue(Convert.ToInt32(RTSTR), "Error")})
            ' Errors come back as a single message string, as in NET_GetOutputPoints.
            Return New ResultBuffer({New TypedValue(Convert.ToInt32(RTSTR), ex.Message)})
        End Try
    End Function
    <LispFunction("NET_OffsetSurface")>
    Public Function NET_OffsetSurface(args As ResultBuffer) As ResultBuffer
        Dim myform As New frmSurfaceOffset
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(myform)
        Dim returnBuffer As New ResultBuffer
        ' The return code is always the first item. The remaining items are added only when the
        ' dialog was accepted, so on cancel LISP gets a one-item list.
        returnBuffer.Add(New TypedValue(RTSTR, myform.ReturnCode))
        If myform.ReturnCode = "OK" Then
            ' After the code come the source surface, the new surface name and the offset text,
            ' and the LISP side reads them by position.
            returnBuffer.Add(New TypedValue(RTSTR, myform.lstSurface.SelectedItem.ToString()))
            returnBuffer.Add(New TypedValue(RTSTR, myform.txtSurfaceName.Text))
            ' Offset amount
            returnBuffer.Add(New TypedValue(RTSTR, myform.txtOffsetAmount.Text))

            ' Outside boundary
            If myform.rbBoundingBox.Checked Then
                ' The boundary choice is sent as one of two keywords, not as a flag.
                returnBuffer.Add(New TypedValue(RTSTR, "BOUNDINGBOX"))
            Else
                returnBuffer.Add(New TypedValue(RTSTR, "SURFACEBOUNDARY"))
            End If

            returnBuffer.Add(New TypedValue(RTSTR, myform.txtDescription.Text))
            returnBuffer.Add(New TypedValue(RTSTR, myform.cboLayer.SelectedItem.ToString()))
            returnBuffer.Add(New TypedValue(RTSTR, myform.cboSurfaceStyle.SelectedItem.ToString()))

            ' The triangles, contours and grid checkboxes are each sent as T or nil, in that fixed
            ' order.
            If myform.chkTriangles.Checked Then
                returnBuffer.Add(New TypedValue(RTT))
            Else
                returnBuffer.Add(New TypedValue(RTNIL))
            End If

            If myform.chkContours.Checked Then
                returnBuffer.Add(New TypedValue(RTT))
            Else
                returnBuffer.Add(New TypedValue(RTNIL))
            End If

            If myform.chkGrid.Checked Then
                returnBuffer.Add(New TypedValue(RTT))
            Else
                returnBuffer.Add(New TypedValue(RTNIL))
            End If
            ' The grid size is the only real in the list. CDbl converts the textbox text.
            returnBuffer.Add(New TypedValue(RTREAL, CDbl(myform.txtGridSize.Text)))

        End If
        ' The form is released once its values have been copied into the buffer.
        myform.Dispose()
        myform.Close()
        myform = Nothing
        Return returnBuffer

    End Function
    <LispFunction("NET_OffsetSurface_borehole")>
    Public Function NET_OffsetSurface_borehole(args As ResultBuffer) As ResultBuffer
        Dim myform As New frmSurfaceBorehole
        ' Arguments are optional here. When given, they are passed to the form before it is shown.
        If args IsNot Nothing Then
            myform.SetAttOrSurfList(args)
        End If
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(myform)
        ' When the dialog is not accepted, returnBuffer is never assigned, so Nothing goes back to
        ' LISP as nil.
        Dim returnBuffer As ResultBuffer
        If myform.ReturnCode = "OK" Then
            returnBuffer = myform.retbuff()
        End If
        myform.Dispose()
        myform.Close()
        myform = Nothing
        Return returnBuffer

    End Function

    <LispFunction("ce_surface")>
    Public Function ce_surface_lisp(ByVal args As ResultBuffer) As ResultBuffer

        ' The dialog opens only when IsRegisteredNo30Day returns 2. Any other value returns nil.
        Dim intAccess As Integer = IsRegisteredNo30Day("Point Groups")
        If intAccess <> 2 Then
            Return Nothing
        End If
        Dim mySurfaceForm As New frmSurface
        Application.ShowModalDialog(mySurfaceForm)
        mySurfaceForm.Close()
        mySurfaceForm.Dispose()
        Return Nothing
    End Function
    <Autodesk.AutoCAD.Runtime.CommandMethod("ce_surface")>
    Public Sub ce_surface()

        ' This is the command form of ce_surface, with the same registration check and the same
        ' dialog.
        Dim intAccess As Integer = IsRegisteredNo30Day("Point Groups")
        If intAccess <> 2 Then
            Exit Sub
        End If
        Dim mySurfaceForm As New frmSurface
        Application.ShowModalDialog(mySurfaceForm)
        mySurfaceForm.Close()
        mySurfaceForm.Dispose()
    End Sub

#Region " Surface Labels "

    <LispFunction("NET_SeldadorExportSurfaceLabels")>
    Public Shared Function CET_ExportSurfaceLabels(ByVal args As ResultBuffer) As ResultBuffer
        Try
            ' The only argument is the export file name.
            Dim fileName As String = args.AsArray()(0).Value

            ' The transaction is disposed without Commit, so anything changed under it is rolled
            ' back.
            Using tr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                Dim worker As New SurfaceLabelsExportImport()
                worker.RunExportCommand(fileName)
            End Using

        Catch ex As System.Exception
            ' On failure LISP receives the exception message. On success it receives nil.
            Return New ResultBuffer({New TypedValue(Convert.ToInt32(RTSTR), ex.Message)})
        End Try

        Return Nothing
    End Function

    <LispFunction("NET_SeldadorImportSurfaceLabels")>
    Public Shared Function CET_ImportSurfaceLabels(ByVal args As ResultBuffer) As ResultBuffer
        Try
            Dim fileName As String = args.AsArray()(0).Value
            ' GetConversionValues parses the arguments after the file name into
            ' source-to-destination renames used during import.
            Dim conversionValues As List(Of ConversionValue) = CivilEssentialsEntryPoint.GetConversionValues(args)

            Using tr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                Dim worker As New SurfaceLabelsExportImport()
                worker.RunImportCommand(fileName, conversionValues)
                ' Unlike the export, the import commits its transaction, so the changes it makes
                ' are kept.
                tr.Commit()
            End Using
        Catch ex As System.Exception
            Return New ResultBuffer({New TypedValue(Convert.ToInt32(RTSTR), ex.Message)})
        End Try
    End Function

    ''' <summary>
    ''' Moves a surface elevation label to another surface. It creates a new label at the same
    ''' location, copies the old label's settings onto it, and erases the old one. All of this
    ''' happens in one transaction, so a failure before Commit leaves the drawing unchanged.
    ''' </summary>
    <LispFunction("NET_SeldadorSetLabeledSurface")>
    Public Shared Function CET_SetLabeledSurface(ByVal args As ResultBuffer) As ResultBuffer
        Try
            Dim argsList = args.AsArray().ToList()
            Dim labelId As ObjectId = argsList.Item(0).Value
            Dim surfaceId As ObjectId = argsList.Item(1).Value

            Using tr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                ' The source label is opened ForWrite because it is erased at the end.
                Dim sourceLabel As SurfaceElevationLabel = TryCast(labelId.GetObject(OpenMode.ForWrite), SurfaceElevationLabel)
                Dim destinationLabelId = SurfaceElevationLabel.Create(surfaceId, sourceLabel.Location)
                Dim destinationLabel As SurfaceElevationLabel = TryCast(destinationLabelId.GetObject(OpenMode.ForWrite), SurfaceElevationLabel)

                destinationLabel.StyleId = sourceLabel.StyleId
                destinationLabel.AnchorMarkerStyleId = sourceLabel.AnchorMarkerStyleId
                destinationLabel.LayerId = sourceLabel.LayerId

                ' Rotation values within 0.0001 of zero count as zero and are not copied. For
                ' example, a source rotation of 0.00005 leaves the new label's default angle in
                ' place.
                Const tolerance = 0.0001
                If Math.Abs(sourceLabel.RotationAngle - 0) > tolerance Then
                    destinationLabel.RotationAngle = sourceLabel.RotationAngle
                End If

                If Math.Abs(sourceLabel.AnchorMarkerRotationAngle - 0) > tolerance Then
                    destinationLabel.AnchorMarkerRotationAngle = sourceLabel.AnchorMarkerRotationAngle
                End If

                ' The leader location is copied only for a dragged label. Otherwise the new label
                ' keeps its default position.
                If sourceLabel.Dragged = True Then
                    destinationLabel.LabelLocation = sourceLabel.LabelLocation
                End If

                ' Only text components the source overrides are copied, each one matched by its
                ' component id.
                For Each cId As ObjectId In sourceLabel.GetTextComponentIds()
                    If sourceLabel.IsTextComponentOverriden(cId) Then
                        Dim component As Autodesk.Civil.DatabaseServices.Styles.LabelStyleTextComponent = TryCast(cId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Styles.LabelStyleTextComponent)
                        destinationLabel.SetTextComponentOverride(cId, sourceLabel.GetTextComponentOverride(cId))
                    End If
                Next

                destinationLabel.LinetypeId = sourceLabel.LinetypeId
                destinationLabel.LinetypeScale = sourceLabel.LinetypeScale
                destinationLabel.LineWeight = sourceLabel.LineWeight
                ' The erase comes last so every property is read from the source before it is
                ' removed.
                sourceLabel.Erase()

                tr.Commit()
            End Using

        Catch ex As System.Exception
            Return New ResultBuffer({New TypedValue(Convert.ToInt32(RTSTR), ex.Message)})
        End Try
    End Function

    ''' <summary>
    ''' Turns pipe-separated strings into ConversionValue records. For example, "Style | Old | New"
    ''' gives type "Style", source "Old" and destination "New".
    ''' </summary>
    Private Shared Function GetConversionValues(ByRef args As ResultBuffer) As List(Of ConversionValue)
        Dim myConversionValues As New List(Of ConversionValue)
        ' The loop runs from index 1 to the last index, which skips the file name at index 0.
        Dim count = args.AsArray().Count - 1 ' trailing value ')'
        For i = 1 To count
            Try
                Dim result As String = args.Cast(Of Object)().ElementAtOrDefault(i).Value.ToString()
                If (result.Contains("|")) Then
                    Dim split = result.Split(New Char() {"|"c})
                    ' Strings with fewer than three parts are ignored. Any parts after the third
                    ' are dropped.
                    If split.Count > 2 Then
                        Dim oneConversion = New ConversionValue()
                        oneConversion.ConversionType = split(0).Trim()
                        oneConversion.SourceName = split(1).Trim()
                        oneConversion.DestinationName = split(2).Trim()
                        myConversionValues.Add(oneConversion)
                    End If
                End If
            Catch ex As System.Exception

            End Try
        Next
        Return myConversionValues
    End Function

    'Reporting Coordinates on a Grid
    <LispFunction("NET_SeldadorExportSurfaceLabelsNEZ")>
    Public Shared Function CET_ExportSurfaceLabelsNEZ(ByVal args As ResultBuffer) As ResultBuffer
        ' Any error is discarded here, so this export always returns nil, even when it fails.
        Try
            Dim fileName As String = args.AsArray()(0).Value

            Using tr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                Dim worker As New SurfaceLabelsExportImport()
                worker.RunExportNEZCommand(fileName)
            End Using

        Catch ex As System.Exception

        End Try

        Return Nothing
    End Function

#End Region

#Region "Pts2Profile"
    <CommandMethod("CE_pts2profile")>
    Public Sub CE_pts2profile()
        ' All the work is done by pts2Profile.Start.
        Call pts2Profile.Start()
    End Sub

#End Region

#Region "Pipe depth report"

    <CommandMethod("ce_pipedepthreport")>
    Public Sub CET_PipeDepthReport_By_SeldadorSoftware()
        ' The command runs only when IsRegistered("Pipe Tools") returns 2.
        Dim intAccess As Integer = IsRegistered("Pipe Tools")
        If intAccess <> 2 Then
            Exit Sub
        End If
        Dim myForm6 As New frmPipeDepthReport
        Application.ShowModalDialog(myForm6)
        myForm6.Dispose()
    End Sub
    <LispFunction("ce_pipedepthreport")>
    Public Function ce_pipedepthreport(ByVal args As ResultBuffer) As ResultBuffer
        ' The LISP entry shows the same report dialog without the registration check.
        Dim form As New frmPipeDepthReport
        Application.ShowModalDialog(form)
        form.Dispose()
        Return Nothing

    End Function

#End Region

#Region " SeldadorPipeEditor "

    ''' <summary>
    ''' Reads an optional message string first. A string at index 1 becomes LFV, and every entity
    ''' name goes into the buffer handed to the form. For example, ("Pick" "X" e1 e2) gives message
    ''' "Pick", LFV "X" and two entities.
    ''' </summary>
    <LispFunction("NET_PipeEditor")>
    Function NET_PipeEditor(ByVal args As ResultBuffer) As ResultBuffer
        Dim ms As String
        Dim objResultBuffer As New ResultBuffer
        Dim i As Integer
        Dim val As Integer
        Dim LFV As String = ""

        If args Is Nothing Then Return Nothing

        Try
            Dim strName = args.AsArray()(0)
            ' If the first argument is not a string, ms stays unset and scanning starts at index
            ' 0.
            If strName.TypeCode = RTSTR Then
                ms = strName.Value
                val = 1
            Else
                val = 0
            End If
            For i = val To UBound(args.AsArray())
                Dim strOptions = args.AsArray()(i)
                ' Only a string at index 1 is taken as LFV. Strings at other positions are
                ' ignored.
                If strOptions.TypeCode = RTSTR And i = 1 Then
                    LFV = strOptions.Value
                ElseIf strOptions.TypeCode = RTENAME Then
                    objResultBuffer.Add(strOptions)
                End If
            Next
            Dim myForm As New frmPipeEdit6(LFV)
            myForm.MessageToUser = ms
            myForm.SelectResultBuffer = objResultBuffer
            myForm.Selectform = Nothing
            Application.ShowModalDialog(myForm)
            myForm.Close()
            myForm.Dispose()

        Catch
            ' On any error the buffer is returned as it stood when the error happened.
            GoTo escape
        End Try
escape:
        ' Returns the same buffer that was given to the form as SelectResultBuffer.
        Return objResultBuffer
    End Function

    <LispFunction("NET_SeldadorPipeEditor")>
    Function CET_PipeEditor_By_SeldadorSoftware(ByVal args As ResultBuffer) As ResultBuffer
        Dim strKey = args.AsArray()(0)
        ' The first argument must equal a fixed key string, compared without regard to case, or
        ' nil is returned.
        If strKey.Value <> "!Seldador0R0CKS#" Then
            Return Nothing
        End If
        Dim startRunname As String = ""
        ' An optional second argument names the run to start on.
        If args.AsArray().Count > 1 Then
            startRunname = args.AsArray()(1).Value
        End If
        Dim myForm7 As New frmPipeEdit4SelectRun(startRunname)
        ' The dialog is modeless, so this call returns at once while the form stays open. For that
        ' reason the form is not disposed here.
        Application.ShowModelessDialog(myForm7)
        Return Nothing
    End Function
    <CommandMethod("CE_PipeEditor")>
    Public Sub CET_PipeEditor_By_SeldadorSoftware()
        ' The command form is gated by IsRegisteredNo30Day returning 2 and opens the run selector
        ' modally with no starting run.
        Dim intAccess As Integer = IsRegisteredNo30Day("PipeTools")
        If intAccess <> 2 Then
            Exit Sub
        End If
        Dim startRunname As String = ""
        Dim myForm5 As New frmPipeEdit4SelectRun(startRunname)
        Application.ShowModalDialog(myForm5)
        myForm5.Close()
        myForm5.Dispose()
    End Sub

    <LispFunction("ce_pipeSpanningUpStream")>
    Public Function ce_pipeSpanningUpStream(ByVal args As ResultBuffer) As ResultBuffer
        Dim objResultBuffer As New ResultBuffer
        Try
            Dim strName = args.AsArray()(0)
            ' A first argument with no value returns nil before any drawing access.
            If strName.Value Is Nothing Then
                Return Nothing
            End If

            ' The lookup runs only when exactly one argument was passed. Any other count falls
            ' through to nil.
            If UBound(args.AsArray()) = 0 Then
                Using tr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                    Dim startRunStructureName As String = strName.Value
                    Dim [structure] As Autodesk.Civil.DatabaseServices.Structure = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument.GetStructureByName(startRunStructureName)
                    If [structure] IsNot Nothing Then
                        ' The start structure is added first, and GetPipeSpanWithNullStructures
                        ' then appends the span to the same buffer.
                        ceResultBuffer.AddObjectToResult(objResultBuffer, "StartStructure", [structure].ObjectId)
                        [structure].GetPipeSpanWithNullStructures(objResultBuffer, 1, True)
                        ' Returning inside the Using block disposes the transaction without
                        ' Commit.
                        Return objResultBuffer
                    End If
                End Using

            End If

        Catch ex As System.Exception
            ' The error text is added after whatever entries were already collected, under an
            ' "Error: " label.
            ceResultBuffer.AddStringToResult(objResultBuffer, "Error: ", ex.Message)
            Return objResultBuffer
        End Try
        Return Nothing
    End Function

#End Region

End Class
