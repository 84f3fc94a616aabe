' Exposes frmInput to AutoLISP as net_frmInput: arguments go in through qGL_Data, the modal dialog
' runs, and qGL_RetVal is read before Dispose so the form still holds its result.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors

Partial Public Class CivilEssentialsEntryPoint

    <LispFunction("net_frmInput")>
    Public Function CE_frmInput(args As ResultBuffer) As Object
        Dim frm As New frmInput
        Dim ret_buff As New ResultBuffer
        frm.qGL_Data = args.AsArray
        Application.ShowModalDialog(frm)
        ret_buff = frm.qGL_RetVal
        If frm IsNot Nothing Then
            frm.Dispose()
        End If
        frm = Nothing
        Return ret_buff
    End Function
End Class
