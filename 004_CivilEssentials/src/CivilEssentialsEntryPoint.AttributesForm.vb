' Exposes the attributes dialog to AutoLISP as net_frmAtt: the Lisp arguments reach the form as a
' TypedValue array, the modal dialog blocks until closed, and its qGL_RetVal becomes the Lisp
' result, or an empty buffer if anything throws.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil

Partial Public Class CivilEssentialsEntryPoint

    <LispFunction("net_frmAtt")>
    Public Function CE_frmAtt(ByVal args As ResultBuffer) As Object

        Dim frm As New frmAtt
        Dim ret_buff As New ResultBuffer

        Try
            frm.qGL_Data = args.AsArray

            Call Application.ShowModalDialog(frm)

            ret_buff = frm.qGL_RetVal
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            If frm IsNot Nothing Then
                frm.Dispose()
            End If
            frm = Nothing
        End Try

        Return ret_buff

    End Function
End Class
