' Exposes frmZfromCL to AutoLISP as net_frmZfromCL: the form is shown modally, and its qGL_RetVal
' is read before disposal and returned to Lisp.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Partial Public Class CivilEssentialsEntryPoint

    <LispFunction("net_frmZfromCL")> _
    Public Function CE_frmZfromCL(ByVal args As ResultBuffer) As Object

        Dim frm As New frmZfromCL
        Dim ret_buff As New ResultBuffer

        Call Application.ShowModalDialog(frm)

        ret_buff = frm.qGL_RetVal

        If frm IsNot Nothing Then
            frm.Dispose()
        End If
        frm = Nothing

        Return ret_buff

    End Function
End Class
