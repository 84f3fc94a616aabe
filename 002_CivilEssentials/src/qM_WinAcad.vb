' Saves and restores the state of chosen form controls through an AutoCAD dictionary, stored as a
' TypedValue array. solleRen_WinFormStateToAcadDictArray takes the snapshot from
' qF_SystemForm.solleRen_GetStateOfForm and keeps only the controls named in q_ExportControl. It
' lays each one out as text markers around typed values. solleRen_SaveFormStateToAutoCADDictionary
' passes that array to XRecords. solleRen_RestoreFormStateFromDictionary reads it back through
' XRecords and writes the saved values into the live controls found with
' solleRen_GetControlByName. Saving and restoring need the same names and the same q_VarSeparator,
' because the markers are built from both.
Imports Autodesk.AutoCAD.DatabaseServices

Module qM_WinAcad
    ''' <summary>
    ''' For a TextBox txtA showing 5 with separator "|", the section is "txtA|", "Name|", "txtA",
    ''' "Name|", "Type|", "TextBox", "Type|", "Text|", "5", "Text|", "txtA|". The name plus
    ''' separator opens and closes the section, each key plus separator wraps its value, and every
    ''' marker uses DxfCode.Text.
    ''' </summary>
    Public Function solleRen_WinFormStateToAcadDictArray(q_Cm As Windows.Forms.Control, q_ExportControl As String(), q_VarSeparator As String) As TypedValue()
        Dim tclSt As New List(Of TypedValue)
        '<Take the validation parameters of controls>()
        Dim arrSTOfForm As New ArrayList
        '<Erase>()
        arrSTOfForm.Clear()
        '</Erase>()
        arrSTOfForm = New ArrayList(qF_SystemForm.solleRen_GetStateOfForm(q_Cm))
        '</Take the validation parameters of controls>()

        '<Put the information into the dictionary vault>()
        For Each ctrl As String In q_ExportControl

            ' Reset for each exported name, so a name missing from the snapshot still writes its
            ' opening and closing markers with nothing between them.
            Dim arrSTOfFormCTRL As New ArrayList
            ' Every entry is checked, so if two controls share a name the last matching entry
            ' wins, whereas solleRen_GetControlByName returns the first.
            For Each arrOfCtrlProperties As ArrayList In arrSTOfForm
                ' The first element of the result is read as the Name pair, and index 1 of that
                ' pair, the control's name, is compared with ctrl.
                Dim arrOfName As ArrayList = solleRen_FilterAndData.solleRen_AssocArrayList(arrOfCtrlProperties, "Name")
                If arrOfName.Count > 0 Then '<Dans l'arraylist, retourne un array list!>()
                    Dim arrOfNametemp As ArrayList = DirectCast(arrOfName(0), ArrayList)
                    If ctrl = arrOfNametemp(1) Then
                        arrSTOfFormCTRL = New ArrayList(arrOfCtrlProperties)
                    End If
                End If
            Next
            Dim strTemp As String = ctrl & q_VarSeparator
            tclSt.Add(New TypedValue(CType(DxfCode.Text, Integer), strTemp))
            For Each arrProp As ArrayList In arrSTOfFormCTRL
                Dim key As String
                ' arrProp(0) is the property name; both operands are strings at run time, so +
                ' concatenates.
                key = CType(arrProp.Item(0) + q_VarSeparator, String)
                tclSt.Add(New TypedValue(CType(DxfCode.Text, Integer), key))

                For i = 1 To arrProp.Count - 1

                    ' The value's runtime type chooses the DXF code: String goes to Text, the
                    ' ComboBox Index (Int32) to Int32 and Checked to Bool. The NumericUpDown
                    ' Decimal is converted to Double and stored as Real. A value of any other type
                    ' writes nothing between the key markers.
                    Select Case arrProp(i).GetType.Name.ToString

                        Case "String"
                            tclSt.Add(New TypedValue(CType(DxfCode.Text, Integer), CType(arrProp(i), String)))
                        Case "Int32"
                            tclSt.Add(New TypedValue(CType(DxfCode.Int32, Integer), CType(arrProp(i), Int32)))
                        Case "Integer"
                            tclSt.Add(New TypedValue(CType(DxfCode.Int32, Integer), CType(arrProp(i), Integer)))
                        Case "Int64"
                            tclSt.Add(New TypedValue(CType(DxfCode.Int32, Integer), CType(arrProp(i), Integer)))
                        Case "Double"
                            tclSt.Add(New TypedValue(CType(DxfCode.Real, Integer), CType(arrProp(i), Double)))
                        Case "Decimal"
                            tclSt.Add(New TypedValue(CType(DxfCode.Real, Integer), CDbl(CType(arrProp(i), Decimal))))
                        Case "Boolean"
                            tclSt.Add(New TypedValue(CType(DxfCode.Bool, Integer), CType(arrProp(i), Boolean)))
                    End Select
                Next
                ' The closing key marker is identical to the opening one, so each property reads
                ' as key, values, key.
                tclSt.Add(New TypedValue(CType(DxfCode.Text, Integer), key))
            Next
            tclSt.Add(New TypedValue(CType(DxfCode.Text, Integer), strTemp))
        Next
        ' Copies the list into an exact-size array; an empty q_ExportControl gives upper bound -1
        ' and an empty array.
        Dim arrTv(tclSt.Count - 1) As TypedValue
        For i = 0 To tclSt.Count - 1
            arrTv(i) = tclSt.Item(i)
        Next

        Return arrTv
    End Function
    ''' <summary>
    ''' Serialises the state with solleRen_WinFormStateToAcadDictArray, passes it under q_DictName
    ''' to XRecords.qF_OverWrtieOrNewDict and returns the ObjectId that call gives back.
    ''' </summary>
    Public Function solleRen_SaveFormStateToAutoCADDictionary(q_Cm As Windows.Forms.Control, q_DictName As String, q_ExportControl As String(), q_VarSeparator As String) As ObjectId
        '<MODIFICAITON OF THE FORM VARIABLE INTO DICTIONARY VAR>()
        Dim arrTv() As TypedValue = solleRen_WinFormStateToAcadDictArray(q_Cm, q_ExportControl, q_VarSeparator)
        '</MODIFICAITON OF THE FORM VARIABLE INTO DICTIONARY VAR>()
        Dim res As ObjectId = XRecords.qF_OverWrtieOrNewDict(q_DictName, arrTv)
        Return res
    End Function
    ''' <summary>
    ''' Each exported name must still exist on q_Form with the class recorded under Type, since each
    ''' branch DirectCasts the lookup result to that class. Only the one property each branch reads
    ''' is written back.
    ''' </summary>
    Public Sub solleRen_RestoreFormStateFromDictionary(q_Form As Windows.Forms.Control, q_DictName As String, q_ExportControl As String(), q_VarSeparator As String)
        '<RECOVERY OF A DICTIONARY VARIABLE>()
        Dim arrTv As TypedValue() = CType(XRecords.qF_GetDict(q_DictName), TypedValue())
        '</RECOVERY OF A DICTIONARY VARIABLE>()
        If arrTv IsNot Nothing Then
            '<We have a dictionary information - get properties for each control of the form>()
            For Each ctrl As String In q_ExportControl
                ' GetDictVar is called with the control name and separator, then on its result
                ' with each property key. An empty result for the name skips the control, and each
                ' branch reads index 1 of a property result as the value.
                Dim arrTemp1 As TypedValue() = CType(XRecords.GetDictVar(arrTv, ctrl, q_VarSeparator), TypedValue())
                If arrTemp1.Length > 0 Then
                    Dim enmTemp As TypedValue() = CType(XRecords.GetDictVar(arrTemp1, CType("Type", String), q_VarSeparator), TypedValue())
                    If enmTemp.Length > 0 Then
                        ' Dispatches on the saved Type text written by solleRen_GetStateOfForm,
                        ' not on the live control's class.
                        Select Case enmTemp(1).Value.ToString()
                            Case "TabControl"
                                ' Each branch repeats the lookup with solleRen_GetControlByName,
                                ' which walks the whole form again and ignores case and
                                ' surrounding spaces.
                                Dim tabCtrl As Windows.Forms.TabControl = DirectCast(qF_SystemForm.solleRen_GetControlByName(q_Form, ctrl), Windows.Forms.TabControl)
                                Dim arrTemp1ChildProp As TypedValue() = CType(XRecords.GetDictVar(arrTemp1, CType("Text", String), q_VarSeparator), TypedValue())
                                If arrTemp1ChildProp.Length > 0 Then
                                    tabCtrl.Text = arrTemp1ChildProp(1).Value.ToString()
                                End If
                            Case "TabPage"
                                Dim tabCtrl As Windows.Forms.TabPage = DirectCast(qF_SystemForm.solleRen_GetControlByName(q_Form, ctrl), Windows.Forms.TabPage)
                                Dim arrTemp1ChildProp As TypedValue() = CType(XRecords.GetDictVar(arrTemp1, CType("Text", String), q_VarSeparator), TypedValue())
                                If arrTemp1ChildProp.Length > 0 Then
                                    tabCtrl.Text = arrTemp1ChildProp(1).Value.ToString()
                                End If
                            Case "GroupBox"
                                Dim tabCtrl As Windows.Forms.GroupBox = DirectCast(qF_SystemForm.solleRen_GetControlByName(q_Form, ctrl), Windows.Forms.GroupBox)
                                Dim arrTemp1ChildProp As TypedValue() = CType(XRecords.GetDictVar(arrTemp1, CType("Text", String), q_VarSeparator), TypedValue())
                                If arrTemp1ChildProp.Length > 0 Then
                                    tabCtrl.Text = arrTemp1ChildProp(1).Value.ToString()
                                End If
                            Case "TextBox"
                                Dim tabCtrl As Windows.Forms.TextBox = DirectCast(qF_SystemForm.solleRen_GetControlByName(q_Form, ctrl), Windows.Forms.TextBox)
                                Dim arrTemp1ChildProp As TypedValue() = CType(XRecords.GetDictVar(arrTemp1, CType("Text", String), q_VarSeparator), TypedValue())
                                If arrTemp1ChildProp.Length > 0 Then
                                    tabCtrl.Text = arrTemp1ChildProp(1).Value.ToString()
                                End If
                            Case "Label"
                                Dim tabCtrl As Windows.Forms.Label = DirectCast(qF_SystemForm.solleRen_GetControlByName(q_Form, ctrl), Windows.Forms.Label)
                                Dim arrTemp1ChildProp As TypedValue() = CType(XRecords.GetDictVar(arrTemp1, CType("Text", String), q_VarSeparator), TypedValue())
                                If arrTemp1ChildProp.Length > 0 Then
                                    tabCtrl.Text = arrTemp1ChildProp(1).Value.ToString()
                                End If
                            Case "ComboBox"
                                Dim tabCtrl As Windows.Forms.ComboBox = DirectCast(qF_SystemForm.solleRen_GetControlByName(q_Form, ctrl), Windows.Forms.ComboBox)
                                ' Only SelectedItem is read back, as its saved ToString text; the
                                ' saved Index is not used.
                                Dim arrTemp1ChildProp As TypedValue() = CType(XRecords.GetDictVar(arrTemp1, CType("SelectedItem", String), q_VarSeparator),
                                TypedValue())
                                If arrTemp1ChildProp.Length > 0 Then
                                    tabCtrl.SelectedItem = arrTemp1ChildProp(1).Value.ToString()
                                End If
                            Case "CheckBox"
                                Dim tabCtrl As Windows.Forms.CheckBox = DirectCast(qF_SystemForm.solleRen_GetControlByName(q_Form, ctrl), Windows.Forms.CheckBox)
                                Dim arrTemp1ChildProp As TypedValue() = CType(XRecords.GetDictVar(arrTemp1, CType("Checked", String), q_VarSeparator), TypedValue())
                                ' CBool parses the Boolean's stored text, True or False.
                                tabCtrl.Checked = CBool(arrTemp1ChildProp(1).Value.ToString())
                            Case "RadioButton"
                                Dim tabCtrl As Windows.Forms.RadioButton = DirectCast(qF_SystemForm.solleRen_GetControlByName(q_Form, ctrl), Windows.Forms.RadioButton)
                                Dim arrTemp1ChildProp As TypedValue() = CType(XRecords.GetDictVar(arrTemp1, CType("Checked", String), q_VarSeparator), TypedValue())
                                tabCtrl.Checked = CBool(arrTemp1ChildProp(1).Value.ToString())
                            Case "Button"
                                Dim tabCtrl As Windows.Forms.Button = DirectCast(qF_SystemForm.solleRen_GetControlByName(q_Form, ctrl), Windows.Forms.Button)
                                Dim arrTemp1ChildProp As TypedValue() = CType(XRecords.GetDictVar(arrTemp1, CType("Text", String), q_VarSeparator), TypedValue())
                                If arrTemp1ChildProp.Length > 0 Then
                                    tabCtrl.Text = arrTemp1ChildProp(1).Value.ToString()
                                End If
                            Case "NumericUpDown"
                                Dim tabCtrl As Windows.Forms.NumericUpDown = DirectCast(qF_SystemForm.solleRen_GetControlByName(q_Form, ctrl), Windows.Forms.NumericUpDown)
                                Dim arrTemp1ChildProp As TypedValue() = CType(XRecords.GetDictVar(arrTemp1, CType("Value", String), q_VarSeparator), TypedValue())
                                If arrTemp1ChildProp.Length > 0 Then
                                    ' The value saved as a Real is parsed back to Decimal; it must
                                    ' lie within the control's Minimum and Maximum, since
                                    ' NumericUpDown.Value rejects anything outside that range.
                                    tabCtrl.Value = CDec(arrTemp1ChildProp(1).Value.ToString())
                                End If
                        End Select
                    End If
                End If
            Next
        End If

    End Sub
End Module
