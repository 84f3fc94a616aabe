' Exposes frmOpt to AutoLISP as net_frmOpt. The form is loaded with the Lisp arguments and shown
' modally, and its qGL_RetVal is read before disposal and passed back as the result.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Partial Public Class CivilEssentialsEntryPoint

    <LispFunction("net_frmOpt")> _
    Public Function CE_frmOpt(ByVal args As ResultBuffer) As Object

        Dim frm As New frmOpt
        Dim ret_buff As New ResultBuffer

        frm.qGL_Data = args.AsArray

        Call Application.ShowModalDialog(frm)

        ret_buff = frm.qGL_RetVal

        If frm IsNot Nothing Then
            frm.Dispose()
        End If
        frm = Nothing

        Return ret_buff

    End Function
End Class
