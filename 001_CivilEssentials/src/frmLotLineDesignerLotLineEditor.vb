' Backs a form that lists lot-line templates and reads lot settings from an AutoCAD ResultBuffer.
' On load it fills the template list box with sorted names from a new LotLineDesigner, and
' LoadDatagridview pulls named groups from the buffer through ceResultBuffer.GetGroup.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Gis.Map
Imports Autodesk.Gis.Map.Constants

Imports aReportingExcel = Microsoft.Office.Interop.Excel

Public Class frmLotLineDesignerLotLineEditor

    Private oLotLineDesigner As LotLineDesigner

    Private Sub frmLotLineDesignerLotLineEditor_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        oLotLineDesigner = New LotLineDesigner

        'Templates
        Dim mmbrTemplateColl As ArrayList = oLotLineDesigner.ListOfTemplates
        ' Sorted in place before copying, so the list box shows names in order.
        mmbrTemplateColl.Sort()
        ' Cleared first so a repeated load adds no duplicate names.
        Me.lstTemplates.Items.Clear()
        For i As Integer = 0 To mmbrTemplateColl.Count - 1
            Me.lstTemplates.Items.Add(mmbrTemplateColl(i))
        Next

    End Sub

    Public Sub LoadDatagridview(ByVal args As ResultBuffer)
        Dim mmbResBuff As ResultBuffer

        ' Stays 0 when the lotfrontos group is absent; only the group's first value is read.
        Dim BackOfLotOSFromCL As Double
        mmbResBuff = ceResultBuffer.GetGroup(args, "lotfrontos")
        If mmbResBuff IsNot Nothing Then
            BackOfLotOSFromCL = CDbl(mmbResBuff.AsArray()(0).Value)
        End If

        Dim BackOfLotElevation As Double
        mmbResBuff = ceResultBuffer.GetGroup(args, "lotfrontelev")
        If mmbResBuff IsNot Nothing Then
            BackOfLotElevation = CDbl(mmbResBuff.AsArray()(0).Value)
        End If

        ' Stays Nothing when no applytemplate group is present.
        Dim TemplateFileName As String
        mmbResBuff = ceResultBuffer.GetGroup(args, "applytemplate")
        If mmbResBuff IsNot Nothing Then
            TemplateFileName = CStr(mmbResBuff.AsArray()(0).Value)
        End If

        Dim lotpoints As ResultBuffer = ceResultBuffer.GetGroup(args, "lotpoints")

    End Sub

    Public Sub MoveResultBuffertoDatagridView(ByVal args As ResultBuffer)

    End Sub

End Class
