' Runs a dialog for editing one block attribute. On load it fills the layer and text style lists
' from the drawing and restores earlier settings from a name/value array. It then resolves the
' attribute and its block from stored handle strings and lists the block's attribute tags.
' Checkbox handlers switch the dependent inputs on and off. OK packs the controls' state into a
' LISP-style nested list in qGL_RetVal and closes; Cancel leaves qGL_RetVal as Nothing, so whoever
' shows the form can tell the two outcomes apart once it has closed.
Option Explicit On
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Partial Public Class frmAtt
	''************ Form variable ***********
	''just store the data in the varaible, don't use it directly in the action
	Public qGL_RetVal As ResultBuffer
	''' <summary>
	''' Saved settings as name/value pairs, read through solleRen_CleanAssoc. Load also expects
	''' "Attribute" and "BLock" entries here holding handle strings.
	''' </summary>
	Public qGL_Data() As TypedValue
	''' <summary>
	''' The attribute named by the stored "Attribute" handle. Load reads its layer, text style and
	''' tag to preselect the three combo boxes.
	''' </summary>
	Public qGL_Attribute As AttributeReference
	''' <summary>
	''' The block reference named by the stored "BLock" handle. Load lists the tags of its
	''' attributes and shows its layer in lyrBlk.
	''' </summary>
	Public qGL_Block As BlockReference
	
	''' <summary>
	''' The order of steps decides which value wins. The layer and style lists are first set to the
	''' drawing's current values, then saved settings overwrite the other controls, and finally the
	''' attribute's own layer and style replace the first two selections. Each saved setting is
	''' fetched by key, and a missing or Nothing first value leaves that control at its designer
	''' default.
	''' </summary>
	Private Sub frmAtt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim key As String
		Dim data As ArrayList = New ArrayList
		Dim qDB As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
		' Layer names from the drawing. The same list variable is later reused for text style
		' names and then for attribute tags, so its contents depend on which step has run.
		Dim All_Layers As List(Of String) = qM_AutoCADcommands.solleRen_GetAllLayers
		
		Dim All_Layers1() As String
		Dim Current_Layer As String
		
		'' Load all the layers into a combobox and order them
		Current_Layer = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("CLAYER").ToString
		All_Layers1 = All_Layers.ToArray
		' Only the layers are sorted; styles and tags keep the order their sources return.
		Array.Sort(All_Layers1)
		' IndexOf returns -1 when the CLAYER value is not in the list, and a SelectedIndex of -1
		' leaves the combo with no selection.
		cboLayer.Items.AddRange(All_Layers1)
		''for initial it is current layer
		cboLayer.SelectedIndex = cboLayer.Items.IndexOf(Current_Layer)
		All_Layers.Clear()
		
		All_Layers = qM_AutoCADcommands.solleRen_GetAllTextStyles
		
		
		Dim All_Styles1() As String
		Dim Current_Style As String
		
		All_Styles1 = All_Layers.ToArray
		Current_Style = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("TEXTSTYLE").ToString
		' As with layers, a TEXTSTYLE value that is not in the list gives -1, so no style is
		' selected.
		cboStyle.Items.AddRange(All_Styles1)
		''for initial set to current style
		cboStyle.SelectedIndex = cboStyle.Items.IndexOf(Current_Style)
		
		data.Clear()
		' solleRen_CleanAssoc returns the values stored under the given key, and only the first
		' one is used. Checkbox values are assigned to Checked by implicit conversion, so the
		' stored value must be convertible to Boolean; for example a nonzero number converts to
		' True.
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkTxtH")
		' Setting Checked raises CheckedChanged only when the value actually changes. If a saved
		' value equals the designer default, the Enabled state of the dependent inputs stays as
		' the designer set it.
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then chkTxtH.Checked = data.Item(0)
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkStyle")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then chkStyle.Checked = data.Item(0)
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkTxtAng")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then chkTxtAng.Checked = data.Item(0)
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkObli")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then chkObli.Checked = data.Item(0)
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkCenter")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then chkCenter.Checked = data.Item(0)
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkReplace")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then chkReplace.Checked = data.Item(0)
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkAppend")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then chkAppend.Checked = data.Item(0)
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkPref")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then chkPref.Checked = data.Item(0)
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkLayer")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then chkLayer.Checked = data.Item(0)
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkColor")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then chkColor.Checked = data.Item(0)
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkStrip")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then chkStrip.Checked = data.Item(0)
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkMutiply")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then chkMutiply.Checked = data.Item(0)
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkReNo")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then chkReNo.Checked = data.Item(0)
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkPNO")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then chkPNO.Checked = data.Item(0)
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkON")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then chkON.Checked = data.Item(0)
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkONOFF")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then chkONOFF.Checked = data.Item(0)
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkRound")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then chkRound.Checked = data.Item(0)
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkBox")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then chkBox.Checked = data.Item(0)
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkElli")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then chkElli.Checked = data.Item(0)
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkAddZ")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then chkAddZ.Checked = data.Item(0)
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "chkToTxt")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then chkToTxt.Checked = data.Item(0)
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtTxtH")
		' Numeric boxes go through CStr and then CDec, so a stored Double such as 2.5 becomes the
		' string "2.5" and then 2.5D. Both conversions use the current culture, so they agree with
		' each other.
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then txtTxtH.Value = CDec(CStr(data.Item(0)))
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtTxtAng")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then txtTxtAng.Value = CDec(CStr(data.Item(0)))
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtObli")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then txtObli.Value = CDec(CStr(data.Item(0)))
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtReplace")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then txtReplace.Text = CStr(data.Item(0))
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtAppend")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then txtAppend.Text = CStr(data.Item(0))
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtPref")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then txtPref.Text = CStr(data.Item(0))
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtColor")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then txtColor.Value = CDec(CStr(data.Item(0)))
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtMutiply")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then txtMutiply.Value = CDec(CStr(data.Item(0)))
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtReNo")
		' txtReNo, txtRound and txtDeci are restored through Text here, while OK reads all three
		' through Value.
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then txtReNo.Text = CStr(data.Item(0))
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtPNO")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then txtPNO.Text = CStr(data.Item(0))
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtRound")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then txtRound.Text = CStr(data.Item(0))
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtDeci")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then txtDeci.Text = CStr(data.Item(0))
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtPrefix")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then txtPrefix.Text = CStr(data.Item(0))
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtSuffix")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then txtSuffix.Text = CStr(data.Item(0))
		
		data.Clear()
		' The individual radio keys are applied first. The optlRound index below, when present, is
		' applied after them and so decides the final choice.
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "optlRound1")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then optlRound1.Checked = data.Item(0)
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "optlRound2")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then optlRound2.Checked = data.Item(0)
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "optlRound3")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then optlRound3.Checked = data.Item(0)
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "optlRound")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then
			
			
			' CInt rounds the stored Double. For example 1.0 becomes 1 and checks optlRound2, and
			' 2.0 checks optlRound3. Any value other than 0, 1 or 2 matches no Case and leaves the
			' radios as they were.
			Select Case CInt(data.Item(0))
				
				Case 0
					optlRound1.Checked = True
				Case 1
					optlRound2.Checked = True
				Case 2
					optlRound3.Checked = True
			End Select
		End If
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "optlSel1")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then optlSel1.Checked = data.Item(0)
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "optlSel2")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then optlSel2.Checked = data.Item(0)
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "optlSel")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then
			' OK writes 0 for optlSel1 and 1 for optlSel2, and this Select maps those values back
			' to the radios. Any other value is ignored.
			Select Case CInt(data.Item(0))
				Case 0
					optlSel1.Checked = True
				Case 1
					optlSel2.Checked = True
			End Select
		End If
		data.Clear()
		
		' The attribute is found from a handle string stored under the "Attribute" key, which
		' solleRen_GetDbObjByHex turns into a database object.
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "Attribute")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then key = CStr(data.Item(0))
		data.Clear()
		Dim BDox As DBObject = qM_PickAndConvert.solleRen_GetDbObjByHex(key)
		' Assigning the DBObject to the AttributeReference field is an implicit cast. It throws
		' InvalidCastException if the handle names some other kind of object.
		qGL_Attribute = BDox
		' These two lines replace the current-layer and current-style selections made above with
		' the attribute's own layer and style. A name that is not in the list again gives -1 and
		' no selection.
		cboLayer.SelectedIndex = cboLayer.Items.IndexOf(qGL_Attribute.Layer)
		cboStyle.SelectedIndex = cboStyle.Items.IndexOf(qGL_Attribute.TextStyleName)
		
		data.Clear()
		data = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "BLock")
		If data.Count > 0 AndAlso Not data.Item(0) Is Nothing Then key = CStr(data.Item(0))
		data.Clear()
		' The block is resolved the same way, from the handle stored under "BLock". The lookup key
		' must match that spelling exactly.
		Dim blke As DBObject = qM_PickAndConvert.solleRen_GetDbObjByHex(key)
		qGL_Block = blke
		' At this point All_Layers holds the text style names, which are already copied into
		' cboStyle, so it is cleared and reused to collect tags.
		All_Layers.Clear()
		
		''use for each loop create an list and add on it
		' Disposing without Commit aborts the transaction. Only tags are read here, so nothing in
		' the drawing changes.
		Using Trans3 As Autodesk.AutoCAD.DatabaseServices.Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction
			' AttributeCollection yields ObjectIds, so each attribute is opened read-only through
			' the transaction to read its tag. Tags are added in collection order, and duplicate
			' tags are kept.
			For Each AttId As ObjectId In qGL_Block.AttributeCollection
				Dim Attby As AttributeReference = CType(Trans3.GetObject(AttId, OpenMode.ForRead), AttributeReference)
				Dim Tag As String = Attby.Tag
				All_Layers.Add(Tag)
			Next
		End Using
		
		Dim All_Tags() As String
		All_Tags = All_Layers.ToArray
		' The tag combo is then pointed at the tag of qGL_Attribute, so the attribute that was
		' passed in starts out selected.
		cboTags.Items.AddRange(All_Tags)
		'''this for get the selected attribute "Tag" of the block
		cboTags.SelectedIndex = cboTags.Items.IndexOf(qGL_Attribute.Tag)
		' lyrBlk starts as the block's layer, and gbnPick can overwrite it before OK is pressed.
		lyrBlk.Text = qGL_Block.Layer
	End Sub
	
	''' <summary>
	''' Builds one outer LISP list of sub-lists, each shaped as ListBegin, a Text name, one value
	''' and ListEnd, for example ("chkStyle" flag). solleRen_GetStateOfForm(Me) is called before
	''' anything is packed. Every field is written whether or not its input is enabled.
	''' </summary>
	Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
		qF_SystemForm.solleRen_GetStateOfForm(Me)
		
		qGL_RetVal = New ResultBuffer
		
		' Opens the outer list. The single extra ListEnd at the end of this method closes it, so
		' any new entry must be added between the two.
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "chkStyle"))
		' solleRen_DxfBool supplies both the type code and the value for each check state, so every
		' checkbox pair is encoded the same way.
		qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkStyle.Checked)))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "chkTxtH"))
		qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkTxtH.Checked)))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "chkTxtAng"))
		qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkTxtAng.Checked)))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "chkObli"))
		qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkObli.Checked)))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "chkCenter"))
		qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkCenter.Checked)))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "chkReplace"))
		qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkReplace.Checked)))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "chkAppend"))
		qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkAppend.Checked)))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "chkPref"))
		qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkPref.Checked)))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "chkLayer"))
		qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkLayer.Checked)))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "chkColor"))
		qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkColor.Checked)))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "chkStrip"))
		qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkStrip.Checked)))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "chkMutiply"))
		qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkMutiply.Checked)))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "chkReNo"))
		qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkReNo.Checked)))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "chkPNO"))
		qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkPNO.Checked)))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "chkON"))
		qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkON.Checked)))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "chkONOFF"))
		qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkONOFF.Checked)))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "chkRound"))
		qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkRound.Checked)))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "chkBox"))
		qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkBox.Checked)))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "chkElli"))
		qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkElli.Checked)))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "chkAddZ"))
		qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkAddZ.Checked)))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "chkToTxt"))
		qGL_RetVal.Add(New TypedValue(solleRen_FilterAndData.solleRen_DxfBool(chkToTxt.Checked)))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		' Radio choices are stored as an index, 0 or 1 here. If neither radio is checked, no
		' optlSel entry is written at all.
		If optlSel1.Checked Then
			qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
			qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "optlSel"))
			qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Double), 0))
			qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		ElseIf optlSel2.Checked Then 
			qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
			qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "optlSel"))
			qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Double), 1))
			qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		End If
		' Rounding uses the same scheme, with 0, 1 or 2 for the three radios, matching the Select
		' Case in Load. The entry is left out when none of the three is checked.
		If optlRound1.Checked Then
			qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
			qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "optlRound"))
			qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Double), 0))
			qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		ElseIf optlRound2.Checked Then 
			qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
			qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "optlRound"))
			qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Double), 1))
			qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		ElseIf optlRound3.Checked Then 
			qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
			qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "optlRound"))
			qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Double), 2))
			qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		End If
		' Numeric inputs are each written as one Double under their key; for example, a height box
		' showing 2.5 produces the pair "txtH" 2.5.
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "txtH"))
		' NumericUpDown.Value is a Decimal, so it is passed as a Double under the Double type code.
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Double), CDbl(txtTxtH.Value)))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "txtAng"))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Double), CDbl(txtTxtAng.Value)))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "txtObli"))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Double), CDbl(txtObli.Value)))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "txtColor"))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Double), CDbl(txtColor.Value)))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "txtMutiply"))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Double), CDbl(txtMutiply.Value)))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "txtReNo"))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Double), CDbl(txtReNo.Value)))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "txtRound"))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Double), CDbl(txtRound.Value)))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "txtDeci"))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Double), CDbl(txtDeci.Value)))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		' String inputs go in as Text values exactly as typed. An empty box produces an entry
		' holding an empty string, not a missing entry.
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "txtReplace"))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), txtReplace.Text))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "txtAppend"))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), txtAppend.Text))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "txtPref"))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), txtPref.Text))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "txtPNO"))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), txtPNO.Text))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "txtPrefix"))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), txtPrefix.Text))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "txtSuffix"))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), txtSuffix.Text))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		' lyrBlk holds either the block's layer set in Load or the layer of an entity picked
		' through gbnPick.
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "lyrBlk"))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), lyrBlk.Text))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "cboStyle"))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), cboStyle.Text))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		' The style, and below it the layer, are each written twice: once under the control name
		' and once under an ATR: key, with the same text in both.
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "ATR:txtstyle"))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), cboStyle.Text))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "cboLayer"))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), cboLayer.Text))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "ATR:lyr"))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), cboLayer.Text))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListBegin), -1))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), "cboTags"))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.Text), cboTags.Text))
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		' Closes the outer list opened at the top of the method.
		qGL_RetVal.Add(New TypedValue(CInt(LispDataType.ListEnd), -1))
		
		' qGL_RetVal is fully built before the form closes, so it is ready for the code that
		' showed the form.
		Me.Close()
	End Sub
	
	''' <summary>
	''' Clearing qGL_RetVal is how a cancelled dialog is told apart from OK.
	''' </summary>
	Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
		qGL_RetVal = Nothing
		Me.Close()
	End Sub
	
	''' <summary>
	''' FindFile searches the host application's support paths for the help file. Any exception,
	''' including a file that cannot be found, is caught and ignored, so the button then does
	''' nothing.
	''' </summary>
	Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
		Dim currDoc As Autodesk.AutoCAD.DatabaseServices.Database = ceDatabase.GetCurDwg
		Dim sFile As String
		Try
			sFile = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", currDoc, FindFileHint.Default)
			
			' Opens the compiled help file at its attributes topic.
			Help.ShowHelp(cmdHelp, sFile, "attributes.htm")
			
		Catch ex As System.Exception
			
		End Try
	End Sub
	
	''' <summary>
	''' Uses the AutoCAD color dialog with ByBlock and ByLayer allowed. Only the chosen color's
	''' index number is kept, and a cancelled dialog leaves txtColor unchanged.
	''' </summary>
	Private Sub cmdColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdColor.Click
		Dim Dialog1 As New Autodesk.AutoCAD.Windows.ColorDialog
		Dialog1.IncludeByBlockByLayer = True
		If Dialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
		If Not Dialog1.Color Is Nothing Then
			
			
			
			' ColorIndex is converted to Decimal for the numeric box. ByLayer gives 256 and
			' ByBlock gives 0.
			txtColor.Value = CDec(Dialog1.Color.ColorIndex)
			
		End If
	End Sub

	''' <summary>
	''' Lets the user pick any entity and copies its layer name into lyrBlk. If the pick is
	''' cancelled or misses, PromptStatus is not OK and lyrBlk keeps its value.
	''' </summary>
	Private Sub gbnPick_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gbnPick.Click
        'Get the current document and database
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database
        Dim acCurDoc As Autodesk.AutoCAD.EditorInput.Editor = acDoc.Editor

        Dim PromptEnt As New PromptEntityOptions("\nSelect a entity  for layer:") ' Create a PromptEntityOptions object.
        Dim acSSPrompt As PromptEntityResult
        acSSPrompt = acCurDoc.GetEntity(PromptEnt)
        If acSSPrompt.Status = PromptStatus.OK Then

            ' The entity is only read, and the transaction ends without Commit, so nothing in the
            ' drawing is modified.
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acEnt As Entity = acTrans.GetObject(acSSPrompt.ObjectId, OpenMode.ForRead)
                lyrBlk.Text = acEnt.Layer
            End Using

        End If

    End Sub
	
	''' <summary>
	''' Each of these handlers ties the Enabled state of one or more inputs to a checkbox. Disabled
	''' inputs keep their values, and OK still writes them.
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
	''' Color needs both the number box and the dialog button switched together.
	''' </summary>
	Private Sub chkColor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkColor.CheckedChanged
		txtColor.Enabled = chkColor.Checked
		cmdColor.Enabled = chkColor.Checked
	End Sub
	
	''' <summary>
	''' Only optlSel2 has a handler. When selecting optlSel1 unchecks it, this handler fires again
	''' and disables gbnPick.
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
	''' cboTags stays filled while disabled, and OK writes its text either way.
	''' </summary>
	Private Sub chkON_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkON.CheckedChanged
		cboTags.Enabled = chkON.Checked
	End Sub
	
	''' <summary>
	''' Rounding has a value box plus three radios, and all four are switched together.
	''' </summary>
	Private Sub chkRound_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRound.CheckedChanged
		txtRound.Enabled = chkRound.Checked
		optlRound1.Enabled = chkRound.Checked
		optlRound2.Enabled = chkRound.Checked
		optlRound3.Enabled = chkRound.Checked
	End Sub
	
	''' <summary>
	''' chkToTxt governs the decimals, prefix and suffix inputs together.
	''' </summary>
	Private Sub chkToTxt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkToTxt.CheckedChanged
		txtDeci.Enabled = chkToTxt.Checked
		txtPrefix.Enabled = chkToTxt.Checked
		txtSuffix.Enabled = chkToTxt.Checked
	End Sub
	
End Class
