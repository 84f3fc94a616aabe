''' <summary>
''' Walks a Windows Forms control tree and returns its contents as plain data.
''' solleRen_GetAllFormsControls flattens the named descendants of a container into an array in
''' depth-first order, with each parent before its own children. It does this by mutual recursion
''' with solleRen_GetAllFormsControlsToArrayListObject. solleRen_GetControlByName searches that
''' flattened list by name. solleRen_GetStateOfForm turns the list into nested ArrayLists of
''' property name and value pairs for the control types it recognises. Every lookup and every
''' snapshot walks the tree again, so each sees the controls present at call time, and the container
''' passed in is never part of the result.
''' </summary>
Module qF_SystemForm
    ''' <summary>
    '''When Form is open,returns Control from its name (as String). Provides an approach to act on any form’s control from its name
    ''' </summary>
    Public Function solleRen_GetControlByName(ByRef containerObj As Object, ByVal name As String) As Windows.Forms.Control
        ' Only controls collected by solleRen_GetAllFormsControls can be found. An unnamed control, or
        ' one inside an unnamed container, is never returned.
        Dim tCtrlTEST() As Windows.Forms.Control = qF_SystemForm.solleRen_GetAllFormsControls(DirectCast(containerObj, Windows.Forms.Control))

        ' The DirectCast above is outside this Try, so a containerObj that is not a Control raises
        ' InvalidCastException to the caller instead of returning Nothing.
        Try
            ' The scan follows the depth-first order of the flattened list, so when two controls
            ' share a name, the one met first is returned, and an outer control comes before its
            ' own descendants.
            For Each tCtrl As Windows.Forms.Control In tCtrlTEST
                ' Both sides are upper-cased and trimmed, so case and surrounding spaces are
                ' ignored: a search for " txtwidth " finds a control named "txtWidth". A Nothing
                ' name throws here and is caught below.
                If tCtrl.Name.ToUpper.Trim = name.ToUpper.Trim Then
                    Return tCtrl
                End If
            Next
        Catch ex As Exception
            ' Any exception during the scan ends the search with Nothing, the same result as no
            ' match, so callers cannot tell the two cases apart.
            Return Nothing
        End Try

        ' Reached when nothing matches, including when the container has no named children and the
        ' list is empty.
        Return Nothing
    End Function
    ''' <summary>
    ''' Snapshots every collected control whose exact runtime type name is one of the listed cases.
    ''' The result holds one ArrayList per recognised control, and each of those holds two-element
    ''' ArrayLists of property name then value, always starting with Name and then Type. For
    ''' example, a TextBox named txtA showing 5 gives [[Name, txtA], [Type, TextBox], [Text, 5]].
    ''' </summary>
    Public Function solleRen_GetStateOfForm(q_Cm As Windows.Forms.Control) As ArrayList
        Dim arrRes As New ArrayList

        ' The snapshot keeps the depth-first order of this list, and
        ' solleRen_WinFormStateToAcadDictArray relies on Name being the first pair of each entry.
        Dim tabControls() As Windows.Forms.Control =
            qF_SystemForm.solleRen_GetAllFormsControls(q_Cm)
        '</Collect all the form controls>()

        '<Get each of the properties we are interested in>()
        Dim arrChildProperties As New ArrayList
        ' Both working lists are reused across iterations and cleared, so every stored entry must
        ' be a fresh copy made with New ArrayList rather than a reference to these lists.
        Dim arrParentProperties As New ArrayList
        '</Get each of the properties we are interested in>()

        For Each q_Ctrl In tabControls
            ' Matching uses the class name without its namespace, so a class derived from TextBox
            ' or any other listed type has its own name, falls through the Select and is not
            ' recorded.
            Dim tName As String = q_Ctrl.GetType().Name

            '<Clear the arraylists>()
            arrChildProperties.Clear()
            arrParentProperties.Clear()
            '</Clear the arraylists>()

            Select Case tName
                ' TabControl, TabPage, GroupBox, TextBox, Label and Button all record the same
                ' three pairs: Name, Type and Text.
                Case "TabControl"
                    Dim ctrl As Windows.Forms.TabControl = DirectCast(q_Ctrl, Windows.Forms.TabControl)
                    '<Child properties>()
                    arrChildProperties.Add("Name")
                    arrChildProperties.Add(ctrl.Name)
                    ' The copy is required: adding arrChildProperties itself would store the same
                    ' list for every pair, and the Clear on the next line would empty it.
                    arrParentProperties.Add(New ArrayList(arrChildProperties))
                    arrChildProperties.Clear()
                    '</Child properties>()
                    arrChildProperties.Add("Type")
                    ' This Type literal is what solleRen_RestoreFormStateFromDictionary switches
                    ' on, so it must stay equal to the Case label and the cast type.
                    arrChildProperties.Add("TabControl")
                    arrParentProperties.Add(New ArrayList(arrChildProperties))
                    arrChildProperties.Clear()
                    '<Child properties>()
                    arrChildProperties.Add("Text")
                    arrChildProperties.Add(ctrl.Text)
                    arrParentProperties.Add(New ArrayList(arrChildProperties))
                    arrChildProperties.Clear()
                    '</Child properties>()
                Case "TabPage"
                    Dim ctrl As Windows.Forms.TabPage = DirectCast(q_Ctrl, Windows.Forms.TabPage)
                    '<Child properties>()
                    arrChildProperties.Add("Name")
                    arrChildProperties.Add(ctrl.Name)
                    arrParentProperties.Add(New ArrayList(arrChildProperties))
                    arrChildProperties.Clear()
                    '</Child properties>()
                    arrChildProperties.Add("Type")
                    arrChildProperties.Add("TabPage")
                    arrParentProperties.Add(New ArrayList(arrChildProperties))
                    arrChildProperties.Clear()
                    '<Child properties>()
                    arrChildProperties.Add("Text")
                    arrChildProperties.Add(ctrl.Text)
                    arrParentProperties.Add(New ArrayList(arrChildProperties))
                    arrChildProperties.Clear()
                    '</Child properties>()
                Case "GroupBox"
                    Dim ctrl As Windows.Forms.GroupBox = DirectCast(q_Ctrl, Windows.Forms.GroupBox)
                    '<Child properties>()
                    arrChildProperties.Add("Name")
                    arrChildProperties.Add(ctrl.Name)
                    arrParentProperties.Add(New ArrayList(arrChildProperties))
                    arrChildProperties.Clear()
                    '</Child properties>()
                    arrChildProperties.Add("Type")
                    arrChildProperties.Add("GroupBox")
                    arrParentProperties.Add(New ArrayList(arrChildProperties))
                    arrChildProperties.Clear()
                    '<Child properties>()
                    arrChildProperties.Add("Text")
                    arrChildProperties.Add(ctrl.Text)
                    arrParentProperties.Add(New ArrayList(arrChildProperties))
                    arrChildProperties.Clear()
                    '</Child properties>()
                Case "TextBox"
                    Dim ctrl As Windows.Forms.TextBox = DirectCast(q_Ctrl, Windows.Forms.TextBox)
                    '<Child properties>()
                    arrChildProperties.Add("Name")
                    arrChildProperties.Add(ctrl.Name)
                    arrParentProperties.Add(New ArrayList(arrChildProperties))
                    arrChildProperties.Clear()
                    '</Child properties>()
                    arrChildProperties.Add("Type")
                    arrChildProperties.Add("TextBox")
                    arrParentProperties.Add(New ArrayList(arrChildProperties))
                    arrChildProperties.Clear()
                    '<Child properties>()
                    arrChildProperties.Add("Text")
                    arrChildProperties.Add(ctrl.Text)
                    arrParentProperties.Add(New ArrayList(arrChildProperties))
                    arrChildProperties.Clear()
                    '</Child properties>()
                Case "Label"
                    Dim ctrl As Windows.Forms.Label = DirectCast(q_Ctrl, Windows.Forms.Label)
                    '<Child properties>()
                    arrChildProperties.Add("Name")
                    arrChildProperties.Add(ctrl.Name)
                    arrParentProperties.Add(New ArrayList(arrChildProperties))
                    arrChildProperties.Clear()
                    '</Child properties>()
                    arrChildProperties.Add("Type")
                    arrChildProperties.Add("Label")
                    arrParentProperties.Add(New ArrayList(arrChildProperties))
                    arrChildProperties.Clear()
                    '<Child properties>()
                    arrChildProperties.Add("Text")
                    arrChildProperties.Add(ctrl.Text)
                    arrParentProperties.Add(New ArrayList(arrChildProperties))
                    arrChildProperties.Clear()
                    '</Child properties>()
                Case "ComboBox"
                    Dim ctrl As Windows.Forms.ComboBox = DirectCast(q_Ctrl, Windows.Forms.ComboBox)
                    ' SelectedIndex is -1 when nothing is selected, and that -1 is stored
                    ' unchanged under Index.
                    Dim selIndex As Integer = ctrl.SelectedIndex
                    '<Child properties>()
                    arrChildProperties.Add("Name")
                    arrChildProperties.Add(ctrl.Name)
                    arrParentProperties.Add(New ArrayList(arrChildProperties))
                    arrChildProperties.Clear()
                    '</Child properties>()
                    arrChildProperties.Add("Type")
                    arrChildProperties.Add("ComboBox")
                    arrParentProperties.Add(New ArrayList(arrChildProperties))
                    arrChildProperties.Clear()
                    arrChildProperties.Add("Index")
                    ' Stored boxed as an Integer, so its runtime type name is Int32 when the value
                    ' is serialised.
                    arrChildProperties.Add(selIndex)
                    arrParentProperties.Add(New ArrayList(arrChildProperties))
                    arrChildProperties.Clear()
                    '<Child properties>()
                    arrChildProperties.Add("SelectedItem")
                    ' No selection is recorded as an empty string, so the value slot is never
                    ' Nothing. Otherwise the item's ToString text is kept rather than the item
                    ' object.
                    If ctrl.SelectedItem Is Nothing Then
                        arrChildProperties.Add("")
                    Else
                        arrChildProperties.Add(ctrl.SelectedItem.ToString)
                    End If
                    ' arrChildProperties is not cleared after this last pair; the Clear at the top
                    ' of the next iteration resets it before another control uses it.
                    arrParentProperties.Add(New ArrayList(arrChildProperties))
                    '</Child properties>()
                Case "CheckBox"
                    ' CheckBox and RadioButton record Checked as a Boolean instead of Text.
                    Dim ctrl As Windows.Forms.CheckBox = DirectCast(q_Ctrl, Windows.Forms.CheckBox)
                    '<Child properties>()
                    arrChildProperties.Add("Name")
                    arrChildProperties.Add(ctrl.Name)
                    arrParentProperties.Add(New ArrayList(arrChildProperties))
                    arrChildProperties.Clear()
                    '</Child properties>()
                    arrChildProperties.Add("Type")
                    arrChildProperties.Add("CheckBox")
                    arrParentProperties.Add(New ArrayList(arrChildProperties))
                    arrChildProperties.Clear()
                    '<Child properties>()
                    arrChildProperties.Add("Checked")
                    arrChildProperties.Add(ctrl.Checked)
                    arrParentProperties.Add(New ArrayList(arrChildProperties))
                    arrChildProperties.Clear()
                    '</Child properties>()
                Case "RadioButton"
                    '<Treat radiobuttons controls as if they were checkboxes (currently no use for liaison between radiobuttons)>()
                    Dim ctrl As Windows.Forms.RadioButton = DirectCast(q_Ctrl, Windows.Forms.RadioButton)
                    '<Child properties>()
                    arrChildProperties.Add("Name")
                    arrChildProperties.Add(ctrl.Name)
                    arrParentProperties.Add(New ArrayList(arrChildProperties))
                    arrChildProperties.Clear()
                    '</Child properties>()
                    arrChildProperties.Add("Type")
                    arrChildProperties.Add("RadioButton")
                    arrParentProperties.Add(New ArrayList(arrChildProperties))
                    arrChildProperties.Clear()
                    '<Child properties>()
                    arrChildProperties.Add("Checked")
                    arrChildProperties.Add(ctrl.Checked)
                    arrParentProperties.Add(New ArrayList(arrChildProperties))
                    arrChildProperties.Clear()
                    '</Child properties>()
                Case "Button"
                    Dim ctrl As Windows.Forms.Button = DirectCast(q_Ctrl, Windows.Forms.Button)
                    '<Child properties>()
                    arrChildProperties.Add("Name")
                    arrChildProperties.Add(ctrl.Name)
                    arrParentProperties.Add(New ArrayList(arrChildProperties))
                    arrChildProperties.Clear()
                    '</Child properties>()
                    arrChildProperties.Add("Type")
                    arrChildProperties.Add("Button")
                    arrParentProperties.Add(New ArrayList(arrChildProperties))
                    arrChildProperties.Clear()
                    '<Child properties>()
                    arrChildProperties.Add("Text")
                    arrChildProperties.Add(ctrl.Text)
                    arrParentProperties.Add(New ArrayList(arrChildProperties))
                    arrChildProperties.Clear()
                    '</Child properties>()
                Case "NumericUpDown"
                    ' NumericUpDown stores Value, whose runtime type is Decimal.
                    Dim ctrl As Windows.Forms.NumericUpDown = DirectCast(q_Ctrl, Windows.Forms.NumericUpDown)
                    '<Child properties>()
                    arrChildProperties.Add("Name")
                    arrChildProperties.Add(ctrl.Name)
                    arrParentProperties.Add(New ArrayList(arrChildProperties))
                    arrChildProperties.Clear()
                    '</Child properties>()
                    arrChildProperties.Add("Type")
                    arrChildProperties.Add("NumericUpDown")
                    arrParentProperties.Add(New ArrayList(arrChildProperties))
                    arrChildProperties.Clear()
                    '<Child properties>()
                    arrChildProperties.Add("Value")
                    arrChildProperties.Add(ctrl.Value)
                    arrParentProperties.Add(New ArrayList(arrChildProperties))
                    arrChildProperties.Clear()
                    '</Child properties>()
            End Select
            ' Copied because arrParentProperties is cleared at the start of the next iteration. An
            ' unrecognised type leaves the list empty, which is what keeps that control out of the
            ' result.
            If arrParentProperties.Count > 0 Then arrRes.Add(New ArrayList(arrParentProperties))

        Next
        ' Empty when q_CL holds no named control of a listed type.
        Return arrRes
    End Function
    ''' <summary>
    ''' Collects the named direct children of q_CL, each followed by all of its named descendants,
    ''' giving a pre-order list. For a panel pnl that holds txtA and an unnamed panel holding txtB,
    ''' the result is pnl, txtA. txtB is lost along with its unnamed parent.
    ''' </summary>
    Public Function solleRen_GetAllFormsControlsToArrayListObject(q_CL As Windows.Forms.Control) As ArrayList


        Dim retArrayList As New ArrayList

        Dim ctrlList As Windows.Forms.Control.ControlCollection = q_CL.Controls
        Dim objListOfControls As New List(Of Windows.Forms.Control)

        For Each ctrl As Windows.Forms.Control In ctrlList
            ' VB string comparison treats Nothing as equal to an empty string, so a Nothing Name
            ' is also treated as unnamed.
            If ctrl.Name <> "" Then
                ' Adding the parent before its descendants gives the pre-order that first-match
                ' lookup depends on.
                retArrayList.Add(ctrl)
                objListOfControls.Add(ctrl)
                '<Deep research of all direct children with control informations>()
                If ctrl.Controls.Count > 0 Then
                    ' Descends into every child list; unnamed children are skipped
                    ' by the recursive call itself.
                    ' This is mutual recursion through solleRen_GetAllFormsControls, which calls
                    ' back into this function one nesting level down.
                    retArrayList.AddRange(
                    solleRen_GetAllFormsControls(ctrl))
                    '</Add deep research array to array of direct children control with informations>()
                    For Each elemsiConList As Windows.Forms.Control In retArrayList
                        objListOfControls.Add(elemsiConList)
                    Next
                End If
                '</Deep research of all direct children with control informations>()
            End If
        Next

        ' Holds only Control objects, which solleRen_GetAllFormsControls relies on when it casts
        ' each element.
        Return retArrayList
    End Function
    ''' <summary>
    ''' Wraps solleRen_GetAllFormsControlsToArrayListObject as a typed array; the recursion into
    ''' nested containers passes through this function.
    ''' </summary>
    Public Function solleRen_GetAllFormsControls(q_CL As Windows.Forms.Control) As Windows.Forms.Control()


        Dim retArrayList As ArrayList = solleRen_GetAllFormsControlsToArrayListObject(q_CL)

        ' An upper bound of Count - 1 gives an array of exactly Count elements; with 3 controls
        ' the bounds are 0 to 2. With no named controls the bound is -1, the array is empty and
        ' the loop does not run.
        Dim ctrlList(retArrayList.Count - 1) As Windows.Forms.Control
        For i = 0 To ctrlList.Length - 1
            ctrlList(i) = CType(retArrayList(i), Windows.Forms.Control)
        Next
        Return ctrlList

    End Function

End Module
