' Exposes frm2D3D to AutoLISP as net_frm2D3D: the Lisp arguments go in through qGL_Data, the modal
' dialog blocks until closed, and qGL_RetVal is returned; an exception is shown in a message box
' and yields an empty ResultBuffer.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Partial Public Class CivilEssentialsEntryPoint

    <LispFunction("net_frm2D3D")> _
    Public Function CE_frm2D3D(ByVal args As ResultBuffer) As Object

        Dim frm As New frm2D3D
        Dim ret_buff As New ResultBuffer

        frm.qGL_Data = args.AsArray

        Try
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
