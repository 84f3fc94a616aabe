' Turns selected AutoCAD point nodes, elevation text and block references into Civil 3D COGO
' points. On load, the form stores the AutoCAD and Civil 3D COM handles and fills the block, layer
' and conversion-type lists. The type chosen decides which block and attribute controls are shown
' and which entity type the selection filter accepts. cmdConvert_Click opens each selected entity
' only to get its COM wrapper, then sends it by object name to a point, text or block branch.
' Every branch ends in SetAECCPt and may then delete the source entity.
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AECC.Interop.Land

Public Class frmACADConvert

    ''' <summary>
    ''' Set in the Load handler from the running AutoCAD session; ThisDrawing is the document that
    ''' SetAECCPt adds layers to and that the block and layer lists are read from.
    ''' </summary>
    Public ThisApplication As Autodesk.AutoCAD.Interop.AcadApplication
    Public ThisDrawing As Autodesk.AutoCAD.Interop.AcadDocument

    Public fn As String
    Public fso As Object

    ''' <summary>
    ''' These Civil 3D handles are filled in both by the Load handler and by GetCivil3DApp;
    ''' SetAECCPt reads AeccDoc, so one of those two must run before any point is created.
    ''' </summary>
    Public AeccApp As IAeccApplication
    Public AeccDoc As AeccDocument
    Public AeccDb As AeccDatabase

    Private Sub cmdQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQuit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Refills the attribute list with the attribute tags defined in the newly selected block; the
    ''' convert step later matches these tags against each reference's attributes.
    ''' </summary>
    Private Sub lstBlocks_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
            lstBlocks.SelectedIndexChanged

        Dim sBlockName As String
        Dim aList As New List(Of String)
        sBlockName = lstBlocks.SelectedItem.ToString
        lstAtts.Items.Clear()

        aList.AddRange(Me.ReturnListAttrByBlockName(sBlockName))

        For Each att As String In aList
            lstAtts.Items.Add(att)
        Next

    End Sub

    Private Sub lstAcadObjType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
            lstAcadObjType.SelectedIndexChanged

        ' Index 0 is "3D Point Node", so it falls to the hiding branch along with no selection;
        ' only the block types show the block picker, and "3D Block" hides the attribute list
        ' because its elevation comes from the insertion Z.
        If lstAcadObjType.SelectedIndex > 0 Then
            Select Case CStr(lstAcadObjType.Items(lstAcadObjType.SelectedIndex))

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
    ''' The form hides so the user can pick in the drawing, and it is shown again whether the pick
    ''' succeeds, is cancelled or throws.
    ''' </summary>
    Private Sub cmdPickBlk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPickBlk.Click

        Me.Hide()
        Dim acadEnt As Entity
        Dim PtResult As PromptEntityResult

        Try
            Dim PtOptions As New PromptEntityOptions("Pick Block to Convert -> ")
            PtOptions.SetRejectMessage("This is not a block")
            ' AllowNone lets an Enter press end the prompt without an error; any status other than
            ' OK just skips the lookup.
            PtOptions.AllowNone = True
            ' Passing False limits the pick to BlockReference itself, not classes derived from it;
            ' other entities get the reject message and the prompt repeats.
            PtOptions.AddAllowedClass(GetType(BlockReference), False)

            PtResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.GetEntity(PtOptions)
            If PtResult.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                Using actrans As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager. _
                        MdiActiveDocument.TransactionManager.StartTransaction()
                    acadEnt = actrans.GetObject(PtResult.ObjectId, OpenMode.ForRead)
                    If TypeOf (acadEnt) Is BlockReference Then
                        Dim acadBlk As BlockReference = TryCast(acadEnt, BlockReference)
                        Dim thisBlkName As String = acadBlk.Name
                        ' Only the name is copied into lstBlocks; the reference's EffectiveName is
                        ' not used here, although ProcessByBlockName matches on either name.
                        lstBlocks.Text = thisBlkName
                    Else
                        MsgBox("This is not a block")
                    End If
                    actrans.Commit()
                    actrans.Dispose()
                End Using
            End If
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        End Try
        PtResult = Nothing
        Me.Show()

    End Sub
    Private Sub cmdConvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConvert.Click

        Dim lngCount As Long
        Dim FilterType(1) As Integer
        Dim FilterData(1) As Object
        Dim AcadObj() As AcadObject
        Dim AcadPt As AcadPoint
        Dim acadTxt As AcadText
        Dim AcadBlk As AcadBlockReference
        ' These constants are slot indexes into FilterTypes: slot 0 holds the DXF entity-type
        ' filter (group code 0) and slot 1 holds the layer filter (group code 8).
        Const AcadType = 0
        Const AcadLayer = 1
        Dim rotAng As Double
        Dim sDesc, sLayer, sName As String
        Dim po(2) As Double
        Dim FilterTypes(1) As TypedValue
        Dim tMsg As String
        Dim acadDoc As Autodesk.AutoCAD.Interop.AcadDocument

        Dim cnAeccPts As AeccPoints

        ' A conversion type must be chosen before anything is selected; the two attribute-based
        ' block types also need an attribute tag, checked in the Select below.
        If lstAcadObjType.SelectedIndex = -1 Then
            MsgBox("Select a Conversion Type!", vbOKOnly + vbCritical, "Point Tools Message")
            Exit Sub
        End If
        lngCount = 0

        Dim sObjType As String = CStr(lstAcadObjType.Items(lstAcadObjType.SelectedIndex))

        Select Case sObjType

            Case "3D Point Node"

                ' The three block types share the "INSERT" filter, and both text types share
                ' "TEXT"; the text and block branches below tell them apart by sObjType.
                FilterTypes(AcadType) = New TypedValue(0, "POINT")

            Case "Text Elevation - Insertion Point"

                FilterTypes(AcadType) = New TypedValue(0, "TEXT")

            Case "Text Elevation - Attachment Point"

                FilterTypes(AcadType) = New TypedValue(0, "TEXT")

            Case "3D Block"

                FilterTypes(AcadType) = New TypedValue(0, "INSERT")

            Case "2D Block w Elev Attribute"

                FilterTypes(AcadType) = New TypedValue(0, "INSERT")
                If lstAtts.SelectedIndex = -1 Then
                    MsgBox("Select an Attribute!", vbCritical + vbOKOnly, "Point Tools Message")
                    Exit Sub
                End If

            Case "2D Block by Elev Attribute"

                FilterTypes(AcadType) = New TypedValue(0, "INSERT")
                If lstAtts.SelectedIndex = -1 Then
                    MsgBox("Select an Attribute!", vbCritical + vbOKOnly, "Point Tools Message")
                    Exit Sub
                End If
        End Select

        If chkUseLayerFilter.Checked Then
            FilterTypes(AcadLayer) = New TypedValue(8, lstLayers.Text)
        Else
            ' The wildcard "*" matches every layer, so the filter then limits only by entity type.
            FilterTypes(AcadLayer) = New TypedValue(8, "*")
        End If

        Dim Ftr As SelectionFilter = New SelectionFilter(FilterTypes)

        ' Refreshes the Civil 3D handles in case the active document changed since the form
        ' loaded, and clears any pending Err state that SetAECCPt checks.
        Call GetCivil3DApp()

        acadDoc = Me.ThisDrawing
        cnAeccPts = AeccDb.Points

        Me.Hide()
        Try
        ' Lets the hidden form finish repainting before the editor takes over for the selection
        ' prompt.
        System.Windows.Forms.Application.DoEvents()

        Dim pso As PromptSelectionOptions = New PromptSelectionOptions()
        Dim objpr As PromptSelectionResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager. _
            MdiActiveDocument.Editor.GetSelection(pso, Ftr)
        Dim acadobject() As ObjectId

        If objpr.Status = PromptStatus.OK Then

            Dim list As List(Of ObjectId) = New List(Of ObjectId)()
            Dim objid As ObjectId

            For Each objid In objpr.Value.GetObjectIds()
                list.Add(objid)
            Next

            acadobject = list.ToArray()
            Dim objlen As Integer = acadobject.Length

            If (objlen > 0) Then

                Dim tr As TransactionManager = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager. _
                    MdiActiveDocument.Database.TransactionManager

                ' The transaction is used only to open each entity for read and take its COM
                ' AcadObject; it is disposed without a commit, and the later edits and deletes go
                ' through COM. Passing True to GetObject also opens erased objects.
                Dim objTrans As Transaction = tr.StartTransaction()
                Dim i As Integer
                Dim objdbentity As Entity


                'Get the objects to process
                Try
                    ReDim AcadObj(acadobject.GetLength(0) - 1)
                    For i = 0 To acadobject.GetLength(0) - 1
                        objdbentity = tr.GetObject(acadobject(i), OpenMode.ForRead, True)
                        AcadObj(i) = objdbentity.AcadObject
                    Next
                Finally
                    objTrans.Dispose()
                End Try

                ' Routing uses the COM ObjectName, so a selected object whose name is not one of
                ' the three cases is skipped and not counted.
                For Each AcadObjX As AcadObject In AcadObj

                    Select Case AcadObjX.ObjectName

                        Case "AcDbPoint"


                            AcadPt = AcadObjX
                            ' rotAng holds the point node's Z coordinate here; it is passed as the
                            ' elevation, while the new point is placed at Z 0.
                            rotAng = AcadPt.Coordinates(2)
                            po(0) = AcadPt.Coordinates(0)
                            po(1) = AcadPt.Coordinates(1)
                            po(2) = 0
                            sDesc = txtDesc.Text
                            sName = txtName.Text
                            If chkUseLayer.CheckState = CheckState.Checked Then
                                sLayer = AcadPt.Layer
                            Else
                                sLayer = txtLayer.Text
                            End If
                            Call SetAECCPt(po(0), po(1), rotAng, sDesc, sLayer, sName, 0)
                            lngCount = lngCount + 1

                            Call DeleteConvertedObject(chkDelete.Checked, AcadObjX)


                        Case "AcDbText"

                            acadTxt = AcadObjX
                            ' Val reads the leading number and stops at the first character that
                            ' is not part of a number: "123.45 FT" gives 123.45, and text such as
                            ' "EL 10" gives 0, so that point lands at elevation 0.
                            rotAng = Val(acadTxt.TextString)

                            ' Attachment-point mode still uses the insertion point for
                            ' left-aligned text, since left text is placed by its insertion point;
                            ' other alignments use TextAlignmentPoint.
                            If sObjType = "Text Elevation - Insertion Point" OrElse acadTxt.Alignment = AcAlignment.acAlignmentLeft Then
                                po(0) = acadTxt.InsertionPoint(0)
                                po(1) = acadTxt.InsertionPoint(1)
                                po(2) = 0
                            Else
                                po(0) = acadTxt.TextAlignmentPoint(0)
                                po(1) = acadTxt.TextAlignmentPoint(1)
                                po(2) = 0
                            End If
                            sDesc = txtDesc.Text
                            sName = txtName.Text
                            If chkUseLayer.CheckState = CheckState.Checked Then
                                sLayer = acadTxt.Layer
                            Else
                                sLayer = txtLayer.Text
                            End If
                            Call SetAECCPt(po(0), po(1), rotAng, sDesc, sLayer, sName, 0)
                            lngCount = lngCount + 1

                            Call DeleteConvertedObject(chkDelete.Checked, AcadObjX)

                        Case "AcDbBlockReference"


                            AcadBlk = AcadObjX

                            ' The "by Elev Attribute" type ignores the chosen block name and
                            ' converts any selected block that carries the tag; the other two
                            ' block types require a name match.
                            If sObjType = "2D Block by Elev Attribute" Then
                                Call Process2DBlockByElevAttribute(AcadBlk, lngCount, AcadObjX)
                            Else
                                Call ProcessByBlockName(AcadBlk, lngCount, AcadObjX, sObjType)
                            End If

                    End Select
                Next
                ' lngCount counts only created points; it is raised inside the block helpers
                ' through their ByRef counter, so skipped blocks are not included.
                tMsg = "Done Converting " & lngCount & " AutoCAD Objects!"

                MsgBox(tMsg, vbOKOnly + vbInformation, "Point Tools Message")

            Else
                MsgBox("Nothing has been selected")
            End If
        End If
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        End Try
        Me.Show()

    End Sub
    ''' <summary>
    ''' Converts a block reference only if its Name or its EffectiveName equals the chosen block, so
    ''' dynamic block references whose own name differs still match through EffectiveName. Elevation
    ''' comes from the chosen attribute for "2D Block w Elev Attribute" and from the insertion Z for
    ''' the other types.
    ''' </summary>
    Private Sub ProcessByBlockName(ByRef ablk As AcadBlockReference, ByRef cntr As Long, ByRef acadobj As _
            AcadObject, ByVal acadtype As String)
        If ablk.Name = lstBlocks.Text OrElse ablk.EffectiveName = lstBlocks.Text Then
            Dim NewElev, rotAng As Double
            Dim sDesc, sLayer, sName, sAtt As String
            Dim i As Long
            Dim aAtts As Object
            Dim acadAtt As AcadAttributeReference
            Dim po(2) As Double

            po(0) = ablk.InsertionPoint(0)
            po(1) = ablk.InsertionPoint(1)
            po(2) = 0
            ' If no attribute has the chosen tag, NewElev stays 0 and a point is still created,
            ' unlike Process2DBlockByElevAttribute.
            If acadtype = "2D Block w Elev Attribute" Then
                sAtt = lstAtts.Items(lstAtts.SelectedIndex)
                i = 0
                NewElev = 0
                aAtts = ablk.GetAttributes
                ' GetAttributes returns the reference's attribute references as an array; the
                ' first tag that matches wins and ends the loop.
                For i = 0 To UBound(aAtts)
                    acadAtt = aAtts(i)
                    If acadAtt.TagString = sAtt Then
                        NewElev = Val(acadAtt.TextString)
                        Exit For
                    End If
                Next
            Else
                NewElev = ablk.InsertionPoint(2)
            End If

            sDesc = txtDesc.Text
            Name = txtName.Text
            If chkUseLayer.CheckState = CheckState.Checked Then
                sLayer = ablk.Layer
            Else
                sLayer = txtLayer.Text
            End If
            Call SetAECCPt(po(0), po(1), NewElev, sDesc, sLayer, Name, 0)
            cntr = cntr + 1

            Call DeleteConvertedObject(chkDelete.Checked, acadobj)
        End If


    End Sub
    ''' <summary>
    ''' Converts any block reference that has an attribute with the chosen tag, using that
    ''' attribute's numeric value as the elevation. A block without the tag creates no point, is not
    ''' counted and is not deleted.
    ''' </summary>
    Private Sub Process2DBlockByElevAttribute(ByRef ablk As AcadBlockReference, ByRef cntr As Long, ByRef acadobj As _
            AcadObject)

        Dim NewElev, rotAng As Double
        Dim sDesc, sLayer, sName, sAtt As String
        Dim i As Long
        Dim aAtts As Object
        Dim acadAtt As AcadAttributeReference
        Dim po(2) As Double
        Dim AttFound As Boolean = False

        po(0) = ablk.InsertionPoint(0)
        po(1) = ablk.InsertionPoint(1)
        po(2) = 0

        sAtt = lstAtts.Items(lstAtts.SelectedIndex)
        i = 0
        NewElev = 0
        'If there's no elevation attribute, it is skipped
        aAtts = ablk.GetAttributes
        For i = 0 To UBound(aAtts)
            acadAtt = aAtts(i)
            If acadAtt.TagString = sAtt Then
                NewElev = Val(acadAtt.TextString)
                AttFound = True
                Exit For
            End If
        Next
        ' AttFound separates "tag missing" from "tag present with value 0", because both leave
        ' NewElev at 0.
        If AttFound Then
            sDesc = txtDesc.Text
            Name = txtName.Text
            If chkUseLayer.CheckState = CheckState.Checked Then
                sLayer = ablk.Layer
            Else
                sLayer = txtLayer.Text
            End If
            Call SetAECCPt(po(0), po(1), NewElev, sDesc, sLayer, Name, 0)
            cntr = cntr + 1

            Call DeleteConvertedObject(chkDelete.Checked, acadobj)
        End If


    End Sub

    ''' <summary>
    ''' Deleting goes through the COM object, so it takes place right after its point is made and
    ''' outside the earlier read transaction.
    ''' </summary>
    Private Sub DeleteConvertedObject(ByVal shouldDelete As Boolean, ByRef acadObj As AcadObject)
        If shouldDelete Then
            acadObj.Delete()
        End If

    End Sub
    ''' <summary>
    ''' Any error in the body is suppressed by Resume Next, so a missing Civil 3D application shows
    ''' the message and then carries on. Err is cleared at the end so SetAECCPt's Err.Number check
    ''' passes.
    ''' </summary>
    Public Sub GetCivil3DApp()
        On Error Resume Next

        AeccApp = ceApp.AeccCOMApp

        If AeccApp Is Nothing Then
            MsgBox("There was a problem getting the Civil 3d Object", vbOKOnly + vbCritical, _
                   "PointTools 3D Message")
            Me.Close()

        End If
        AeccDoc = AeccApp.ActiveDocument
        AeccDb = AeccApp.ActiveDocument.Database
        Err.Clear()
        Err.Number = 0

        On Error GoTo 0

    End Sub

    ''' <summary>
    ''' Every caller in this form passes r as 0, so created points get zero rotation. The point is
    ''' first placed at Z 0 and then given z through its Elevation property before Update.
    ''' </summary>
    Public Sub SetAECCPt(ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal desc As String, ByVal _
            layer As String, ByVal name As String, ByVal r As Double)
        Dim ThisDrawing As Autodesk.AutoCAD.Interop.AcadDocument
        Dim AeccPts As AeccPoints
        Dim vPoint(2) As Double
        Dim AeccPt As AeccPoint

        ThisDrawing = Me.ThisDrawing
        AeccPts = AeccDoc.Points
        ' Any error left pending in Err skips the point without a message; GetCivil3DApp clears
        ' Err before the convert loop starts.
        If Err.Number = 0 Then
            ' Error trapping is switched off only around Layers.Add, so a failure to add the layer
            ' does not stop the point from being made; trapping is turned back on for the point
            ' calls.
            On Error Resume Next
            ThisDrawing.Layers.Add(layer)
            Err.Clear()
            Err.Number = 0
            On Error GoTo 0 'this enables trapping
            vPoint(0) = x
            vPoint(1) = y
            vPoint(2) = 0

            AeccPt = AeccPts.Add(vPoint)
            If name <> "" Then
                ' The point number is added so names stay distinct, for example name "BLK" on
                ' point 105 gives "BLK_105"; an empty name leaves the default name.
                AeccPt.Name = name & "_" & AeccPt.Number
            End If
            If desc <> "" Then
                AeccPt.RawDescription = desc
            End If

            AeccPt.Layer = layer
            AeccPt.Rotation = r
            AeccPt.Elevation = z
            AeccPt.Update()
        End If
    End Sub

    Private Sub frmACADConvert_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim BlockObj As AcadBlock
        Dim Blks As AcadBlocks
        Dim LayerObj As AcadLayer
        Dim lyrs As AcadLayers

        ' The handles are taken before the lists are filled, because the block, layer and
        ' attribute lookups all read ThisDrawing.
        ThisApplication = CType(Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication, Autodesk.AutoCAD.Interop.AcadApplication)
        ThisDrawing = ThisApplication.ActiveDocument
        On Error Resume Next
        AeccApp = ceApp.AeccCOMApp

        If AeccApp Is Nothing Then
            MsgBox("Civil 3D 2009 is not running", vbOKOnly + vbCritical, "PointTools 3D Message")
            Me.Close()
        End If
        AeccDoc = AeccApp.ActiveDocument
        AeccDb = AeccApp.ActiveDocument.Database
        On Error GoTo 0

        Blks = ThisDrawing.Blocks
        lstBlocks.Items.Clear()
        For Each BlockObj In Blks
            ' Block names that contain "*" are left out, so the list holds only named block
            ' definitions.
            If InStr(1, BlockObj.Name, "*", CompareMethod.Text) = 0 Then lstBlocks.Items.Add(BlockObj.Name)
        Next
        If lstBlocks.Items.Count > 0 Then lstBlocks.SelectedIndex = 0

        lyrs = ThisDrawing.Layers
        For Each LayerObj In lyrs
            ' Layers whose names contain "|" are left out of the layer filter list.
            If InStr(1, LayerObj.Name, "|", CompareMethod.Text) = 0 Then
                lstLayers.Items.Add(LayerObj.Name)
            End If
        Next
        ' The layer filter starts at the drawing's current layer.
        lstLayers.Text = ThisDrawing.ActiveLayer.Name

        ' The item order matters: index 0 is treated as the no-block case in
        ' lstAcadObjType_SelectedIndexChanged, and these strings must match the Case labels in
        ' cmdConvert_Click and the block helpers.
        lstAcadObjType.Items.Add("3D Point Node")
        lstAcadObjType.Items.Add("Text Elevation - Insertion Point")
        lstAcadObjType.Items.Add("Text Elevation - Attachment Point")
        lstAcadObjType.Items.Add("3D Block")
        lstAcadObjType.Items.Add("2D Block w Elev Attribute")
        lstAcadObjType.Items.Add("2D Block by Elev Attribute")

    End Sub
    ''' <summary>
    ''' Walks the entities inside the named block definition and collects the tag of each attribute
    ''' definition, in drawing order. Blocks.Item raises an error if the name is not a block in
    ''' ThisDrawing.
    ''' </summary>
    Function ReturnListAttrByBlockName(ByVal BlockName As String) As List(Of String)
        Dim myblock As AcadBlock
        Dim thisatt As AcadAttribute
        Dim i As Integer
        Dim listatts As New List(Of String)

        myblock = Me.ThisDrawing.Blocks.Item(BlockName)
        For i = 0 To myblock.Count - 1
            If TypeOf myblock.Item(i) Is AcadAttribute Then
                thisatt = myblock.Item(i)
                listatts.Add(thisatt.TagString)
            End If
        Next

        Return listatts

    End Function

    Private Sub chkUseLayerFilter_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        chkUseLayerFilter.CheckedChanged
        ' The layer list is shown only while layer filtering is on; cmdConvert_Click reads
        ' lstLayers.Text only in that case.
        lblLayerFilter.Visible = chkUseLayerFilter.Checked
        lstLayers.Visible = chkUseLayerFilter.Checked
    End Sub
End Class
