' When the form loads, it fills the template list box with the sorted template names from a new
' LotLineDesigner. It also looks up the keyed groups "lotfrontos", "lotfrontelev", "applytemplate"
' and "lotpoints" in a ResultBuffer.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Public Class frmLotLineDesignerLotLineEditor


    ''' <summary>
    ''' Created on Load and kept for the life of the form.
    ''' </summary>
    Dim oLotLineDesigner As LotLineDesigner
    Private Sub frmLotLineDesignerLotLineEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        oLotLineDesigner = New LotLineDesigner
        Dim aryTemplates As ArrayList = oLotLineDesigner.ListOfTemplates
        ' Sorts the ArrayList in place by its default comparison before the items are copied into
        ' the list box.
        aryTemplates.Sort()
        ' Clearing first means the list shows only this template set.
        lstTemplates.Items.Clear()

        Dim x As Integer
        For x = 0 To aryTemplates.Count - 1
            lstTemplates.Items.Add(aryTemplates(x))
        Next


    End Sub


    Sub LoadDatagridview(ByVal args As ResultBuffer)

        ' A Nothing result means the key is absent and that value is skipped; otherwise only the
        ' first element's Value is read.
        Dim lotFrontOS As ResultBuffer = ceResultBuffer.GetGroup(args, "lotfrontos")
        If lotFrontOS Is Nothing = False Then
            Dim FrontOS As Double = lotFrontOS.AsArray(0).Value
        End If

        Dim lotfrontelev As ResultBuffer = ceResultBuffer.GetGroup(args, "lotfrontelev")
        If lotfrontelev Is Nothing = False Then
            Dim lotfrontelevation As Double = lotfrontelev.AsArray(0).Value
        End If

        Dim rbApplyTemplate As ResultBuffer = ceResultBuffer.GetGroup(args, "applytemplate")
        If rbApplyTemplate Is Nothing = False Then
            Dim applytemplate As String = rbApplyTemplate.AsArray(0).Value
        End If

        Dim newlotlines As ResultBuffer = ceResultBuffer.GetGroup(args, "lotpoints")
        If newlotlines Is Nothing = False Then

        End If
    End Sub
    Sub MoveResultBuffertoDatagridView(ByVal args As ResultBuffer)

    End Sub
End Class
