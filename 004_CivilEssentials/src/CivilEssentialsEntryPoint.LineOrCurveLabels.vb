Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.Settings

''' <summary>
''' Entry points that only part 004 has, taken out of its CivilEssentialsEntryPoint.LabelsAndReactorTracking.vb (whose other members are repeats of 002's pieces).
''' </summary>
Partial Public Class CivilEssentialsEntryPoint

    ''' <summary>
    ''' LISP command to get label properties for a curve label
    ''' </summary>
    ''' <param name="args">Typedvalue list</param>
    ''' <returns>Result buffer with data of curve label properties</returns>
    <LispFunction("ce_GetLineOrCurveLabelProperties")>
    Public Function ce_GetLineOrCurveLabelProperties(args As ResultBuffer) As ResultBuffer
        Dim civDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim acEd As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim acCurDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim returnBuffer As New ResultBuffer
        Dim argsTyped = args.AsArray.ToList

        If argsTyped.Count < 1 Then
            returnBuffer.Add(New TypedValue(DxfCode.Text, "At least one object needs to be passed."))
            Return returnBuffer
        End If

        ' This conversion sits outside the Try, so a first argument that is not an entity name is
        ' not turned into error text here.
        Dim acObjId As ObjectId = argsTyped.Item(0).Value
        Try
            Using trans As Transaction = acCurDb.TransactionManager.StartTransaction
                Dim glLabel As GeneralSegmentLabel = TryCast(acObjId.GetObject(OpenMode.ForRead), GeneralSegmentLabel)
                ' If the object is not a GeneralSegmentLabel, TryCast yields Nothing, this call
                ' throws, and the Catch returns the message as text instead of the type.
                returnBuffer.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, glLabel.GetGeneralSegmentLabelType()))

                trans.Commit()
            End Using
        Catch ex As System.Exception
            returnBuffer.Add(New TypedValue(DxfCode.Text, $"Error: {ex.Message}"))

        End Try

        Return returnBuffer

    End Function

End Class
