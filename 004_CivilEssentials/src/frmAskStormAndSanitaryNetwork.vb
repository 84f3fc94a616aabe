' Lets the user sort the pipe networks of the active drawing into four groups (sanitary, storm,
' type3, type4), each with a band number and a name, and returns the choice as a Lisp-style
' ResultBuffer. The caller sets InputArgs and calls LoadData, which fills the text boxes and group
' lists from earlier choices and records those network names. The Load event then lists every
' other network of the active pipe document as unassigned. Add and remove buttons move names
' between the unassigned list and the group lists. OK rebuilds ReturnValue from the boxes and
' lists, and Cancel sets it to Nothing. LoadData must run before the form is shown, or the
' recorded names are empty at Load and assigned networks also appear as unassigned.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Public Class frmAskStormAndSanitaryNetwork
  ''' <summary>
  ''' Replaced by a fresh buffer on OK and set to Nothing on Cancel, so a caller can tell a cancel
  ''' by testing for Nothing.
  ''' </summary>
  Public ReturnValue As New ResultBuffer
  ''' <summary>
  ''' Names that LoadData put into any group list, compared by string so LoadPipeNetworksIntoForm
  ''' leaves them out of the unassigned list; Reset empties it.
  ''' </summary>
  Private PipeNetworksAlreadyUsedAtStartup As New ArrayList
  Public InputArgs As ResultBuffer 'set before calling the Show of this form

  Sub LoadData()

    ' For each scalar group the first value of the returned buffer becomes the text box contents;
    ' a group that is not found leaves its box unchanged.
    Dim rb As ResultBuffer = ceResultBuffer.GetGroup(InputArgs, "SanitaryBand")

    If rb IsNot Nothing Then
      Me.txtSanitaryBand.Text = rb.AsArray(0).Value
    End If

    rb = ceResultBuffer.GetGroup(InputArgs, "StormBand")
    If rb IsNot Nothing Then
      Me.txtStormBand.Text = rb.AsArray(0).Value
    End If

    rb = ceResultBuffer.GetGroup(InputArgs, "Type3Band")
    If rb IsNot Nothing Then
      Me.txtType3Band.Text = rb.AsArray(0).Value
    End If

    rb = ceResultBuffer.GetGroup(InputArgs, "Type4Band")
    If rb IsNot Nothing Then
      Me.txtType4Band.Text = rb.AsArray(0).Value
    End If

    rb = ceResultBuffer.GetGroup(InputArgs, "SanitaryName")
    If rb IsNot Nothing Then
      Me.txtSanitaryName.Text = rb.AsArray(0).Value
    End If

    rb = ceResultBuffer.GetGroup(InputArgs, "StormName")
    If rb IsNot Nothing Then
      Me.txtStormName.Text = rb.AsArray(0).Value
    End If




    rb = ceResultBuffer.GetGroup(InputArgs, "Type3Name")
    If rb IsNot Nothing Then
      Me.txtType3Name.Text = rb.AsArray(0).Value
    End If

    rb = ceResultBuffer.GetGroup(InputArgs, "Type4Name")
    If rb IsNot Nothing Then
      Me.txtType4Name.Text = rb.AsArray(0).Value
    End If

    Dim i As Integer

    rb = ceResultBuffer.GetGroup(InputArgs, "sanitary")

    If rb IsNot Nothing Then
      ' Reads indexes 1 through upper bound minus 1, skipping the first and last entries of the
      ' group buffer: with entries 0..4 it adds items 1, 2 and 3.
      For i = 1 To rb.AsArray.GetUpperBound(0) - 1
        Me.lstSanitary.Items.Add(rb.AsArray(i).Value)
        Me.PipeNetworksAlreadyUsedAtStartup.Add(rb.AsArray(i).Value)
      Next
    End If


    rb = ceResultBuffer.GetGroup(InputArgs, "storm")

    If rb IsNot Nothing Then
      For i = 1 To rb.AsArray.GetUpperBound(0) - 1
        Me.lstStorm.Items.Add(rb.AsArray(i).Value)
        Me.PipeNetworksAlreadyUsedAtStartup.Add(rb.AsArray(i).Value)
      Next
    End If

    rb = ceResultBuffer.GetGroup(InputArgs, "type3")

    If rb IsNot Nothing Then
      For i = 1 To rb.AsArray.GetUpperBound(0) - 1
        Me.lstType3.Items.Add(rb.AsArray(i).Value)
        Me.PipeNetworksAlreadyUsedAtStartup.Add(rb.AsArray(i).Value)
      Next
    End If

    rb = ceResultBuffer.GetGroup(InputArgs, "type4")

    If rb IsNot Nothing Then
      For i = 1 To rb.AsArray.GetUpperBound(0) - 1
        Me.lstType4.Items.Add(rb.AsArray(i).Value)
        Me.PipeNetworksAlreadyUsedAtStartup.Add(rb.AsArray(i).Value)
      Next
    End If

  End Sub

  Private Sub frmAskStormAndSanitaryNetwork_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    ToolTip1.SetToolTip(cmdReset, "This button will clear all the groups , and reload the list of pipe networks that are available in the drawing")

    LoadPipeNetworksIntoForm()

  End Sub
  Private Sub LoadPipeNetworksIntoForm()
    ' Lists each network of the active pipe document by name, so the list always reflects the
    ' drawing at the moment of Load or Reset.
    Dim pipedoc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument = ceApp.PipeCOMApp.ActiveDocument

    For Each pn As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork In pipedoc.PipeNetworks
      ' The match is on the exact name string, so a network renamed since the input was built
      ' shows up as unassigned.
      If Not PipeNetworksAlreadyUsedAtStartup.Contains(pn.Name) Then
        lstAllNetworks.Items.Add(pn.Name)
      End If
    Next
  End Sub

  Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

    ' Closing without a buffer tells the caller that nothing was chosen.
    Me.ReturnValue = Nothing
    Me.Close()
  End Sub

  Private Sub cmOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmOk.Click
    'ok we return the array of strings
    Me.ReturnValue = New ResultBuffer 'we reset the result buffer

    ' CDbl throws on an empty or non-numeric box, which aborts the handler before any group list
    ' is written and leaves the form open.
    ceResultBuffer.AddDoubleToResult(Me.ReturnValue, "SanitaryBand", CDbl(Me.txtSanitaryBand.Text))
    ceResultBuffer.AddDoubleToResult(Me.ReturnValue, "StormBand", CDbl(Me.txtStormBand.Text))
    ceResultBuffer.AddDoubleToResult(Me.ReturnValue, "Type3Band", CDbl(Me.txtType3Band.Text))
    ceResultBuffer.AddDoubleToResult(Me.ReturnValue, "Type4Band", CDbl(Me.txtType4Band.Text))

    ceResultBuffer.AddStringToResult(Me.ReturnValue, "SanitaryName", Me.txtSanitaryName.Text)
    ceResultBuffer.AddStringToResult(Me.ReturnValue, "StormName", Me.txtStormName.Text)
    ceResultBuffer.AddStringToResult(Me.ReturnValue, "Type3Name", Me.txtType3Name.Text)
    ceResultBuffer.AddStringToResult(Me.ReturnValue, "Type4Name", Me.txtType4Name.Text)


    ' Each group is written as a pair of name and list: storm with networks A and B gives
    ' ListBegin, "storm", ListBegin, "A", "B", ListEnd, ListEnd, while an empty group gives
    ' ListBegin, "storm", Nil, ListEnd.
    Me.ReturnValue.Add(New TypedValue(LispDataType.ListBegin, -1))

    Me.ReturnValue.Add(New TypedValue(LispDataType.Text, "sanitary"))

    Dim i As Integer
    Dim maxi As Integer

    maxi = Me.lstSanitary.Items.Count
    If maxi > 0 Then
      Me.ReturnValue.Add(New TypedValue(LispDataType.ListBegin, -1))
      For i = 0 To maxi - 1
        Me.ReturnValue.Add(New TypedValue(LispDataType.Text, Me.lstSanitary.Items.Item(i).ToString))
      Next
      Me.ReturnValue.Add(New TypedValue(LispDataType.ListEnd, -1))
    Else
      Me.ReturnValue.Add(New TypedValue(LispDataType.Nil, 0))
    End If


    ' Closes the sanitary pair; every ListBegin above needs its own ListEnd or the buffer no
    ' longer forms balanced lists.
    Me.ReturnValue.Add(New TypedValue(LispDataType.ListEnd, -1))


    Me.ReturnValue.Add(New TypedValue(LispDataType.ListBegin, -1))

    Me.ReturnValue.Add(New TypedValue(LispDataType.Text, "storm"))

    maxi = Me.lstStorm.Items.Count
    If maxi > 0 Then
      Me.ReturnValue.Add(New TypedValue(LispDataType.ListBegin, -1))
      For i = 0 To maxi - 1
        Me.ReturnValue.Add(New TypedValue(LispDataType.Text, Me.lstStorm.Items.Item(i).ToString))
      Next
      Me.ReturnValue.Add(New TypedValue(LispDataType.ListEnd, -1))
    Else
      Me.ReturnValue.Add(New TypedValue(LispDataType.Nil, 0))
    End If

    Me.ReturnValue.Add(New TypedValue(LispDataType.ListEnd, -1))

    Me.ReturnValue.Add(New TypedValue(LispDataType.ListBegin, -1))

    Me.ReturnValue.Add(New TypedValue(LispDataType.Text, "type3"))

    maxi = Me.lstType3.Items.Count
    If maxi > 0 Then
      Me.ReturnValue.Add(New TypedValue(LispDataType.ListBegin, -1))
      For i = 0 To maxi - 1
        Me.ReturnValue.Add(New TypedValue(LispDataType.Text, Me.lstType3.Items.Item(i).ToString))
      Next
      Me.ReturnValue.Add(New TypedValue(LispDataType.ListEnd, -1))
    Else
      Me.ReturnValue.Add(New TypedValue(LispDataType.Nil, 0))
    End If
    Me.ReturnValue.Add(New TypedValue(LispDataType.ListEnd, -1))


    Me.ReturnValue.Add(New TypedValue(LispDataType.ListBegin, -1))

    Me.ReturnValue.Add(New TypedValue(LispDataType.Text, "type4"))

    maxi = Me.lstType4.Items.Count
    If maxi > 0 Then
      Me.ReturnValue.Add(New TypedValue(LispDataType.ListBegin, -1))
      For i = 0 To maxi - 1
        Me.ReturnValue.Add(New TypedValue(LispDataType.Text, Me.lstType4.Items.Item(i).ToString))
      Next
      Me.ReturnValue.Add(New TypedValue(LispDataType.ListEnd, -1))
    Else
      Me.ReturnValue.Add(New TypedValue(LispDataType.Nil, 0))
    End If
    Me.ReturnValue.Add(New TypedValue(LispDataType.ListEnd, -1))


    ' Only closes the form; the caller reads ReturnValue afterwards.
    Me.Close()

  End Sub
  Private Sub cmdAddToStorm_Click(sender As Object, e As EventArgs) Handles cmdAddToStorm.Click

    ' Always takes SelectedItems(0), because removing the item from lstAllNetworks also drops it
    ' from the selection; the loop ends once nothing is selected, and every selected network is
    ' moved.
    While Me.lstAllNetworks.SelectedItems.Count > 0
      Me.lstStorm.Items.Add(Me.lstAllNetworks.SelectedItems(0).ToString)
      Me.lstAllNetworks.Items.Remove(Me.lstAllNetworks.SelectedItems(0))
    End While

  End Sub

  Private Sub cmdRemoveFromStorm_Click(sender As Object, e As EventArgs) Handles cmdRemoveFromStorm.Click
    ' Moves back only the single SelectedItem, while the add buttons move every selected network.
    If Me.lstStorm.SelectedItem IsNot Nothing Then
      Me.lstAllNetworks.Items.Add(Me.lstStorm.SelectedItem.ToString)
      Me.lstStorm.Items.Remove(Me.lstStorm.SelectedItem)
    End If
  End Sub


  Private Sub cmdAddToSanitary_Click(sender As Object, e As EventArgs) Handles cmdAddToSanitary.Click

    While Me.lstAllNetworks.SelectedItems.Count > 0
      Me.lstSanitary.Items.Add(Me.lstAllNetworks.SelectedItems(0).ToString)
      Me.lstAllNetworks.Items.Remove(Me.lstAllNetworks.SelectedItems(0))
    End While
  End Sub

  Private Sub cmdRemoveFromSanitary_Click(sender As Object, e As EventArgs) Handles cmdRemoveFromSanitary.Click
    If Me.lstSanitary.SelectedItem IsNot Nothing Then
      Me.lstAllNetworks.Items.Add(Me.lstSanitary.SelectedItem.ToString)
      Me.lstSanitary.Items.Remove(Me.lstSanitary.SelectedItem)
    End If
  End Sub

  Private Sub cmdAddToType3_Click(sender As Object, e As EventArgs) Handles cmdAddToType3.Click

    While Me.lstAllNetworks.SelectedItems.Count > 0
      Me.lstType3.Items.Add(Me.lstAllNetworks.SelectedItems(0).ToString)
      Me.lstAllNetworks.Items.Remove(Me.lstAllNetworks.SelectedItems(0))
    End While
  End Sub

  Private Sub cmdRemoveFromType3_Click(sender As Object, e As EventArgs) Handles cmdRemoveFromType3.Click
    If Me.lstType3.SelectedItem IsNot Nothing Then
      Me.lstAllNetworks.Items.Add(Me.lstType3.SelectedItem.ToString)
      Me.lstType3.Items.Remove(Me.lstType3.SelectedItem)
    End If
  End Sub


  Private Sub cmdAddToType4_Click(sender As Object, e As EventArgs) Handles cmdAddToType4.Click

    While Me.lstAllNetworks.SelectedItems.Count > 0
      Me.lstType4.Items.Add(Me.lstAllNetworks.SelectedItems(0).ToString)
      Me.lstAllNetworks.Items.Remove(Me.lstAllNetworks.SelectedItems(0))
    End While
  End Sub

  Private Sub cmdRemoveFromType4_Click(sender As Object, e As EventArgs) Handles cmdRemoveFromType4.Click
    If Me.lstType4.SelectedItem IsNot Nothing Then
      Me.lstAllNetworks.Items.Add(Me.lstType4.SelectedItem.ToString)
      Me.lstType4.Items.Remove(Me.lstType4.SelectedItem)
    End If
  End Sub

  Private Sub cmdReset_Click(sender As Object, e As EventArgs) Handles cmdReset.Click
    ' Clears all group lists and forgets the startup names, so the reload lists every network in
    ' the drawing as unassigned; the band and name boxes keep their text.
    Me.lstAllNetworks.Items.Clear()
    Me.lstSanitary.Items.Clear()
    Me.lstStorm.Items.Clear()
    Me.lstType3.Items.Clear()
    Me.lstType4.Items.Clear()

    Me.PipeNetworksAlreadyUsedAtStartup.Clear()

    LoadPipeNetworksIntoForm()

  End Sub

  Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click

  End Sub
End Class
