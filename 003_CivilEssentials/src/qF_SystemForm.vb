' Flattens a Windows Forms control tree into a list, then builds name lookups and state snapshots
' from that list. solleRen_GetAllFormsControls and solleRen_GetAllFormsControlsToArrayListObject
' call each other to walk the tree depth-first, visiting each parent before its children.
' solleRen_GetControlByName searches that flat list, and solleRen_GetStateOfForm turns it into
' nested ArrayLists of key/value pairs. Every function walks the tree again on each call, so
' results match the controls as they are at that moment and nothing is kept between calls.
Imports System.Windows.Forms
Imports System.Reflection
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Linq


Module qF_SystemForm

    ''' <summary>
    ''' Returns the first control, in the depth-first order of solleRen_GetAllFormsControls, whose
    ''' name matches after both sides are upper-cased and trimmed, so " btnOK" finds a control named
    ''' "BtnOk". If two controls share a name, the one met earlier in the walk wins, and no match
    ''' gives Nothing. containerObj must be a Control, because the cast runs before the Try.
    ''' </summary>
    Function solleRen_GetControlByName(ByRef containerObj As Object, ByVal name As String) As Control
        Dim AllControl As Control() = solleRen_GetAllFormsControls(CType(containerObj, Control))
        ' An exception while comparing, such as a Nothing name argument making ToUpper fail,
        ' becomes a Nothing result instead of propagating.
        Try
            For Each c As Control In AllControl
                If c.Name.ToUpper.Trim = name.ToUpper.Trim Then
                    Return c
                End If
            Next
        Catch ex As Exception
            Return Nothing
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds a snapshot with one record per recognised control; each record is an ArrayList of
    ''' two-element [key, value] ArrayLists. A record starts with Name and Type pairs, then holds
    ''' the state: Text for tab, group, text box, label and button controls, Checked for check and
    ''' radio buttons, a Decimal Value for NumericUpDown, and Index plus SelectedItem for ComboBox.
    ''' A checked CheckBox chkA yields [[Name, chkA], [Type, CheckBox], [Checked, True]].
    ''' </summary>
    Function solleRen_GetStateOfForm(ByVal q_Cm As Control) As ArrayList
        Dim aloResult As New ArrayList
        Dim allControls() As Control = solleRen_GetAllFormsControls(q_Cm)
        Dim tr_LtT As ArrayList
        Dim tr_LT As ArrayList
        ' tr_LtT is a scratch pair and tr_LT the current record, and both are reused. That is why
        ' every Add below stores a New ArrayList copy and not the list itself; otherwise the later
        ' Clear calls would empty entries already stored.
        tr_LtT = New ArrayList
        tr_LT = New ArrayList
        For Each ct As Control In allControls
            tr_LtT.Clear()
            tr_LT.Clear()
            ' Matching is on the exact runtime type name, so a class derived from, say, TextBox
            ' has its own name and falls through without producing a record.
            Select Case ct.GetType.Name
                Case "TabControl"
                    With CType(ct, TabControl)
                        tr_LtT.Add("Name")
                        tr_LtT.Add(.Name)
                        tr_LT.Add(New ArrayList(tr_LtT))
                        tr_LtT.Clear()
                        tr_LtT.Add("Type")
                        tr_LtT.Add("TabControl")
                        tr_LT.Add(New ArrayList(tr_LtT))
                        tr_LtT.Clear()
                        tr_LtT.Add("Text")
                        tr_LtT.Add(.Text)
                        tr_LT.Add(New ArrayList(tr_LtT))
                        tr_LtT.Clear()
                    End With
                    Exit Select
                Case "TabPage"
                    With CType(ct, TabPage)
                        tr_LtT.Add("Name")
                        tr_LtT.Add(.Name)
                        tr_LT.Add(New ArrayList(tr_LtT))
                        tr_LtT.Clear()
                        tr_LtT.Add("Type")
                        tr_LtT.Add("TabPage")
                        tr_LT.Add(New ArrayList(tr_LtT))
                        tr_LtT.Clear()
                        tr_LtT.Add("Text")
                        tr_LtT.Add(.Text)
                        tr_LT.Add(New ArrayList(tr_LtT))
                        tr_LtT.Clear()
                    End With
                    Exit Select

                Case "GroupBox"
                    With CType(ct, GroupBox)
                        tr_LtT.Add("Name")
                        tr_LtT.Add(.Name)
                        tr_LT.Add(New ArrayList(tr_LtT))
                        tr_LtT.Clear()
                        tr_LtT.Add("Type")
                        tr_LtT.Add("GroupBox")
                        tr_LT.Add(New ArrayList(tr_LtT))
                        tr_LtT.Clear()
                        tr_LtT.Add("Text")
                        tr_LtT.Add(.Text)
                        tr_LT.Add(New ArrayList(tr_LtT))
                        tr_LtT.Clear()
                    End With
                    Exit Select

                Case "TextBox"
                    With CType(ct, TextBox)
                        tr_LtT.Add("Name")
                        tr_LtT.Add(.Name)
                        tr_LT.Add(New ArrayList(tr_LtT))
                        tr_LtT.Clear()
                        tr_LtT.Add("Type")
                        tr_LtT.Add("TextBox")
                        tr_LT.Add(New ArrayList(tr_LtT))
                        tr_LtT.Clear()
                        tr_LtT.Add("Text")
                        tr_LtT.Add(.Text)
                        tr_LT.Add(New ArrayList(tr_LtT))
                        tr_LtT.Clear()
                    End With
                    Exit Select

                Case "Label"
                    With CType(ct, Label)
                        tr_LtT.Add("Name")
                        tr_LtT.Add(.Name)
                        tr_LT.Add(New ArrayList(tr_LtT))
                        tr_LtT.Clear()
                        tr_LtT.Add("Type")
                        tr_LtT.Add("Label")
                        tr_LT.Add(New ArrayList(tr_LtT))
                        tr_LtT.Clear()
                        tr_LtT.Add("Text")
                        tr_LtT.Add(.Text)
                        tr_LT.Add(New ArrayList(tr_LtT))
                        tr_LtT.Clear()
                    End With
                    Exit Select

                Case "ComboBox"
                    With CType(ct, ComboBox)
                        ' SelectedIndex is -1 when nothing is selected, and that -1 is still
                        ' recorded as Index.
                        Dim SelectedIndex_ As Integer = .SelectedIndex
                        tr_LtT.Add("Name")
                        tr_LtT.Add(.Name)
                        tr_LT.Add(New ArrayList(tr_LtT))
                        tr_LtT.Clear()
                        tr_LtT.Add("Type")
                        tr_LtT.Add("ComboBox")
                        tr_LT.Add(New ArrayList(tr_LtT))
                        tr_LtT.Clear()
                        tr_LtT.Add("Index")
                        tr_LtT.Add(SelectedIndex_)
                        tr_LT.Add(New ArrayList(tr_LtT))
                        tr_LtT.Clear()
                        tr_LtT.Add("SelectedItem")
                        ' A missing selection is recorded as an empty string, so this value is
                        ' always a String.
                        If .SelectedItem Is Nothing Then
                            tr_LtT.Add("")
                        Else
                            tr_LtT.Add(.SelectedItem.ToString)
                        End If

                        tr_LT.Add(New ArrayList(tr_LtT))
                    End With
                    Exit Select

                Case "CheckBox"
                    With CType(ct, CheckBox)
                        tr_LtT.Add("Name")
                        tr_LtT.Add(.Name)
                        tr_LT.Add(New ArrayList(tr_LtT))
                        tr_LtT.Clear()
                        tr_LtT.Add("Type")
                        tr_LtT.Add("CheckBox")
                        tr_LT.Add(New ArrayList(tr_LtT))
                        tr_LtT.Clear()
                        tr_LtT.Add("Checked")
                        tr_LtT.Add(.Checked)
                        tr_LT.Add(New ArrayList(tr_LtT))
                        tr_LtT.Clear()
                    End With
                    Exit Select
                Case "RadioButton"
                    With CType(ct, RadioButton)
                        tr_LtT.Add("Name")
                        tr_LtT.Add(.Name)
                        tr_LT.Add(New ArrayList(tr_LtT))
                        tr_LtT.Clear()
                        tr_LtT.Add("Type")
                        tr_LtT.Add("RadioButton")
                        tr_LT.Add(New ArrayList(tr_LtT))
                        tr_LtT.Clear()
                        tr_LtT.Add("Checked")
                        tr_LtT.Add(.Checked)
                        tr_LT.Add(New ArrayList(tr_LtT))
                        tr_LtT.Clear()
                    End With
                    Exit Select

                Case "Button"
                    With CType(ct, Button)
                        tr_LtT.Add("Name")
                        tr_LtT.Add(.Name)
                        tr_LT.Add(New ArrayList(tr_LtT))
                        tr_LtT.Clear()
                        tr_LtT.Add("Type")
                        tr_LtT.Add("Button")
                        tr_LT.Add(New ArrayList(tr_LtT))
                        tr_LtT.Clear()
                        tr_LtT.Add("Text")
                        tr_LtT.Add(.Text)
                        tr_LT.Add(New ArrayList(tr_LtT))
                        tr_LtT.Clear()
                    End With
                    Exit Select

                Case "NumericUpDown"
                    With CType(ct, NumericUpDown)
                        tr_LtT.Add("Name")
                        tr_LtT.Add(.Name)
                        tr_LT.Add(New ArrayList(tr_LtT))
                        tr_LtT.Clear()
                        tr_LtT.Add("Type")
                        tr_LtT.Add("NumericUpDown")
                        tr_LT.Add(New ArrayList(tr_LtT))
                        tr_LtT.Clear()
                        tr_LtT.Add("Value")
                        tr_LtT.Add(.Value)
                        tr_LT.Add(New ArrayList(tr_LtT))
                        tr_LtT.Clear()
                    End With
                    Exit Select

            End Select
            ' A control of an unrecognised type leaves tr_LT empty and is omitted. The record is
            ' copied because tr_LT is cleared at the top of the next iteration.
            If tr_LT.Count > 0 Then
                aloResult.Add(New ArrayList(tr_LT))
            End If
        Next

        Return aloResult
    End Function


    ''' <summary>
    ''' Collects the named descendants of q_CL in pre-order: each named child, then its own named
    ''' descendants, then the next sibling. The recursion sits inside the name test, so a control
    ''' with an empty Name is left out together with its whole subtree, even when the controls
    ''' inside it are named. q_CL itself is never included.
    ''' </summary>
    Function solleRen_GetAllFormsControlsToArrayListObject(ByVal q_CL As Control) As ArrayList
        Dim aloResult As ArrayList = New ArrayList
        Dim ControlCollection As Control.ControlCollection = q_CL.Controls
        Dim ControlList As List(Of Control) = New List(Of Control)
        Dim tempControl As Control
        For Each tempControl In ControlCollection
            If (tempControl.Name <> "") Then
                aloResult.Add(tempControl)
                ControlList.Add(tempControl)
                If ((tempControl.Controls.Count > 0)) Then
                    ' Descends into every child list; unnamed children are skipped by the
                    ' recursive call itself.
                    ' Recursion goes through solleRen_GetAllFormsControls, which calls back into
                    ' this function for the subtree.
                    aloResult.AddRange(solleRen_GetAllFormsControls(tempControl))
                    For Each c As Control In aloResult
                        ControlList.Add(c)
                    Next
                End If
            End If

        Next
        Return aloResult
    End Function

    ''' <summary>
    ''' Returns the ArrayList walk as a typed Control array in the same order. With no named
    ''' children, Count - 1 is -1, which declares a zero-length array, and the loop from 0 to -1
    ''' never runs, so the result is an empty array, not Nothing.
    ''' </summary>
    Function solleRen_GetAllFormsControls(ByVal q_CL As Control) As Control()
        Dim aloResult As ArrayList = solleRen_GetAllFormsControlsToArrayListObject(q_CL)
        Dim vrReturn(aloResult.Count - 1) As Control
        For i As Integer = 0 To vrReturn.Length - 1
            vrReturn(i) = CType(aloResult(i), Control)
        Next
        Return vrReturn
    End Function
End Module
