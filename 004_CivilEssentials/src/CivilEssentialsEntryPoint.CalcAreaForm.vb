' Exposes the area-calculation dialog to AutoLISP as net_frmCalcArea. The Lisp arguments are
' handed to the form before it is shown; after the modal dialog closes, its qGL_RetVal is
' returned, or an empty ResultBuffer if showing it throws.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Class CivilEssentialsEntryPoint

    <LispFunction("net_frmCalcArea")>
    Public Function CE_frmCalcArea(ByVal args As ResultBuffer) As Object

        Dim frm As New frmCalcArea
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
