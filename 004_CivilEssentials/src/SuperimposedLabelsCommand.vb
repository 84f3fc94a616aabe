' Places station-elevation labels on profile views at the key points of a profile that is
' superimposed from another profile, and later moves those labels back into place. FillCmdSettings
' must run first: it fills cmdSettings from a list of typed values and resolves style names to
' ObjectIds, which RunCommand then reads. For each view showing the selected profile, RunCommand
' walks the PVIs of the data-source profile, creates the chosen labels and records each one
' through CreateDynamicLink in the shared link manager. UpdateLabel takes one recorded link and
' recomputes its point from the PVI index and label type, and UpdateLabelLocation shifts the label
' there.
Option Compare Text
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports System.Collections.Generic
Imports Autodesk.AutoCAD.Colors
Imports CivSurface = Autodesk.Civil.DatabaseServices.Surface
Imports Autodesk.AutoCAD.ApplicationServices

Public Class SuperimposedLabelsCommand
	''' <summary>
	''' Filled by FillCmdSettings and read by RunCommand, so the two must be called in that order on
	''' the same instance.
	''' </summary>
	Public cmdSettings As New SuperimposedLabelsSettings
	Public Function RunCommand() As String
		' Stays "Success" unless an exception occurs. A selected profile without a data source
		' also yields "Success", although nothing is created.
		Dim out As String = "Success"

		'using input fields in cmdSettings, executes the tool
		Try
			' All work happens in one transaction. When an exception leaves the Using block, or
			' the profile has no data source, the transaction is disposed without Commit and its
			' changes are discarded.
			Using myT As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
				Dim sourceProfile As Autodesk.Civil.DatabaseServices.Profile = TryCast(cmdSettings.profileObjId.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Profile)
				' DataSourceId is the profile this one is superimposed from. Null means the
				' profile is not superimposed, and the method then does nothing.
				Dim sourceProfileFromOverrideId As ObjectId = sourceProfile.DataSourceId()
				If sourceProfileFromOverrideId <> ObjectId.Null Then
					Dim sourceSuprimposedProf As Autodesk.Civil.DatabaseServices.Profile = TryCast(sourceProfileFromOverrideId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Profile)
					' Labels go on every profile view that displays the selected profile, but
					' their stations and elevations come from the data-source profile and its
					' alignment.
					Dim profileViews As List(Of ProfileView) = sourceProfile.GetProfileViewsShowingMe()
					Dim cntr As Integer = 0
					For Each ProfView As ProfileView In profileViews
						Dim sourceAlign As Alignment = TryCast(ProfView.AlignmentId.GetObject(OpenMode.ForRead), Alignment)
						Dim superimposedAlign As Alignment = TryCast(sourceSuprimposedProf.AlignmentId.GetObject(OpenMode.ForRead), Alignment)
						' cntr is reset for every view and incremented once per PVI whatever its
						' type, so it equals the PVI's index in sourceSuprimposedProf.PVIs;
						' UpdateLabel uses it to find the same PVI again. E.g. PVIs Tangent,
						' Circular, Tangent have indices 0, 1, 2, so every label of the curve gets
						' 1.
						cntr = 0
						For Each ppvi As ProfilePVI In sourceSuprimposedProf.PVIs
							Select Case ppvi.PVIType
								' Vertical curves get up to five labels at fixed fractions of
								' their length. For a curve from station 100 to 300, the quarter,
								' middle and three-quarter stations are 100 + 0.25*200 = 150, then
								' 200 and 250.
								Case ProfileEntityType.Circular, ProfileEntityType.ParabolaSymmetric, ProfileEntityType.ParabolaAsymmetric
									Dim sta, x, y, offset, elev As Double
									If cmdSettings.shouldLabelBVC Then
										' Each station becomes a plan point on the data-source
										' alignment at zero offset, which is then projected onto
										' the view's alignment to get the station to plot. When
										' that projection fails, the label and its link are
										' skipped.
										superimposedAlign.PointLocationWithCheck(ppvi.VerticalCurve.StartStation, 0, x, y)
										If sourceAlign.StationOffsetWithCheck(x, y, sta, offset) Then
											' The BVC elevation is the curve's stored start
											' elevation; the other curve points read the profile's
											' elevation at their own station.
											Dim label As ObjectId = StationElevationLabel.Create(ProfView.ObjectId, cmdSettings.labelBVCStyleObjId, cmdSettings.labelBVCMarkerStyleObjId, sta, ppvi.VerticalCurve.StartElevation)
											CreateDynamicLink(sourceProfileFromOverrideId, sourceProfile.ObjectId, label, SuperImposedLabelLinkedItem.SuperImposedLabelType.BVC, cntr)
										End If
									End If
									If cmdSettings.shouldLabel14VC Then
										Dim bvcStation As Double = ppvi.VerticalCurve.StartStation + 0.25 * (ppvi.VerticalCurve.EndStation - ppvi.VerticalCurve.StartStation)
										elev = sourceSuprimposedProf.ElevationAt(bvcStation)
										superimposedAlign.PointLocationWithCheck(bvcStation, 0, x, y)
										If sourceAlign.StationOffsetWithCheck(x, y, sta, offset) Then
											Dim label As ObjectId = StationElevationLabel.Create(ProfView.ObjectId, cmdSettings.label14VCStyleObjId, cmdSettings.label14VCMarkerStyleObjId, sta, elev)
											CreateDynamicLink(sourceProfileFromOverrideId, sourceProfile.ObjectId, label, SuperImposedLabelLinkedItem.SuperImposedLabelType.VC14, cntr)
										End If
									End If
									If cmdSettings.shouldLabelMVC Then
										Dim mvcSTATION As Double = ppvi.VerticalCurve.StartStation + 0.5 * (ppvi.VerticalCurve.EndStation - ppvi.VerticalCurve.StartStation)
										elev = sourceSuprimposedProf.ElevationAt(mvcSTATION)
										superimposedAlign.PointLocationWithCheck(mvcSTATION, 0, x, y)
										If sourceAlign.StationOffsetWithCheck(x, y, sta, offset) Then
											Dim label As ObjectId = StationElevationLabel.Create(ProfView.ObjectId, cmdSettings.labelMVCStyleObjId, cmdSettings.labelMVCMarkerStyleObjId, sta, elev)
											CreateDynamicLink(sourceProfileFromOverrideId, sourceProfile.ObjectId, label, SuperImposedLabelLinkedItem.SuperImposedLabelType.MVC, cntr)
										End If
									End If
									If cmdSettings.shouldLabel34VC Then
										Dim vc34STATION As Double = ppvi.VerticalCurve.StartStation + 0.75 * (ppvi.VerticalCurve.EndStation - ppvi.VerticalCurve.StartStation)
										elev = sourceSuprimposedProf.ElevationAt(vc34STATION)
										superimposedAlign.PointLocationWithCheck(vc34STATION, 0, x, y)
										If sourceAlign.StationOffsetWithCheck(x, y, sta, offset) Then
											Dim label As ObjectId = StationElevationLabel.Create(ProfView.ObjectId, cmdSettings.label34VCStyleObjId, cmdSettings.label34VCMarkerStyleObjId, sta, elev)
											CreateDynamicLink(sourceProfileFromOverrideId, sourceProfile.ObjectId, label, SuperImposedLabelLinkedItem.SuperImposedLabelType.VC34, cntr)
										End If
									End If
									If cmdSettings.shouldLabelEVC Then
										Dim evcStation As Double = ppvi.VerticalCurve.EndStation
										elev = sourceSuprimposedProf.ElevationAt(evcStation)
										superimposedAlign.PointLocationWithCheck(evcStation, 0, x, y)
										If sourceAlign.StationOffsetWithCheck(x, y, sta, offset) Then
											Dim label As ObjectId = StationElevationLabel.Create(ProfView.ObjectId, cmdSettings.labelEVCStyleObjId, cmdSettings.labelEVCMarkerStyleObjId, sta, elev)
											CreateDynamicLink(sourceProfileFromOverrideId, sourceProfile.ObjectId, label, SuperImposedLabelLinkedItem.SuperImposedLabelType.EVC, cntr)
										End If
									End If
								' Tangent PVIs and the other listed type value get a single
								' grade-break label at the PVI station.
								Case ProfileEntityType.Tangent, CType(262, ProfileEntityType)
									If cmdSettings.shouldLabelGB Then
										Dim x, y, sta, elev, offset As Double
										Dim elevation_at_station As Double = ppvi.Station
										elev = sourceSuprimposedProf.ElevationAt(elevation_at_station)
										superimposedAlign.PointLocation(elevation_at_station, 0, x, y)
										If sourceAlign.StationOffsetWithCheck(x, y, sta, offset) Then
											Dim label As ObjectId = StationElevationLabel.Create(ProfView.ObjectId, cmdSettings.labelGBStyleObjId, cmdSettings.labelGBMarkerStyleObjId, sta, elev)
											CreateDynamicLink(sourceProfileFromOverrideId, sourceProfile.ObjectId, label, SuperImposedLabelLinkedItem.SuperImposedLabelType.GradeBreak, cntr)
										End If
									End If
							End Select
							cntr += 1
						Next


					Next
					' Runs once after all views are processed, while the transaction is still open
					' and before Commit.
					Initialization.m_linkManager.SaveToDatabase()
					myT.Commit()
				End If
			End Using
		Catch ex As System.Exception
			' The message of any failure becomes the return value, e.g. when the selected object
			' is not a profile and TryCast yields Nothing. No label is kept because the
			' transaction is not committed.
			out = ex.Message
		End Try
		Return out
	End Function
	Public Sub CreateDynamicLink(ByVal profileSourceObjId As ObjectId,
							  ByVal profileSuperImposedObjId As ObjectId,
							  ByVal labelObjId As ObjectId,
							  ByVal lblType As SuperImposedLabelLinkedItem.SuperImposedLabelType,
							  ByVal number As Integer)

		' Records one label as a link. The parent is the data-source profile and the child is the
		' selected profile, along with the label, the PVI index and the curve point it marks; this
		' is all UpdateLabel needs to recompute the position.
		Dim newLink As New SuperImposedLabelLinkedItem
		newLink.Type = LinkedItem.LinkType.SuperimposedLabel
		newLink.ParentObjId = profileSourceObjId
		newLink.ChildObjId = profileSuperImposedObjId
		newLink.LabelObjectId = labelObjId
		newLink.Number = number
		newLink.LabelType = lblType
		Initialization.m_linkManager.CreateLink(newLink)
	End Sub
	Public Sub FillCmdSettings(ByRef passedValues As List(Of TypedValue))
		' Expects at least 19 values in a fixed order. Index 0 is the profile ObjectId, 1 to 6 are
		' the flags for BVC, quarter, middle, three-quarter, EVC and grade break, and 7 to 18 are
		' a label style name then a marker style name for each of those six points. Fewer values
		' make the list indexer throw.
		cmdSettings.profileObjId = passedValues(0).Value
		' A flag is set only when the value's text, trimmed, is "true" in any letter case; any
		' other text gives False.
		cmdSettings.shouldLabelBVC = (passedValues(1).Value).ToString.Trim.ToLower = "true"
		cmdSettings.shouldLabel14VC = (passedValues(2).Value).ToString.Trim.ToLower = "true"
		cmdSettings.shouldLabelMVC = (passedValues(3).Value).ToString.Trim.ToLower = "true"
		cmdSettings.shouldLabel34VC = (passedValues(4).Value).ToString.Trim.ToLower = "true"
		cmdSettings.shouldLabelEVC = (passedValues(5).Value).ToString.Trim.ToLower = "true"
		cmdSettings.shouldLabelGB = (passedValues(6).Value).ToString.Trim.ToLower = "true"
		cmdSettings.labelBVCStyleName = (passedValues(7).Value).ToString
		cmdSettings.labelBVCMarkerStyleName = (passedValues(8).Value).ToString
		cmdSettings.label14VCStyleName = (passedValues(9).Value).ToString
		cmdSettings.label14VCMarkerStyleName = (passedValues(10).Value).ToString
		cmdSettings.labelMVCStyleName = (passedValues(11).Value).ToString
		cmdSettings.labelMVCMarkerStyleName = (passedValues(12).Value).ToString
		cmdSettings.label34VCStyleName = (passedValues(13).Value).ToString
		cmdSettings.label34VCMarkerStyleName = (passedValues(14).Value).ToString
		cmdSettings.labelEVCStyleName = (passedValues(15).Value).ToString
		cmdSettings.labelEVCMarkerStyleName = (passedValues(16).Value).ToString
		cmdSettings.labelGBStyleName = (passedValues(17).Value).ToString
		cmdSettings.labelGBMarkerStyleName = (passedValues(18).Value).ToString
		' Style names are resolved to ObjectIds in the active Civil document once here, so
		' RunCommand can use the ids directly.
		Dim civDoc As CivilDocument = CivilApplication.ActiveDocument
		cmdSettings.labelBVCStyleObjId = civDoc.GetProfileViewStaElevLabelStyleObjIdByName(cmdSettings.labelBVCStyleName)
		cmdSettings.label14VCStyleObjId = civDoc.GetProfileViewStaElevLabelStyleObjIdByName(cmdSettings.label14VCStyleName)
		cmdSettings.labelMVCStyleObjId = civDoc.GetProfileViewStaElevLabelStyleObjIdByName(cmdSettings.labelMVCStyleName)
		cmdSettings.label34VCStyleObjId = civDoc.GetProfileViewStaElevLabelStyleObjIdByName(cmdSettings.label34VCStyleName)
		cmdSettings.labelEVCStyleObjId = civDoc.GetProfileViewStaElevLabelStyleObjIdByName(cmdSettings.labelEVCStyleName)
		cmdSettings.labelGBStyleObjId = civDoc.GetProfileViewStaElevLabelStyleObjIdByName(cmdSettings.labelGBStyleName)

		cmdSettings.labelBVCMarkerStyleObjId = civDoc.GetMarkerStyleObjIdByName(cmdSettings.labelBVCMarkerStyleName)
		cmdSettings.label14VCMarkerStyleObjId = civDoc.GetMarkerStyleObjIdByName(cmdSettings.label14VCMarkerStyleName)
		cmdSettings.labelMVCMarkerStyleObjId = civDoc.GetMarkerStyleObjIdByName(cmdSettings.labelMVCMarkerStyleName)
		cmdSettings.label34VCMarkerStyleObjId = civDoc.GetMarkerStyleObjIdByName(cmdSettings.label34VCMarkerStyleName)
		cmdSettings.labelEVCMarkerStyleObjId = civDoc.GetMarkerStyleObjIdByName(cmdSettings.labelEVCMarkerStyleName)
		cmdSettings.labelGBMarkerStyleObjId = civDoc.GetMarkerStyleObjIdByName(cmdSettings.labelGBMarkerStyleName)
	End Sub
	''' <summary>
	''' Moves one recorded label to where its PVI point now lies. The link's parent profile supplies
	''' the PVI, station and elevation, and the child profile's alignment supplies the station on
	''' the view. Any exception is swallowed, so a failed update leaves the label where it was and
	''' reports nothing.
	''' </summary>
	Public Shared Sub UpdateLabel(ByRef superImposedLabelLink As SuperImposedLabelLinkedItem)
		Try
			Using myT As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
				Dim profileSource As Autodesk.Civil.DatabaseServices.Profile = TryCast(superImposedLabelLink.ParentObjId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Profile)
				Dim sourceAlign As Alignment = TryCast(profileSource.AlignmentId.GetObject(OpenMode.ForRead), Alignment)
				Dim profileTarget As Autodesk.Civil.DatabaseServices.Profile = TryCast(superImposedLabelLink.ChildObjId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Profile)
				Dim label As StationElevationLabel = TryCast(superImposedLabelLink.LabelObjectId.GetObject(OpenMode.ForWrite), StationElevationLabel)
				Dim superimposedTargetAlign As Alignment = TryCast(profileTarget.AlignmentId.GetObject(OpenMode.ForRead), Alignment)
				' Number is the PVI index saved by RunCommand. If PVIs were added or removed since
				' then, it may pick a different PVI or fall out of range, which throws and ends
				' the update.
				Dim ppvi As ProfilePVI = profileSource.PVIs(superImposedLabelLink.Number)
				Select Case superImposedLabelLink.LabelType
					Case SuperImposedLabelLinkedItem.SuperImposedLabelType.BVC
						' BVC and EVC use the curve's stored start and end elevations, and grade
						' breaks use the PVI's own station and elevation. The fractional points
						' use the profile elevation at the computed station, e.g. a curve from 100
						' to 300 gives 150 for VC14.
						UpdateLabelLocation(sourceAlign, superimposedTargetAlign, label, ppvi.VerticalCurve.StartStation, ppvi.VerticalCurve.StartElevation)
					Case SuperImposedLabelLinkedItem.SuperImposedLabelType.VC14
						Dim sta As Double = ppvi.VerticalCurve.StartStation + (ppvi.VerticalCurve.EndStation - ppvi.VerticalCurve.StartStation) * 0.25
						Dim elev As Double = profileSource.ElevationAt(sta)
						UpdateLabelLocation(sourceAlign, superimposedTargetAlign, label, sta, elev)

					Case SuperImposedLabelLinkedItem.SuperImposedLabelType.MVC
						Dim sta As Double = ppvi.VerticalCurve.StartStation + (ppvi.VerticalCurve.EndStation - ppvi.VerticalCurve.StartStation) * 0.5
						Dim elev As Double = profileSource.ElevationAt(sta)
						UpdateLabelLocation(sourceAlign, superimposedTargetAlign, label, sta, elev)


					Case SuperImposedLabelLinkedItem.SuperImposedLabelType.VC34
						Dim sta As Double = ppvi.VerticalCurve.StartStation + (ppvi.VerticalCurve.EndStation - ppvi.VerticalCurve.StartStation) * 0.75
						Dim elev As Double = profileSource.ElevationAt(sta)
						UpdateLabelLocation(sourceAlign, superimposedTargetAlign, label, sta, elev)
					Case SuperImposedLabelLinkedItem.SuperImposedLabelType.EVC
						UpdateLabelLocation(sourceAlign, superimposedTargetAlign, label, ppvi.VerticalCurve.EndStation, ppvi.VerticalCurve.EndElevation)
					Case SuperImposedLabelLinkedItem.SuperImposedLabelType.GradeBreak
						UpdateLabelLocation(sourceAlign, superimposedTargetAlign, label, ppvi.Station, ppvi.Elevation)
				End Select
				' Commit is reached only when every lookup succeeded. A label type not listed in
				' the Select Case commits with no change.
				myT.Commit()
			End Using
		Catch ex As System.Exception

		End Try
	End Sub
	''' <summary>
	''' Projects a station from the data-source alignment onto the other alignment, then moves the
	''' label so its location lands on that station and elevation in its profile view.
	''' </summary>
	Public Shared Sub UpdateLabelLocation(ByRef alignSource As Alignment,
									   ByRef alignSuperimposed As Alignment,
									   ByRef staElevLabel As StationElevationLabel,
									   stationDest As Double,
									   elevationDest As Double)
		Dim xClosest As Double
		Dim yClosest As Double
		Dim staClosest As Double
		Dim offsetClosest As Double
		' The label's FeatureId is the profile view it sits on, and that view converts station and
		' elevation into drawing coordinates.
		Dim profView As ProfileView = staElevLabel.FeatureId.GetObject(OpenMode.ForRead)
		alignSource.PointLocationWithCheck(stationDest, 0, xClosest, yClosest)
		' When the point cannot be projected onto the superimposed alignment, the label is left
		' where it is.
		If alignSuperimposed.StationOffsetWithCheck(xClosest, yClosest, staClosest, offsetClosest) Then
			Dim newLblPt As Point3d = profView.GetPointAtStationElevation(staClosest, elevationDest)
			' The label is displaced rather than recreated, so it keeps its ObjectId and the
			' stored link still points to it.
			Dim translateVect As Vector3d = staElevLabel.LabelLocation.GetVectorTo(newLblPt)
			staElevLabel.TransformBy(Matrix3d.Displacement(translateVect))
		End If
	End Sub
End Class
