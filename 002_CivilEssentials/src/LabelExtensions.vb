' Extension methods for Civil 3D labels: placing a label relative to its anchor, reporting each
' text component's style text, override and displayed text, sampling profile elevations at a
' label, and joining a label's rendered text. Displayed text comes from exploding the label
' through FullExplode into DBText pieces, which callers dispose. GetTextOverrideValues tags every
' component with a temporary indexed override, explodes, reads the tags back, then restores the
' original overrides in its Finally block. Results are carried in TextComponentInformation, one
' per component in GetTextComponentIds order.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.Civil.Settings

Imports System

Imports System.Collections.Generic

Imports System.Linq
Imports System.Text.RegularExpressions

Module LabelExtensions

    <System.Runtime.CompilerServices.Extension>
    Public Sub DragLabel(ByRef label As Label, ByVal offset As Vector3d)
        ' The offset is added to the anchor point, not to the current label location, so repeated
        ' calls do not accumulate: anchor (100,50,0) with offset (5,10,0) always puts the label at
        ' (105,60,0).
        Dim label_location As Point3d = label.AnchorInfo.Location + offset
        label.LabelLocation = label_location
    End Sub
    ''' <summary>
    ''' Gets the value of all labels, including overriden ones.
    ''' </summary>
    ''' <param name="lbl">The label to be queried</param>
    ''' <returns>A LIST of TextComponentInformation</returns>
    ''' <remarks>It determines if a label has been overriden based on the current label content.</remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetTextOverrideValues(lbl As Label) As List(Of TextComponentInformation)
        ' One entry per text component, in GetTextComponentIds order; that position is the index
        ' encoded into the temporary override and reused by the restore loop.
        Dim output_list As New List(Of TextComponentInformation)
        ' Marker placed around the index in each temporary override so the exploded text can be
        ' split back into index and content.
        Dim override_delimiter As String = "BLAHBLAHBLAH"
        Dim override_counter As Integer = 0

        ' An exception ends collection early and the partial list is still returned; the Finally
        ' block restores overrides either way.
        Try
            'CREATE A TEMP OVERRIDE
            For Each ds In lbl.GetTextComponentIds()
                Dim obj_id As ObjectId = DirectCast(ds, ObjectId)
                Dim lcst As LabelStyleTextComponent = TryCast(obj_id.GetObject(OpenMode.ForRead), Styles.LabelStyleTextComponent)
                Dim lcti As New TextComponentInformation
                With lcti
                    .Name = lcst.General.Name
                    .LabelStyleContent = lcst.Text.Contents.Value
                End With
                Dim lbl_label_content As String
                ' Overridden components keep their override text so the restore step can write it
                ' back; the others are reset afterwards.
                If lbl.IsTextComponentOverriden(obj_id) Then
                    lbl_label_content = lbl.GetTextComponentOverride(obj_id)
                    lcti.LabelOverrideContent = lbl_label_content
                    lcti.IsOverride = True
                Else
                    ' The tagged content is the override when present, otherwise the style's own
                    ' text, so the tag wraps what the label would display.
                    lbl_label_content = lcst.Text.Contents.Value
                    lcti.IsOverride = False
                End If
                'SET A TEMPORARY OVERRIDE
                lbl.SetTextComponentOverride(obj_id, override_delimiter & override_counter & override_delimiter & lbl_label_content)
                ' The temporary override reads marker, index, marker, content, where the index
                ' equals this component's position in output_list.
                override_counter += 1
                output_list.Add(lcti)
            Next
            'NOW CHECK EXPLODED LABELS
            'EXPLODE THE LABEL
            For Each sol As Autodesk.AutoCAD.DatabaseServices.Entity In FullExplode(DirectCast(lbl, Autodesk.AutoCAD.DatabaseServices.Entity))
                ' Only DBText pieces can carry the tags; every other exploded entity is just
                ' disposed.
                If TypeOf sol Is DBText Then
                    Dim dbt As DBText = DirectCast(sol, DBText)
                    If dbt.TextString.Contains(override_delimiter) Then
                        ' Example: component 2 with content "STA 1+00" explodes to marker & "2" &
                        ' marker & "STA 1+00"; splitting on the marker gives "", "2", "STA 1+00",
                        ' so entry 2 gets "STA 1+00".
                        Dim f1 As String() = System.Text.RegularExpressions.Regex.Split(dbt.TextString, override_delimiter)
                        Dim posit As Integer = StringExtensions.ToInteger(f1(1))
                        ' LabelContent stays Nothing for any component whose tag does not appear
                        ' in the exploded text.
                        output_list(posit).LabelContent = f1(2)
                    End If
                End If
                ' Exploded entities are new objects owned here, so each is disposed after
                ' inspection.
                sol.Dispose()
            Next

        Catch ex As System.Exception

        Finally
            'RESTORE THE ORIGINAL OVERRIDES
            Dim restore_index As Integer = 0
            ' Walks components in the same order as the first loop, pairing each id with its entry
            ' by position.
            For Each restore_id As ObjectId In lbl.GetTextComponentIds()
                ' Stops at the number of entries collected, so components never reached are left
                ' untouched.
                If restore_index >= output_list.Count Then Exit For
                If output_list(restore_index).IsOverride Then
                    lbl.SetTextComponentOverride(restore_id, output_list(restore_index).LabelOverrideContent)
                Else
                    lbl.ResetTextComponentOverride(restore_id)
                End If
                restore_index += 1
            Next
        End Try
        Return output_list
    End Function
    ''' <summary>
    ''' Explodes a block reference
    '''or text completely down to basic elements (except 3dsolidsm regions and bodies
    '''which can be exploded only once with this method)
    ''' </summary>
    ''' <param name="ent">This should be a block.</param>
    ''' <returns>A List of DBobjects</returns>
    ''' <remarks>A label will be exploded down to dbtexts and cogos</remarks>
    Private Function FullExplode(ByRef ent As Autodesk.AutoCAD.DatabaseServices.Entity) As List(Of DBObject)
        ' Each call explodes one level and recurses into pieces that can be broken down further.
        Dim outEnts As New List(Of DBObject)
        Dim temp As New DBObjectCollection

        ent.Explode(temp)
        For Each e As Autodesk.AutoCAD.DatabaseServices.Entity In temp
            ' Block references and MText are exploded again and the intermediate piece disposed,
            ' since only its parts are returned; everything else, DBText included, is returned as
            ' is.
            If TypeOf e Is BlockReference Or
               TypeOf e Is MText Then
                outEnts.AddRange(FullExplode(e))
                e.Dispose()
            Else
                outEnts.Add(e)
            End If
        Next

        Return outEnts
    End Function
    ''' <summary>
    ''' Gets the label's profile elevations
    ''' </summary>
    ''' <param name="lbl"></param>
    ''' <returns> A Tuple(Of String, Double) comprised of PROFILE NAME and ELEV AT </returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetProfileElevations(ByRef lbl As Label) As List(Of Tuple(Of String, Double))
        Dim outtuple As New List(Of Tuple(Of String, Double))
        ' Only reference text components targeting a profile produce entries, one tuple each, so a
        ' label referencing two profiles returns two.
        For Each [const] As ObjectId In lbl.GetTextComponentIds()
            Using lcrt As LabelStyleReferenceTextComponent = TryCast([const].GetObject(OpenMode.ForRead),
            Styles.LabelStyleReferenceTextComponent)
                If lcrt IsNot Nothing Then
                    If lcrt.General.ReferenceTextObjectType = "Profile" Then
                        Dim profID As ObjectId = lbl.GetReferenceTextTarget([const])
                        If profID.IsNull Then
                            ' An unset reference target is reported with this placeholder name and
                            ' NaN.
                            outtuple.Add(New Tuple(Of String, Double)("Error Profile Not Set", Double.NaN))
                            Continue For
                        End If
                        Using prof As Profile = TryCast(profID.GetObject(OpenMode.ForRead), Profile)
                            Using almt As Alignment = TryCast(prof.AlignmentId.GetObject(OpenMode.ForRead), Alignment)
                                ' s and o receive the label's station and offset along the
                                ' profile's parent alignment.
                                Dim s As Double = Double.MaxValue
                                Dim o As Double = Double.MaxValue
                                ' The current label position, which moves when the label is
                                ' dragged, is projected onto the alignment; a false result also
                                ' yields -99999.
                                If almt.StationOffsetWithCheck(lbl.LabelLocation.X, lbl.LabelLocation.Y, s, o) Then
                                    ' A label outside the profile's stations gets -99999.
                                    If prof.StartingStation <= s And s <= prof.EndingStation Then
                                        ' Example: a profile spanning stations 0 to 500 with the
                                        ' label at station 120 gives ElevationAt(120); station 600
                                        ' gives -99999.
                                        outtuple.Add(New Tuple(Of String, Double)(prof.Name, prof.ElevationAt(s)))
                                    Else
                                        outtuple.Add(New Tuple(Of String, Double)(prof.Name, -99999))
                                    End If
                                Else
                                    outtuple.Add(New Tuple(Of String, Double)(prof.Name, -99999))
                                End If
                            End Using
                        End Using
                    End If
                End If
            End Using
        Next
        Return outtuple
    End Function
    ''' <summary>
    ''' Gets the label's profile elevations
    ''' </summary>
    ''' <param name="lbl"></param>
    ''' <returns> A Tuple(Of String, Double) comprised of PROFILE NAME and ELEV AT </returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetProfileElevations(ByRef lbl As ICommonLabel) As List(Of Tuple(Of String, Double))
        ' Same logic as the Label overload, but samples at the anchor point rather than the label
        ' location, so results differ for a label that has been dragged away from its anchor.
        Dim outtuple As New List(Of Tuple(Of String, Double))
        For Each [const] As ObjectId In lbl.GetTextComponentIds()
            Using lcrt As LabelStyleReferenceTextComponent = TryCast([const].GetObject(OpenMode.ForRead),
            Autodesk.Civil.DatabaseServices.Styles.LabelStyleReferenceTextComponent)
                If lcrt IsNot Nothing Then
                    If lcrt.General.ReferenceTextObjectType = "Profile" Then
                        Dim profID As ObjectId = lbl.GetReferenceTextTarget([const])
                        If profID.IsNull Then
                            outtuple.Add(New Tuple(Of String, Double)("Error Profile Not Set", Double.NaN))
                            Continue For
                        End If
                        Using prof As Profile = TryCast(profID.GetObject(OpenMode.ForRead), Profile)
                            Using almt As Alignment = TryCast(prof.AlignmentId.GetObject(OpenMode.ForRead), Alignment)
                                Dim s As Double = Double.MaxValue
                                Dim o As Double = Double.MaxValue
                                If almt.StationOffsetWithCheck(lbl.AnchorInfo.Location.X, lbl.AnchorInfo.Location.Y, s, o) Then
                                    If prof.StartingStation <= s And s <= prof.EndingStation Then
                                        outtuple.Add(New Tuple(Of String, Double)(prof.Name, prof.ElevationAt(s)))
                                    Else
                                        outtuple.Add(New Tuple(Of String, Double)(prof.Name, -99999))
                                    End If
                                Else
                                    outtuple.Add(New Tuple(Of String, Double)(prof.Name, -99999))
                                End If
                            End Using
                        End Using
                    End If
                End If
            End Using
        Next
        Return outtuple
    End Function
    ''' <summary>
    ''' Get the label's texts even from nested blocks
    ''' </summary>
    ''' <param name="lbl"></param>
    ''' <returns>A single line of string</returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetTextValues(lbl As Label) As String
        Dim strings As New List(Of String)
        ' Text is collected in explode order, including DBText from nested blocks and MText.
        For Each sol As Autodesk.AutoCAD.DatabaseServices.Entity In FullExplode(lbl)
            If TypeOf sol Is DBText Then
                Dim dbt As DBText = DirectCast(sol, DBText)
                strings.Add(dbt.TextString)
            End If
            sol.Dispose()
        Next
        ' Empty string when the label has no text; otherwise pieces are joined with single spaces.
        If strings.Any Then
            Return String.Join(" ", strings)
        Else
            Return ""
        End If

    End Function

End Module
''' <summary>
''' This class holds label information
''' </summary>
Public Class TextComponentInformation
    Property Name As String
    Property LabelStyleContent As String
    ''' <summary>
    ''' Set only when IsOverride is True.
    ''' </summary>
    Property LabelOverrideContent As String
    ''' <summary>
    ''' Text as rendered, read from the exploded label.
    ''' </summary>
    Property LabelContent As String
    ''' <summary>
    ''' Chooses whether the restore step writes LabelOverrideContent back or resets the component.
    ''' </summary>
    Property IsOverride As Boolean
End Class
