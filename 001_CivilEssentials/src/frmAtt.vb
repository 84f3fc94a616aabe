' A dialog for editing one attribute reference inside a block reference: it lists the drawing's
' layers and text styles, restores earlier settings, and returns the user's choices. Before the
' form is shown, the caller fills qGL_Data with key/value pairs. Load reads them back with
' solleRen_CleanAssoc, turns two stored handle strings into qGL_Attribute and qGL_Block, and fills
' the tag list from the block's attributes. OK packs every control into a nested Lisp-style list
' in qGL_RetVal, and Cancel sets it to Nothing, so the caller reads the field after the form
' closes. The CheckedChanged handlers enable or disable the input that belongs to each check box
' or option.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Public Class frmAtt
    ' Module level variables
    Public qGL_RetVal As ResultBuffer
    ''' <summary>
    ''' This must be filled before the form is shown. Load reads every saved setting and both object
    ''' handles from it through solleRen_CleanAssoc.
    ''' </summary>
    Public qGL_Data() As TypedValue
    ''' <summary>
    ''' Resolved in Load from the handle string stored under the "Attribute" key. Its layer, text
    ''' style and tag replace the defaults of cboLayer, cboStyle and cboTags.
    ''' </summary>
    Public qGL_Attribute As AttributeReference
    ''' <summary>
    ''' Resolved in Load from the handle string stored under the "BLock" key. Its attribute
    ''' collection supplies the entries of cboTags, and its layer is the starting text of lyrBlk.
    ''' </summary>
    Public qGL_Block As BlockReference

    ''' <summary>
    ''' The steps run in a fixed order: fill the drop-downs with the current layer and style,
    ''' restore the saved values, then let the attribute's own layer and style override the
    ''' defaults. The block has to be resolved before the tag list can be built.
    ''' </summary>
    Private Sub frmAtt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim ent As DBObject
        Dim attr As String
        'Get all layers in the drawing
        Dim LayerNames As List(Of String) = qM_AutoCADcommands.solleRen_GetAllLayers
        ' The current layer is read as a fallback selection; the attribute's layer replaces it
        ' further down.
        Dim C3DLayer As String = Application.GetSystemVariable("CLAYER").ToString 'Get current layer
        Dim strLayers() As String = LayerNames.ToArray 'Create array to use to populate drop down
        ' Only the layer names are sorted; text styles appear in the order
        ' solleRen_GetAllTextStyles returns them.
        Array.Sort(strLayers)
        cboLayer.Items.AddRange(strLayers) 'Populate drop down with layers in drawing
        ' IndexOf returns -1 when the name is not in the list, and setting SelectedIndex to -1
        ' leaves the drop-down with nothing selected rather than failing.
        cboLayer.SelectedIndex = cboLayer.Items.IndexOf(C3DLayer) 'Select current layer in drop down as default
        ' The same list is cleared and reused for the text styles, and later for the attribute
        ' tags.
        LayerNames.Clear()

        'Get all text styles in drawing
        LayerNames = qM_AutoCADcommands.solleRen_GetAllTextStyles()
        Dim strTextStyles() As String = LayerNames.ToArray
        C3DLayer = Application.GetSystemVariable("TEXTSTYLE").ToString  'Get current text style

        'Populate drop down with text styles in drawing
        cboStyle.Items.AddRange(strTextStyles)
        ' CLAYER and TEXTSTYLE are read as system variables, so the defaults follow the drawing's
        ' current settings at the moment the form loads.
        cboStyle.SelectedIndex = cboStyle.Items.IndexOf(C3DLayer) 'Select current text style in drop down as default

        'Setup temp array
        Dim tmp As New ArrayList

        'Fill in text height
        tmp.Clear()
        ' Each block below follows the same pattern: look up one key and use the first element of
        ' the returned list as its value. When the list is empty or that element is Nothing, the
        ' control keeps its designer value.
        tmp = solleRen_CleanAssoc(qGL_Data, "chkTxtH")
        If tmp.Count > 0 Then
            ' Assigning the stored object to Checked relies on VB's late-bound conversion to
            ' Boolean. The matching CheckedChanged handler fires only if this changes the state,
            ' so a dependent control keeps its designer Enabled state when the stored value equals
            ' the default.
            If Not tmp(0) Is Nothing Then chkTxtH.Checked = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "chkStyle")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then chkStyle.Checked = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "chkTxtAng")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then chkTxtAng.Checked = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "chkObli")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then chkObli.Checked = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "chkCenter")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then chkCenter.Checked = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "chkReplace")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then chkReplace.Checked = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "chkAppend")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then chkAppend.Checked = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "chkPref")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then chkPref.Checked = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "chkLayer")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then chkLayer.Checked = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "chkColor")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then chkColor.Checked = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "chkStrip")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then chkStrip.Checked = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "chkMutiply")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then chkMutiply.Checked = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "chkReNo")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then chkReNo.Checked = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "chkPNO")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then chkPNO.Checked = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "chkON")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then chkON.Checked = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "chkONOFF")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then chkONOFF.Checked = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "chkRound")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then chkRound.Checked = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "chkBox")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then chkBox.Checked = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "chkElli")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then chkElli.Checked = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "chkAddZ")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then chkAddZ.Checked = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "chkToTxt")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then chkToTxt.Checked = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "txtTxtH")
        If tmp.Count > 0 Then
            ' The stored value goes through its string form to reach Decimal, the type the
            ' control's Value takes. For example, a stored 2.5 becomes "2.5" and then 2.5D.
            If Not tmp(0) Is Nothing Then txtTxtH.Value = CDec(CStr(tmp(0)))
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "txtTxtAng")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then txtTxtAng.Value = CDec(CStr(tmp(0)))
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "txtObli")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then txtObli.Value = CDec(CStr(tmp(0)))
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "txtReplace")
        If tmp.Count > 0 Then
            ' Text fields take the stored value directly, so any stored type is turned into its
            ' string form.
            If Not tmp(0) Is Nothing Then txtReplace.Text = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "txtAppend")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then txtAppend.Text = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "txtPref")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then txtPref.Text = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "txtColor")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then txtColor.Value = CDec(CStr(tmp(0)))
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "txtMutiply")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then txtMutiply.Value = CDec(CStr(tmp(0)))
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "txtReNo")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then txtReNo.Text = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "txtPNO")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then txtPNO.Text = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "txtRound")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then txtRound.Text = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "txtDeci")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then txtDeci.Text = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "txtPrefix")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then txtPrefix.Text = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "txtSuffix")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then txtSuffix.Text = tmp(0)
        End If

        tmp.Clear()
        ' The three round options are restored one by one first, then the combined "optlRound"
        ' index below takes precedence when it is present.
        tmp = solleRen_CleanAssoc(qGL_Data, "optlRound1")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then optlRound1.Checked = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "optlRound2")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then optlRound2.Checked = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "optlRound3")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then optlRound3.Checked = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "optlRound")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then
                ' The index written by cmdOK_Click maps to a button. For example, a stored 1.0
                ' becomes CInt 1 and checks optlRound2. Any value other than 0, 1 or 2 changes
                ' nothing.
                Select Case CInt(tmp(0))
                    Case 0 : optlRound1.Checked = True
                    Case 1 : optlRound2.Checked = True
                    Case 2 : optlRound3.Checked = True
                End Select
            End If
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "optlSel1")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then optlSel1.Checked = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "optlSel2")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then optlSel2.Checked = tmp(0)
        End If

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "optlSel")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then
                ' Same mapping for the two selection options: 0 checks optlSel1 and 1 checks
                ' optlSel2.
                Select Case CInt(tmp(0))
                    Case 0 : optlSel1.Checked = True
                    Case 1 : optlSel2.Checked = True
                End Select
            End If
        End If

        'Get attribute
        tmp.Clear()
        ' The attribute is stored as a handle string, which solleRen_GetDbObjByHex turns back into
        ' a database object.
        tmp = solleRen_CleanAssoc(qGL_Data, "Attribute")
        If tmp.Count > 0 Then
            If Not tmp(0) Is Nothing Then attr = tmp(0)
        End If
        tmp.Clear()

        'Convert attribute
        ent = qM_PickAndConvert.solleRen_GetDbObjByHex(attr)
        ' Assigning the DBObject to an AttributeReference field is a narrowing conversion, so the
        ' object the handle names must really be an AttributeReference.
        qGL_Attribute = ent
        ' These two lines override the current-layer and current-style defaults set above with the
        ' attribute's own settings.
        cboLayer.SelectedIndex = cboLayer.Items.IndexOf(qGL_Attribute.Layer) 'Select attribute layer in drop down as default
        cboStyle.SelectedIndex = cboStyle.Items.IndexOf(qGL_Attribute.TextStyleName) 'Select attribute text style in drop down as default

        tmp.Clear()
        tmp = solleRen_CleanAssoc(qGL_Data, "BLock")
        If tmp.Count > 0 Then
            ' The variable attr is reused for the block's handle string.
            If Not tmp(0) Is Nothing Then attr = tmp(0)
        End If
        tmp.Clear()

        'Convert block
        ent = qM_PickAndConvert.solleRen_GetDbObjByHex(attr)
        qGL_Block = ent
        LayerNames.Clear()
        ' The transaction is only used to open the attributes for reading and is never committed;
        ' disposing it at End Using ends it.
        Using myTrans As Transaction = Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction
            ' Each ObjectId in the block's attribute collection is opened read-only just to
            ' collect its Tag, in collection order.
            For Each id As ObjectId In qGL_Block.AttributeCollection
                Dim BAttr As AttributeReference = myTrans.GetObject(id, OpenMode.ForRead)
                LayerNames.Add(BAttr.Tag)
            Next
        End Using

        Dim strTags() As String = LayerNames.ToArray
        cboTags.Items.AddRange(strTags)
        ' The attribute being edited has its own tag preselected among the block's tags.
        cboTags.SelectedIndex = cboTags.Items.IndexOf(qGL_Attribute.Tag)
        ' lyrBlk starts with the block's layer; gbnPick_Click can replace it with the layer of
        ' another picked entity.
        lyrBlk.Text = qGL_Block.Layer
    End Sub

    ''' <summary>
    ''' Builds the result as one outer list of pairs and then closes the form. The caller finds the
    ''' result in qGL_RetVal.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        'Save the state
        qF_SystemForm.solleRen_GetStateOfForm(Me)
        qGL_RetVal = New ResultBuffer
        ' The first ListBegin opens the outer list and the second opens the first pair. Each later
        ' pair opens with its own ListBegin, so the begin and end markers stay balanced.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

        ' Each pair is ListBegin, the key as Text, one value, then ListEnd. For example, chkStyle
        ' becomes ListBegin, "chkStyle", the code from solleRen_DxfBool, ListEnd.
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkStyle"))
        ' The single-argument TypedValue carries only a type code, so the checkbox state travels
        ' as the code returned by solleRen_DxfBool, with no value attached.
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkStyle.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkTxtH"))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkTxtH.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkTxtAng"))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkTxtAng.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkObli"))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkObli.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkCenter"))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkCenter.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkReplace"))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkReplace.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkAppend"))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkAppend.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkPref"))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkPref.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkLayer"))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkLayer.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkColor"))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkColor.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkStrip"))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkStrip.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkMutiply"))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkMutiply.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkReNo"))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkReNo.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkPNO"))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkPNO.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkON"))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkON.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkONOFF"))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkONOFF.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkRound"))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkRound.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkBox"))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkBox.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkElli"))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkElli.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkAddZ"))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkAddZ.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "chkToTxt"))
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkToTxt.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))


        ' An option entry is written only when one of its buttons is checked, so a form with
        ' neither button checked writes no "optlSel" pair at all. The index travels as a Double,
        ' and Load turns it back with CInt.
        If optlSel1.Checked = True Then
            qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
            qGL_RetVal.Add(New TypedValue(LispDataType.Text, "optlSel"))
            qGL_RetVal.Add(New TypedValue(LispDataType.Double, 0))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        ElseIf optlSel2.Checked = True Then
            qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
            qGL_RetVal.Add(New TypedValue(LispDataType.Text, "optlSel"))
            qGL_RetVal.Add(New TypedValue(LispDataType.Double, 1))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        End If
        ' The round index follows the button order: optlRound1 gives 0, optlRound2 gives 1 and
        ' optlRound3 gives 2.
        If optlRound1.Checked = True Then
            qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
            qGL_RetVal.Add(New TypedValue(LispDataType.Text, "optlRound"))
            qGL_RetVal.Add(New TypedValue(LispDataType.Double, 0))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        ElseIf optlRound2.Checked = True Then
            qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
            qGL_RetVal.Add(New TypedValue(LispDataType.Text, "optlRound"))
            qGL_RetVal.Add(New TypedValue(LispDataType.Double, 1))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        ElseIf optlRound3.Checked = True Then
            qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
            qGL_RetVal.Add(New TypedValue(LispDataType.Text, "optlRound"))
            qGL_RetVal.Add(New TypedValue(LispDataType.Double, 2))
            qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        End If

        ' Numeric controls are written as Double by passing their Decimal Value through CDbl.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtH"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(txtTxtH.Value)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtAng"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(txtTxtAng.Value)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtObli"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(txtObli.Value)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtColor"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(txtColor.Value)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtMutiply"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(txtMutiply.Value)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtReNo"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(txtReNo.Value)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtRound"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(txtRound.Value)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtDeci"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(txtDeci.Value)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        ' Free-text fields are written as Text exactly as typed; an empty box gives an empty Text
        ' value, not a missing pair.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtReplace"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtReplace.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtAppend"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtAppend.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtPref"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtPref.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtPNO"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtPNO.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtPrefix"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtPrefix.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtSuffix"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtSuffix.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        ' lyrBlk holds either the block's layer or the layer of the entity picked through gbnPick.
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "lyrBlk"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, lyrBlk.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "cboStyle"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, cboStyle.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        ' The same style name is written a second time under a separate key, so both pairs always
        ' carry identical values.
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "ATR:txtstyle"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, cboStyle.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "cboLayer"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, cboLayer.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        ' As with the style, the chosen layer name appears under two keys with the same value.
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "ATR:lyr"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, cboLayer.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "cboTags"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, cboTags.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        ' This closes the outer list opened at the start of the method.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        ' The form closes only after the result list is complete, so a caller waking up on close
        ' always sees the full list.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Setting the result to Nothing is how the caller tells a cancel apart from a confirmed
    ''' result.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        qGL_RetVal = Nothing
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        ' The current drawing is passed to FindFile so the search for the help file can take that
        ' drawing into account.
        Dim db As Database = ceDatabase.GetCurDwg
        Try
            Dim filename As String
            ' Any exception, such as the help file not being found, is caught and ignored, so Help
            ' then does nothing and the dialog stays open.
            filename = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", db, FindFileHint.Default)
            Help.ShowHelp(cmdHelp, filename, "attributes.htm")
        Catch ex As System.Exception

        End Try
    End Sub

    Private Sub cmdColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdColor.Click
        Dim ColorDlg As New Autodesk.AutoCAD.Windows.ColorDialog

        ' Allowing ByBlock and ByLayer means the returned ColorIndex can be an AutoCAD special
        ' index: picking ByLayer gives 256 and ByBlock gives 0.
        ColorDlg.IncludeByBlockByLayer = True
        ' The colour is read back only when the dialog is closed with OK.
        If ColorDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK AndAlso Not ColorDlg.Color Is Nothing Then
            txtColor.Value = ColorDlg.Color.ColorIndex
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick any entity in the drawing and copies that entity's layer into lyrBlk,
    ''' which cmdOK_Click saves.
    ''' </summary>
    Private Sub gbnPick_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gbnPick.Click
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        ' Create our options object for the entity
        Dim peo As New PromptEntityOptions( _
          "\nSelect a entity  for layer:")
        ' If the user presses Escape or the pick fails, the status is not OK and lyrBlk keeps its
        ' previous text.
        Dim per As PromptEntityResult = ed.GetEntity(peo)

        ' If an object was selected, read its layer
        If per.Status = PromptStatus.OK Then
            ' The picked entity is only read, so the transaction is left uncommitted and ends when
            ' disposed.
            Using tr As Transaction = db.TransactionManager.StartTransaction
                ' Get the selected entity
                Dim ent As Entity = _
                  tr.GetObject(per.ObjectId, OpenMode.ForRead)
                lyrBlk.Text = ent.Layer
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Each of these handlers ties the Enabled state of an input to its check box, so the input can
    ''' only be edited while its option is on.
    ''' </summary>
    Private Sub chkStyle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkStyle.CheckedChanged
        cboStyle.Enabled = chkStyle.Checked
    End Sub

    Private Sub chkTxtH_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTxtH.CheckedChanged
        txtTxtH.Enabled = chkTxtH.Checked
    End Sub

    Private Sub chkTxtAng_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTxtAng.CheckedChanged
        txtTxtAng.Enabled = chkTxtAng.Checked
    End Sub

    Private Sub chkObli_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkObli.CheckedChanged
        txtObli.Enabled = chkObli.Checked
    End Sub

    Private Sub chkReplace_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkReplace.CheckedChanged
        txtReplace.Enabled = chkReplace.Checked
    End Sub

    Private Sub chkAppend_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAppend.CheckedChanged
        txtAppend.Enabled = chkAppend.Checked
    End Sub

    Private Sub chkPref_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPref.CheckedChanged
        txtPref.Enabled = chkPref.Checked
    End Sub

    Private Sub chkLayer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLayer.CheckedChanged
        cboLayer.Enabled = chkLayer.Checked
    End Sub

    ''' <summary>
    ''' The colour option enables two controls: the number box and the button that opens the AutoCAD
    ''' colour dialog.
    ''' </summary>
    Private Sub chkColor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkColor.CheckedChanged
        txtColor.Enabled = chkColor.Checked
        cmdColor.Enabled = chkColor.Checked
    End Sub

    ''' <summary>
    ''' The pick button is usable only while the second selection option is checked.
    ''' </summary>
    Private Sub optlSel2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optlSel2.CheckedChanged
        gbnPick.Enabled = optlSel2.Checked
    End Sub

    Private Sub chkMutiply_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMutiply.CheckedChanged
        txtMutiply.Enabled = chkMutiply.Checked
    End Sub

    Private Sub chkReNo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkReNo.CheckedChanged
        txtReNo.Enabled = chkReNo.Checked
    End Sub

    Private Sub chkPNO_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPNO.CheckedChanged
        txtPNO.Enabled = chkPNO.Checked
    End Sub

    ''' <summary>
    ''' The tag drop-down follows chkON rather than a check box named after it.
    ''' </summary>
    Private Sub chkON_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkON.CheckedChanged
        cboTags.Enabled = chkON.Checked
    End Sub

    ''' <summary>
    ''' Turning rounding on or off enables or disables four controls together: the rounding value
    ''' box and all three rounding options.
    ''' </summary>
    Private Sub chkRound_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRound.CheckedChanged
        txtRound.Enabled = chkRound.Checked
        optlRound1.Enabled = chkRound.Checked
        optlRound2.Enabled = chkRound.Checked
        optlRound3.Enabled = chkRound.Checked
    End Sub

    ''' <summary>
    ''' The decimals, prefix and suffix boxes are all controlled by chkToTxt.
    ''' </summary>
    Private Sub chkToTxt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkToTxt.CheckedChanged
        txtDeci.Enabled = chkToTxt.Checked
        txtPrefix.Enabled = chkToTxt.Checked
        txtSuffix.Enabled = chkToTxt.Checked
    End Sub

End Class
