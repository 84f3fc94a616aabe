' Gathers settings for an as-built run from a dialog and returns them through qGL_RetVal. On load,
' the form lists the active Civil 3D document's surfaces and point groups. It also shows the file
' path passed in as the first entry of qGL_Data, so the caller must fill that array before showing
' the form. OK packs the choices into a new ResultBuffer of named entries, while Cancel sets
' qGL_RetVal to Nothing so the caller can tell the two outcomes apart.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports System.IO
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Public Class frmAsbuilt3d
    Public qGL_RetVal As New ResultBuffer
    Public qGL_Data() As TypedValue

    Private Sub frmVolGridTic3d_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim aecsurface As Autodesk.AECC.Interop.Land.AeccSurfaces = ceApp.AeccCOMApp.ActiveDocument.Database.Surfaces
        Dim idArray(aecsurface.Count - 1) As Object
        Dim i As Integer
        For i = 0 To aecsurface.Count - 1
            cboFirstSurface.Items.Add(aecsurface(i).Name)
        Next
        If cboFirstSurface.Items.Count > 0 Then cboFirstSurface.SelectedIndex = 0

        Dim m_AeccDoc As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        For Each aeccPG As Autodesk.AECC.Interop.Land.AeccPointGroup In m_AeccDoc.PointGroups
            cbopointGroup.Items.Add(aeccPG.Name)
        Next
        If cbopointGroup.Items.Count > 0 Then cbopointGroup.SelectedIndex = 0

        ' A Nothing or empty qGL_Data array throws here.
        lblSettingsFile.Text = qGL_Data(0).Value
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' The old buffer is released before it is replaced.
        qGL_RetVal.Dispose()
        qGL_RetVal = ReturnList()
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        qGL_RetVal = Nothing
        Me.Close()
    End Sub

    Private Sub cmdLoad_Click(sender As Object, e As EventArgs) Handles cmdLoad.Click
        Dim tstring As String
        ' DWGPREFIX ends with a folder separator, so a drawing Site.dwg in C:\Jobs\ gives
        ' C:\Jobs\Site-Subsites.ASC.
        tstring = AcApp.GetSystemVariable("DWGPREFIX").ToString & System.IO.Path.GetFileNameWithoutExtension(AcApp.GetSystemVariable("DWGNAME").ToString) & "-Subsites.ASC"
        Dim dialog As New OpenFileDialog
        dialog.InitialDirectory = tstring
        dialog.FileName = tstring
        dialog.Filter = "asc files(asc)|*.asc"
        dialog.FilterIndex = 2
        dialog.RestoreDirectory = True

        If dialog.ShowDialog() = DialogResult.OK Then

            ' The chosen path is kept only in the label, and ReturnList reads it back from there
            ' as "filename".
            lblSettingsFile.Text = dialog.FileName
        End If

        dialog.Dispose()


    End Sub

    ''' <summary>
    ''' Values are stored as named pairs, so the reader finds them by these keys. A combo's text is
    ''' empty if the drawing had no surfaces or point groups.
    ''' </summary>
    Function ReturnList() As ResultBuffer
        ReturnList = New ResultBuffer


        ceResultBuffer.AddBooleanToResult(ReturnList, "chkCreatePregrade", chkCreatePregrade.Checked)
        ceResultBuffer.AddStringToResult(ReturnList, "pointgroup", cbopointGroup.Text)
        ceResultBuffer.AddStringToResult(ReturnList, "surface", cboFirstSurface.Text)
        ceResultBuffer.AddStringToResult(ReturnList, "cutdesc", txtCutDesc.Text)
        ceResultBuffer.AddStringToResult(ReturnList, "filldesc", txtFillDesc.Text)
        ceResultBuffer.AddStringToResult(ReturnList, "filename", lblSettingsFile.Text)

    End Function

    Private Sub cmdHelp_Click_1(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Dim curDwg As Database = ceDatabase.GetCurDwg
        Try
            ' If finding or opening the help file throws, the exception is caught and the form
            ' stays open.
            Dim helpPath As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", curDwg, FindFileHint.Default)
            System.Windows.Forms.Help.ShowHelp(Me.cmdHelp, helpPath, "as-built.htm")

        Catch ex As System.Exception

        End Try
    End Sub
End Class
