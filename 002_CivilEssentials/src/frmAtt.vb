' Collects options for reworking block attribute text in the active AutoCAD drawing and hands them
' back as a LISP-style result list. The caller sets qGL_Data before the form loads. Load restores
' check boxes, numeric fields, text fields and option groups from keys in that data, fills the
' layer and text-style combos from the drawing, and turns two stored handles into the attribute
' and block references that preset the combos and the tag list. CheckedChanged handlers enable
' each input only while its check box is ticked. OK writes the control states into qGL_RetVal and
' closes; Cancel sets it to Nothing, so after the form closes the caller can tell the two outcomes
' apart.
Imports System.Collections.Generic
Imports System.Collections

Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime


Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.GraphicsInterface

''' <summary>
''' Each saved setting is a (key value) pair whose key is usually the control's name. The same keys
''' are read back in Load and written in cmdOK_Click, so renaming a control or key means changing
''' both places.
''' </summary>
Public Class frmAtt

    ''' <summary>
    ''' The form's output. It is filled only by cmdOK_Click and set to Nothing by cmdCancel_Click,
    ''' so a caller that gets Nothing after the form closes should treat the dialog as cancelled.
    ''' </summary>
    Public qGL_RetVal As ResultBuffer
    ''' <summary>
    ''' Input settings that must be assigned before the form loads. Load searches it by key with
    ''' solleRen_CleanAssoc, including the "Attribute" and "BLock" entries that hold handle strings.
    ''' </summary>
    Public qGL_Data As TypedValue()
    ''' <summary>
    ''' The attribute resolved in Load from the "Attribute" handle. Its layer, style and tag
    ''' preselect the combos.
    ''' </summary>
    Public qGL_Attribute As AttributeReference
    ''' <summary>
    ''' The block reference resolved from the "BLock" handle. Its attribute collection supplies
    ''' cboTags, and its layer is shown in lyrBlk.
    ''' </summary>
    Public qGL_Block As BlockReference

    ''' <summary>
    ''' Runs in this order: fill the lookup combos, restore saved control values, resolve the
    ''' attribute and block from their handles, then build the tag list. Selections made later
    ''' override earlier ones, so the attribute's layer and style win over the drawing's current
    ''' layer and style.
    ''' </summary>
    Private Sub frmAtt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Dim qStringCollect As List(Of String)
        Dim qStrAgain As String = String.Empty

        ' Layer names are sorted before display; the text style list below is shown in the order
        ' it is returned.
        qStringCollect = qM_AutoCADcommands.solleRen_GetAllLayers()

        ' The current layer (CLAYER) is only a default; it is replaced further down by the
        ' attribute's own layer.
        qStrAgain = GetSystemVariable("CLAYER").ToString

        Dim qStrArray() As String = qStringCollect.ToArray
        Array.Sort(qStrArray)

        Me.cboLayer.Items.AddRange(qStrArray)
        ' IndexOf returns -1 when the name is not in the list, and setting SelectedIndex to -1
        ' leaves the combo with no selection rather than throwing.
        Me.cboLayer.SelectedIndex = Me.cboLayer.Items.IndexOf(qStrAgain)

        qStringCollect.Clear()
        ' The same list variable is reused, so the layer names were copied into qStrArray before
        ' this call.
        qStringCollect = qM_AutoCADcommands.solleRen_GetAllTextStyles()

        Dim qStrArr() As String = qStringCollect.ToArray
        ' The current text style (TEXTSTYLE) is the default selection until the attribute's style
        ' is applied.
        qStrAgain = GetSystemVariable("TEXTSTYLE").ToString

        Me.cboStyle.Items.AddRange(qStrArr)
        Me.cboStyle.SelectedIndex = Me.cboStyle.Items.IndexOf(qStrAgain)

        ' Each block below follows the same pattern: look up one key in qGL_Data, and assign the
        ' first returned item only when something came back and it is not Nothing. A missing key
        ' leaves the control at its designer default.
        Dim qList As ArrayList = New ArrayList
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkTxtH")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                ' The Object item is converted to Boolean implicitly on assignment. Setting
                ' Checked fires CheckedChanged only if the value actually changes, and that
                ' handler enables or disables the paired input.
                Me.chkTxtH.Checked = qList.Item(0)
            End If
        End If

        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkStyle")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.chkStyle.Checked = qList.Item(0)
            End If
        End If
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkTxtAng")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.chkTxtAng.Checked = qList.Item(0)
            End If
        End If
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkObli")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.chkObli.Checked = qList.Item(0)
            End If
        End If
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkCenter")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.chkCenter.Checked = qList.Item(0)
            End If
        End If
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkReplace")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.chkReplace.Checked = qList.Item(0)
            End If
        End If
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkAppend")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.chkAppend.Checked = qList.Item(0)
            End If
        End If
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkPref")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.chkPref.Checked = qList.Item(0)
            End If
        End If
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkLayer")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.chkLayer.Checked = qList.Item(0)
            End If
        End If
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkColor")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.chkColor.Checked = qList.Item(0)
            End If
        End If
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkStrip")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.chkStrip.Checked = qList.Item(0)
            End If
        End If
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkMutiply")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.chkMutiply.Checked = qList.Item(0)
            End If
        End If
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkReNo")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.chkReNo.Checked = qList.Item(0)
            End If
        End If
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkPNO")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.chkPNO.Checked = qList.Item(0)
            End If
        End If
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkON")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.chkON.Checked = qList.Item(0)
            End If
        End If
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkONOFF")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.chkONOFF.Checked = qList.Item(0)
            End If
        End If
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkRound")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.chkRound.Checked = qList.Item(0)
            End If
        End If
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkBox")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.chkBox.Checked = qList.Item(0)
            End If
        End If
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkElli")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.chkElli.Checked = qList.Item(0)
            End If
        End If
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkAddZ")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.chkAddZ.Checked = qList.Item(0)
            End If
        End If
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkToTxt")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.chkToTxt.Checked = qList.Item(0)
            End If
        End If
        ' Numeric settings are turned into strings and then into Decimal for the up-down controls.
        ' For example, a stored Double 2.5 becomes "2.5" and then 2.5D, so both numeric and string
        ' entries load the same way.
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtTxtH")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.txtTxtH.Value = CDec(CStr(qList.Item(0)))
            End If
        End If
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtTxtAng")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.txtTxtAng.Value = CDec(CStr(qList.Item(0)))
            End If
        End If
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtObli")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.txtObli.Value = CDec(CStr(qList.Item(0)))
            End If
        End If
        ' Free-text settings are copied as strings.
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtReplace")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.txtReplace.Text = CStr(qList.Item(0))
            End If
        End If
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtAppend")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.txtAppend.Text = CStr(qList.Item(0))
            End If
        End If
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtPref")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.txtPref.Text = CStr(qList.Item(0))
            End If
        End If
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtColor")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.txtColor.Value = CDec(CStr(qList.Item(0)))
            End If
        End If
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtMutiply")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.txtMutiply.Value = CDec(CStr(qList.Item(0)))
            End If
        End If
        ' These four are loaded through Text, while cmdOK_Click reads txtReNo, txtRound and
        ' txtDeci back through Value and writes them as Double.
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtReNo")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.txtReNo.Text = CStr(qList.Item(0))
            End If
        End If
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtPNO")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.txtPNO.Text = CStr(qList.Item(0))
            End If
        End If
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtRound")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.txtRound.Text = CStr(qList.Item(0))
            End If
        End If
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtDeci")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.txtDeci.Text = CStr(qList.Item(0))
            End If
        End If
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtPrefix")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.txtPrefix.Text = CStr(qList.Item(0))
            End If
        End If
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtSuffix")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.txtSuffix.Text = CStr(qList.Item(0))
            End If
        End If

        ' The three round options can be restored one by one from their own keys, but the
        ' "optlRound" index read below is applied afterwards and wins.
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "optlRound1")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.optlRound1.Checked = qList.Item(0)
            End If
        End If
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "optlRound2")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.optlRound2.Checked = qList.Item(0)
            End If
        End If
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "optlRound3")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.optlRound3.Checked = qList.Item(0)
            End If
        End If
        ' cmdOK_Click stores the chosen round option as a Double 0, 1 or 2. CInt maps it back, so
        ' 1.0 gives 1 and checks optlRound2. Any other number matches no case and changes nothing.
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "optlRound")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Select Case CInt(qList.Item(0))
                    Case 0
                        Me.optlRound1.Checked = True
                    Case 1
                        Me.optlRound2.Checked = True
                    Case 2
                        Me.optlRound3.Checked = True
                End Select
            End If
        End If

        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "optlSel1")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.optlSel1.Checked = qList.Item(0)
            End If
        End If
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "optlSel2")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Me.optlSel2.Checked = qList.Item(0)
            End If
        End If
        ' The same index scheme is used for the selection mode: 0 checks optlSel1 and 1 checks
        ' optlSel2. Checking optlSel2 fires its handler, which enables the pick button.
        qList.Clear()
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "optlSel")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                Select Case CInt(qList.Item(0))
                    Case 0
                        Me.optlSel1.Checked = True
                    Case 1
                        Me.optlSel2.Checked = True
                End Select
            End If
        End If

        qList.Clear()
        ' The "Attribute" entry holds a hex handle string. The next step resolves it to a database
        ' object.
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "Attribute")
        Dim qString As String
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                qString = CStr(qList.Item(0))
            End If
        End If

        qList.Clear()
        ' solleRen_GetDbObjByHex turns the handle into the object, and the cast requires that
        ' object to be an AttributeReference.
        Dim qAtt As DBObject = qM_PickAndConvert.solleRen_GetDbObjByHex(qString)
        Me.qGL_Attribute = CType(qAtt, AttributeReference)

        ' These selections override the CLAYER and TEXTSTYLE defaults set earlier. The same -1
        ' rule applies if the attribute's layer or style is not among the listed names.
        Me.cboLayer.SelectedIndex = Me.cboLayer.Items.IndexOf(Me.qGL_Attribute.Layer)
        Me.cboStyle.SelectedIndex = Me.cboStyle.Items.IndexOf(Me.qGL_Attribute.TextStyleName)

        qList.Clear()
        ' The key is spelled "BLock" here. Lookups use this exact string.
        qList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "BLock")
        If qList.Count > 0 Then
            If qList.Item(0) IsNot Nothing Then
                qString = CStr(qList.Item(0))
            End If
        End If

        qList.Clear()
        Dim qBl As DBObject = qM_PickAndConvert.solleRen_GetDbObjByHex(qString)
        ' The block reference from this handle is the source of the tag list and the layer shown
        ' in lyrBlk.
        Me.qGL_Block = CType(qBl, BlockReference)

        ' The layer and style names are no longer needed, so the list is cleared and reused to
        ' collect tags.
        qStringCollect.Clear()
        doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' A transaction is needed to open each attribute in the block's collection by ObjectId. It
        ' only reads data, so the Using block ends it without a Commit.
        Using trans As Transaction = doc.TransactionManager.StartTransaction()
            For Each objID As ObjectId In Me.qGL_Block.AttributeCollection
                Dim obj As AttributeReference
                ' Each ObjectId in AttributeCollection must open as an AttributeReference for the
                ' DirectCast to succeed. Tags are added in collection order and are not sorted.
                obj = DirectCast(trans.GetObject(objID, OpenMode.ForRead), AttributeReference)
                qStringCollect.Add(obj.Tag)
            Next
        End Using

        qStrArray = qStringCollect.ToArray

        Me.cboTags.Items.AddRange(qStrArray)
        ' This preselects the tag of the attribute being edited. cboTags is enabled only while
        ' chkON is checked.
        Me.cboTags.SelectedIndex = Me.cboTags.Items.IndexOf(qGL_Attribute.Tag)

        ' lyrBlk starts with the block's layer. gbnPick_Click can replace it with the layer of
        ' another picked entity.
        Me.lyrBlk.Text = Me.qGL_Block.Layer

    End Sub

    ''' <summary>
    ''' Builds the result as one outer LISP list of (key value) sublists and then closes the form.
    ''' For example, ticking chkStyle with style "Notes" gives (... ("chkStyle" &lt;flag&gt;) ...
    ''' ("cboStyle" "Notes") ("ATR:txtstyle" "Notes") ...).
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Dim qList As ArrayList = qF_SystemForm.solleRen_GetStateOfForm(Me)

        ' A new buffer is created on every OK, so no pairs from an earlier run carry over.
        Me.qGL_RetVal = New ResultBuffer

        ' The first ListBegin opens the outer list, which is closed by the final ListEnd. Each
        ' ListBegin/ListEnd pair after it wraps one key and its value.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkStyle"))
        ' The TypedValue is built from a type code alone, so the check state is carried by the
        ' type code that solleRen_DxfBool returns, not by a separate value.
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(Me.chkStyle.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkTxtH"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(Me.chkTxtH.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkTxtAng"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(Me.chkTxtAng.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkObli"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(Me.chkObli.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkCenter"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(Me.chkCenter.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkReplace"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(Me.chkReplace.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkAppend"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(Me.chkAppend.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkPref"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(Me.chkPref.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkLayer"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(Me.chkLayer.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkColor"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(Me.chkColor.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkStrip"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(Me.chkStrip.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkMutiply"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(Me.chkMutiply.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkReNo"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(Me.chkReNo.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkPNO"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(Me.chkPNO.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkON"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(Me.chkON.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkONOFF"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(Me.chkONOFF.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkRound"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(Me.chkRound.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkBox"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(Me.chkBox.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkElli"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(Me.chkElli.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkAddZ"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(Me.chkAddZ.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkToTxt"))
        qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(Me.chkToTxt.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        ' For each option group only the checked button is written, as its index (0 or 1 here, and
        ' 0 to 2 for rounding). If no button in a group is checked, that key is missing from the
        ' result.
        If Me.optlSel1.Checked = True Then
            qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
            qGL_RetVal.Add(New TypedValue(LispDataType.Text, "optlSel"))
            qGL_RetVal.Add(New TypedValue(LispDataType.Double, 0))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        ElseIf Me.optlSel2.Checked = True Then
            qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
            qGL_RetVal.Add(New TypedValue(LispDataType.Text, "optlSel"))
            qGL_RetVal.Add(New TypedValue(LispDataType.Double, 1))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        End If

        If Me.optlRound1.Checked = True Then
            qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
            qGL_RetVal.Add(New TypedValue(LispDataType.Text, "optlRound"))
            qGL_RetVal.Add(New TypedValue(LispDataType.Double, 0))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        ElseIf Me.optlRound2.Checked = True Then
            qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
            qGL_RetVal.Add(New TypedValue(LispDataType.Text, "optlRound"))
            qGL_RetVal.Add(New TypedValue(LispDataType.Double, 1))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        ElseIf Me.optlRound3.Checked = True Then
            qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
            qGL_RetVal.Add(New TypedValue(LispDataType.Text, "optlRound"))
            qGL_RetVal.Add(New TypedValue(LispDataType.Double, 2))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        End If

        ' NumericUpDown values are Decimal and are passed as Double under LispDataType.Double.
        ' The keys here are "txtH" and "txtAng", not the control names.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        ' The up-down Decimal values are converted with CDbl, so a height of 2.5 is sent as the
        ' Double 2.5.
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtH"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(Me.txtTxtH.Value)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtAng"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(Me.txtTxtAng.Value)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtObli"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(Me.txtObli.Value)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtColor"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(Me.txtColor.Value)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtMutiply"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(Me.txtMutiply.Value)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtReNo"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(Me.txtReNo.Value)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtRound"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(Me.txtRound.Value)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtDeci"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(Me.txtDeci.Value)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtReplace"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, Me.txtReplace.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtAppend"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, Me.txtAppend.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtPref"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, Me.txtPref.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtPNO"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, Me.txtPNO.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtPrefix"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, Me.txtPrefix.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtSuffix"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, Me.txtSuffix.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        ' lyrBlk holds either the block's layer from Load or the layer picked through gbnPick.
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "lyrBlk"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, Me.lyrBlk.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        ' The style is written under two keys with the same value, "cboStyle" and "ATR:txtstyle".
        ' The layer below is handled the same way, so both spellings must stay in step.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "cboStyle"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, Me.cboStyle.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        ' The combo's Text is used rather than its selected item, so if nothing is selected the
        ' value is whatever text the combo shows, possibly empty.
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "ATR:txtstyle"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, Me.cboStyle.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "cboLayer"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, Me.cboLayer.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "ATR:lyr"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, Me.cboLayer.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        ' The chosen tag is written whether or not chkON is checked. The receiver can use the
        ' "chkON" flag to decide whether to use it.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "cboTags"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, Me.cboTags.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        ' Closes the outer list opened at the start.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        ' Closing here hands control back to the code that opened the form, which then reads
        ' qGL_RetVal.
        Me.Close()

    End Sub

    ''' <summary>
    ''' Cancel clears the result so the caller sees Nothing, even if an earlier OK had filled it.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        Me.qGL_RetVal = Nothing

        Me.Close()

    End Sub

    ''' <summary>
    ''' Looks up the help file along the host's search paths and opens the page for this dialog.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click

        Dim qDB As Database = ceDatabase.GetCurDwg

        Dim qHelp As String

        Try
            ' FindFile searches the support paths for the file in the context of the current
            ' drawing. An exception from it or from ShowHelp is swallowed, so if the help cannot
            ' be found or opened the button simply does nothing.
            qHelp = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", qDB, _
                FindFileHint.Default)

            System.Windows.Forms.Help.ShowHelp(Me.cmdHelp, qHelp, "attributes.htm")
        Catch ex As System.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Lets the user choose a color with AutoCAD's own dialog and stores its color index in
    ''' txtColor.
    ''' </summary>
    Private Sub cmdColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdColor.Click

        Dim colorOptions As New Autodesk.AutoCAD.Windows.ColorDialog()
        ' Allowing ByBlock and ByLayer means the result can be one of those index values as well
        ' as an ordinary color number.
        colorOptions.IncludeByBlockByLayer = True
        ' If the dialog is closed with anything other than OK, txtColor keeps its current value.
        If colorOptions.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

        Dim qColor As Object = 1

        If Not (colorOptions.Color Is Nothing) Then
            ' The index is assigned straight to the up-down control, so it must fall within that
            ' control's Minimum and Maximum or the assignment throws.
            Me.txtColor.Value = colorOptions.Color.ColorIndex
        End If

    End Sub

    ''' <summary>
    ''' Lets the user pick any entity in the drawing and copies its layer into lyrBlk. The button is
    ''' enabled only while optlSel2 is checked.
    ''' </summary>
    Private Sub gbnPick_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gbnPick.Click

        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim dbEd As Editor = doc.Editor

        Dim entityOpts As PromptEntityOptions = New PromptEntityOptions( _
                "\nSelect a entity  for layer:")
        Dim entityRes As PromptEntityResult = dbEd.GetEntity(entityOpts)
        ' Esc or any other non-OK result leaves lyrBlk unchanged.
        If entityRes.Status <> PromptStatus.OK Then Return

        ' The picked entity is only read for its layer, so the transaction is not committed.
        Dim trans As Transaction = db.TransactionManager.StartTransaction
        Using trans
            Dim ent As Entity = _
                trans.GetObject(entityRes.ObjectId, OpenMode.ForRead)

            Me.lyrBlk.Text = ent.Layer

        End Using

    End Sub

    ''' <summary>
    ''' Each CheckedChanged handler below ties a check box to the input or inputs it controls. They
    ''' run only when Checked actually changes, so they also run when Load restores a value that
    ''' differs from the designer default.
    ''' </summary>
    Private Sub chkStyle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkStyle.CheckedChanged
        Me.cboStyle.Enabled = Me.chkStyle.Checked
    End Sub

    Private Sub chkTxtH_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTxtH.CheckedChanged
        Me.txtTxtH.Enabled = Me.chkTxtH.Checked
    End Sub

    Private Sub chkTxtAng_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTxtAng.CheckedChanged
        Me.txtTxtAng.Enabled = Me.chkTxtAng.Checked
    End Sub

    Private Sub chkObli_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkObli.CheckedChanged
        Me.txtObli.Enabled = Me.chkObli.Checked
    End Sub

    Private Sub chkReplace_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkReplace.CheckedChanged
        Me.txtReplace.Enabled = Me.chkReplace.Checked
    End Sub

    Private Sub chkAppend_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAppend.CheckedChanged
        Me.txtAppend.Enabled = Me.chkAppend.Checked
    End Sub

    Private Sub chkPref_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPref.CheckedChanged
        Me.txtPref.Enabled = Me.chkPref.Checked
    End Sub

    Private Sub chkLayer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLayer.CheckedChanged
        Me.cboLayer.Enabled = Me.chkLayer.Checked
    End Sub

    ''' <summary>
    ''' The color check box controls both the numeric index field and the button that opens the
    ''' color dialog.
    ''' </summary>
    Private Sub chkColor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkColor.CheckedChanged
        Me.txtColor.Enabled = Me.chkColor.Checked
        Me.cmdColor.Enabled = Me.chkColor.Checked
    End Sub

    ''' <summary>
    ''' Only optlSel2 has a handler. Checking optlSel1 unchecks optlSel2, which raises this event
    ''' and disables the pick button.
    ''' </summary>
    Private Sub optlSel2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optlSel2.CheckedChanged
        Me.gbnPick.Enabled = Me.optlSel2.Checked
    End Sub

    Private Sub chkMutiply_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMutiply.CheckedChanged
        Me.txtMutiply.Enabled = Me.chkMutiply.Checked
    End Sub

    Private Sub chkReNo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkReNo.CheckedChanged
        Me.txtReNo.Enabled = Me.chkReNo.Checked
    End Sub

    Private Sub chkPNO_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPNO.CheckedChanged
        Me.txtPNO.Enabled = Me.chkPNO.Checked
    End Sub

    ''' <summary>
    ''' The tag list is usable only while chkON is checked.
    ''' </summary>
    Private Sub chkON_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkON.CheckedChanged
        Me.cboTags.Enabled = Me.chkON.Checked
    End Sub

    ''' <summary>
    ''' Rounding controls the amount field and all three round options together.
    ''' </summary>
    Private Sub chkRound_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRound.CheckedChanged
        Me.txtRound.Enabled = Me.chkRound.Checked
        Me.optlRound1.Enabled = Me.chkRound.Checked
        Me.optlRound2.Enabled = Me.chkRound.Checked
        Me.optlRound3.Enabled = Me.chkRound.Checked
    End Sub

    ''' <summary>
    ''' Converting to text enables the decimal count, prefix and suffix fields together.
    ''' </summary>
    Private Sub chkToTxt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkToTxt.CheckedChanged
        Me.txtDeci.Enabled = Me.chkToTxt.Checked
        Me.txtPrefix.Enabled = Me.chkToTxt.Checked
        Me.txtSuffix.Enabled = Me.chkToTxt.Checked
    End Sub
End Class
