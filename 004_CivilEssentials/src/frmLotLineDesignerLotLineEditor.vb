' Fills an alphabetically sorted template list when the form loads, and unpacks named groups from
' a ResultBuffer into lot-front offset, lot-front elevation and template values.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry


Public Class frmLotLineDesignerLotLineEditor
    ''' <summary>
    ''' Created afresh in the Load handler, so it is Nothing until the form has loaded.
    ''' </summary>
    Dim oLotLineDesigner As LotLineDesigner

    Private Sub frmLotLineDesignerLotLineEditor_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        'Populate the list of templates.
        oLotLineDesigner = New LotLineDesigner
        Dim oList As ArrayList = oLotLineDesigner.ListOfTemplates
        ' ArrayList.Sort uses the default comparer, so every template entry must be comparable
        ' with the others or the sort throws.
        oList.Sort()

        lstTemplates.Items.Clear()
        For i = 0 To oList.Count - 1
            lstTemplates.Items.Add(oList.Item(i))
        Next

    End Sub

    Sub LoadDatagridview(ByVal args As ResultBuffer)
        'Unpack information from the resultbuffer into variables: 
        Dim rb As ResultBuffer
        Dim lotfrontos, lotfrontelev As Double
        Dim strTemplate As String

        ' When a lookup gives Nothing, the variable keeps its default (0 for the Doubles);
        ' otherwise only the first value in the group is read.
        rb = ceResultBuffer.GetGroup(args, "lotfrontos")
        If rb IsNot Nothing Then
            lotfrontos = rb.AsArray()(0).Value
        End If
        rb = ceResultBuffer.GetGroup(args, "lotfrontelev")
        If rb IsNot Nothing Then
            lotfrontelev = rb.AsArray()(0).Value
        End If
        rb = ceResultBuffer.GetGroup(args, "applytemplate")
        If rb IsNot Nothing Then
            strTemplate = rb.AsArray()(0).Value
        End If
        rb = ceResultBuffer.GetGroup(args, "lotpoints")

    End Sub

    Sub MoveResultBuffertoDatagridView(ByVal args As ResultBuffer)
    End Sub
End Class
