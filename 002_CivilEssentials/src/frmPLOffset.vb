' A Windows dialog for polyline offset settings that exchanges its values with the caller as
' AutoCAD TypedValue data. The caller fills qGL_Data before the form loads, and Load uses each
' control's name as a key to restore that control's earlier value. Load also seeds qGL_RetVal with
' a single Nil, so closing the form any way other than OK hands back Nil. OK replaces that buffer
' with a nested Lisp list of name/value pairs, using the same keys that Load reads, so the output
' can be passed back in as qGL_Data next time.
Imports System.Collections.ArrayList
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime

Public Class frmPLOffset
  ''' <summary>
  ''' Output handed to the caller. It holds Nil until OK rebuilds it, so the caller can read Nil as
  ''' a cancel.
  ''' </summary>
  Public qGL_RetVal As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
  ''' <summary>
  ''' Input read only during Load. It must be assigned before the form is shown, because Load passes
  ''' it to solleRen_CleanAssoc for every key.
  ''' </summary>
  Public qGL_Data() As Autodesk.AutoCAD.DatabaseServices.TypedValue

  Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
    Me.Close()
  End Sub

  ''' <summary>
  ''' 	Help documentation
  ''' </summary>
  Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
    Dim qDWG As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg()
    Try
      ' FindFile searches the host's support paths for the help file, relative to the current
      ' drawing.
      Dim qFName As String = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", qDWG, Autodesk.AutoCAD.DatabaseServices.FindFileHint.Default)

      ' Any exception from locating or opening the help file is swallowed by the empty Catch, so
      ' the dialog stays open and shows no message.
      Help.ShowHelp(cmdHelp, qFName, "PLine_Offset.htm")
    Catch ex As Exception

    End Try

  End Sub
  ''------------------------------------------------------------------
  ''------------------------------------------------------------------
  ''------------------------------------------------------------------
  ''------------------------------------------------------------------
  '' Called by "cmdOK_Click". Returns selected option as an integer
  Private Function qF_GetOptlLoc() As Integer
    ' Checks the buttons in order and returns the first one found checked. If none is checked, it
    ' falls back to 0, the same as option 0.
    If optlLoc0.Checked = True Then Return 0
    If optlLoc1.Checked = True Then Return 1
    If optlLoc2.Checked = True Then Return 2
    If optlLoc3.Checked = True Then Return 3
    Return 0
  End Function
  Private Sub optlLoc0_CheckedChanged(sender As Object, e As EventArgs) Handles optlLoc0.CheckedChanged
    If optlLoc0.Checked Then
      txtDist.Enabled = True
    End If
  End Sub

  Private Sub optlLoc1_CheckedChanged(sender As Object, e As EventArgs) Handles optlLoc1.CheckedChanged
    '------------------------------------------------------------------------------
    If optlLoc1.Checked Then
      txtDist.Enabled = True
    End If
  End Sub

  Private Sub optlLoc2_CheckedChanged(sender As Object, e As EventArgs) Handles optlLoc2.CheckedChanged
    '------------------------------------------------------------------------------
    If optlLoc2.Checked Then
      txtDist.Enabled = True
    End If
  End Sub

  ''' <summary>
  ''' Option 3 is the only choice that greys out the distance box. The other three handlers only
  ''' re-enable it, and the Else here covers leaving option 3.
  ''' </summary>
  Private Sub optlLoc3_CheckedChanged(sender As Object, e As EventArgs) Handles optlLoc3.CheckedChanged
    '------------------------------------------------------------------------------
    If optlLoc3.Checked Then
      txtDist.Enabled = False
    Else
      txtDist.Enabled = True
    End If
  End Sub

  Private Sub frmPLOffset_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    '-----------------------------------------FORM INITIALIZATION---------------------------------
    qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Nil))

    Dim qConvertToArraylist As New ArrayList
    qConvertToArraylist.Clear()

    ' Only the first element of the returned list is used. An empty list or a Nothing entry leaves
    ' the control at its designer default.
    qConvertToArraylist = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtMAXDIST")
    If qConvertToArraylist.Count > 0 Then
      If qConvertToArraylist(0) IsNot Nothing Then
        ' Setting a NumericUpDown Value outside its Minimum/Maximum raises
        ' ArgumentOutOfRangeException, so stored values must fit the control's range.
        txtMAXDIST.Value = CDec(qConvertToArraylist(0))
      End If
    End If
    qConvertToArraylist.Clear()

    qConvertToArraylist = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtDist")
    If qConvertToArraylist.Count > 0 Then
      If qConvertToArraylist(0) IsNot Nothing Then
        txtDist.Value = CDec(qConvertToArraylist(0))
      End If
    End If
    qConvertToArraylist.Clear()

    qConvertToArraylist = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtDelta")
    If qConvertToArraylist.Count > 0 Then
      If qConvertToArraylist(0) IsNot Nothing Then
        txtDelta.Value = CDec(qConvertToArraylist(0))
      End If
    End If
    qConvertToArraylist.Clear()

    qConvertToArraylist = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "optlLoc")
    If qConvertToArraylist.Count > 0 Then
      If qConvertToArraylist(0) IsNot Nothing Then
        ' A stored code outside 0 to 3 matches no Case and leaves the default selection. Setting
        ' Checked here fires the matching CheckedChanged handler, so restoring 3 also disables
        ' txtDist.
        Select Case CInt(qConvertToArraylist(0))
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
    End If
    qConvertToArraylist.Clear()

    qConvertToArraylist = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkIgnoreVertices")
    If qConvertToArraylist.Count > 0 Then
      If qConvertToArraylist(0) IsNot Nothing Then
        ' CBool turns whatever value solleRen_DxfBool stored on OK back into the check state.
        chkIgnoreVertices.Checked = CBool(qConvertToArraylist(0))
      End If
    End If
    qConvertToArraylist.Clear()

  End Sub

  Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
    '-----------------------------------------------------------------------------------
    '--------------------------COLLECT DATA, RETURN VALUES------------------------------
    '-----------------------------------------------------------------------------------
    qGL_RetVal.Dispose()
    qGL_RetVal = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
    ' Opens the outer list. Each setting then becomes a ListBegin/key/value/ListEnd group, giving
    ' for example (("txtMAXDIST" 10.0) ("txtDist" 2.5) ("txtDelta" 0.1) ("optlLoc" 1)
    ' ("chkIgnoreVertices" …)).
    qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
    '------------------------------------------------------------------------------------
    qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
    ' Each key string must match the name Load looks up, or that setting will not be restored next
    ' time.
    qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, "txtMAXDIST"))
    ' The Decimal from NumericUpDown is converted to Double for the Lisp Double type code.
    qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Double, CDbl(txtMAXDIST.Value)))
    qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))
    '------------------------------------------------------------------------------------
    qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
    qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, "txtDist"))
    qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Double, CDbl(txtDist.Value)))
    qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))
    '------------------------------------------------------------------------------------
    qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
    qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, "txtDelta"))
    qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Double, CDbl(txtDelta.Value)))
    qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))
    '------------------------------------------------------------------------------------
    qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
    qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, "optlLoc"))
    ' The option index (0 to 3) is stored as a Lisp Int16; Load reads it back with CInt.
    qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Int16, qF_GetOptlLoc()))
    qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))
    '---------------------------------------------------------------------------------------
    qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListBegin, -1))
    qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.Text, "chkIgnoreVertices"))
    ' The boolean is passed through solleRen_DxfBool rather than stored with a fixed Lisp type
    ' code like the other values.
    qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkIgnoreVertices.Checked)))
    qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))
    ' Closes the outer list opened at the start of this method; without it the list would be
    ' unbalanced.
    qGL_RetVal.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(LispDataType.ListEnd, -1))
    Me.Close()
  End Sub

End Class
