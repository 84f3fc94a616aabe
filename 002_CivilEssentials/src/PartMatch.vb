' Copies the part family, size and style of a Civil 3D pipe network part onto other selected parts
' of the same kind. PipeRunCommand prompts for a source and routes it by DXF class name to
' MatchPipes or MatchStructures. Each helper prompts for targets and opens one transaction. It
' finds the first parts-list family whose id equals the source's family, then the first size in
' that family whose dimensions approximately equal the source's scaled inner dimensions, and swaps
' each target to that family and size. An exception that escapes the transaction block discards
' every swap, while a failure on one target is only reported.
Imports System.IO.Ports
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports OSGeo.MapGuide
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Public Class PartMatch

    ''' <summary>
    ''' Entry point that returns a status string for the caller to show instead of throwing.
    ''' </summary>
    Public Shared Function PipeRunCommand() As String

        Dim adoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim Ed As Editor = adoc.Editor
        Try

            'get source pipe or structure
            Dim PipeSourceObjId As ObjectId = Ed.GetPipeOrStructure(Environment.NewLine & "Select source pipe or structure: ")
            ' A null id means the prompt produced no selection, so nothing further is asked.
            If PipeSourceObjId.IsNull() Then
                Return "Source pipe not selected"
            End If

            ' Any class other than aecc_pipe, including any non-structure object the prompt
            ' returned, goes to the structure path.
            If PipeSourceObjId.ObjectClass.DxfName.ToLower = "aecc_pipe" Then
                Return MatchPipes(PipeSourceObjId)
            Else
                Return MatchStructures(PipeSourceObjId)
            End If

        Catch ex As System.Exception
            Return "Error: " & ex.Message
        End Try
        Return "Success"
    End Function
    Private Shared Function MatchPipes(ByVal pipeSourceObjId As ObjectId) As String
        Dim adoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim Ed As Editor = adoc.Editor

        Try
            'get pipes to match
            Dim pipesToMatch As List(Of ObjectId) = Ed.GetPipes(Environment.NewLine & "Select pipes to match: ")
            ' An empty selection returns before any transaction is started.
            If Not pipesToMatch.Any() Then
                Return "Destination pipes not selected"
            End If

            ' The source is read and the targets are written inside this one transaction, so
            ' nothing persists until Commit.
            Using tr As Transaction = adoc.TransactionManager.StartTransaction()

                Dim currDoc As CivilDocument = CivilApplication.ActiveDocument
                Dim PartList As List(Of PartsListItem) = currDoc.GetPartsLists()

                'get info for source pipe
                Dim sourcePipe As Pipe = TryCast(pipeSourceObjId.GetObject(OpenMode.ForRead), Pipe)
                Dim sourcePipeCom As Autodesk.AECC.Interop.Pipe.AeccPipe = sourcePipe.AcadObject
                ' The COM part family is converted to a database object so it can be compared with
                ' the ObjId of the parts-list family items below.
                Dim sourcePipeFamilyId As Object = DBObject.FromAcadObject(sourcePipeCom.PartFamily)

                'get first matching part family
                Dim pfid As PartFamilyItem = (From l As PartsListItem In PartList, f As PartFamilyItem In l.PipeList
                                          Where f.ObjId = sourcePipeFamilyId
                                          Select f).First
                ' Size data is requested for the matched family before its Sizes collection is
                ' queried.
                currDoc.GetPipePartSizes(pfid.ObjId, pfid)
                ' In a metric drawing the pipe's dimensions are multiplied by 1000 before
                ' comparison, so an inner diameter of 0.3 is matched against a catalog size of
                ' 300. In the query below, VB's And binds tighter than Or: round sizes match on
                ' inner diameter alone, and non-round sizes must match both height and inner
                ' width. First throws if no size matches, and the outer Catch then returns that
                ' message with nothing committed.
                Dim sourcePipeScale As Integer = If(currDoc.IsMetricDrawing(), 1000, 1)

                'match size for first family
                Dim sourcePipeSize As PartSizeItem =
                    (From s As PartSizeItem In pfid.Sizes
                     Where s.IsRoundPipeOrStructure = True And s.InnerDia.ApproximatelyEquals(sourcePipe.InnerDiameterOrWidth * sourcePipeScale) Or
                    s.IsRoundPipeOrStructure = False And s.Height.ApproximatelyEquals(sourcePipe.InnerHeight * sourcePipeScale) And s.InnerWidth.ApproximatelyEquals(sourcePipe.InnerDiameterOrWidth * sourcePipeScale)
                     Select s).First


                ' Every target gets the same family, size and style, whatever family it used
                ' before.
                For Each pipeObjId As ObjectId In pipesToMatch
                    Dim targetPipe As Pipe = TryCast(pipeObjId.GetObject(OpenMode.ForWrite), Pipe)

                    ' A failure here is caught per pipe, so the remaining pipes are still
                    ' processed and the successful swaps are committed.
                    Try
                        'change size
                        targetPipe.SwapPartFamilyAndSize(sourcePipeSize.FamilyObjId, sourcePipeSize.ObjId)

                        'change style
                        targetPipe.StyleId = sourcePipe.StyleId

                    Catch ex As System.Exception
                        Ed.WriteMessage("Unable to swap pipe: " & targetPipe.Name)
                    End Try

                Next

                ' Without Commit, disposing the transaction at End Using would roll back all
                ' swaps.
                tr.Commit()
            End Using

        Catch ex As System.Exception
            Return "Error: " & ex.Message
        End Try
        Return "Success"
    End Function
    ''' <summary>
    ''' Follows the same steps as MatchPipes, but the size comparison depends on the structure's
    ''' bounding shape.
    ''' </summary>
    Private Shared Function MatchStructures(ByVal StructureSourceObjId As ObjectId) As String
        Dim adoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim Ed As Editor = adoc.Editor

        Try
            'get target structure
            Dim structuresToMatch As List(Of ObjectId) = Ed.GetStructures(Environment.NewLine & "Select structures to match: ")
            ' An empty selection returns before any transaction is started.
            If Not structuresToMatch.Any() Then
                Return "Destination structures not selected"
            End If

            Using tr As Transaction = adoc.TransactionManager.StartTransaction()

                Dim currDoc As CivilDocument = CivilApplication.ActiveDocument
                Dim PartList As List(Of PartsListItem) = currDoc.GetPartsLists()

                'get info for source structure
                Dim sourceStructure As [Structure] = TryCast(StructureSourceObjId.GetObject(OpenMode.ForRead), [Structure])
                Dim sourceStructureCom As Autodesk.AECC.Interop.Pipe.AeccStructure = sourceStructure.AcadObject
                Dim sourceStructureFamilyId As Object = DBObject.FromAcadObject(sourceStructureCom.PartFamily)

                'get first matching part family
                Dim sfid As PartFamilyItem = (From l As PartsListItem In PartList, f As PartFamilyItem In l.StructureList
                                          Where f.ObjId = sourceStructureFamilyId
                                          Select f).First
                ' The factor of 1000 applies to metric drawings, as in MatchPipes.
                Dim sourceStructureScale As Integer = If(currDoc.IsMetricDrawing(), 1000, 1)
                currDoc.GetStructurePartSizes(sfid.ObjId, sfid)

                Dim sourceStructureSize As PartSizeItem = Nothing
                'match size for first family
                Select Case sourceStructure.BoundingShape
                    ' Box structures match on inner length and inner width together.
                    Case BoundingShapeType.Box
                        sourceStructureSize =
                            (From s As PartSizeItem In sfid.Sizes
                             Where s.InnerLength.ApproximatelyEquals(sourceStructure.InnerLength * sourceStructureScale) And
                        s.InnerWidth.ApproximatelyEquals(sourceStructure.InnerDiameterOrWidth * sourceStructureScale)
                             Select s).First
                    ' Cylindrical structures match on inner diameter only. In both cases First
                    ' throws if the family has no matching size.
                    Case BoundingShapeType.Cylinder
                        sourceStructureSize =
                            (From s As PartSizeItem In sfid.Sizes
                             Where s.InnerDia.ApproximatelyEquals(sourceStructure.InnerDiameterOrWidth * sourceStructureScale)
                             Select s).First
                    ' Returning here leaves the Using block without Commit, so no target is
                    ' changed.
                    Case BoundingShapeType.Sphere
                        Ed.WriteMessage(Environment.NewLine & "Sphere shape not supported!")
                        Return "Error"
                    Case BoundingShapeType.Undefined
                        Ed.WriteMessage(Environment.NewLine & "Undefined shape not supported!")
                        Return "Error"
                End Select
                'swap the part family and size for all selected parts
                For Each structureObjId As ObjectId In structuresToMatch
                    Dim targetStructure As [Structure] = TryCast(structureObjId.GetObject(OpenMode.ForWrite), [Structure])

                    ' A failed swap is reported and skipped, so the other structures keep their
                    ' changes.
                    Try
                        'change size
                        targetStructure.SwapPartFamilyAndSize(sourceStructureSize.FamilyObjId, sourceStructureSize.ObjId)

                        'change style
                        targetStructure.StyleId = sourceStructure.StyleId

                    Catch ex As System.Exception
                        Ed.WriteMessage("Unable to swap structure: " & targetStructure.Name)
                    End Try
                Next

                ' All successful swaps are saved only here.
                tr.Commit()
            End Using

        Catch ex As System.Exception
            ' This catches a missing family or size match, as well as any error from the prompts
            ' or the transaction.
            Return "Error: " & ex.Message
        End Try
        Return "Success"
    End Function
End Class
