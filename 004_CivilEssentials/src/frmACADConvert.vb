' Converts drawing objects into Civil 3D COGO points: AutoCAD point nodes, text whose value is an
' elevation, and block references whose elevation comes from their insertion Z or from an
' attribute. The Load handler connects to the AutoCAD and Civil 3D COM objects and fills the
' block, layer and conversion-type lists, and the list handlers show or hide the block controls to
' match the chosen type. cmdConvert_Click builds a selection filter, collects the selected
' entities as COM objects and sends each to a per-type branch. Every branch ends in SetAECCPt,
' which creates the point, and then in DeleteConvertedObject. With Option Compare Text, every
' string comparison here (type names, block names, attribute tags, InStr) ignores case.
Option Compare Text
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices

Public Class frmACADConvert

    Public ThisApplication As Autodesk.AutoCAD.Interop.AcadApplication
    ''' <summary>
    ''' Set in the Load handler; SetAECCPt adds layers through it and the Load handler reads blocks
    ''' and layers from it.
    ''' </summary>
    Public ThisDrawing As Autodesk.AutoCAD.Interop.AcadDocument
    Public fn As String

    Public fso
    ''' <summary>
    ''' The Civil 3D objects are set in the Load handler and set again by GetCivil3DApp before each
    ''' conversion, so a conversion uses whichever document is active at that time.
    ''' </summary>
    Public AeccApp As Autodesk.AECC.Interop.UiLand.IAeccApplication
    Public AeccDoc As Autodesk.AECC.Interop.UiLand.AeccDocument
    Public AeccDb As Autodesk.AECC.Interop.Land.AeccDatabase

#Region " Button Codes "

    Private Sub cmdQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQuit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Refills the attribute list with the tags defined in the chosen block, so a later attribute
    ''' conversion can match a tag against lstAtts.
    ''' </summary>
    Private Sub lstBlocks_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBlocks.SelectedIndexChanged
        Dim strBlockName As String
        Dim l As New List(Of String)
        strBlockName = lstBlocks.SelectedItem.ToString
        lstAtts.Items.Clear()
        l.AddRange(ReturnListAttrByBlockName(strBlockName))
        For Each s As String In l
            lstAtts.Items.Add(s)
        Next
    End Sub

    ''' <summary>
    ''' Block controls appear only for the three block modes. Index 0 is "3D Point Node", so it
    ''' falls into the Else branch below along with the text modes.
    ''' </summary>
    Private Sub lstAcadObjType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAcadObjType.SelectedIndexChanged
        If lstAcadObjType.SelectedIndex > 0 Then
            Dim selIndex As String = CStr(Me.lstAcadObjType.Items.Item(lstAcadObjType.SelectedIndex))

            Select Case selIndex
                Case "3D Block"
                    lstBlocks.Visible = True
                    lstAtts.Visible = False
                    cmdPickBlk.Visible = True
                    grpBlock.Visible = True
                Case "2D Block w Elev Attribute"
                    lstBlocks.Visible = True
                    lstAtts.Visible = True
                    cmdPickBlk.Visible = True
                    grpBlock.Visible = True
                Case "2D Block by Elev Attribute"
                    lstBlocks.Visible = True
                    lstAtts.Visible = True
                    cmdPickBlk.Visible = True
                    grpBlock.Visible = True
                Case Else
                    lstBlocks.Visible = False
                    lstAtts.Visible = False
                    cmdPickBlk.Visible = False
                    grpBlock.Visible = False
            End Select

        Else
            lstBlocks.Visible = False
            lstAtts.Visible = False
            cmdPickBlk.Visible = False
            grpBlock.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The form is hidden so the user can pick in the drawing. Show is called after the Try block,
    ''' so the form comes back even when the pick fails.
    ''' </summary>
    Private Sub cmdPickBlk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPickBlk.Click
        Hide()

        Dim objPickedEnt As Autodesk.AutoCAD.EditorInput.PromptEntityResult
        Try
            Dim acadActiveDocument As Document = _
                Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

            Dim objEntOpts As New PromptEntityOptions("Pick Block to Convert -> ")
            objEntOpts.SetRejectMessage("This is not a block")
            objEntOpts.AllowNone = True
            ' False lets classes derived from BlockReference through as well as BlockReference
            ' itself.
            objEntOpts.AddAllowedClass(GetType(BlockReference), False)

            objPickedEnt = acadActiveDocument.Editor.GetEntity(objEntOpts)

            If objPickedEnt.Status = PromptStatus.OK Then
                Dim blockAcadtrans As Transaction = _
                    acadActiveDocument.TransactionManager.StartTransaction
                Using blockAcadtrans
                    Dim objEnt As Entity = _
                        blockAcadtrans.GetObject(objPickedEnt.ObjectId, OpenMode.ForRead)
                    If TypeOf objEnt Is BlockReference Then
                        Dim pickedBlock As BlockReference = CType(objEnt, BlockReference)
                        Dim strBlkName As String = pickedBlock.Name
                        ' ProcessByBlockName later compares lstBlocks.Text with both Name and
                        ' EffectiveName, so it accepts either the definition name or the name
                        ' shown here.
                        lstBlocks.Text = strBlkName
                    Else
                        MsgBox("This is not a block")
                    End If
                    blockAcadtrans.Commit()
                    blockAcadtrans.Dispose()
                End Using
            End If
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        End Try
        objPickedEnt = Nothing
        Show()
    End Sub


#End Region

    ''' <summary>
    ''' Runs the conversion: filter, select, open, then convert each object by type. cntr counts
    ''' only objects that actually became points, and the helpers increase it by reference.
    ''' </summary>
    Private Sub cmdConvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConvert.Click
        'Variable Declarations
        Dim cntr As Long

        Dim newPt(2) As Double
        Dim acadEnts As Autodesk.AutoCAD.Interop.Common.AcadObject()
        Dim acadEnt As Autodesk.AutoCAD.Interop.Common.AcadObject
        Dim acadPt As Autodesk.AutoCAD.Interop.Common.AcadPoint
        Dim acadTxtElevIP As Autodesk.AutoCAD.Interop.Common.AcadText
        Dim acadBlk As Autodesk.AutoCAD.Interop.Common.AcadBlockReference
        Dim elev As Double
        Dim desc As String
        Dim layer As String
        Dim name As String
        Dim objType As String

        If Me.lstAcadObjType.SelectedIndex = -1 Then
            MsgBox("Select a Conversion Type!", MsgBoxStyle.Critical, "Point Tools Message")
            Exit Sub
        End If

        objType = CStr(Me.lstAcadObjType.Items.Item(lstAcadObjType.SelectedIndex))

        ' Entry 0 filters by entity type and entry 1 by layer, and the selection must satisfy
        ' both. Both text modes select TEXT; which point is used is decided later from objType
        ' and the text's justification.
        Dim pntTypeFlt(1) As TypedValue
        ' A type with no case here leaves entry 0 empty. The two attribute modes stop before any
        ' selection if no tag is chosen, because both helpers read lstAtts.SelectedIndex.
        Select Case objType
            Case "3D Point Node"
                pntTypeFlt(0) = New TypedValue(CInt(DxfCode.Start), "POINT")
            Case "Text Elevation - Insertion Point"
                pntTypeFlt(0) = New TypedValue(CInt(DxfCode.Start), "TEXT")
            Case "Text Elevation - Attachment Point"
                pntTypeFlt(0) = New TypedValue(CInt(DxfCode.Start), "TEXT")
            Case "3D Block"
                pntTypeFlt(0) = New TypedValue(CInt(DxfCode.Start), "INSERT")
            Case "2D Block w Elev Attribute"
                pntTypeFlt(0) = New TypedValue(CInt(DxfCode.Start), "INSERT")
                If lstAtts.SelectedIndex = -1 Then
                    MsgBox("Select an Attribute!", MsgBoxStyle.Critical, "Point Tools Message")
                    Exit Sub
                End If
            Case "2D Block by Elev Attribute"
                pntTypeFlt(0) = New TypedValue(CInt(DxfCode.Start), "INSERT")
                If lstAtts.SelectedIndex = -1 Then
                    MsgBox("Select an Attribute!", MsgBoxStyle.Critical, "Point Tools Message")
                    Exit Sub
                End If
        End Select

        If chkUseLayerFilter.Checked = True Then
            pntTypeFlt(1) = New TypedValue(CInt(DxfCode.LayerName), lstLayers.Text)
        Else
            ' "*" is the layer wildcard, so without the layer filter only the type entry narrows
            ' the selection.
            pntTypeFlt(1) = New TypedValue(CInt(DxfCode.LayerName), "*")
        End If


        Dim pntFilt As New SelectionFilter(pntTypeFlt)

        GetCivil3DApp()
        Dim objAcadDoc As Autodesk.AutoCAD.Interop.AcadDocument = ThisDrawing
        Dim objPts As Autodesk.AECC.Interop.Land.AeccPoints = AeccDb.Points

        ' DoEvents lets the hidden form repaint away before the editor prompts for a selection.
        Hide()
        System.Windows.Forms.Application.DoEvents()
        Try
        Dim pointOpts As New PromptSelectionOptions()
        Dim pointRes As PromptSelectionResult = acadApp.DocumentManager.MdiActiveDocument.Editor.GetSelection(pointOpts, pntFilt)

        If pointRes.Status = PromptStatus.OK Then
            'instantite a List
            Dim objIds() As ObjectId = pointRes.Value.GetObjectIds

            Dim lstIDs As New List(Of ObjectId)
            'Load List with ObjectIDs of the selected objects
            For Each oid As ObjectId In objIds
                lstIDs.Add(oid)
            Next
            'convert list to array
            Dim myids() As ObjectId = lstIDs.ToArray

            'if there are objects collected
            If myids.Length > 0 Then
                Dim acadDoc As Document = acadApp.DocumentManager.MdiActiveDocument
                Dim acdb As Database = acadDoc.Database
                Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = acdb.TransactionManager
                ' The transaction only opens each entity to get its COM wrapper (AcadObject).
                ' Those wrappers are used after the Using block ends, through the COM interface.
                Dim tr As Transaction = tm.StartTransaction()
                'Start a Transaction

                Using tr
                    'Create a new AcadObject Array for the number of items
                    ReDim acadEnts(0 To myids.Length - 1)
                    'copy objectid into an acadobject
                    Dim objBase As Entity
                    For i As Integer = 0 To myids.Length - 1
                        ' True opens entities even if they are erased.
                        objBase = CType(tm.GetObject(myids(i), OpenMode.ForRead, True), Entity)
                        acadEnts(i) = objBase.AcadObject
                    Next
                End Using

                ' Dispatch uses the database class name. The filter already limits which classes
                ' can appear, and any other class simply matches no case.
                For Each acadEnt In acadEnts
                    Select Case acadEnt.ObjectName
                        Case Is = "AcDbPoint"
                            acadPt = CType(acadEnt, Autodesk.AutoCAD.Interop.Common.AcadPoint)
                            ' The point's Z becomes the COGO elevation, while the X/Y are used as
                            ' the location.
                            elev = acadPt.Coordinates(2)
                            newPt(0) = acadPt.Coordinates(0)
                            newPt(1) = acadPt.Coordinates(1)
                            newPt(2) = 0
                            desc = txtDesc.Text
                            name = txtName.Text
                            If chkUseLayer.CheckState = CheckState.Checked Then
                                layer = acadPt.Layer
                            Else
                                layer = txtLayer.Text
                            End If
                            SetAECCPt(newPt(0), newPt(1), elev, desc, layer, name, 0)
                            cntr = cntr + 1
                            DeleteConvertedObject(chkDelete.Checked, acadEnt)
                        Case Is = "AcDbText"
                            acadTxtElevIP = CType(acadEnt, Autodesk.AutoCAD.Interop.Common.AcadText)
                            ' Val reads only the leading numeric part of the text: "123.45 FG"
                            ' gives 123.45, and text that does not start with a number gives 0.
                            ' Such text is still converted.
                            elev = Val(acadTxtElevIP.TextString)
                            ' Insertion-point mode always uses InsertionPoint. Attachment mode
                            ' uses TextAlignmentPoint, except for left-aligned text, whose
                            ' location is held in InsertionPoint.
                            If objType = "Text Elevation - Insertion Point" OrElse acadTxtElevIP.Alignment = Autodesk.AutoCAD.Interop.Common.AcAlignment.acAlignmentLeft Then
                                newPt(0) = acadTxtElevIP.InsertionPoint(0)
                                newPt(1) = acadTxtElevIP.InsertionPoint(1)
                                newPt(2) = 0
                            Else
                                newPt(0) = acadTxtElevIP.TextAlignmentPoint(0)
                                newPt(1) = acadTxtElevIP.TextAlignmentPoint(1)
                                newPt(2) = 0
                            End If

                            desc = txtDesc.Text
                            name = txtName.Text
                            If chkUseLayer.CheckState = CheckState.Checked Then
                                layer = acadTxtElevIP.Layer
                            Else
                                layer = txtLayer.Text
                            End If
                            SetAECCPt(newPt(0), newPt(1), elev, desc, layer, name, 0)
                            cntr = cntr + 1
                            DeleteConvertedObject(chkDelete.Checked, acadEnt)
                        Case Is = "AcDbBlockReference"
                            acadBlk = CType(acadEnt, Autodesk.AutoCAD.Interop.Common.AcadBlockReference)
                            ' The "by Elev Attribute" mode ignores block names and converts any
                            ' selected block that carries the chosen tag. The other two block
                            ' modes go through the block-name check.
                            If objType = "2D Block by Elev Attribute" Then
                                Process2DBlockByElevAttribute(acadBlk, cntr, acadEnt)
                            Else
                                ProcessByBlockName(acadBlk, cntr, acadEnt, objType)
                            End If
                    End Select
                Next
                ' An exception thrown while converting one object skips this message and every
                ' object after it. Objects converted before that point stay converted, and any
                ' deletions already made stand.
                MsgBox("Done Converting " & cntr & " AutoCAD Objects!", vbInformation, "Point Tools Message")
            Else
                MsgBox("Nothing has been selected")
            End If
        End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Show()
    End Sub


    ''' <summary>
    ''' Handles "3D Block" and "2D Block w Elev Attribute". Blocks whose name does not match
    ''' lstBlocks.Text are skipped and not counted.
    ''' </summary>
    Private Sub ProcessByBlockName(ByRef ablk As Autodesk.AutoCAD.Interop.Common.AcadBlockReference, _
                              ByRef cntr As Long, _
                               ByRef acadobj As Autodesk.AutoCAD.Interop.Common.AcadObject, _
                               ByVal acadtype As String)
        Dim acadblkatt As Autodesk.AutoCAD.Interop.Common.AcadAttributeReference
        Dim strAttvalue As String
        Dim attvalue As Double
        Dim varAttributes As Object
        Dim i As Long
        Dim desc As String
        Dim layer As String
        Dim newPt(2) As Double

        ' EffectiveName is checked as well, because a dynamic block reference can carry an
        ' anonymous name that differs from its definition name.
        If ablk.Name <> lstBlocks.Text AndAlso ablk.EffectiveName <> lstBlocks.Text Then Exit Sub

        newPt(0) = ablk.InsertionPoint(0)
        newPt(1) = ablk.InsertionPoint(1)
        newPt(2) = 0
        If acadtype = "2D Block w Elev Attribute" Then
            ' The first attribute whose tag matches wins. If none matches, attvalue stays 0 and
            ' the block is still converted at elevation 0.
            strAttvalue = CType(lstAtts.Items.Item(lstAtts.SelectedIndex), String)
            i = 0
            attvalue = 0
            varAttributes = ablk.GetAttributes
            For i = 0 To UBound(varAttributes)
                acadblkatt = varAttributes(i)
                If acadblkatt.TagString = strAttvalue Then
                    attvalue = Val(acadblkatt.TextString)
                    Exit For
                End If
            Next
        Else
            ' "3D Block" takes the elevation straight from the insertion point's Z.
            attvalue = ablk.InsertionPoint(2)
        End If
        desc = txtDesc.Text
        Name = txtName.Text
        If chkUseLayer.CheckState = CheckState.Checked Then
            layer = ablk.Layer
        Else
            layer = txtLayer.Text
        End If
        SetAECCPt(newPt(0), newPt(1), attvalue, desc, layer, Name, 0)
        cntr = cntr + 1
        DeleteConvertedObject(chkDelete.Checked, acadobj)
    End Sub


    ''' <summary>
    ''' Unlike ProcessByBlockName, this converts a block only when the chosen tag is found (bGotIt).
    ''' Blocks without the tag are left in place and not counted.
    ''' </summary>
    Private Sub Process2DBlockByElevAttribute(ByRef ablk As Autodesk.AutoCAD.Interop.Common.AcadBlockReference, _
                              ByRef cntr As Long, _
                               ByRef acadobj As Autodesk.AutoCAD.Interop.Common.AcadObject)

        Dim acadblkatt As Autodesk.AutoCAD.Interop.Common.AcadAttributeReference
        Dim strAttvalue As String
        Dim attvalue As Double
        Dim varAttributes As Object
        Dim i As Long
        Dim desc As String
        Dim layer As String
        Dim newPt(2) As Double
        Dim bGotIt As Boolean
        bGotIt = False

        newPt(0) = ablk.InsertionPoint(0)
        newPt(1) = ablk.InsertionPoint(1)
        newPt(2) = 0

        strAttvalue = CType(lstAtts.Items.Item(lstAtts.SelectedIndex), String)
        i = 0
        attvalue = 0
        varAttributes = ablk.GetAttributes
        For i = 0 To UBound(varAttributes)
            acadblkatt = varAttributes(i)
            If acadblkatt.TagString = strAttvalue Then
                ' Val is applied to the attribute text, so "98.2" gives 98.2 and a non-numeric
                ' value gives 0.
                attvalue = Val(acadblkatt.TextString)
                bGotIt = True
                Exit For
            End If
        Next

        If bGotIt Then
            desc = txtDesc.Text
            Name = txtName.Text
            If chkUseLayer.CheckState = CheckState.Checked Then
                layer = ablk.Layer
            Else
                layer = txtLayer.Text
            End If
            SetAECCPt(newPt(0), newPt(1), attvalue, desc, layer, Name, 0)
            cntr = cntr + 1
            DeleteConvertedObject(chkDelete.Checked, acadobj)
        End If
    End Sub

    ''' <summary>
    ''' Called only after SetAECCPt returns, so a failure while creating the point leaves its source
    ''' object in the drawing.
    ''' </summary>
    Private Sub DeleteConvertedObject(ByVal shouldDelete As Boolean, ByRef acadObj As Autodesk.AutoCAD.Interop.Common.AcadObject)
        If shouldDelete Then
            acadObj.Delete()
        End If
    End Sub


    ''' <summary>
    ''' Under On Error Resume Next, a missing Civil 3D application shows a message and closes the
    ''' form. The later lines then fail quietly, and the error state is cleared so SetAECCPt's
    ''' Err.Number check does not see it.
    ''' </summary>
    Public Sub GetCivil3DApp()
        On Error Resume Next
        AeccApp = ceApp.AeccCOMApp
        If AeccApp Is Nothing Then
            MsgBox("There was a problem getting the Civil 3d Object", MsgBoxStyle.Critical, "PointTools 3D Message")
            Me.Close()
        End If

        AeccDoc = AeccApp.ActiveDocument
        AeccDb = AeccApp.ActiveDocument.Database

        Err.Clear()
        Err.Number = 0
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Creates one COGO point at x/y with elevation z. r is the point rotation, and every caller
    ''' here passes 0.
    ''' </summary>
    Public Sub SetAECCPt(ByVal x As Double, ByVal y As Double, ByVal z As Double, _
                         ByVal desc As String, ByVal layer As String, ByVal name As String, _
                       ByVal r As Double)
        Dim newPt(2) As Double
        Dim objDrawing As Autodesk.AutoCAD.Interop.AcadDocument = Me.ThisDrawing
        Dim thisPts As Autodesk.AECC.Interop.Land.AeccPoints = AeccDoc.Points
        Dim thePoint As Autodesk.AECC.Interop.Land.AeccPoint

        ' Points are only created when no VB error is pending in Err.
        If Err.Number = 0 Then

            ' Adding the layer is attempted for every point. Errors are suppressed, so a layer
            ' that already exists does not stop the point being created.
            On Error Resume Next
            objDrawing.Layers.Add(layer)
            Err.Clear()
            Err.Number = 0
            On Error GoTo 0

            newPt(0) = x
            newPt(1) = y
            newPt(2) = 0
            ' The point is added at Z 0 and its elevation is set separately below.
            thePoint = thisPts.Add(newPt)

            If name <> "" Then
                ' The point number is appended so each point gets its own name: name "TOP" on
                ' point 105 gives "TOP_105". An empty name leaves the name Civil 3D assigned.
                thePoint.Name = name & "_" & thePoint.Number
            End If

            If desc <> "" Then
                thePoint.RawDescription = desc
            End If

            thePoint.Layer = layer
            thePoint.Rotation = r
            thePoint.Elevation = z
            ' Update writes the changed properties back to the point.
            thePoint.Update()
        End If
    End Sub

    ''' <summary>
    ''' Connects to AutoCAD and Civil 3D and fills the lists the other handlers depend on.
    ''' </summary>
    Private Sub frmACADConvert_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim acadBlocks As Autodesk.AutoCAD.Interop.Common.AcadBlocks
        Dim acadLayers As Autodesk.AutoCAD.Interop.Common.AcadLayers
        Dim acadblk As Autodesk.AutoCAD.Interop.Common.AcadBlock
        Dim acadLayer As Autodesk.AutoCAD.Interop.Common.AcadLayer

        ThisApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        ThisDrawing = ThisApplication.ActiveDocument

        On Error Resume Next
        AeccApp = ceApp.AeccCOMApp
        If AeccApp Is Nothing Then
            MsgBox("Civil 3D 2009 is not running", MsgBoxStyle.Critical, "PointTools 3D Message")
            Me.Close()
        End If

        AeccDoc = AeccApp.ActiveDocument
        AeccDb = AeccApp.ActiveDocument.Database
        On Error GoTo 0


        acadBlocks = ThisDrawing.Blocks
        lstBlocks.Items.Clear()
        For Each acadblk In acadBlocks
            ' Names containing "*" are skipped, which leaves out anonymous and layout blocks such
            ' as *Model_Space.
            If InStr(1, acadblk.Name, "*") = 0 Then
                lstBlocks.Items.Add(acadblk.Name)
            End If
        Next
        If lstBlocks.Items.Count > 0 Then
            lstBlocks.SelectedIndex = 0
        End If
        acadLayers = ThisDrawing.Layers
        For Each acadLayer In acadLayers
            ' Names containing "|" are skipped, which leaves out layers that belong to external
            ' references.
            If InStr(1, acadLayer.Name, "|") = 0 Then
                lstLayers.Items.Add(acadLayer.Name)
            End If
        Next
        ' The active layer is the default layer for the layer filter.
        lstLayers.Text = ThisDrawing.ActiveLayer.Name
        ' These strings must match the Select Case labels in cmdConvert_Click and
        ' lstAcadObjType_SelectedIndexChanged exactly (case aside), and "3D Point Node" must stay
        ' at index 0 for the SelectedIndex > 0 test.
        lstAcadObjType.Items.Add("3D Point Node")
        lstAcadObjType.Items.Add("Text Elevation - Insertion Point")
        lstAcadObjType.Items.Add("Text Elevation - Attachment Point")
        lstAcadObjType.Items.Add("3D Block")
        lstAcadObjType.Items.Add("2D Block w Elev Attribute")
        lstAcadObjType.Items.Add("2D Block by Elev Attribute")
    End Sub

    ''' <summary>
    ''' Returns the attribute tags defined inside the block definition, in definition order, rather
    ''' than values from any inserted reference. Blocks.Item raises an error if the name is not a
    ''' block in the drawing.
    ''' </summary>
    Public Function ReturnListAttrByBlockName(ByVal BlockName As String) As List(Of String)
        Dim l As New List(Of String)
        Dim acadBlk As Autodesk.AutoCAD.Interop.Common.AcadBlock
        acadBlk = ThisDrawing.Blocks.Item(BlockName)
        Dim acadAttribute As Autodesk.AutoCAD.Interop.Common.AcadAttribute
        For i As Integer = 0 To acadBlk.Count - 1
            If TypeOf acadBlk.Item(i) Is Autodesk.AutoCAD.Interop.Common.AcadAttribute Then
                acadAttribute = CType(acadBlk.Item(i), Autodesk.AutoCAD.Interop.Common.AcadAttribute)
                l.Add(acadAttribute.TagString)
            End If
        Next
        Return l
    End Function

    ''' <summary>
    ''' The layer list is shown only when the layer filter is on, and cmdConvert_Click reads
    ''' lstLayers.Text only in that case.
    ''' </summary>
    Private Sub chkUseLayerFilter_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseLayerFilter.CheckedChanged
        lblLayerFilter.Visible = chkUseLayerFilter.Checked
        lstLayers.Visible = chkUseLayerFilter.Checked
    End Sub
End Class
