' Lisp functions and commands here work with Civil 3D surfaces, surface elevation labels and pipe
' network tools. Each Lisp entry point unpacks its ResultBuffer by position and opens the needed
' objects, either through the Civil COM document or inside a database transaction. It then answers
' with a ResultBuffer of typed values, or nil. Form-based entry points show a modal dialog, read
' its controls after it closes, and pack them in a fixed order the calling Lisp must match. The
' import function relies on GetConversionValues to turn its trailing string arguments into
' source-to-destination surface mappings.
Imports System.IO
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports System.ComponentModel.Design
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Interop
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.ComponentModel
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application

Partial Public Class CivilEssentialsEntryPoint

#Region "Surfaces"

	''' <summary>
	''' Adds polyline breaklines to the surface.
	''' </summary>
	<LispFunction("NET_AddBreaklinesToSurface")> _
	Public Function NET_AddBreaklinesToSurface(ByVal args As ResultBuffer) As ResultBuffer

		Dim strSurfaceName As String
		' Default name prefix for the new breaklines, used unless the second argument is a string.
		Dim breaklineLabel = "NewBreaklines"
		Dim typedVal As TypedValue
		Dim arrayRB() = args.AsArray()

		'Get SurfaceName
		strSurfaceName = arrayRB(0).Value

		Dim surfaceCount As Integer

		Dim civDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument
		Dim surfaces As Autodesk.AECC.Interop.Land.AeccSurfaces
		Dim surface As Autodesk.AECC.Interop.Land.AeccTinSurface


		civDoc = ceApp.AeccCOMApp.ActiveDocument
		surfaces = civDoc.Surfaces
		surface = surfaces(strSurfaceName)


		' A string in the second slot becomes the name prefix and entity scanning starts at index
		' 2; otherwise scanning starts at index 1. For ("EG" "Ridge" e1 e2), the prefix is "Ridge"
		' and both entities are read.
		typedVal = arrayRB(1)
		If typedVal.TypeCode = "5005" Then
			'5005 is the code for a text(string)
			breaklineLabel = typedVal.Value
			surfaceCount = 2
		Else
			surfaceCount = 1
		End If

		' One-element array reused for every entity, so each polyline becomes its own breakline
		' rather than one combined breakline.
		Dim aryEnt(0) As Autodesk.AutoCAD.Interop.Common.AcadEntity

		While surfaceCount <= UBound(arrayRB)
			typedVal = arrayRB(surfaceCount)
			' Arguments that are not entity names are skipped without any message.
			If typedVal.TypeCode = RTENAME Then

				'Add polyline breaklines. The polyline is first converted from a objectID
				'into an objectid as an Int64 and then as comObject before setting the breakline

				Dim tempObject As Object

				Dim objId As Autodesk.AutoCAD.DatabaseServices.ObjectId = typedVal.Value
				Dim idasInt64 As Long = objId.OldIdPtr.ToInt64
				tempObject = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(idasInt64)
				aryEnt(0) = tempObject

				' The breakline name joins the prefix with the entity's Int64 id, so each polyline
				' gets a different name, for example "Ridge" followed by the id digits.
				surface.Breaklines.AddStandardBreakline(aryEnt, breaklineLabel.ToString & idasInt64.ToString, 1.0)

			End If
			surfaceCount += 1
		End While

		' Lisp always receives nil, whether or not any breakline was added.
		Return Nothing

	End Function

	''' <summary>
	''' Gets a resultbuffer of points in the surface or an error message.
	''' </summary>
	<LispFunction("NET_GetOutputPoints")> _
	Public Function NET_GetOutputPoints(ByVal args As ResultBuffer) As ResultBuffer

		Try
			Dim vals As List(Of TypedValue) = args.AsArray.ToList
			' The first argument must be the entity name of a TIN surface; the point list itself
			' is built by GetOutputPointsResultBuffer inside the open transaction.
			Dim tinSurfaceId As ObjectId = CType(vals(0).Value, ObjectId)
			Dim localDb As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
			Dim resultBuffer = New ResultBuffer
			Using tr As Transaction = localDb.TransactionManager.StartTransaction
				Dim tinSurface As Autodesk.Civil.DatabaseServices.TinSurface = TryCast(tinSurfaceId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.TinSurface)
				resultBuffer = tinSurface.GetOutputPointsResultBuffer(tr)
				tr.Commit()
			End Using
			Return resultBuffer

		Catch ex As System.Exception
			' On any exception, Lisp receives a buffer holding one string with the exception
			' message instead of point data.
			Dim returnResult As ResultBuffer = Nothing
			returnResult = New ResultBuffer(New TypedValue(Convert.ToInt32(RTSTR), "Error"))
			returnResult = New ResultBuffer(New TypedValue(Convert.ToInt32(RTSTR), ex.Message))
			Return returnResult
		End Try
	End Function

	''' <summary>
	''' Gets a resultbuffer of points in the surface or an error message.
	''' </summary>
	<LispFunction("NET_GetOutputPointsOverUnder")> _
	Public Function NET_GetOutputPointsOverUnder(ByVal args As ResultBuffer) As ResultBuffer

		Try
			Dim vals As List(Of TypedValue) = args.AsArray.ToList
			Dim tinSurfaceId As ObjectId = CType(vals(0).Value, ObjectId)
			' Argument order matters: the first surface is the one queried, and the second is
			' passed as the comparison surface to GetOutputPointsOverUnderResultBuffer.
			Dim tinSurfaceIdOrig As ObjectId = CType(vals(1).Value, ObjectId)
			Dim localDb As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
			Dim resultBuffer = New ResultBuffer
			Using tr As Transaction = localDb.TransactionManager.StartTransaction
				Dim tinSurface As Autodesk.Civil.DatabaseServices.TinSurface = TryCast(tinSurfaceId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.TinSurface)
				Dim tinSurfaceOriginal As Autodesk.Civil.DatabaseServices.TinSurface = TryCast(tinSurfaceIdOrig.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.TinSurface)
				resultBuffer = tinSurface.GetOutputPointsOverUnderResultBuffer(tr, tinSurfaceOriginal)
				tr.Commit()
			End Using
			Return resultBuffer

		Catch ex As System.Exception
			Dim returnResult As ResultBuffer = Nothing
			returnResult = New ResultBuffer(New TypedValue(Convert.ToInt32(RTSTR), "Error"))
			returnResult = New ResultBuffer(New TypedValue(Convert.ToInt32(RTSTR), ex.Message))
			Return returnResult
		End Try
	End Function

	''' <summary>
	''' Finds contours at specified elevation.
	''' </summary>
	<LispFunction("NET_ExtractSurfaceContoursAtElevation")> _
	Public Function NET_ExtractSurfaceContoursAtElevation(ByVal args As ResultBuffer)

		' Expected arguments are (surface-ename elevation), read by position.
		Dim vals As List(Of TypedValue) = args.AsArray.ToList
		Dim localDb As Database = Core.Application.DocumentManager.MdiActiveDocument.Database


		Dim localTransaction As Transaction = localDb.TransactionManager.StartTransaction

		Dim returnResultBuffer As New ResultBuffer

		Using localTransaction

			Dim surfaceIdLisp As ObjectId = vals(0).Value
			Dim elevationLisp As Double = vals(1).Value

			Dim surfaceLocal As Autodesk.Civil.DatabaseServices.Surface = TryCast(surfaceIdLisp.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Surface)
			' The surface is viewed as ITerrainSurface because that interface provides
			' ExtractContoursAt.
			Dim terrainSurface As Autodesk.Civil.DatabaseServices.ITerrainSurface = TryCast(surfaceLocal, Autodesk.Civil.DatabaseServices.ITerrainSurface)
			' ExtractContoursAt creates contour entities at the given elevation and returns their
			' ids.
			Dim returnIds As ObjectIdCollection = terrainSurface.ExtractContoursAt(elevationLisp)

			' Each new contour is returned as an entity name, so Lisp gets a list of enames; if no
			' contours are found, the buffer stays empty.
			For Each contourId As ObjectId In returnIds
				returnResultBuffer.Add(New TypedValue(RTENAME, contourId))
			Next


			' Committing keeps the extracted contours; disposing the transaction without Commit
			' would abort it and discard them.
			localTransaction.Commit()

		End Using
		Return returnResultBuffer
	End Function

	''' <summary>
	''' Displays a form to create surface offsets.
	''' </summary>
	<LispFunction("NET_OffsetSurface")> _
	Public Function NET_OffsetSurface(ByVal args As ResultBuffer) As ResultBuffer

		Dim frm As New frmSurfaceOffset()

		'Activating the form
		Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)

		Dim retBuff As New ResultBuffer

		'Add returncode to RB
		retBuff.Add(New TypedValue(RTSTR, frm.ReturnCode))
		' On OK, the buffer holds, in this order: return code, source surface, new surface name,
		' offset text, boundary keyword, description, layer, style, then T or nil for triangles,
		' contours and grid, and finally the grid size as a real. Any other return code yields a
		' buffer with only the code.
		If frm.ReturnCode = "OK" Then
			'Add the name of the surface to be offset
			retBuff.Add(New TypedValue(RTSTR, frm.lstSurface.SelectedItem.ToString))

			'Add the surface name
			retBuff.Add(New TypedValue(RTSTR, frm.txtSurfaceName.Text))

			'Add the offset amount
			retBuff.Add(New TypedValue(RTSTR, frm.txtOffsetAmount.Text))

			'Add the boundary type
			If frm.rbBoundingBox.Checked Then
				retBuff.Add(New TypedValue(RTSTR, "BOUNDINGBOX"))
			Else
				retBuff.Add(New TypedValue(RTSTR, "SURFACEBOUNDARY"))
			End If

			'Add the description
			retBuff.Add(New TypedValue(RTSTR, frm.txtDescription.Text))
			'Add the layer
			retBuff.Add(New TypedValue(RTSTR, frm.cboLayer.SelectedItem.ToString))

			'Add the surface style
			retBuff.Add(New TypedValue(RTSTR, frm.cboSurfaceStyle.SelectedItem.ToString))

			'Add the options
			If frm.chkTriangles.Checked Then
				retBuff.Add(New TypedValue(RTT))
			Else
				retBuff.Add(New TypedValue(RTNIL))
			End If

			If frm.chkContours.Checked Then
				retBuff.Add(New TypedValue(RTT))
			Else
				retBuff.Add(New TypedValue(RTNIL))
			End If

			' The grid size text is converted with CType after these flags, so non-numeric text
			' raises a conversion exception before the buffer is returned.
			If frm.chkGrid.Checked Then
				retBuff.Add(New TypedValue(RTT))
			Else
				retBuff.Add(New TypedValue(RTNIL))
			End If

			'Add the grid size
			retBuff.Add(New TypedValue(RTREAL, CType(frm.txtGridSize.Text, Double)))

		End If

		' All control values are copied into the buffer before the form is disposed.
		frm.Dispose()
		frm.Close()
		frm = Nothing

		Return retBuff

	End Function

	''' <summary>
	''' Displays a form to create a surface offset based from boreholes.
	''' </summary>
	<LispFunction("NET_OffsetSurface_borehole")> _
	Public Function NET_OffsetSurface_borehole(ByVal args As ResultBuffer) As ResultBuffer

		Dim frm As New frmSurfaceBorehole()

		'add list of surfaces to form
		If args IsNot Nothing Then
			' The incoming arguments are passed straight to the form so it can fill its attribute
			' or surface list.
			frm.SetAttOrSurfList(args)
		End If

		'Activating the form
		Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
		Dim retBuff As ResultBuffer
		' Only an OK result hands back the form's own buffer; any other result returns nil to
		' Lisp.
		If frm.ReturnCode = "OK" Then
			retBuff = frm.retbuff
		End If

		frm.Dispose()
		frm.Close()
		frm = Nothing

		Return retBuff

	End Function

	''' <summary>
	''' Displays Civil Essentials Surface UI.
	''' </summary>
	<LispFunction("ce_surface")>
	Public Function ce_surface_lisp(args As ResultBuffer) As ResultBuffer

		' The surface form opens only when IsRegisteredNo30Day("Point Groups") returns 2;
		' otherwise nil is returned and nothing is shown.
		If IsRegisteredNo30Day("Point Groups") <> 2 Then
			Return Nothing
		End If

		Dim frm As New frmSurface
		acApp.ShowModalDialog(frm)
		frm.Close()
		frm.Dispose()
		frm = Nothing
		Return Nothing
	End Function

	''' <summary>
	''' Displays the form to create surfaces.
	''' </summary>
	<CommandMethod("ce_surface")>
	Public Sub ce_surface()

		' The command form of ce_surface applies the same check as the Lisp version above.
		If IsRegisteredNo30Day("Point Groups") <> 2 Then
			Return
		End If

		Dim frm As New frmSurface
		acApp.ShowModalDialog(frm)
		frm.Close()
		frm.Dispose()
		frm = Nothing
	End Sub

#End Region

#Region "Surface Labels"

	''' <summary>
	''' Exports surface labels in the current drawing to the specified text file.
	''' </summary>
	<LispFunction("NET_SeldadorExportSurfaceLabels")>
	Public Shared Function CET_ExportSurfaceLabels(args As ResultBuffer) As ResultBuffer
		Try
			' The first argument is the output file path; writing the file is left to
			' RunExportCommand.
			Dim arraysRB() = args.AsArray()

			'Get TextFile Path  
			Dim filepath As String = arraysRB(0).Value
			Dim db As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
			Using tr As Transaction = db.TransactionManager.StartTransaction
				Dim surfaceLabels = New SurfaceLabelsExportImport
				surfaceLabels.RunExportCommand(filepath)
			End Using 'end the transaction
		Catch ex As System.Exception
			' Errors are echoed to the command line, and the function still returns nil.
			Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & ex.Message)
		End Try
		Return Nothing
	End Function

	''' <summary>
	''' Imports surface labels from the specified file in the same format exported by <see cref="SurfaceLabelsExportImport.RunExportCommand"/>
	''' Optional parameters should be a list of surfaces names on the same line: ConversionType|TAB|SourceName|TAB|DestinationName.
	''' </summary>
	<LispFunction("NET_SeldadorImportSurfaceLabels")>
	Public Shared Function CET_ImportSurfaceLabels(args As ResultBuffer) As ResultBuffer
		Try
			Dim arraysRB() = args.AsArray()
			'Get TextFile Path  
			Dim filepath As String = arraysRB(0).Value
			' Arguments after the file path are parsed into surface name conversions that redirect
			' imported labels.
			Dim convVals As List(Of SurfaceLabels.ConversionValue) = GetConversionValues(args)
			Dim db As Database = Core.Application.DocumentManager.MdiActiveDocument.Database


			Using tr As Transaction = db.TransactionManager.StartTransaction
				Dim surfaceLabels = New SurfaceLabelsExportImport
				surfaceLabels.RunImportCommand(filepath, convVals)
				' The commit keeps the labels created by the import.
				tr.Commit()
			End Using

		Catch ex As System.Exception
			Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & ex.Message)
		End Try
		Return Nothing
	End Function

	''' <summary>
	''' Replaces a label with another label of a different surface with some of the style properties.
	''' </summary>
	<LispFunction("NET_SeldadorSetLabeledSurface")>
	Public Shared Function CET_SetLabeledSurface(args As ResultBuffer) As ResultBuffer

		Try
			Dim vals As List(Of TypedValue) = args.AsArray.ToList
			' Expected arguments are (old-label-ename ename); the second value is passed to
			' SurfaceElevationLabel.Create along with the old label's location.
			Dim labelOldId As ObjectId = vals(0).Value
			Dim styleId As ObjectId = vals(1).Value

			Dim db As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
			Using tr As Transaction = db.TransactionManager.StartTransaction
				Dim label_old As Autodesk.Civil.DatabaseServices.SurfaceElevationLabel = TryCast(labelOldId.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.SurfaceElevationLabel)
				Dim newId As ObjectId = SurfaceElevationLabel.Create(styleId, label_old.Location)
				Dim label_new As Autodesk.Civil.DatabaseServices.SurfaceElevationLabel = TryCast(newId.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.SurfaceElevationLabel)

				' StyleId is copied before the text overrides, so the component ids taken from the
				' old label refer to the same style on the new one.
				label_new.StyleId = label_old.StyleId
				label_new.AnchorMarkerStyleId = label_old.AnchorMarkerStyleId
				label_new.LayerId = label_old.LayerId
				' A rotation is copied only if it differs from zero by more than 0.0001. For
				' example, 0.00005 is left at the new label's default, while 0.01 is copied.
				If System.Math.Abs(label_old.RotationAngle - 0.0) > 0.0001 Then
					label_new.RotationAngle = label_old.RotationAngle
				End If
				If System.Math.Abs(label_old.AnchorMarkerRotationAngle - 0.0) > 0.0001 Then
					label_new.AnchorMarkerRotationAngle = label_old.AnchorMarkerRotationAngle
				End If
				' Only a dragged label carries its moved text position; undragged labels keep the
				' position the new label computes.
				If label_old.Dragged Then
					label_new.LabelLocation = label_old.LabelLocation
				End If

				For Each contentId As ObjectId In label_old.GetTextComponentIds()
					' Only overridden text components are transferred; components that show style
					' text are left unchanged.
					If label_old.IsTextComponentOverriden(contentId) Then
						Dim textComp = TryCast(contentId.GetObject(OpenMode.ForRead), LabelStyleTextComponent)
						label_new.SetTextComponentOverride(contentId, label_old.GetTextComponentOverride(contentId))
					End If
				Next

				label_new.LinetypeId = label_old.LinetypeId
				label_new.LinetypeScale = label_old.LinetypeScale
				label_new.LineWeight = label_old.LineWeight

				' The old label is erased in the same transaction that creates the new one, so a
				' failure before Commit leaves the drawing unchanged.
				label_old.Erase()
				tr.Commit()
			End Using 'end the transaction
		Catch ex As System.Exception
			Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & ex.Message)
		End Try

		Return Nothing
	End Function

	''' <summary>
	''' Index 0, the file path, is skipped. Each later argument is read as a string, split on "|",
	''' and trimmed. For example, "Surface | EG | FG" gives type "Surface", source "EG" and
	''' destination "FG".
	''' </summary>
	Private Shared Function GetConversionValues(ByRef args As ResultBuffer) As List(Of SurfaceLabels.ConversionValue)
		Dim returnList = New List(Of SurfaceLabels.ConversionValue)
		For counter As Integer = 1 To args.AsArray.Count - 1
			Try
				Dim str = CStr(args(counter).Value)
				' Arguments without "|" are ignored, as are splits with fewer than three fields;
				' fields beyond the third are dropped.
				If str.Contains("|") Then
					Dim convVals() = str.Split("|")
					If convVals.Count > 2 Then
						Dim convValue = New SurfaceLabels.ConversionValue
						convValue.ConversionType = convVals(0).Trim
						convValue.SourceName = convVals(1).Trim
						convValue.DestinationName = convVals(2).Trim
						returnList.Add(convValue)
					End If
				End If
			Catch ex As System.Exception
				' A bad argument only prints a message, and parsing continues with the next one.
				Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & ex.Message)
			End Try
		Next

		Return returnList
	End Function

	''' <summary>
	''' Exports surface labels in the current drawing to the specified text file with their coordinates.
	''' </summary>
	<LispFunction("NET_SeldadorExportSurfaceLabelsNEZ")>
	Public Shared Function CET_ExportSurfaceLabelsNEZ(args As ResultBuffer) As ResultBuffer
		Try
			' Same flow as the plain export, except that RunExportNEZCommand also writes each
			' label's coordinates.
			Dim arraysRB() = args.AsArray()

			'Get TextFile Path  
			Dim filepath As String = arraysRB(0).Value
			Dim db As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
			Using tr As Transaction = db.TransactionManager.StartTransaction
				Dim surfaceLabels = New SurfaceLabelsExportImport
				surfaceLabels.RunExportNEZCommand(filepath)
			End Using 'end the transaction
		Catch ex As System.Exception
			Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & ex.Message)
		End Try
		Return Nothing
	End Function
#End Region

	''' <summary>
	''' Starts the points to profile tool.
	''' </summary>
	<commandmethod("CE_pts2profile")>
	Public Sub CE_pts2profile()
		' All behaviour of the tool lives in pts2Profile.Start.
		pts2Profile.Start()
	End Sub

#Region "Pipe network"

	''' <summary>
	''' The command opens the report only when IsRegistered("Pipe Tools") returns 2.
	''' </summary>
	<commandmethod("ce_pipedepthreport")>
	Public Sub CET_PipeDepthReport_By_SeldadorSoftware()
		'Activate the form
		If IsRegistered("Pipe Tools") = 2 Then
			Dim f As New frmPipeDepthReport
			Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(f)
			f.Dispose()
		End If
	End Sub

	''' <summary>
	''' Shows the pipe depth report form.
	''' </summary>
	<LispFunction("ce_pipedepthreport")>
	Public Function ce_pipedepthreport(args As ResultBuffer) As ResultBuffer

		'Activate the form
		Dim f As New frmPipeDepthReport
		' The Lisp version opens the same report with no registration check.
		Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(f)
		f.Dispose()
		Return Nothing
	End Function


	<LispFunction("NET_PipeEditor")>
	Public Function NET_PipeEditor(ByVal args As ResultBuffer) As ResultBuffer

		' Collects the entity names that are handed to the editor form and returned to Lisp.
		Dim rb As New ResultBuffer
		Dim pipeEdit As frmPipeEdit6
		If args Is Nothing Then
			Return Nothing
		End If
		Dim i As Integer
		Dim startIndex As Integer
		Dim strMessage As String
		Dim strCallType As String = ""
		Try

			' A leading string is taken as the message shown to the user, and scanning of the rest
			' starts after it.
			If args.AsArray(0).TypeCode = RTSTR Then
				'Call type matters

				strMessage = args.AsArray(0).Value
				startIndex = 1
			Else
				startIndex = 0
			End If

			For i = startIndex To UBound(args.AsArray)
				' A string is used as the call type only at index 1. For ("Pick pipes" "EDIT" e1
				' e2), the message is "Pick pipes", the call type is "EDIT", and rb holds e1 and
				' e2; other type codes are ignored.
				If args.AsArray(i).TypeCode = RTSTR And i = 1 Then
					strCallType = args.AsArray(i).Value
				ElseIf args.AsArray(i).TypeCode = RTENAME Then
					rb.Add(args.AsArray(i))
				End If
			Next

			' The call type must be known before construction because it is a constructor
			' argument.
			pipeEdit = New frmPipeEdit6(strCallType)
			pipeEdit.MessageToUser = strMessage
			'grab the initial objectids
			pipeEdit.SelectResultBuffer = rb

			pipeEdit.Selectform = Nothing

			acApp.ShowModalDialog(pipeEdit)
			pipeEdit.Close()
			pipeEdit.Dispose()

		Catch ex As System.Exception

		End Try
		' Lisp receives the collected entity names; if an exception occurs, it gets whatever had
		' been collected up to that point.
		Return rb

	End Function

#End Region

End Class
