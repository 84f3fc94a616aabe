' Shows a dialog that collects polyline offset settings and hands them back to the caller through
' qGL_RetVal. The caller fills qGL_Data before the form loads, and Load looks up each control's
' value by its name and restores it. Until OK is pressed, qGL_RetVal holds only the single 5019
' entry added at load, so Cancel returns just that entry. OK rebuilds the buffer as a nested list
' of name/value groups, keyed by the same names Load reads, so a returned result can be passed
' back in as qGL_Data next time.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Imports System.Collections

Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime
Public Class frmPLOffset
    ''' <summary>
    ''' OK disposes this buffer and replaces it, so callers should read the field after the form
    ''' closes rather than keep an earlier reference.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer
    ''' <summary>
    ''' Must be assigned before the form loads, because Load reads it only once.
    ''' </summary>
    Public qGL_Data() As TypedValue

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub


    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Dim qDwg As Database = ceDatabase.GetCurDwg
        Try
            ' FindFile searches the host's support paths for the help file; any failure here or in
            ' ShowHelp is swallowed, so a missing file simply shows nothing.
            Dim mFile = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", qDwg, FindFileHint.Default)
            Help.ShowHelp(Me.cmdHelp, mFile, "PLine_Offset.htm")
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Maps the checked location option to 0–3, matching the Select Case in Load; with none checked
    ''' it falls back to 0.
    ''' </summary>
    Private Function qF_GetOptlLoc() As Int32
        Dim qRet As Int32
        If Me.optlLoc0.Checked = True Then
            qRet = 0
        ElseIf Me.optlLoc1.Checked = True Then
            qRet = 1
        ElseIf Me.optlLoc2.Checked = True Then
            qRet = 2
        ElseIf Me.optlLoc3.Checked = True Then
            qRet = 3
        Else
            qRet = 0
        End If
        Return qRet
    End Function

    Private Sub optlLoc0_CheckedChanged(sender As Object, e As EventArgs) Handles optlLoc0.CheckedChanged
        If Me.optlLoc0.Checked = True Then
            Me.txtDist.Enabled = True
        End If
    End Sub

    Private Sub optlLoc1_CheckedChanged(sender As Object, e As EventArgs) Handles optlLoc1.CheckedChanged
        If Me.optlLoc1.Checked = True Then
            Me.txtDist.Enabled = True
        End If
    End Sub

    Private Sub optlLoc2_CheckedChanged(sender As Object, e As EventArgs) Handles optlLoc2.CheckedChanged
        If Me.optlLoc2.Checked = True Then
            Me.txtDist.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Option 3 is the only one that disables txtDist; the other three handlers only re-enable it,
    ''' so choosing any other option restores the field.
    ''' </summary>
    Private Sub optlLoc3_CheckedChanged(sender As Object, e As EventArgs) Handles optlLoc3.CheckedChanged
        If Me.optlLoc3.Checked = True Then
            Me.txtDist.Enabled = False
        Else
            Me.txtDist.Enabled = True
        End If
    End Sub

    Private Sub frmPLOffset_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        qGL_RetVal.Add(New TypedValue(5019))

        Dim qVal As New ArrayList
        qVal.Clear()
        ' Only the first value found under a key is used; when the key is absent the control keeps
        ' its designer default.
        qVal = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtMAXDIST")
        If qVal.Count > 0 AndAlso Not qVal.Item(0) Is Nothing Then
            Me.txtMAXDIST.Value = CDec(qVal.Item(0))
        End If

        qVal.Clear()
        qVal = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtDist")
        If qVal.Count > 0 AndAlso Not qVal.Item(0) Is Nothing Then
            Me.txtDist.Value = CDec(qVal.Item(0))
        End If

        qVal.Clear()
        qVal = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtDelta")
        If qVal.Count > 0 AndAlso Not qVal.Item(0) Is Nothing Then
            Me.txtDelta.Value = CDec(qVal.Item(0))
        End If

        qVal.Clear()
        qVal = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "optlLoc")
        If qVal.Count > 0 AndAlso Not qVal.Item(0) Is Nothing Then

            ' Values outside 0–3 match no case and leave the option buttons as designed.
            Select Case CInt(qVal.Item(0))
                Case 0
                    optlLoc0.Checked = True
                Case 1
                    optlLoc1.Checked = True
                Case 2
                    optlLoc2.Checked = True
                Case 3
                    optlLoc3.Checked = True

            End Select
        End If

        qVal.Clear()
        qVal = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkIgnoreVertices")
        If qVal.Count > 0 AndAlso Not qVal.Item(0) Is Nothing Then
            chkIgnoreVertices.Checked = CBool(qVal.Item(0))
        End If

        qVal.Clear()

    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click

        ' Disposing and recreating the buffer drops the entry added at load, so only OK produces
        ' the settings list.
        qGL_RetVal.Dispose()
        qGL_RetVal = New ResultBuffer

        ' The 5016 and 5017 entries come in six matching pairs: two 5016s open the outer list and
        ' the first group, each group closes with a 5017 followed by a 5016 that opens the next
        ' group, and the final two 5017s close the last group and the outer list. For example,
        ' txtDist = 2.5 becomes the name as text followed by 2.5 as a double.
        qGL_RetVal.Add(New TypedValue(5016, -1))
        qGL_RetVal.Add(New TypedValue(5016, -1))

        qGL_RetVal.Add(New TypedValue(5005, "txtMAXDIST"))
        qGL_RetVal.Add(New TypedValue(5001, CDbl(txtMAXDIST.Value)))
        qGL_RetVal.Add(New TypedValue(5017, -1))
        qGL_RetVal.Add(New TypedValue(5016, -1))

        qGL_RetVal.Add(New TypedValue(5005, "txtDist"))
        qGL_RetVal.Add(New TypedValue(5001, CDbl(txtDist.Value)))
        qGL_RetVal.Add(New TypedValue(5017, -1))
        qGL_RetVal.Add(New TypedValue(5016, -1))

        qGL_RetVal.Add(New TypedValue(5005, "txtDelta"))
        qGL_RetVal.Add(New TypedValue(5001, CDbl(txtDelta.Value)))
        qGL_RetVal.Add(New TypedValue(5017, -1))
        qGL_RetVal.Add(New TypedValue(5016, -1))

        qGL_RetVal.Add(New TypedValue(5005, "optlLoc"))
        ' The location is stored as an integer index from qF_GetOptlLoc, not as a double like the
        ' distances.
        qGL_RetVal.Add(New TypedValue(5003, qF_GetOptlLoc))
        qGL_RetVal.Add(New TypedValue(5017, -1))
        qGL_RetVal.Add(New TypedValue(5016, -1))

        qGL_RetVal.Add(New TypedValue(5005, "chkIgnoreVertices"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(Me.chkIgnoreVertices.Checked)))
        qGL_RetVal.Add(New TypedValue(5017, -1))
        qGL_RetVal.Add(New TypedValue(5017, -1))

        Me.Close()


    End Sub
End Class
