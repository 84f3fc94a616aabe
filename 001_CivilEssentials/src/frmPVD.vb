Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Public Class frmPVD
    ''' <summary>
    ''' Read by the caller after the form closes; it holds the null marker unless OK was pressed.
    ''' </summary>
    Public qGL_RetVal As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
    ''' <summary>
    ''' Set by the caller before the form is shown; the Load handler looks up the saved distance and
    ''' angle in it.
    ''' </summary>
    Public qGL_Data() As TypedValue

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        'return null if they cancel.
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click

        Dim myDoc As Database = ceDatabase.GetCurDwg()

        Try
            Dim qGL_sPath As String
            ' If finding or showing the help file throws, the error is swallowed and no help
            ' appears.
            qGL_sPath = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", myDoc, FindFileHint.Default)
            'search for help file.
            Help.ShowHelp(cmdHelp, qGL_sPath, "")
        Catch ex As System.Exception
        End Try

    End Sub

    Private Sub frmPVD_Load(sender As Object, e As EventArgs) Handles Me.Load

        'return null if they cancel.
        qGL_RetVal.Dispose()
        ' Sets the cancel result first, so closing by Cancel or the window box returns this null
        ' marker; only cmdOK_Click replaces it.
        qGL_RetVal.Add(New TypedValue(5019)) 'NULL


        Dim qGL_dbls As New ArrayList
        qGL_dbls.Clear()
        qGL_dbls = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtDist")
        ' The control keeps its designer default when the key is missing or its first value is
        ' Nothing.
        If qGL_dbls.Count > 0 AndAlso qGL_dbls(0) IsNot Nothing Then
            txtDist.Value = qGL_dbls(0)
        End If
        qGL_dbls.Clear()
        qGL_dbls = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtAng")
        If qGL_dbls.Count > 0 AndAlso qGL_dbls(0) IsNot Nothing Then
            txtAng.Value = qGL_dbls(0)
        End If
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        'start main list.
        qGL_RetVal.Dispose()
        ' Builds an outer list of two rows, each pairing a key name with the control's value; the
        ' keys are the same names that Load looks up.
        qGL_RetVal.Add(New TypedValue(5016, -1)) 'start main list

        qGL_RetVal.Add(New TypedValue(5016, -1)) 'start Data row
        qGL_RetVal.Add(New TypedValue(5005, "txtDist"))
        qGL_RetVal.Add(New TypedValue(5001, txtDist.Value))
        qGL_RetVal.Add(New TypedValue(5017, -1)) 'add close to Data row

        qGL_RetVal.Add(New TypedValue(5016, -1)) 'start Data row
        qGL_RetVal.Add(New TypedValue(5005, "txtAng"))
        qGL_RetVal.Add(New TypedValue(5001, txtAng.Value))
        qGL_RetVal.Add(New TypedValue(5017, -1)) 'add close to Data row

        qGL_RetVal.Add(New TypedValue(5017, -1)) 'close main list

        Me.Close()

    End Sub

End Class
