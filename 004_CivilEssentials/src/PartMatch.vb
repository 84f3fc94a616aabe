' Lets the user pick a source pipe or structure, then copies its part family, size and style onto
' a second selection of the same kind. PipeRunCommand reads the source, branches on its DXF class
' name, and hands off to MatchPipes or MatchStructures. Each of these prompts for targets, finds
' the source's family in the drawing's parts lists, and picks a size whose inner dimensions match
' the source. It then swaps every target inside one transaction. Outcomes come back as returned
' status strings rather than exceptions, and text comparison mode makes string equality here
' case-insensitive.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports System.Runtime.CompilerServices

Public Class PartMatch

    ''' <summary>
    ''' Entry point that returns a status message; any exception from selection or matching becomes
    ''' an "Error: " string.
    ''' </summary>
    Public Shared Function PipeRunCommand() As String

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        Try
            Dim sourceId As ObjectId = ed.GetPipeOrStructure(String.Concat(
                                Environment.NewLine,
                                "Select source pipe or structure: "))

            ' A null id means nothing was picked, so no target prompt is shown.
            If sourceId.IsNull Then
                Return "Source pipe not selected"

            Else
                ' Only the pipe DXF class takes the pipe path; every other selected class is
                ' handled as a structure.
                If sourceId.ObjectClass.DxfName.ToLower = "aecc_pipe" Then
                    Return MatchPipes(sourceId)
                Else
                    Return MatchStructures(sourceId)
                End If

            End If

        Catch ex As Exception
            Return "Error: " & ex.Message

        End Try

        Return "Success"

    End Function


    ''' <summary>
    ''' Returns "Success" after committing, a status string when no targets are chosen, or "Error: "
    ''' with the exception message, for example when First finds no matching family or size.
    ''' </summary>
    Private Shared Function MatchPipes(pipeSourceObjId As ObjectId) As String

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        Try
            Dim PipeIds As List(Of ObjectId) = ed.GetPipes(String.Concat(
                        Environment.NewLine,
                        "Select pipes to match: "))

            If Not PipeIds.Any() Then
                Return "Destination pipes not selected"
            End If

            ' Objects fetched by GetObject below are opened under this transaction, so nothing is
            ' written unless Commit is reached.
            Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = doc.TransactionManager.StartTransaction

                Dim cdoc As CivilDocument = CivilApplication.ActiveDocument
                Dim partsLists As List(Of PartsListItem) = cdoc.GetPartsLists()

                ' The source family is reached through the COM pipe object and converted back to a
                ' database id so it can be compared with parts-list family ids.
                Dim copyPipe = TryCast(pipeSourceObjId.GetObject(OpenMode.ForRead), Pipe)
                Dim concCopyPipe As Autodesk.AECC.Interop.Pipe.AeccPipe = copyPipe.AcadObject
                Dim copyPartFamilyItem As Object = DBObject.FromAcadObject(concCopyPipe.PartFamily)

                ' Pairs every parts list with each of its pipe families and keeps those whose id
                ' equals the source family. The list half of each pair is dropped, so if several
                ' lists hold the family, First takes the one from the earliest list.
                Dim partslistpipes As IEnumerable(Of PartFamilyItem) = partsLists.
                        SelectMany(Function(l) l.PipeList,
                                   Function(l, f)
                                       Return New With {l, f}
                                   End Function).
                        Where(Function(a) a.f.ObjId = CType(copyPartFamilyItem, ObjectId)).
                        Select(Function(a) a.f)

                'MVP: Assumes there is at least one pipe in the part list
                Dim pfItem As PartFamilyItem = partslistpipes.First
                ' Called with the chosen family before its Sizes are filtered below.
                cdoc.GetPipePartSizes(pfItem.ObjId, pfItem)

                'MVP: Assume destination drawing uses same units as selected pipe. User responsibility.
                Dim multiplier As Integer
                ' In a metric drawing, source dimensions are scaled by 1000 before comparison, so
                ' an inner diameter of 0.3 is compared against a size InnerDia of 300. Otherwise
                ' values are compared as they are.
                If cdoc.IsMetricDrawing Then multiplier = 1000 Else multiplier = 1
                ' Round sizes match on inner diameter only. Other shapes need both height and
                ' inner width to match, within the tolerance of ApproximatelyEquals.
                Dim partslistsize As IEnumerable(Of PartSizeItem) = pfItem.Sizes.
                        Where(Function(s) (s.IsRoundPipeOrStructure And s.InnerDia.ApproximatelyEquals(copyPipe.InnerDiameterOrWidth * multiplier)) Or
                             (Not s.IsRoundPipeOrStructure And s.Height.ApproximatelyEquals(copyPipe.InnerHeight * multiplier) And s.InnerWidth.ApproximatelyEquals(copyPipe.InnerDiameterOrWidth * multiplier))
                        ).
                        Select(Function(s) s)

                'MVP: Next line - assume there are no duplicate sizes
                Dim pipeSizeItem As PartSizeItem = partslistsize.First

                ' Targets are opened for write one at a time. A failed swap on one pipe is
                ' reported and the loop continues, so the other pipes are still changed.
                For Each pipeId In PipeIds
                    Dim p = TryCast(pipeId.GetObject(OpenMode.ForWrite), Pipe)

                    Try
                        ' The family and size are swapped first, then the source style is copied;
                        ' if the swap throws, the style is left unchanged.
                        p.SwapPartFamilyAndSize(pipeSizeItem.FamilyObjId, pipeSizeItem.ObjId)
                        p.StyleId = copyPipe.StyleId

                    Catch ex As Exception
                        ed.WriteMessage("Unable to swap pipe: " & p.Name)

                    End Try
                Next

                ' Commit runs once after the loop, so all successful swaps are saved together.
                tr.Commit()
            End Using

        Catch ex As Exception
            Return "Error: " & ex.Message

        End Try

        Return "Success"
    End Function


    ''' <summary>
    ''' Follows the same steps as MatchPipes for structures, but chooses the size rule from the
    ''' source's bounding shape.
    ''' </summary>
    Private Shared Function MatchStructures(StructureSourceObjId As ObjectId) As String

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        Try
            Dim StructureIds As List(Of ObjectId) = ed.GetStructures(String.Concat(
                        Environment.NewLine,
                        "Select structures to match: "))

            If Not StructureIds.Any() Then
                Return "Destination structures not selected"
            End If

            Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = doc.TransactionManager.StartTransaction

                Dim cdoc As CivilDocument = CivilApplication.ActiveDocument
                Dim partsLists As List(Of PartsListItem) = cdoc.GetPartsLists()

                Dim copyStructure = TryCast(StructureSourceObjId.GetObject(OpenMode.ForRead), [Structure])
                Dim concCopyStructure As Autodesk.AECC.Interop.Pipe.AeccStructure = copyStructure.AcadObject
                Dim copyPartFamilyItem As Object = DBObject.FromAcadObject(concCopyStructure.PartFamily)

                ' Same family lookup as for pipes, using each list's structure families instead.
                Dim partslistsstructures As IEnumerable(Of PartFamilyItem) = partsLists.
                        SelectMany(Function(l) l.StructureList,
                                   Function(l, f)
                                       Return New With {l, f}
                                   End Function).
                        Where(Function(a) a.f.ObjId = CType(copyPartFamilyItem, ObjectId)).
                        Select(Function(a) a.f)

                'MVP: Assumes there is at least one structure in the part list
                Dim pfItem As PartFamilyItem = partslistsstructures.First

                'MVP: Assume destination drawing uses same units as selected pipe. User responsibility.
                Dim multiplier As Integer
                If cdoc.IsMetricDrawing Then multiplier = 1000 Else multiplier = 1
                cdoc.GetStructurePartSizes(pfItem.ObjId, pfItem)

                Dim pipeSizeItem As PartSizeItem = Nothing

                ' The size rule depends on the source's bounding shape, and unsupported shapes
                ' exit before any target is opened.
                Select Case copyStructure.BoundingShape

                    ' Box structures need both inner length and inner width to match, each scaled
                    ' by the multiplier.
                    Case BoundingShapeType.Box
                        Dim partslistsize As IEnumerable(Of PartSizeItem) = pfItem.Sizes.
                            Where(Function(s) s.InnerLength.ApproximatelyEquals(copyStructure.InnerLength * multiplier) _
                                    And s.InnerWidth.ApproximatelyEquals(copyStructure.InnerDiameterOrWidth * multiplier)).
                            Select(Function(s) s)

                        'MVP: Next line - assume there are no duplicate sizes
                        pipeSizeItem = partslistsize.First

                    ' Cylinders match on inner diameter alone.
                    Case BoundingShapeType.Cylinder
                        Dim partslistsize As IEnumerable(Of PartSizeItem) = pfItem.Sizes.
                            Where(Function(s) s.InnerDia.ApproximatelyEquals(copyStructure.InnerDiameterOrWidth * multiplier)).
                            Select(Function(s) s)

                        'MVP: Next line - assume there are no duplicate sizes
                        pipeSizeItem = partslistsize.First

                    ' Returning here disposes the transaction without Commit, so no structure is
                    ' changed.
                    Case BoundingShapeType.Sphere
                        ed.WriteMessage(Environment.NewLine & "Sphere shape not supported!")
                        Return "Error"

                    Case BoundingShapeType.Undefined
                        ed.WriteMessage(Environment.NewLine & "Undefined shape not supported!")
                        Return "Error"

                End Select

                ' As with pipes, one failed swap is reported and the remaining structures still
                ' proceed.
                For Each structureId In StructureIds
                    Dim s = TryCast(structureId.GetObject(OpenMode.ForWrite), [Structure])

                    Try
                        s.SwapPartFamilyAndSize(pipeSizeItem.FamilyObjId, pipeSizeItem.ObjId)
                        s.StyleId = copyStructure.StyleId

                    Catch ex As Exception
                        ed.WriteMessage("Unable to swap structure: " & s.Name)

                    End Try
                Next

                ' Saves every structure whose swap succeeded in a single commit.
                tr.Commit()
            End Using

        Catch ex As Exception
            Return "Error: " & ex.Message

        End Try

        Return "Success"
    End Function

End Class
