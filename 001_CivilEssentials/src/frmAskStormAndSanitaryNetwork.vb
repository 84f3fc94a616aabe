' Lets the user assign the drawing's pipe networks to four groups (sanitary, storm, type3, type4),
' and edit a band value and a name for each group, then returns the choices as a ResultBuffer. A
' caller sets InputArgs and calls LoadData to prefill the controls. The Load event then lists each
' network in the active document that LoadData did not already place in a group. The add and
' remove buttons move names between the unassigned list and the group lists, so each name is in
' one list at a time. OK builds ReturnValue from the controls, and Cancel sets it to Nothing.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AECC.Interop

Public Class frmAskStormAndSanitaryNetwork
    ''' <summary>
    ''' The caller reads this after the form closes. It starts as an empty buffer, so closing the
    ''' window by any route other than OK or Cancel leaves it empty rather than Nothing.
    ''' </summary>
    Public ReturnValue As New ResultBuffer
    ''' <summary>
    ''' Names that LoadData put into a group list. The Load event skips these so they are not
    ''' offered a second time in the unassigned list.
    ''' </summary>
    Private PipeNetworksAlreadyUsedAtStartup As New ArrayList
    ''' <summary>
    ''' Must be set before LoadData runs, because every lookup in LoadData reads from it.
    ''' </summary>
    Public InputArgs As ResultBuffer

    ''' <summary>
    ''' Each band and name key fills its text box from the first entry of its group; a missing group
    ''' leaves that control unchanged. Must run before the form loads, or the prefilled names are
    ''' not excluded from the unassigned list.
    ''' </summary>
    Sub LoadData() 'Loads Prebuilt Variables Into the Form Controls
        Dim CurrentGroup As ResultBuffer
        Dim i As Int32

        CurrentGroup = ceResultBuffer.GetGroup(InputArgs, "SanitaryBand")
        If Not CurrentGroup Is Nothing Then
            txtSanitaryBand.Text = CurrentGroup.AsArray()(0).Value
        End If

        CurrentGroup = ceResultBuffer.GetGroup(InputArgs, "StormBand")
        If Not CurrentGroup Is Nothing Then
            txtStormBand.Text = CurrentGroup.AsArray()(0).Value
        End If

        CurrentGroup = ceResultBuffer.GetGroup(InputArgs, "Type3Band")
        If Not CurrentGroup Is Nothing Then
            txtType3Band.Text = CurrentGroup.AsArray()(0).Value
        End If

        CurrentGroup = ceResultBuffer.GetGroup(InputArgs, "Type4Band")
        If Not CurrentGroup Is Nothing Then
            txtType4Band.Text = CurrentGroup.AsArray()(0).Value
        End If

        CurrentGroup = ceResultBuffer.GetGroup(InputArgs, "SanitaryName")
        If Not CurrentGroup Is Nothing Then
            txtSanitaryName.Text = CurrentGroup.AsArray()(0).Value
        End If

        CurrentGroup = ceResultBuffer.GetGroup(InputArgs, "StormName")
        If Not CurrentGroup Is Nothing Then
            txtStormName.Text = CurrentGroup.AsArray()(0).Value
        End If


        CurrentGroup = ceResultBuffer.GetGroup(InputArgs, "Type3Name")
        If Not CurrentGroup Is Nothing Then
            txtType3Name.Text = CurrentGroup.AsArray()(0).Value
        End If


        CurrentGroup = ceResultBuffer.GetGroup(InputArgs, "Type4Name")
        If Not CurrentGroup Is Nothing Then
            txtType4Name.Text = CurrentGroup.AsArray()(0).Value
        End If

        ' The four list groups are read the same way. Each name is both shown in its group list
        ' and recorded as already used.
        CurrentGroup = ceResultBuffer.GetGroup(InputArgs, "sanitary")
        If Not CurrentGroup Is Nothing Then
            ' Skips the first and last entries of the group array. For a group array of five
            ' entries (upper bound 4), i runs 1 to 3 and adds three names; a group of fewer than
            ' three entries adds none.
            For i = 1 To CurrentGroup.AsArray.GetUpperBound(0) - 1
                lstSanitary.Items.Add(CurrentGroup.AsArray()(i).Value)

                PipeNetworksAlreadyUsedAtStartup.Add(CurrentGroup.AsArray()(i).Value)
            Next
        End If

        CurrentGroup = ceResultBuffer.GetGroup(InputArgs, "storm")
        If Not CurrentGroup Is Nothing Then
            For i = 1 To CurrentGroup.AsArray.GetUpperBound(0) - 1
                lstStorm.Items.Add(CurrentGroup.AsArray()(i).Value)
                PipeNetworksAlreadyUsedAtStartup.Add(CurrentGroup.AsArray()(i).Value)
            Next
        End If

        CurrentGroup = ceResultBuffer.GetGroup(InputArgs, "type3")
        If Not CurrentGroup Is Nothing Then
            For i = 1 To CurrentGroup.AsArray.GetUpperBound(0) - 1
                lstType3.Items.Add(CurrentGroup.AsArray()(i).Value)
                PipeNetworksAlreadyUsedAtStartup.Add(CurrentGroup.AsArray()(i).Value)
            Next
        End If

        CurrentGroup = ceResultBuffer.GetGroup(InputArgs, "type4")
        If Not CurrentGroup Is Nothing Then
            For i = 1 To CurrentGroup.AsArray.GetUpperBound(0) - 1
                lstType4.Items.Add(CurrentGroup.AsArray()(i).Value)
                PipeNetworksAlreadyUsedAtStartup.Add(CurrentGroup.AsArray()(i).Value)
            Next
        End If

    End Sub


    ''' <summary>
    ''' The tooltip is set first, then the unassigned list is filled from the drawing.
    ''' </summary>
    Private Sub frmAskStormAndSanitaryNetwork_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ToolTip1.SetToolTip(cmdReset, "This button will clear all the groups , and reload the list of pipe networks that are available in the drawing")
        LoadPipeNetworksIntoForm()
    End Sub


    Private Sub LoadPipeNetworksIntoForm()
        Dim aDoc As UiPipe.IAeccPipeDocument = ceApp.PipeCOMApp.ActiveDocument
        Dim PipeNet As Pipe.AeccPipeNetwork

        For Each PipeNet In aDoc.PipeNetworks
            ' ArrayList.Contains compares with Equals, so a network is skipped only when its name
            ' matches exactly, including case.
            If PipeNetworksAlreadyUsedAtStartup.Contains((PipeNet.Name)) = False Then
                lstAllNetworks.Items.Add(PipeNet.Name)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Nothing tells the caller that the dialog was cancelled, as distinct from an OK with empty
    ''' groups.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ReturnValue = Nothing
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds the buffer from scratch so that no earlier result carries over.
    ''' </summary>
    Private Sub cmOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmOk.Click
        ReturnValue = New ResultBuffer

        ' Band texts go through the double helper and names through the string helper, each under
        ' the same key that LoadData reads.
        ceResultBuffer.AddDoubleToResult(ReturnValue, "SanitaryBand", txtSanitaryBand.Text)
        ceResultBuffer.AddDoubleToResult(ReturnValue, "StormBand", txtStormBand.Text)
        ceResultBuffer.AddDoubleToResult(ReturnValue, "Type3Band", txtType3Band.Text)
        ceResultBuffer.AddDoubleToResult(ReturnValue, "Type4Band", txtType4Band.Text)

        ceResultBuffer.AddStringToResult(ReturnValue, "SanitaryName", txtSanitaryName.Text)
        ceResultBuffer.AddStringToResult(ReturnValue, "StormName", txtStormName.Text)
        ceResultBuffer.AddStringToResult(ReturnValue, "Type3Name", txtType3Name.Text)
        ceResultBuffer.AddStringToResult(ReturnValue, "Type4Name", txtType4Name.Text)

        ' Each of the four list groups has the same shape. A 5016/5017 pair wraps the key as a
        ' 5005 string, followed either by a nested 5016/5017 pair with one 5005 entry per list
        ' item, or by a single 5019 entry when the list is empty. For example, two storm names
        ' yield 5016, "storm", 5016, name, name, 5017, 5017.
        ReturnValue.Add(New TypedValue(5016, -1))
        ReturnValue.Add(New TypedValue(5005, "sanitary"))
        Dim i As Int32
        Dim j As Int32
        j = lstSanitary.Items.Count
        ' An empty list gets the 5019 entry instead of an empty nested pair.
        If j > 0 Then
            ReturnValue.Add(New TypedValue(5016, -1))

            For i = 0 To j - 1
                ReturnValue.Add(New TypedValue(5005, lstSanitary.Items(i).ToString))
            Next
            ReturnValue.Add(New TypedValue(5017, -1))
        Else
            ReturnValue.Add(New TypedValue(5019, 0))
        End If

        ' Closes the outer pair for this group; the nested pair or the 5019 entry is already
        ' inside it.
        ReturnValue.Add(New TypedValue(5017, -1))

        ReturnValue.Add(New TypedValue(5016, -1))
        ReturnValue.Add(New TypedValue(5005, "storm"))
        j = lstStorm.Items.Count
        If j > 0 Then
            ReturnValue.Add(New TypedValue(5016, -1))

            For i = 0 To j - 1
                ReturnValue.Add(New TypedValue(5005, lstStorm.Items(i).ToString))
            Next
            ReturnValue.Add(New TypedValue(5017, -1))
        Else
            ReturnValue.Add(New TypedValue(5019, 0))
        End If

        ReturnValue.Add(New TypedValue(5017, -1))

        ReturnValue.Add(New TypedValue(5016, -1))
        ReturnValue.Add(New TypedValue(5005, "type3"))
        j = lstType3.Items.Count
        If j > 0 Then
            ReturnValue.Add(New TypedValue(5016, -1))

            For i = 0 To j - 1
                ReturnValue.Add(New TypedValue(5005, lstType3.Items(i).ToString))
            Next
            ReturnValue.Add(New TypedValue(5017, -1))
        Else
            ReturnValue.Add(New TypedValue(5019, 0))
        End If

        ReturnValue.Add(New TypedValue(5017, -1))

        ReturnValue.Add(New TypedValue(5016, -1))
        ReturnValue.Add(New TypedValue(5005, "type4"))
        j = lstType4.Items.Count
        If j > 0 Then
            ReturnValue.Add(New TypedValue(5016, -1))

            For i = 0 To j - 1
                ReturnValue.Add(New TypedValue(5005, lstType4.Items(i).ToString))
            Next
            ReturnValue.Add(New TypedValue(5017, -1))

        Else
            ReturnValue.Add(New TypedValue(5019, 0))
        End If

        ReturnValue.Add(New TypedValue(5017, -1))

        ' Closing here is the only path that leaves ReturnValue filled with the groups.
        Me.Close()
    End Sub

    Private Sub cmdAddToStorm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddToStorm.Click
        ' Removing an item from Items also drops it from SelectedItems, so the count falls by one
        ' on each pass. The loop ends after every selected name has moved.
        While lstAllNetworks.SelectedItems.Count > 0
            lstStorm.Items.Add(lstAllNetworks.SelectedItems(0).ToString)
            lstAllNetworks.Items.Remove(lstAllNetworks.SelectedItems(0))
        End While
    End Sub

    ''' <summary>
    ''' Only SelectedItem is moved, so if several names are selected, just the first returns to the
    ''' unassigned list.
    ''' </summary>
    Private Sub cmdRemoveFromStorm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveFromStorm.Click
        If lstStorm.SelectedItem Is Nothing Then
            Exit Sub
        End If
        lstAllNetworks.Items.Add(lstStorm.SelectedItem.ToString)
        lstStorm.Items.Remove(lstStorm.SelectedItem)
    End Sub

    ''' <summary>
    ''' Moves all selected names into the sanitary list, in the same way as the storm button.
    ''' </summary>
    Private Sub cmdAddToSanitary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddToSanitary.Click
        While lstAllNetworks.SelectedItems.Count > 0
            lstSanitary.Items.Add(lstAllNetworks.SelectedItems(0).ToString)
            lstAllNetworks.Items.Remove(lstAllNetworks.SelectedItems(0))
        End While
    End Sub

    Private Sub cmdRemoveFromSanitary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveFromSanitary.Click
        If lstSanitary.SelectedItem Is Nothing Then
            Exit Sub
        End If
        lstAllNetworks.Items.Add(lstSanitary.SelectedItem.ToString)
        lstSanitary.Items.Remove(lstSanitary.SelectedItem)
    End Sub

    Private Sub cmdAddToType3_Click(sender As System.Object, e As System.EventArgs) Handles cmdAddToType3.Click
        While lstAllNetworks.SelectedItems.Count > 0
            lstType3.Items.Add(lstAllNetworks.SelectedItems(0).ToString)
            lstAllNetworks.Items.Remove(lstAllNetworks.SelectedItems(0))
        End While
    End Sub

    ''' <summary>
    ''' Does nothing when no item is selected; otherwise it returns one name to the unassigned list.
    ''' </summary>
    Private Sub cmdRemoveFromType3_Click(sender As System.Object, e As System.EventArgs) Handles cmdRemoveFromType3.Click
        If lstType3.SelectedItem Is Nothing Then
            Exit Sub
        End If
        lstAllNetworks.Items.Add(lstType3.SelectedItem.ToString)
        lstType3.Items.Remove(lstType3.SelectedItem)
    End Sub


    Private Sub cmdAddToType4_Click(sender As System.Object, e As System.EventArgs) Handles cmdAddToType4.Click
        While lstAllNetworks.SelectedItems.Count > 0
            lstType4.Items.Add(lstAllNetworks.SelectedItems(0).ToString)
            lstAllNetworks.Items.Remove(lstAllNetworks.SelectedItems(0))
        End While
    End Sub


    ''' <summary>
    ''' Returns a single type4 name to the unassigned list, the same as the other remove buttons.
    ''' </summary>
    Private Sub cmdRemoveFromType4_Click(sender As System.Object, e As System.EventArgs) Handles cmdRemoveFromType4.Click
        If lstType4.SelectedItem Is Nothing Then
            Exit Sub
        End If
        lstAllNetworks.Items.Add(lstType4.SelectedItem.ToString)
        lstType4.Items.Remove(lstType4.SelectedItem)
    End Sub

    ''' <summary>
    ''' Empties all group lists and lists every network in the document again, discarding the
    ''' prefilled assignments. The band and name text boxes keep their values.
    ''' </summary>
    Private Sub cmdReset_Click(sender As System.Object, e As System.EventArgs) Handles cmdReset.Click
        lstAllNetworks.Items.Clear()
        lstSanitary.Items.Clear()
        lstStorm.Items.Clear()
        lstType3.Items.Clear()
        lstType4.Items.Clear()
        ' Without this clear, networks prefilled by LoadData would stay hidden from the reloaded
        ' list.
        PipeNetworksAlreadyUsedAtStartup.Clear()
        LoadPipeNetworksIntoForm()
    End Sub


    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
    End Sub
End Class
