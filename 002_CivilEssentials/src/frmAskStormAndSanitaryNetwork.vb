' Lets the user sort the active drawing's Civil 3D pipe networks into four groups (sanitary,
' storm, type3 and type4), each with a band value and a name, and hands the result back as a
' ResultBuffer. The caller fills InputArgs and calls LoadData before the form loads. LoadData puts
' the saved choices into the text boxes and group lists and records the names already assigned, so
' the Load handler lists only the remaining networks in the pool list. The Add and Remove buttons
' move names between the pool and a group. OK rebuilds ReturnValue from the controls, while Cancel
' sets it to Nothing.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.EditorInput
Imports System.Collections.Generic
Imports System.Linq

Public Class frmAskStormAndSanitaryNetwork
    ''' <summary>
    ''' Replaced with a freshly built buffer by OK and set to Nothing by Cancel, so the caller reads
    ''' it only after the form has closed.
    ''' </summary>
    Public ReturnValue As New ResultBuffer
    ''' <summary>
    ''' Holds the network names that LoadData placed in a group list, so LoadPipeNetworksIntoForm
    ''' can keep them out of the pool. Reset clears it so that every network returns to the pool.
    ''' </summary>
    Dim PipeNetworksAlreadyUsedAtStartup As New ArrayList
    Public InputArgs As ResultBuffer
    ''' <summary>
    ''' Must run before the Load event. If it runs later, the pool has already been filled, and a
    ''' name can then appear both in the pool and in a group. Each scalar group takes element 0 of
    ''' the group that GetGroup returns. A missing group leaves its control untouched.
    ''' </summary>
    Public Sub LoadData()
        Dim B As ResultBuffer = ceResultBuffer.GetGroup(InputArgs, "SanitaryBand")
        If B IsNot Nothing Then txtSanitaryBand.Text = B.AsArray(0).Value

        B = ceResultBuffer.GetGroup(InputArgs, "StormBand")
        If B IsNot Nothing Then txtStormBand.Text = B.AsArray(0).Value


        B = ceResultBuffer.GetGroup(InputArgs, "Type3Band")
        If B IsNot Nothing Then txtType3Band.Text = B.AsArray(0).Value

        B = ceResultBuffer.GetGroup(InputArgs, "Type4Band")
        If B IsNot Nothing Then txtType4Band.Text = B.AsArray(0).Value

        B = ceResultBuffer.GetGroup(InputArgs, "SanitaryName")
        If B IsNot Nothing Then txtSanitaryName.Text = B.AsArray(0).Value

        B = ceResultBuffer.GetGroup(InputArgs, "StormName")
        If B IsNot Nothing Then txtStormName.Text = B.AsArray(0).Value

        B = ceResultBuffer.GetGroup(InputArgs, "Type3Name")
        If B IsNot Nothing Then txtType3Name.Text = B.AsArray(0).Value

        B = ceResultBuffer.GetGroup(InputArgs, "Type4Name")
        If B IsNot Nothing Then txtType4Name.Text = B.AsArray(0).Value

        B = ceResultBuffer.GetGroup(InputArgs, "sanitary")
        If B IsNot Nothing Then
            ' Reads only the inner elements and skips the first and last. For example, a group
            ' whose upper bound is 4 yields the items at indices 1, 2 and 3.
            For i = 1 To B.AsArray.GetUpperBound(0) - 1
                lstSanitary.Items.Add(B.AsArray(i).Value)
                ' Recording the name here is what hides the network from the pool when the form
                ' loads.
                PipeNetworksAlreadyUsedAtStartup.Add(B.AsArray(i).Value)
            Next
        End If

        B = ceResultBuffer.GetGroup(InputArgs, "storm")
        If B IsNot Nothing Then
            For i = 1 To B.AsArray.GetUpperBound(0) - 1
                lstStorm.Items.Add(B.AsArray(i).Value)
                PipeNetworksAlreadyUsedAtStartup.Add(B.AsArray(i).Value)
            Next
        End If

        B = ceResultBuffer.GetGroup(InputArgs, "type3")
        If B IsNot Nothing Then
            For i = 1 To B.AsArray.GetUpperBound(0) - 1
                lstType3.Items.Add(B.AsArray(i).Value)
                PipeNetworksAlreadyUsedAtStartup.Add(B.AsArray(i).Value)
            Next
        End If

        B = ceResultBuffer.GetGroup(InputArgs, "type4")
        If B IsNot Nothing Then
            For i = 1 To B.AsArray.GetUpperBound(0) - 1
                lstType4.Items.Add(B.AsArray(i).Value)
                PipeNetworksAlreadyUsedAtStartup.Add(B.AsArray(i).Value)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Relies on LoadData having already filled the exclusion list, because the pool is built only
    ''' once, here.
    ''' </summary>
    Private Sub frmAskStormAndSanitaryNetwork_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ToolTip1.SetToolTip(cmdReset, "This button will clear all the groups , and reload the list of pipe networks that are available in the drawing")
        LoadPipeNetworksIntoForm()
    End Sub

''' <summary>
''' Uses the Civil 3D pipe COM interface through ceApp.PipeCOMApp and walks the active document's
''' networks. A name is skipped when ArrayList.Contains finds an equal string, which is a
''' case-sensitive comparison.
''' </summary>
Private Sub LoadPipeNetworksIntoForm()


        Dim app As Autodesk.AECC.Interop.UiPipe.IAeccPipeApplication = ceApp.PipeCOMApp
        Dim aDoc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument = app.ActiveDocument

        For Each aNet As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork In aDoc.PipeNetworks
            If Not PipeNetworksAlreadyUsedAtStartup.Contains(aNet.Name) Then lstAllNetworks.Items.Add(aNet.Name)
        Next

    End Sub
    ''' <summary>
    ''' Nothing is the signal that the user cancelled, and it is distinct from the empty buffer the
    ''' field starts with.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ReturnValue = Nothing
        Me.Close()
    End Sub

    ''' <summary>
    ''' Band texts are passed as strings to AddDoubleToResult, which does any numeric conversion.
    ''' Each network group is then written as a list of its key followed by either a nested list of
    ''' names or nil, always in the order sanitary, storm, type3, type4.
    ''' </summary>
    Private Sub cmOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmOk.Click
        ReturnValue = New ResultBuffer
        ceResultBuffer.AddDoubleToResult(ReturnValue, "SanitaryBand", txtSanitaryBand.Text)
        ceResultBuffer.AddDoubleToResult(ReturnValue, "StormBand", txtStormBand.Text)
        ceResultBuffer.AddDoubleToResult(ReturnValue, "Type3Band", txtType3Band.Text)
        ceResultBuffer.AddDoubleToResult(ReturnValue, "Type4Band", txtType4Band.Text)

        ceResultBuffer.AddStringToResult(ReturnValue, "SanitaryName", txtSanitaryName.Text)
        ceResultBuffer.AddStringToResult(ReturnValue, "StormName", txtStormName.Text)
        ceResultBuffer.AddStringToResult(ReturnValue, "Type3Name", txtType3Name.Text)
        ceResultBuffer.AddStringToResult(ReturnValue, "Type4Name", txtType4Name.Text)


        '______________Add sanitary______________________
        ReturnValue.Add(New TypedValue(LispDataType.ListBegin, -1))
        ReturnValue.Add(New TypedValue(LispDataType.Text, "sanitary"))

        Dim Count As Integer = lstSanitary.Items.Count
        Dim i As Integer
        ' For example, storm entries "A" and "B" produce ListBegin, "storm", ListBegin, "A", "B",
        ' ListEnd, ListEnd. An empty list produces ListBegin, "storm", Nil, ListEnd.
        If Count > 0 Then
            ReturnValue.Add(New TypedValue(LispDataType.ListBegin, -1))
            For i = 0 To Count - 1
                ReturnValue.Add(New TypedValue(LispDataType.Text, lstSanitary.Items(i).ToString()))
            Next
            ReturnValue.Add(New TypedValue(LispDataType.ListEnd, -1))
        Else
            ' An empty group is written as nil rather than as an empty nested list.
            ReturnValue.Add(New TypedValue(LispDataType.Nil, 0))
        End If

        ReturnValue.Add(New TypedValue(LispDataType.ListEnd, -1))

        '_________________Add storm_____________________


        ReturnValue.Add(New TypedValue(LispDataType.ListBegin, -1))
        ReturnValue.Add(New TypedValue(LispDataType.Text, "storm"))

        Count = lstStorm.Items.Count
        If Count > 0 Then
            ReturnValue.Add(New TypedValue(LispDataType.ListBegin, -1))
            For i = 0 To Count - 1
                ReturnValue.Add(New TypedValue(LispDataType.Text, lstStorm.Items(i).ToString()))
            Next
            ReturnValue.Add(New TypedValue(LispDataType.ListEnd, -1))
        Else
            ReturnValue.Add(New TypedValue(LispDataType.Nil, 0))
        End If

        ReturnValue.Add(New TypedValue(LispDataType.ListEnd, -1))

        '_________________Add type3_____________________
        ReturnValue.Add(New TypedValue(LispDataType.ListBegin, -1))
        ReturnValue.Add(New TypedValue(LispDataType.Text, "type3"))

        Count = lstType3.Items.Count
        If Count > 0 Then
            ReturnValue.Add(New TypedValue(LispDataType.ListBegin, -1))
            For i = 0 To Count - 1
                ReturnValue.Add(New TypedValue(LispDataType.Text, lstType3.Items(i).ToString()))
            Next
            ReturnValue.Add(New TypedValue(LispDataType.ListEnd, -1))
        Else
            ReturnValue.Add(New TypedValue(LispDataType.Nil, 0))
        End If

        ReturnValue.Add(New TypedValue(LispDataType.ListEnd, -1))

        '_________________Add type4_____________________
        ReturnValue.Add(New TypedValue(LispDataType.ListBegin, -1))
        ReturnValue.Add(New TypedValue(LispDataType.Text, "type4"))

        Count = lstType4.Items.Count
        If Count > 0 Then
            ReturnValue.Add(New TypedValue(LispDataType.ListBegin, -1))
            For i = 0 To Count - 1
                ReturnValue.Add(New TypedValue(LispDataType.Text, lstType4.Items(i).ToString()))
            Next
            ReturnValue.Add(New TypedValue(LispDataType.ListEnd, -1))
        Else
            ReturnValue.Add(New TypedValue(LispDataType.Nil, 0))
        End If

        ReturnValue.Add(New TypedValue(LispDataType.ListEnd, -1))

       ' Closing right after the build means the caller sees the complete buffer.
       Me.Close()

    End Sub

    ''' <summary>
    ''' Removing a name from the pool also drops it from SelectedItems. Taking index 0 on each pass
    ''' therefore moves every selected name in turn and ends when none are left. Looping with For
    ''' Each over SelectedItems while removing from it would break that enumeration.
    ''' </summary>
    Private Sub cmdAddToStorm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddToStorm.Click
        If lstAllNetworks.SelectedItems.Count > 0 Then
            While lstAllNetworks.SelectedItems.Count > 0
                lstStorm.Items.Add(lstAllNetworks.SelectedItems(0).ToString)
                lstAllNetworks.Items.Remove(lstAllNetworks.SelectedItems(0))
            End While
        End If

    End Sub

    ''' <summary>
    ''' SelectedItem is only the first selected entry, so each click moves one name back. That name
    ''' goes to the end of the pool, not to its former position.
    ''' </summary>
    Private Sub cmdRemoveFromStorm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveFromStorm.Click
        If lstStorm.SelectedItem Is Nothing Then Exit Sub
        lstAllNetworks.Items.Add(lstStorm.SelectedItem.ToString)
        lstStorm.Items.Remove(lstStorm.SelectedItem)
    End Sub

    ''' <summary>
    ''' Works the same way as the storm add handler, but targets the sanitary list.
    ''' </summary>
    Private Sub cmdAddToSanitary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddToSanitary.Click
        If lstAllNetworks.SelectedItems.Count > 0 Then
            While lstAllNetworks.SelectedItems.Count > 0
                lstSanitary.Items.Add(lstAllNetworks.SelectedItems(0).ToString)
                lstAllNetworks.Items.Remove(lstAllNetworks.SelectedItems(0))
            End While
        End If
    End Sub

    ''' <summary>
    ''' Moves one name per click back to the end of the pool.
    ''' </summary>
    Private Sub cmdRemoveFromSanitary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveFromSanitary.Click
        If lstSanitary.SelectedItem Is Nothing Then Exit Sub
        lstAllNetworks.Items.Add(lstSanitary.SelectedItem.ToString)
        lstSanitary.Items.Remove(lstSanitary.SelectedItem)
    End Sub

    ''' <summary>
    ''' Works the same way as the storm add handler, but targets the type3 list.
    ''' </summary>
    Private Sub cmdAddToType3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddToType3.Click
        If lstAllNetworks.SelectedItems.Count > 0 Then
            While lstAllNetworks.SelectedItems.Count > 0
                lstType3.Items.Add(lstAllNetworks.SelectedItems(0).ToString)
                lstAllNetworks.Items.Remove(lstAllNetworks.SelectedItems(0))
            End While
        End If
    End Sub

    ''' <summary>
    ''' Moves one name per click back to the end of the pool.
    ''' </summary>
    Private Sub cmdRemoveFromType3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveFromType3.Click
        If lstType3.SelectedItem Is Nothing Then Exit Sub
        lstAllNetworks.Items.Add(lstType3.SelectedItem.ToString)
        lstType3.Items.Remove(lstType3.SelectedItem)
    End Sub

    ''' <summary>
    ''' Works the same way as the storm add handler, but targets the type4 list.
    ''' </summary>
    Private Sub cmdAddToType4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddToType4.Click
        If lstAllNetworks.SelectedItems.Count > 0 Then
            While lstAllNetworks.SelectedItems.Count > 0
                lstType4.Items.Add(lstAllNetworks.SelectedItems(0).ToString)
                lstAllNetworks.Items.Remove(lstAllNetworks.SelectedItems(0))
            End While
        End If
    End Sub

    ''' <summary>
    ''' Moves one name per click back to the end of the pool.
    ''' </summary>
    Private Sub cmdRemoveFromType4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveFromType4.Click
        If lstType4.SelectedItem Is Nothing Then Exit Sub
        lstAllNetworks.Items.Add(lstType4.SelectedItem.ToString)
        lstType4.Items.Remove(lstType4.SelectedItem)
    End Sub

    ''' <summary>
    ''' Throws away the group assignments that came from InputArgs and puts every network in the
    ''' drawing back in the pool. The band and name text boxes keep their current values.
    ''' </summary>
    Private Sub cmdReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReset.Click
        Me.lstAllNetworks.Items.Clear()
        Me.lstSanitary.Items.Clear()
        Me.lstStorm.Items.Clear()
        Me.lstType3.Items.Clear()
        Me.lstType4.Items.Clear()
        ' Clearing the list first is required; without it, networks from the original input would
        ' stay hidden from the reloaded pool.
        PipeNetworksAlreadyUsedAtStartup.Clear()
        LoadPipeNetworksIntoForm()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click

    End Sub
End Class
