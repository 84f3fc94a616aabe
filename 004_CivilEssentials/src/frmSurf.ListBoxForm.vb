Option Compare Text
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Public Class frmSurf

    Public qGL_RetVal As New ResultBuffer
    Public SurfObjId As ObjectId

    Private Sub frmSurf_Load(sender As Object, e As EventArgs) _
    Handles MyBase.Load
        ' Reset to LISP nil on every load, so closing without a result gives the scripting layer
        ' nil rather than a value left from an earlier showing.
        qGL_RetVal = New ResultBuffer(New TypedValue(LispDataType.Nil))
        Dim TheNames As New List(Of String)             'Create a collection of the surface names, then sort it, and add that to the list box on the dialog.
        For Each TheSurface As Autodesk.AECC.Interop.Land.AeccSurface In ceApp.AeccCOMApp.ActiveDocument.Database.Surfaces
            TheNames.Add(TheSurface.Name)
        Next
        If TheNames.Count > 0 Then
            TheNames.Sort()
            For Each item In TheNames
                lstSurf.Items.Add(item)
            Next
            ' This is only done when names exist, because setting index 0 on an empty list box
            ' throws.
            lstSurf.SelectedIndex = 0                      'Set up the first item in the list as selected.
        End If
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) _
    Handles cmdHelp.Click
        MsgBox("Under Construction.")
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) _
    Handles cmdOK.Click
        Dim retstr = ""
        ' With no surfaces nothing is selected, and SurfObjId keeps whatever it held before.
        If lstSurf.SelectedIndex >= 0 Then
            retstr = lstSurf.SelectedItem.ToString
            Dim SelSurf As Autodesk.AECC.Interop.Land.AeccSurface
            SelSurf = qM_PickAndConvert.solleRen_GetSurfaceByName(lstSurf.SelectedItem.ToString)
            SurfObjId = DBObject.FromAcadObject(SelSurf)               'Get the ObjectID of the selected Surface
        End If
        If retstr <> "" Then
            qGL_RetVal = New ResultBuffer(New TypedValue(LispDataType.Text, retstr))
        End If
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) _
    Handles cmdCancel.Click
        Me.Close()
    End Sub
End Class
