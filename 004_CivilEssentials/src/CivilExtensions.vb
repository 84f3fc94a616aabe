Option Compare Text
Imports System.Text.RegularExpressions
Imports System.Reflection
Imports System.Linq.Expressions

Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices

Imports Autodesk.Civil.Settings

''' <summary>
''' Extension methods that read text and profile elevations from Civil 3D labels, either through the
''' label's text components or by exploding the label into plain text entities.
''' </summary>
Module LabelExtensions

    ''' <summary>
    ''' The offset is measured from the anchor point, not from the label's current position.
    ''' </summary>
    <Obsolete>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub DragLabel(ByRef label As Autodesk.Civil.DatabaseServices.Label, offset As Autodesk.AutoCAD.Geometry.Vector3d)

        Dim lblPt As Point3d = label.AnchorInfo.Location + offset

        label.LabelLocation = lblPt

    End Sub

    ''' <summary>
    ''' Returns one entry per text component, in component order. It writes a numbered marker into
    ''' every component's override, explodes the label and matches the markers, so the label must be
    ''' open for write; the original overrides are put back at the end.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetTextOverrideValues(ByVal lbl As Autodesk.Civil.DatabaseServices.Label) As List(Of TextComponentInformation)
        Dim retval As New List(Of TextComponentInformation)
        Try
            ' Marker placed around each component's index. Displayed text must not already contain
            ' it, or the split below picks the wrong pieces.
            Dim start As String = "BLAHBLAHBLAH"
            ' i always equals the position the current entry gets in retval, so the index written
            ' into the marker maps back to that entry.
            Dim i As Integer = 0
            For Each textcompid As ObjectId In lbl.GetTextComponentIds()
                ' Components that are not LabelStyleTextComponent give Nothing here, the next line
                ' throws, and the scan ends.
                Dim CurrentCompStyle As Styles.LabelStyleTextComponent = TryCast(textcompid.GetObject(OpenMode.ForRead), Styles.LabelStyleTextComponent)
                Dim compInfo As New TextComponentInformation
                compInfo.Name = CurrentCompStyle.General.Name
                compInfo.LabelStyleContent = CurrentCompStyle.Text.Contents.Value

                Dim lblTextValue As String
                ' For an overridden component the marker wraps the override text, so what was
                ' there before is still what gets displayed after the marker.
                If lbl.IsTextComponentOverriden(textcompid) Then
                    ' Get overriden value
                    lblTextValue = lbl.GetTextComponentOverride(textcompid)

                    ' Setup Marker
                    compInfo.LabelOverrideContent = lblTextValue
                    compInfo.IsOverride = True
                Else
                    ' Setup Marker
                    lblTextValue = CurrentCompStyle.Text.Contents.Value
                    compInfo.IsOverride = False
                End If
                ' Set override Marker
                lbl.SetTextComponentOverride(textcompid, start & i & start & lblTextValue)

                i = i + 1
                retval.Add(compInfo)
            Next

            Dim lblEnt As Autodesk.AutoCAD.DatabaseServices.Entity = lbl
            ' Only DBText pieces of the exploded label carry the marked strings; everything else
            ' is ignored.
            Dim explodedLabel As List(Of DBObject) = FullExplode(lblEnt)
            For Each ent As Autodesk.AutoCAD.DatabaseServices.Entity In explodedLabel
                If TypeOf ent Is DBText Then
                    Dim txt As DBText = ent
                    If txt.TextString.Contains(start) Then
                        ' This is one of my texts to parse
                        Dim capture = Regex.Split(txt.TextString, start)
                        ' capture(1) is the index written above and capture(2) the displayed text.
                        ' Components whose marker is never found keep LabelContent unset.
                        Dim JUSTtheID As Integer = capture(1).ToInteger()
                        retval(JUSTtheID).LabelContent = capture(2)
                    End If
                End If
                ent.Dispose()
            Next
        Catch ex As System.Exception
        Finally
            ' Restore the original overrides
            Dim restoreIndex As Integer = 0
            For Each textcompid As ObjectId In lbl.GetTextComponentIds()
                If restoreIndex >= retval.Count Then Exit For
                If retval(restoreIndex).IsOverride Then
                    lbl.SetTextComponentOverride(textcompid, retval(restoreIndex).LabelOverrideContent)
                Else
                    lbl.ResetTextComponentOverride(textcompid)
                End If
                restoreIndex += 1
            Next
        End Try

        ' Also reached after any exception, which ends the scan and returns the entries gathered
        ' so far.
        Return retval
    End Function

    ''' <summary>
    ''' Explodes again and again until no BlockReference or MText remains, returning only the
    ''' innermost pieces; the intermediate block references and MText are not returned. Every
    ''' exploded object must be an Entity, or the loop cast throws.
    ''' </summary>
    <Obsolete>
    <System.Runtime.CompilerServices.Extension()>
    Private Function FullExplode(ByRef ent As Autodesk.AutoCAD.DatabaseServices.Entity) As List(Of DBObject)
        Dim retlist As New List(Of DBObject)
        Dim singleLevelExplodeCollection As New DBObjectCollection()
        ent.Explode(singleLevelExplodeCollection)
        For Each newEnt As Autodesk.AutoCAD.DatabaseServices.Entity In singleLevelExplodeCollection
            If TypeOf newEnt Is BlockReference Or TypeOf newEnt Is MText Then
                retlist.AddRange(FullExplode(newEnt))
                newEnt.Dispose()
            Else
                retlist.Add(newEnt)
            End If
        Next
        Return retlist
    End Function

    ''' <summary>
    ''' Gets profile elevations from a label
    ''' </summary>
    ''' <param name="lbl">Profile label whose included profile's elevations we should get. Label MUST have setup at least one text component that is not anchored to the payload part.  If there are ever more than 1 text components, they will all try to parse</param>
    ''' <returns>List(of string, double) whose strings represent names of the profiles, and doubles represent the elevations of the profile under the datum point of the label. NAN = Error on profile element extraction; someone deleted the profile, datum marker is off of end of profile (extrapolated elevation is too accurate to be useful), label datum is off of the alignment </returns>
    <Obsolete>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetProfileElevations(ByRef lbl As Autodesk.Civil.DatabaseServices.Label) As List(Of Tuple(Of String, Double))
        ' List(of string, double) whose strings represent names of the profiles, and doubles represent the elevations of the profile under the datum point of the label.
        ' NAN = Error on profile element extraction; someone deleted the profile, datum marker is off of end of profile (extrapolated elevation is too accurate to be useful), label datum is off of the alignment 
        Dim retVal As New List(Of Tuple(Of String, Double))
        ' This overload measures at LabelLocation, the ICommonLabel overload at
        ' AnchorInfo.Location, so results differ once a label is dragged off its anchor. Only
        ' reference text components that point at a Profile add an entry.
        For Each txt As ObjectId In lbl.GetTextComponentIds
            ' for each profile simply add a dimension from it to the datum marker or the profile.
            Using textComp As Styles.LabelStyleReferenceTextComponent = TryCast(txt.GetObject(OpenMode.ForRead), Styles.LabelStyleReferenceTextComponent)
                ' Using on Nothing skips Dispose, so components that are not reference text
                ' components pass through without error.
                If textComp IsNot Nothing AndAlso textComp.General.ReferenceTextObjectType = "Profile" Then
                    ' Profile reference  found, get alignment
                    Dim profId As ObjectId = lbl.GetReferenceTextTarget(txt)
                    ' An unset reference is the only case that yields NaN.
                    If profId.IsNull Then
                        Dim tpl As New Tuple(Of String, Double)("Error Profile Not Set", Double.NaN)
                        retVal.Add(tpl)
                    Else
                        Using profc As Profile = TryCast(profId.GetObject(OpenMode.ForRead), Profile)
                            Dim alignId As ObjectId = profc.AlignmentId
                            Using align As Alignment = TryCast(alignId.GetObject(OpenMode.ForRead), Alignment)
                                Dim stin As Double = Double.MaxValue
                                Dim offin As Double = Double.MaxValue
                                If AlignmentExtensions.StationOffsetWithCheck(align, lbl.LabelLocation.X, lbl.LabelLocation.Y, stin, offin) Then
                                    ' The start and end stations count as inside. Outside stations
                                    ' and a failed station lookup both give -99999, not NaN;
                                    ' callers must test for both.
                                    If profc.StartingStation <= stin And stin <= profc.EndingStation Then
                                        Dim elv As Double = profc.ElevationAt(stin)
                                        ' We got a station, generate the tuple.
                                        Dim tpl As New Tuple(Of String, Double)(profc.Name, elv)
                                        retVal.Add(tpl)
                                    Else
                                        Dim tpl As New Tuple(Of String, Double)(profc.Name, -99999)
                                        retVal.Add(tpl)
                                    End If
                                Else
                                    Dim tpl As New Tuple(Of String, Double)(profc.Name, -99999)
                                    retVal.Add(tpl)
                                End If
                            End Using
                        End Using
                    End If
                End If
            End Using
        Next
        Return retVal
    End Function

    ''' <summary>
    ''' Gets profile elevations from a label
    ''' </summary>
    ''' <param name="lbl">Profile label whose included profile's elevations we should get. Label MUST have setup at least one text component that is not anchored to the payload part.  If there are ever more than 1 text components, they will all try to parse</param>
    ''' <returns>List(of string, double) whose strings represent names of the profiles, and doubles represent the elevations of the profile under the datum point of the label. NAN = Error on profile element extraction; someone deleted the profile, datum marker is off of end of profile (extrapolated elevation is too accurate to be useful), label datum is off of the alignment </returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetProfileElevations(ByRef lbl As ICommonLabel) As List(Of Tuple(Of String, Double))
        ' List(of string, double) whose strings represent names of the profiles, and doubles represent the elevations of the profile under the datum point of the label.
        ' NAN = Error on profile element extraction; someone deleted the profile, datum marker is off of end of profile (extrapolated elevation is too accurate to be useful), label datum is off of the alignment 
        Dim retVal As New List(Of Tuple(Of String, Double))
        ' Same rules as the Label overload, measured at the anchor location.
        For Each txt As ObjectId In lbl.GetTextComponentIds
            ' for each profile simply add a dimension from it to the datum marker or the profile.
            Using textComp As Styles.LabelStyleReferenceTextComponent = TryCast(txt.GetObject(OpenMode.ForRead), Styles.LabelStyleReferenceTextComponent)
                If textComp IsNot Nothing AndAlso textComp.General.ReferenceTextObjectType = "Profile" Then
                    ' Profile reference  found, get alignment
                    Dim profId As ObjectId = lbl.GetReferenceTextTarget(txt)
                    ' An unset reference is the only case that yields NaN.
                    If profId.IsNull Then
                        Dim tpl As New Tuple(Of String, Double)("Error Profile Not Set", Double.NaN)
                        retVal.Add(tpl)
                    Else
                        Using profc As Profile = TryCast(profId.GetObject(OpenMode.ForRead), Profile)
                            Dim alignId As ObjectId = profc.AlignmentId
                            Using align As Alignment = TryCast(alignId.GetObject(OpenMode.ForRead), Alignment)
                                Dim stin As Double = Double.MaxValue
                                Dim offin As Double = Double.MaxValue
                                If AlignmentExtensions.StationOffsetWithCheck(align, lbl.AnchorInfo.Location.X, lbl.AnchorInfo.Location.Y, stin, offin) Then
                                    ' Stations outside the profile give -99999, as does a failed
                                    ' lookup below.
                                    If profc.StartingStation <= stin And stin <= profc.EndingStation Then
                                        Dim elv As Double = profc.ElevationAt(stin)
                                        ' We got a station, generate the tuple.
                                        Dim tpl As New Tuple(Of String, Double)(profc.Name, elv)
                                        retVal.Add(tpl)
                                    Else
                                        Dim tpl As New Tuple(Of String, Double)(profc.Name, -99999)
                                        retVal.Add(tpl)
                                    End If
                                Else
                                    Dim tpl As New Tuple(Of String, Double)(profc.Name, -99999)
                                    retVal.Add(tpl)
                                End If
                            End Using
                        End Using
                    End If
                End If
            End Using
        Next
        Return retVal
    End Function

    ''' <summary>
    ''' Joins the strings of all DBText pieces of the exploded label with single spaces, in explode
    ''' order; a label with no text gives an empty string.
    ''' </summary>
    <Obsolete>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetTextValues(ByVal lbl As Autodesk.Civil.DatabaseServices.Label) As String
        ' get string
        Dim lblVals As New List(Of String)
        For Each ent As Autodesk.AutoCAD.DatabaseServices.Entity In FullExplode(lbl)
            If TypeOf ent Is DBText Then
                Dim txt As DBText = ent
                lblVals.Add(txt.TextString)
            End If
            ent.Dispose()
        Next
        If lblVals.Any Then
            Return String.Join(" ", lblVals)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Returns "Line" or "Curve" for the piece of the feature the label sits on.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetGeneralSegmentLabelType(ByVal lbl As GeneralSegmentLabel) As String
        ' Obtains a general segment label representing 3d segments in Civil Essentials parlance
        ' These label types should NEVER be showing up and are not authorized in tags.
        ' we need to match here to keep the tagger working.

        Dim pl As New Plane(New Point3d(0, 0, 0), Vector3d.ZAxis)

        Dim objId = lbl.FeatureId
        Dim s_DbObj = objId.GetObject(OpenMode.ForRead)
        ' The integer part of Ratio is taken as the segment index: Ratio 2.4 gives parameters 2, 3
        ' and mid-parameter 2.5.
        Dim startSeg As Integer = CInt(Math.Floor(lbl.Ratio))

        ' Select Case on a Type matches the exact type, so classes derived from Line or Arc fall
        ' to Case Else.
        Select Case s_DbObj.GetType() ' seg is @ ? vert is @ ?-0.5
            Case GetType(Line)
                Return "Line"
            Case GetType(Arc)
                Return "Curve"
            Case Else
                ' Any other feature must be a Curve; otherwise PLINE_PCurve is Nothing and the
                ' next line throws.
                Dim PLINE_PCurve As Curve = TryCast(s_DbObj, Curve) ' either lwpoly or 3d poly (2d/3d in intermediate states)
                ' On a straight segment the mid-parameter point equals the chord midpoint; on a
                ' bulged segment it lies off the chord.
                Dim startpt As Point2d = PLINE_PCurve.GetPointAtParameter(startSeg).Convert2d(pl)
                Dim endpt As Point2d = PLINE_PCurve.GetPointAtParameter(startSeg + 1).Convert2d(pl)
                Dim v_midpt As Point2d = PLINE_PCurve.GetPointAtParameter(startSeg + 0.5).Convert2d(pl)

                If Not lbl.Reversed Then
                    ' if label is reversed, then the ???pointatparameter is actually the end pt.
                    Return If(New LineSegment2d(startpt, endpt).MidPoint.IsEqualTo(v_midpt), "Line", "Curve")
                Else
                    Return If(New LineSegment2d(endpt, startpt).MidPoint.IsEqualTo(v_midpt), "Line", "Curve")
                End If
        End Select

    End Function
End Module

''' <summary>
''' One text component of a label. LabelOverrideContent is set only when IsOverride is true;
''' LabelContent comes from the exploded label and stays unset if its marker is not found.
''' </summary>
Public Class TextComponentInformation
    Property Name As String
    Property LabelStyleContent As String
    Property LabelOverrideContent As String
    Property LabelContent As String
    Property IsOverride As Boolean
End Class
