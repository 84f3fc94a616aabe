' Dialog that gathers settings for an as-built 3D comparison. On load it fills the surface and
' point group lists from the active Civil 3D document. It also shows a file path taken from
' qGL_Data, so the caller must set qGL_Data before the form loads. The user may pick a different
' .asc file. OK packs all choices into qGL_RetVal through ReturnList, while Cancel sets qGL_RetVal
' to Nothing, which lets the caller tell the two outcomes apart after the form closes.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand
''' <summary>
''' Form for asbuilt3d analysis
''' </summary>
Public Class frmAsbuilt3d
    ''' <summary>
    ''' Starts as an empty buffer; OK replaces it with ReturnList's buffer and Cancel replaces it
    ''' with Nothing.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer
    ''' <summary>
    ''' Needs at least one element before load, because element 0's value becomes the initial
    ''' settings file path.
    ''' </summary>
    Public qGL_Data() As TypedValue ' Actual selection data

    Private Sub frmVolGridTic3d_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Add Surface Names
        Dim objSurfs As AeccSurfaces
        objSurfs = ceApp.AeccCOMApp.ActiveDocument.Database.Surfaces
        Dim sName(objSurfs.Count - 1)

        Dim i As Integer
        ' Surfaces are read by index; with zero surfaces the loop is skipped and the check below
        ' leaves the list unselected.
        For i = 0 To objSurfs.Count - 1
            cboFirstSurface.Items.Add(objSurfs(i).Name)

        Next

        If cboFirstSurface.Items.Count > 0 Then cboFirstSurface.SelectedIndex = 0

        ' pointgroups
        Dim pointGroups As AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        Dim PointGroup As AeccPointGroup
        For Each PointGroup In pointGroups.PointGroups
            cbopointGroup.Items.Add(PointGroup.Name)
        Next

        ' Unlike the surface list, this selection has no count check, so the document is expected
        ' to hold at least one point group.
        cbopointGroup.SelectedIndex = 0

        lblSettingsFile.Text = qGL_Data(0).Value
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Frees the initial empty buffer before it is replaced.
        qGL_RetVal.Dispose()
        qGL_RetVal = ReturnList()
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        qGL_RetVal = Nothing
        Me.Close()
    End Sub

    Private Sub cmdLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoad.Click
        Dim csvFile As String
        ' Default path is the drawing folder plus the drawing name without extension plus
        ' "-Subsites.ASC", e.g. C:\jobs\ and Site1.dwg give C:\jobs\Site1-Subsites.ASC.
        csvFile =
            Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX").ToString() &
            System.IO.Path.GetFileNameWithoutExtension(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME").ToString()) & "-Subsites.ASC"

        Using OpenDialog1 As New OpenFileDialog

            With OpenDialog1
                .InitialDirectory = csvFile
                .FileName = csvFile
                .Filter = "asc files(asc)|*.asc"
                .FilterIndex = 2
                .RestoreDirectory = True

                ' Only an OK result changes the label, so cancelling keeps the earlier path.
                If _
                    .ShowDialog() = DialogResult.OK _
                    Then lblSettingsFile.Text = .FileName
            End With
        End Using
    End Sub

    ''' <summary>
    ''' Builds six values, each tagged with a fixed key string; the file name is whatever the label
    ''' shows, either qGL_Data(0) or the user's pick.
    ''' </summary>
    Public Function ReturnList() As ResultBuffer
        'build return result buffer

        'GET PARAMETERS TO RETURN TO PREVIOUS WINDOW

        Dim sRB As New ResultBuffer

        ceResultBuffer.AddBooleanToResult(sRB, "chkCreatePregrade", chkCreatePregrade.Checked)
        ceResultBuffer.AddStringToResult(sRB, "pointgroup", cbopointGroup.Text)
        ceResultBuffer.AddStringToResult(sRB, "surface", cboFirstSurface.Text)
        ceResultBuffer.AddStringToResult(sRB, "cutdesc", txtCutDesc.Text)
        ceResultBuffer.AddStringToResult(sRB, "filldesc", txtFillDesc.Text)
        ceResultBuffer.AddStringToResult(sRB, "filename", lblSettingsFile.Text)

        Return sRB
    End Function

    Private Sub cmdHelp_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim db As Database

        db = ceDatabase.GetCurDwg

        Try
            ' Searches AutoCAD's support paths for the help file; if the lookup or ShowHelp
            ' throws, the exception is ignored and no help appears.
            Dim SourceFileString As String =
                    Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile("Civil3dEssentials.chm",
                                                                                            db,
                                                                                            Autodesk.AutoCAD.DatabaseServices.
                                                                                                FindFileHint.Default)

            Help.ShowHelp(cmdHelp, SourceFileString, "as-built.htm")

        Catch ex As Exception
        End Try
    End Sub
End Class
