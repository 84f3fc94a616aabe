' Dialog that takes a distance and an angle, prefilled from the caller's qGL_Data and returned
' through qGL_RetVal. The caller sets qGL_Data before the form loads. Load reads the "txtDist" and
' "txtAng" entries and sets qGL_RetVal to Nil. OK replaces that with a list holding both values,
' so a cancelled dialog returns Nil.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Public Class frmPVD
  Public qGL_RetVal As New ResultBuffer
  Public qGL_Data() As TypedValue

  Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
    Me.Close()
  End Sub

  Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click

    Dim qLP_acDb As Database = ceDatabase.GetCurDwg()

    Try
      ' FindFile searches the host's support paths for the help file; any failure is swallowed so
      ' the dialog stays usable.
      Dim Path As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", qLP_acDb, FindFileHint.Default)
      Help.ShowHelp(cmdHelp, Path, "")
    Catch ex As Exception
      ' help file unable to be loaded
    End Try

  End Sub

  Private Sub frmPVD_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    qGL_RetVal.Dispose()
    qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
    Dim lValues As New ArrayList
    lValues.Clear()

    lValues = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtDist")
    ' Only the first value found for the key is used; with no entry the control keeps its default.
    If lValues.Count > 0 Then
      If lValues.Item(0) IsNot Nothing Then
        txtDist.Value = lValues.Item(0)
      End If
    End If

    lValues.Clear()
    lValues = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtAng")
    If lValues.Count > 0 Then
      If lValues.Item(0) IsNot Nothing Then
        txtAng.Value = lValues.Item(0)
      End If
    End If

  End Sub

  Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click

    qGL_RetVal.Dispose()
    qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
    ceResultBuffer.AddDecimalToResult(qGL_RetVal, "txtDist", txtDist.Value)
    ceResultBuffer.AddDecimalToResult(qGL_RetVal, "txtAng", txtAng.Value)
    qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))


    Me.Close()

  End Sub

End Class
