' Writes the state of chosen controls into a drawing dictionary as TypedValue entries and later
' writes it back into the controls. solleRen_WinFormStateToAcadDictArray flattens the
' solleRen_GetStateOfForm snapshot into a sequence in which each control, and each of its keys,
' sits between matching marker strings built from the name and q_VarSeparator.
' solleRen_SaveFormStateToAutoCADDictionary passes that sequence to
' XRecords.qF_OverWrtieOrNewDict. solleRen_RestoreFormStateFromDictionary reads the stored
' sequence back, looks up each control's block with XRecords.GetDictVar by the same names and
' separator, and sets properties on controls found by solleRen_GetControlByName. Save and restore
' must use the same separator and control names.
Imports System.Windows.Forms
Imports System.Reflection
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Linq


''' <summary>
''' Converts snapshots from solleRen_GetStateOfForm to and from TypedValue lists stored in a named
''' drawing dictionary.
''' </summary>
Module qM_WinAcad
    ''' <summary>
    ''' With separator "|" and a checked CheckBox chkA, the output is (1,"chkA|"), (1,"Name|"),
    ''' (1,"chkA"), (1,"Name|"), (1,"Type|"), (1,"CheckBox"), (1,"Type|"), (1,"Checked|"),
    ''' (290,True), (1,"Checked|"), (1,"chkA|"). Controls come out in q_ExportControl order, not in
    ''' form order.
    ''' </summary>
    Function solleRen_WinFormStateToAcadDictArray( _
        ByVal q_Cm As Control, _
        ByVal q_ExportControl() As String, _
        ByVal q_VarSeparator As String _
    ) As TypedValue()


        Dim tr_Re As New List(Of TypedValue)
        Dim tr_Lt As New ArrayList
        tr_Lt.Clear()
        tr_Lt = New ArrayList(solleRen_GetStateOfForm(q_Cm))

        For Each ctNme As String In q_ExportControl
            Dim formData As New ArrayList
            ' Picks the snapshot record whose Name pair equals ctNme. The name is compared as
            ' stored, without the trimming that solleRen_GetControlByName applies, and when
            ' several records match, the last one wins.
            For Each cont As ArrayList In tr_Lt
                Dim formData_Result As ArrayList = solleRen_AssocArrayList(cont, "Name")
                If formData_Result.Count > 0 Then
                    With CType(formData_Result(0), ArrayList)
                        If CObj(ctNme) = .Item(1) Then formData = New ArrayList(cont)
                    End With
                End If
            Next
            Dim valueControlName As String = ctNme & q_VarSeparator

            ' The opening and closing markers are written even when no record matched, which
            ' leaves an empty block of two identical name markers.
            tr_Re.Add(New TypedValue(1, valueControlName))
            For Each vrData As ArrayList In formData
                Dim FirstItem As String = vrData.Item(0) + q_VarSeparator
                tr_Re.Add(New TypedValue(1, FirstItem))

                ' Values are written under DXF group codes by type: strings 1, 32-bit integers 90,
                ' Double and Decimal as 40 reals, and Booleans 290. A value of any other type is
                ' dropped, while its key markers are still written.
                For attrI As Integer = 1 To vrData.Count - 1
                    Dim vrDataStr As String = vrData(attrI).GetType.Name.ToString

                    Select Case vrDataStr
                        Case "String"
                            tr_Re.Add(New TypedValue(1, CStr(vrData(attrI))))
                            Exit Select
                        Case "Int32"
                            tr_Re.Add(New TypedValue(90, CInt(vrData(attrI))))
                            Exit Select
                        Case "Integer"
                            tr_Re.Add(New TypedValue(90, CInt(vrData(attrI))))
                            Exit Select
                        Case "Int64"
                            tr_Re.Add(New TypedValue(90, CInt(vrData(attrI))))
                            Exit Select
                        Case "Double"
                            tr_Re.Add(New TypedValue(40, CDbl(vrData(attrI))))
                            Exit Select
                        Case "Decimal"
                            tr_Re.Add(New TypedValue(40, CDbl(vrData(attrI))))
                            Exit Select
                        Case "Boolean"
                            tr_Re.Add(New TypedValue(290, CBool(vrData(attrI))))
                            Exit Select
                    End Select

                Next

                ' Repeats the key marker after the values, so each key's values sit between two
                ' identical entries.
                tr_Re.Add(New TypedValue(1, FirstItem))
            Next

            tr_Re.Add(New TypedValue(1, valueControlName))

        Next

        ' Copies the list into an array; an empty q_ExportControl gives a zero-length array.
        Dim vrReturn(tr_Re.Count - 1) As TypedValue
        For i As Integer = 0 To tr_Re.Count - 1
            vrReturn(i) = tr_Re(i)
        Next
        Return vrReturn
    End Function

    ''' <summary>
    ''' Returns the ObjectId from XRecords.qF_OverWrtieOrNewDict unchanged. Restoring needs the same
    ''' q_ExportControl names and q_VarSeparator that were used here.
    ''' </summary>
    Function solleRen_SaveFormStateToAutoCADDictionary( _
        ByVal q_Cm As Control, _
        ByVal q_DictName As String, _
        ByVal q_ExportControl() As String, _
        ByVal q_VarSeparator As String _
    ) As ObjectId
        Dim tr_re As ObjectId
        '' '' Lấy danh sách dữ liệu các điều khiển 
        Dim vrDictData As TypedValue() = solleRen_WinFormStateToAcadDictArray(q_Cm, q_ExportControl, q_VarSeparator)

        '' '' Lưu danh sách dữ liệu lên bảng và trả kết quả
        tr_re = XRecords.qF_OverWrtieOrNewDict( _
            q_DictName, vrDictData _
        )

        Return tr_re
    End Function

    ''' <summary>
    ''' Restores only the names listed in q_ExportControl, and only the keys each type's case reads;
    ''' a ComboBox is restored from SelectedItem, and its stored Index is not read. From each lookup
    ''' result, element 1 is taken as the value and element 0 is ignored. Each listed name must
    ''' resolve through solleRen_GetControlByName to a control of the recorded type; if no control
    ''' is found, the With target is Nothing and the assignment throws.
    ''' </summary>
    Sub solleRen_RestoreFormStateFromDictionary( _
        ByVal q_Form As Control, _
        ByVal q_DictName As String, _
        ByVal q_ExportControl() As String, _
        ByVal q_VarSeparator As String _
    )
        Dim q_Dict() As TypedValue = CType(XRecords.qF_GetDict(q_DictName), TypedValue())
        ' A Nothing dictionary ends the restore with no control changed.
        If IsNothing(q_Dict) Then
            Exit Sub
        Else
            '' '' Lấy danh sách dữ liệu các điều khiển 
            For Each ctNme As String In q_ExportControl
                Dim vrDictData() As TypedValue = CType(XRecords.GetDictVar(q_Dict, ctNme, q_VarSeparator), TypedValue())

                ' A name with no stored block is skipped, and that control keeps its current
                ' state.
                If vrDictData.Length > 0 Then
                    Dim vrControlType() As TypedValue = CType(XRecords.GetDictVar(vrDictData, "Type", q_VarSeparator), TypedValue())
                    If vrControlType.Length > 0 Then
                        ' The recorded Type, not the control's current type, decides which
                        ' property is restored.
                        Select Case vrControlType(1).Value.ToString
                            Case "TabControl"
                                With CType(solleRen_GetControlByName(q_Form, ctNme), TabControl)
                                    Dim temp_Data() As TypedValue = CType(XRecords.GetDictVar(vrDictData, "Text", q_VarSeparator), TypedValue())
                                    If temp_Data.Length > 0 Then
                                        .Text = temp_Data(1).Value.ToString
                                    End If
                                End With

                            Case "TabPage"
                                With CType(solleRen_GetControlByName(q_Form, ctNme), TabPage)
                                    Dim temp_Data() As TypedValue = CType(XRecords.GetDictVar(vrDictData, "Text", q_VarSeparator), TypedValue())
                                    If temp_Data.Length > 0 Then
                                        .Text = temp_Data(1).Value.ToString
                                    End If
                                End With
                            Case "GroupBox"
                                With CType(solleRen_GetControlByName(q_Form, ctNme), GroupBox)
                                    Dim temp_Data() As TypedValue = CType(XRecords.GetDictVar(vrDictData, "Text", q_VarSeparator), TypedValue())
                                    If temp_Data.Length > 0 Then
                                        .Text = temp_Data(1).Value.ToString
                                    End If
                                End With

                            Case "TextBox"
                                With CType(solleRen_GetControlByName(q_Form, ctNme), TextBox)
                                    Dim temp_Data() As TypedValue = CType(XRecords.GetDictVar(vrDictData, "Text", q_VarSeparator), TypedValue())
                                    If temp_Data.Length > 0 Then
                                        .Text = temp_Data(1).Value.ToString
                                    End If
                                End With

                            Case "Label"
                                With CType(solleRen_GetControlByName(q_Form, ctNme), Label)
                                    Dim temp_Data() As TypedValue = CType(XRecords.GetDictVar(vrDictData, "Text", q_VarSeparator), TypedValue())
                                    If temp_Data.Length > 0 Then
                                        .Text = temp_Data(1).Value.ToString
                                    End If
                                End With

                            Case "ComboBox"
                                With CType(solleRen_GetControlByName(q_Form, ctNme), ComboBox)
                                    Dim valueData() As TypedValue = CType(XRecords.GetDictVar(vrDictData, "SelectedItem", q_VarSeparator), TypedValue())
                                    If valueData.Length > 0 Then
                                        ' The stored string selects an item only when the
                                        ' ComboBox's Items contain an equal value.
                                        .SelectedItem = valueData(1).Value.ToString
                                    End If
                                End With

                            Case "CheckBox"
                                With CType(solleRen_GetControlByName(q_Form, ctNme), CheckBox)
                                    ' These two cases read element 1 without a length check, so
                                    ' the stored block must contain a Checked entry; CBool
                                    ' converts the value's text form.
                                    Dim valueData() As TypedValue = CType(XRecords.GetDictVar(vrDictData, "Checked", q_VarSeparator), TypedValue())
                                    .Checked = CBool(valueData(1).Value.ToString)
                                End With

                            Case "RadioButton"
                                With CType(solleRen_GetControlByName(q_Form, ctNme), RadioButton)
                                    Dim valueData() As TypedValue = CType(XRecords.GetDictVar(vrDictData, "Checked", q_VarSeparator), TypedValue())
                                    .Checked = CBool(valueData(1).Value.ToString)
                                End With

                            Case "Button"
                                With CType(solleRen_GetControlByName(q_Form, ctNme), Button)
                                    Dim valueData() As TypedValue = CType(XRecords.GetDictVar(vrDictData, "Text", q_VarSeparator), TypedValue())
                                    If valueData.Length > 0 Then
                                        .Text = valueData(1).Value.ToString
                                    End If
                                End With

                            Case "NumericUpDown"
                                With CType(solleRen_GetControlByName(q_Form, ctNme), NumericUpDown)
                                    Dim valueData() As TypedValue = CType(XRecords.GetDictVar(vrDictData, "Value", q_VarSeparator), TypedValue())
                                    If valueData.Length > 0 Then
                                        ' The stored real is parsed back through its string form
                                        ' with CDec, and NumericUpDown throws for a value outside
                                        ' its Minimum and Maximum.
                                        .Value = CDec(valueData(1).Value.ToString)
                                    End If
                                End With
                        End Select
                    End If
                End If

            Next

        End If

    End Sub
End Module
