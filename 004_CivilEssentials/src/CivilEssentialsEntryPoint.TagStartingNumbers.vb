' Two LISP functions for the drawing's tag creation settings. One writes the starting numbers for
' line and curve tags. The other reads both back as a list of reals, with the line number first.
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

''' <summary>
''' Entry points that only part 004 has, taken out of its CivilEssentialsEntrypoints.vb (whose other members are repeats of 002's pieces).
''' </summary>
Partial Public Class CivilEssentialsEntryPoint

    ''' <summary>
    ''' Expects (line-number curve-number); returns nil on success and a text value only when fewer
    ''' than two numbers are given.
    ''' </summary>
    <LispFunction("ce_UpdateTagSettingsLineAndCurveStartingNumbers")>
    Public Function ce_UpdateTagSettingsLineAndCurveStartingNumbers(args As ResultBuffer) As TypedValue

        Dim civdoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
        Dim cived As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim oVarList As List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue) = args.AsArray.ToList

        If oVarList.Count < 2 Then
            ' Type code 1 is the DXF text code, which carries the message back as a string.
            Return New TypedValue(1, "Both line and curve numbers need to be provided.")
        End If

        ' CType to Integer rounds a real to the nearest whole number, with halves going to even:
        ' 10.5 becomes 10 and 11.5 becomes 12.
        Dim LineNumber As Integer = CType(oVarList(0).Value, Integer)
        Dim CurveNumber As Integer = CType(oVarList(1).Value, Integer)

        Using tran As Transaction = db.TransactionManager.StartTransaction

            ' Curves are set before lines, though the argument order is line then curve.
            civdoc.Settings.TagSettings.Creation.CurvesStartingNumber = CurveNumber

            civdoc.Settings.TagSettings.Creation.LinesStartingNumber = LineNumber

            tran.Commit()

        End Using

        Return Nothing

    End Function

    ''' <summary>
    ''' Arguments are ignored; with lines starting at 100 and curves at 200, the result is (100.0
    ''' 200.0).
    ''' </summary>
    <LispFunction("ce_GetTagSettingsLineAndCurveStartingNumbers")>
    Public Function ce_GetTagSettingsLineAndCurveStartingNumbers(args As ResultBuffer) As ResultBuffer

        Dim civdoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
        Dim finalresults As ResultBuffer = New ResultBuffer
        ' ListBegin and ListEnd wrap the two values into one LISP list.
        finalresults.Add(New TypedValue(LispDataType.ListBegin))
        finalresults.Add(New TypedValue(LispDataType.Double, civdoc.Settings.TagSettings.Creation.LinesStartingNumber))
        finalresults.Add(New TypedValue(LispDataType.Double, civdoc.Settings.TagSettings.Creation.CurvesStartingNumber))
        finalresults.Add(New TypedValue(LispDataType.ListEnd))

        Return finalresults

    End Function

End Class
