' Converts AutoCAD drawing objects (point nodes, text holding an elevation, and block references)
' into Civil 3D points from a Windows form. On load the form fills its lists with the drawing's
' block names, its layers and six conversion types, and connects to the Civil 3D COM objects.
' Choosing a block refills the attribute list. The convert button builds a selection filter from
' the chosen type and layer and hides the form while the user selects. It then reads each selected
' entity's COM wrapper and passes X, Y, a derived elevation and the form's description, layer and
' name to SetAECCPt, optionally deleting the source. ThisDrawing and AeccDoc, set on load, are
' shared by the later methods, so loading must come before any conversion.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common

Imports tv = Autodesk.AutoCAD.DatabaseServices.TypedValue


Public Class frmACADConvert

    ''' <summary>
    ''' COM handles for the host application and its active drawing, set on form load; ThisDrawing
    ''' supplies the block table, layer table and layer creation used by the other methods.
    ''' </summary>
    Public ThisApplication As Autodesk.AutoCAD.Interop.AcadApplication
    Public ThisDrawing As AcadDocument
    Public fn As String
    Public fso As Object

    ''' <summary>
    ''' Civil 3D COM application, document and database, filled on load and again by GetCivil3DApp
    ''' before each conversion; SetAECCPt adds points through AeccDoc.
    ''' </summary>
    Public AeccApp As Autodesk.AECC.Interop.UiLand.IAeccApplication
    Public AeccDoc As Autodesk.AECC.Interop.UiLand.AeccDocument
    Public AeccDb As Autodesk.AECC.Interop.Land.AeccDatabase

    Private Sub cmdQuit_Click(sender As Object, e As EventArgs) Handles cmdQuit.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Refills the attribute list with the tag strings of the block definition now selected, so the
    ''' elevation-attribute conversions can offer a tag to read.
    ''' </summary>
    Private Sub lstBlocks_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstBlocks.SelectedIndexChanged
        Dim sBlockName As String = Me.lstBlocks.SelectedItem.ToString
        Dim Atts As New List(Of String)
        lstAtts.Items.Clear()
        Atts.AddRange(ReturnListAttrByBlockName(sBlockName))
        For Each attr As String In Atts
            lstAtts.Items.Add(attr)
        Next
    End Sub
    Private Sub lstAcadObjType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstAcadObjType.SelectedIndexChanged

        ' Index 0 is "3D Point Node", which needs no block, so it falls into the hiding branch, as
        ' does having no selection (-1).
        If Me.lstAcadObjType.SelectedIndex > 0 Then
            Select Case CStr(Me.lstAcadObjType.Items(lstAcadObjType.SelectedIndex))
                ' Block types show the block list and pick button; only the two attribute-based
                ' types also show the attribute list.
                Case "3D Block"
                    lstBlocks.Visible = True
                    Me.lstAtts.Visible = False
                    Me.cmdPickBlk.Visible = True
                    Me.grpBlock.Visible = True
                Case "2D Block w Elev Attribute"
                    lstBlocks.Visible = True
                    Me.lstAtts.Visible = True
                    Me.cmdPickBlk.Visible = True
                    Me.grpBlock.Visible = True
                Case "2D Block by Elev Attribute"
                    lstBlocks.Visible = True
                    Me.lstAtts.Visible = True
                    Me.cmdPickBlk.Visible = True
                    Me.grpBlock.Visible = True
                Case Else
                    lstBlocks.Visible = False
                    Me.lstAtts.Visible = False
                    Me.cmdPickBlk.Visible = False
                    Me.grpBlock.Visible = False
            End Select
        Else
            lstBlocks.Visible = False
            Me.lstAtts.Visible = False
            Me.cmdPickBlk.Visible = False
            Me.grpBlock.Visible = False
        End If

    End Sub
    Private Sub cmdPickBlk_Click(sender As Object, e As EventArgs) Handles cmdPickBlk.Click

        ' The form is hidden so the user can pick in the drawing, and is shown again at the end
        ' whether or not the pick succeeded, since the catch does not exit.
        Me.Hide()
        Dim ent As Autodesk.AutoCAD.EditorInput.PromptEntityResult
        Try
            Dim peo As New Autodesk.AutoCAD.EditorInput.PromptEntityOptions("Pick Block to Convert -> ")
            peo.SetRejectMessage("This is not a block")
            ' AllowNone lets Enter end the prompt with a status other than OK, which skips the
            ' lookup; the allowed-class line makes the editor refuse non-block picks with the
            ' reject message.
            peo.AllowNone = True
            peo.AddAllowedClass(GetType(BlockReference), False)
            ent = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.GetEntity(peo)
            If ent.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                Using tran As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction()
                    Dim ent1 As Entity = CType(tran.GetObject(ent.ObjectId, OpenMode.ForRead), Entity)
                    If TypeOf ent1 Is BlockReference Then
                        Dim blkName As String = CType(ent1, BlockReference).Name
                        ' The picked name becomes the block list's text, which ProcessByBlockName
                        ' later compares each selected block against.
                        Me.lstBlocks.Text = blkName
                    Else
                        MsgBox("This is not a block")
                    End If
                    tran.Commit()
                    tran.Dispose()
                End Using
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        ent = Nothing

        Me.Show()
    End Sub
    Private Sub cmdConvert_Click(sender As Object, e As EventArgs) Handles cmdConvert.Click

        ' icnt counts created points; the block handlers add to it by reference.
        Dim icnt As Long
        Dim icnt_ary(1) As Integer
        Dim val_ary(1) As Object
        Dim z As Double
        Dim point_ary(2) As Double

        Dim typedVal(1) As tv

        If Me.lstAcadObjType.SelectedIndex = -1 Then
            MsgBox("Select a Conversion Type!", vbCritical + vbOKOnly, "Point Tools Message")
            Exit Sub
        End If

        Dim objEnts() As AcadObject
        Dim objEnt As AcadObject
        Dim pointEnt As AcadPoint
        Dim textEnt As AcadText
        Dim blkEnt As AcadBlockReference

        Dim desc As String
        Dim layer As String
        Dim name As String

        'select layer and objects to convert
        Dim ConvType As String = CStr(Me.lstAcadObjType.Items(lstAcadObjType.SelectedIndex))
        ' DXF group 0 filters by entity type: POINT, TEXT or INSERT (block reference). Both text
        ' modes select the same entities and differ only later in which point is used.
        Select Case ConvType
            Case "3D Point Node"
                typedVal(0) = New tv(0, "POINT")
            Case "Text Elevation - Insertion Point"
                typedVal(0) = New tv(0, "TEXT")
            Case "Text Elevation - Attachment Point"
                typedVal(0) = New tv(0, "TEXT")
            Case "3D Block"
                typedVal(0) = New tv(0, "INSERT")
            Case "2D Block w Elev Attribute"
                typedVal(0) = New tv(0, "INSERT")
                ' The attribute tag is required up front for the two attribute-based types because
                ' their handlers index lstAtts by its selected index.
                If Me.lstAtts.SelectedIndex = -1 Then
                    MsgBox("Select an Attribute!", vbCritical + vbOKOnly, "Point Tools Message")
                    Exit Sub
                End If
            Case "2D Block by Elev Attribute"
                typedVal(0) = New tv(0, "INSERT")
                If Me.lstAtts.SelectedIndex = -1 Then
                    MsgBox("Select an Attribute!", vbCritical + vbOKOnly, "Point Tools Message")
                    Exit Sub
                End If
        End Select

        ' DXF group 8 filters by layer; "*" matches every layer, so an unchecked box means no
        ' layer restriction.
        If (Me.chkUseLayerFilter.Checked = True) Then
            typedVal(1) = New tv(8, Me.lstLayers.Text)
        Else
            typedVal(1) = New tv(8, "*")
        End If

        Dim selFilter As New Autodesk.AutoCAD.EditorInput.SelectionFilter(typedVal)

        'set up variables
        Call GetCivil3DApp()
        Dim acadDoc As AcadDocument = ThisDrawing
        Dim oAeccPoints As Autodesk.AECC.Interop.Land.AeccPoints = AeccDb.Points

        Me.Hide()
        ' DoEvents lets the hidden form actually disappear before the selection prompt starts.
        System.Windows.Forms.Application.DoEvents()
        Try

        ' gets point or block
        Dim pso As New Autodesk.AutoCAD.EditorInput.PromptSelectionOptions()
        Dim psr As Autodesk.AutoCAD.EditorInput.PromptSelectionResult =
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.GetSelection(pso, selFilter)

        ' Cancelling the selection leaves the status not OK, so nothing is converted and no
        ' message is shown.
        If psr.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            Dim ids As Autodesk.AutoCAD.DatabaseServices.ObjectId() = psr.Value.GetObjectIds()
            Dim idValid As New List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)
            For Each id As Autodesk.AutoCAD.DatabaseServices.ObjectId In ids
                idValid.Add(id)
            Next
            Dim validIds As Autodesk.AutoCAD.DatabaseServices.ObjectId() = idValid.ToArray
            If validIds.Length > 0 Then
                Dim myTrans As Autodesk.AutoCAD.DatabaseServices.TransactionManager = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager
                ' Entities are opened read-only just to fetch their COM wrappers; the transaction
                ' ends before any wrapper is used, and later edits and deletes go through COM
                ' instead.
                Using tx As Autodesk.AutoCAD.DatabaseServices.Transaction = myTrans.StartTransaction()
                    ReDim objEnts(CInt(validIds.GetLength(0)) - 1)
                    For i As Integer = 0 To CInt(validIds.GetLength(0)) - 1
                        Dim ent As Autodesk.AutoCAD.DatabaseServices.Entity = myTrans.GetObject(validIds(i), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, True)
                        objEnts(i) = ent.AcadObject
                    Next
                End Using
                For Each objEnt In objEnts
                    ' Dispatch is by the object's class name, not the chosen type; the selection
                    ' filter already limits which classes can appear.
                    Select Case objEnt.ObjectName
                        Case "AcDbPoint"
                            pointEnt = objEnt
                            ' The point keeps its own Z as elevation; X and Y are copied and the
                            ' third slot is zeroed because SetAECCPt sets the elevation
                            ' separately.
                            z = pointEnt.Coordinates(2)         'get elevation of point
                            point_ary(0) = pointEnt.Coordinates(0)
                            point_ary(1) = pointEnt.Coordinates(1)
                            point_ary(2) = 0
                            desc = CStr(Me.txtDesc.Text)
                            name = CStr(Me.txtName.Text)
                            If (Me.chkUseLayer.CheckState = CheckState.Checked) Then
                                layer = pointEnt.Layer
                            Else
                                layer = CStr(Me.txtLayer.Text)
                            End If
                            Call SetAECCPt(point_ary(0), point_ary(1), z, desc, layer, name, 0)
                            icnt = icnt + 1

                            Call DeleteConvertedObject(chkDelete.Checked, objEnt)
                        Case "AcDbText"
                            textEnt = objEnt
                            ' Val reads the leading number of the text, so "102.35 FT" gives
                            ' 102.35 and "EL 102" gives 0, which still creates a point at
                            ' elevation 0.
                            z = Val(textEnt.TextString)
                            ' Attachment mode uses the text's alignment point, except for
                            ' left-aligned text, which uses its insertion point in either mode.
                            If ConvType = "Text Elevation - Insertion Point" OrElse textEnt.Alignment = AcAlignment.acAlignmentLeft Then
                                point_ary(0) = textEnt.InsertionPoint(0)
                                point_ary(1) = textEnt.InsertionPoint(1)
                                point_ary(2) = 0
                            Else
                                point_ary(0) = textEnt.TextAlignmentPoint(0)
                                point_ary(1) = textEnt.TextAlignmentPoint(1)
                                point_ary(2) = 0
                            End If
                            desc = CStr(Me.txtDesc.Text)
                            name = CStr(Me.txtName.Text)
                            If (Me.chkUseLayer.CheckState = CheckState.Checked) Then
                                layer = textEnt.Layer
                            Else
                                layer = CStr(Me.txtLayer.Text)
                            End If
                            Call SetAECCPt(point_ary(0), point_ary(1), z, desc, layer, name, 0)
                            icnt = icnt + 1

                            Call DeleteConvertedObject(chkDelete.Checked, objEnt)

                        Case "AcDbBlockReference"

                            blkEnt = objEnt
                            'Convert any One type of block
                            If ConvType = "2D Block by Elev Attribute" Then
                                Call Process2DBlockByElevAttribute(blkEnt, icnt, objEnt)
                            Else
                                Call ProcessByBlockName(blkEnt, icnt, objEnt, ConvType)
                            End If
                    End Select
                Next
                ' The count covers only objects that produced a point; block references skipped by
                ' name or by a missing tag are not included.
                MsgBox("Done Converting " & icnt & " AutoCAD Objects!", vbInformation, "Point Tools Message")
            Else
                MsgBox("Nothing has been selected", MsgBoxStyle.ApplicationModal)
            End If
        End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Me.Show()
    End Sub
    ''' <summary>
    ''' cntr is incremented in place so the caller's running total includes this block.
    ''' </summary>
    Private Sub ProcessByBlockName(ByRef ablk As AcadBlockReference, ByRef cntr As Long, ByRef acadobj As AcadObject, ByVal acadtype As String)
        ' The name, or for a dynamic block the name of its definition, must match the combo text.
        ' Other blocks are skipped without a point or a count.
        If ablk.Name = Me.lstBlocks.Text OrElse ablk.EffectiveName = Me.lstBlocks.Text Then
            Dim point_ary(2) As Double
            point_ary(0) = ablk.InsertionPoint(0)
            point_ary(1) = ablk.InsertionPoint(1)
            point_ary(2) = 0
            Dim Att_To_Find As String
            Dim i As Long
            Dim z As Double
            Dim atts As Object
            Dim obj As AcadAttributeReference
            ' The tag selected in lstAtts is looked up among this reference's attributes and the
            ' first match wins; if none matches, z stays 0 and the point is still created at
            ' elevation 0.
            If acadtype = "2D Block w Elev Attribute" Then
                Att_To_Find = CStr(Me.lstAtts.Items(lstAtts.SelectedIndex))
                i = 0
                z = 0.0#
                atts = ablk.GetAttributes
                For i = 0 To UBound(atts)
                    obj = atts(i)
                    If obj.TagString = Att_To_Find Then
                        z = Val(obj.TextString)
                        Exit For
                    End If
                Next
            Else
                ' 3D Block mode takes the elevation from the insertion point's Z.
                z = ablk.InsertionPoint(2)
            End If
            Dim desc As String = Me.txtDesc.Text
            Name = Me.txtName.Text
            Dim layer As String
            If (Me.chkUseLayer.CheckState = CheckState.Checked) Then
                layer = ablk.Layer
            Else
                layer = CStr(Me.txtLayer.Text)
            End If
            Call SetAECCPt(point_ary(0), point_ary(1), z, desc, layer, Name, 0)
            cntr = cntr + 1
            ' Deletion follows point creation, so an exception in SetAECCPt reaches the caller's
            ' catch before the source block is removed.
            Call DeleteConvertedObject(chkDelete.Checked, acadobj)
        End If
    End Sub
    ''' <summary>
    ''' Unlike ProcessByBlockName, this accepts a block of any name, and a block without the chosen
    ''' tag is skipped entirely: no point, no count and no deletion.
    ''' </summary>
    Private Sub Process2DBlockByElevAttribute(ByRef ablk As AcadBlockReference, ByRef cntr As Long, ByRef acadobj As AcadObject)
        Dim point_ary(2) As Double
        Dim attsfound As Boolean = False
        point_ary(0) = ablk.InsertionPoint(0)
        point_ary(1) = ablk.InsertionPoint(1)
        point_ary(2) = 0
        Dim Att_To_Find As String
        Dim i As Long
        Dim z As Double
        Dim atts As Object
        Dim obj As AcadAttributeReference
        Att_To_Find = CStr(Me.lstAtts.Items(lstAtts.SelectedIndex))
        i = 0
        z = 0.0#
        ' GetAttributes returns an array of the reference's attribute references, walked from 0 to
        ' UBound.
        atts = ablk.GetAttributes
        For i = 0 To UBound(atts)
            obj = atts(i)
            If obj.TagString = Att_To_Find Then
                z = Val(obj.TextString)
                attsfound = True
                Exit For
            End If
        Next
        If attsfound Then
            Dim desc As String = Me.txtDesc.Text
            Name = Me.txtName.Text
            Dim layer As String
            If (Me.chkUseLayer.CheckState = CheckState.Checked) Then
                layer = ablk.Layer
            Else
                layer = CStr(Me.txtLayer.Text)
            End If
            Call SetAECCPt(point_ary(0), point_ary(1), z, desc, layer, Name, 0)
            cntr = cntr + 1
            Call DeleteConvertedObject(chkDelete.Checked, acadobj)
        End If
    End Sub
    ''' <summary>
    ''' Deletes the source entity only when the flag is set; callers pass chkDelete.Checked after
    ''' the point has been created.
    ''' </summary>
    Private Sub DeleteConvertedObject(ByVal shouldDelete As Boolean, ByRef acadObj As AcadObject)
        If shouldDelete = True Then
            acadObj.Delete()
        End If
    End Sub
    Sub GetCivil3DApp()

        ' this sub checks to see if Civil 3D is running
        ' if it is, it sets the app object and ActiveDocument and Database objects

        On Error Resume Next
        AeccApp = ceApp.AeccCOMApp

        'check to see if Application object returned, if not then give message and close the form
        If AeccApp Is Nothing Then
            MsgBox("There was a problem getting the Civil 3d Object", vbCritical, "PointTools 3D Message")
            Me.Close()
        End If

        'If no errors and doc returned
        AeccDoc = AeccApp.ActiveDocument
        AeccDb = AeccApp.ActiveDocument.Database
        ' Any error raised while reading the document is cleared so it does not reach the
        ' Err.Number test at the start of SetAECCPt.
        Err().Clear()
        Err.Number = 0   'clear out any error numbers

        On Error GoTo 0   'now turn normal error checking back on
    End Sub

    ''' <summary>
    ''' Creates one Civil 3D point at (x, y) and then sets its elevation to z; r becomes the point
    ''' rotation, and every caller here passes 0. Nothing is created when Err.Number is non-zero on
    ''' entry.
    ''' </summary>
    Sub SetAECCPt(ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal desc As String, ByVal layer As String, ByVal name As String, ByVal r As Double)
        Dim adoDoc As AcadDocument
        Dim point_ary(2) As Double
        adoDoc = ThisDrawing
        Dim aPoints As Autodesk.AECC.Interop.Land.AeccPoints = AeccDoc.Points

        If Err.Number = 0 Then
            'check if layer exists
            On Error Resume Next
            adoDoc.Layers.Add(layer)        ' if the layer exists, then add statement will do nothing
            ' Any error from the layer call is cleared so it neither stops point creation nor
            ' stays in Err.
            Err().Clear()
            Err.Number = 0   'clear out any error numbers
            On Error GoTo 0

            point_ary(0) = x
            point_ary(1) = y
            point_ary(2) = 0
            Dim pntObject As Autodesk.AECC.Interop.Land.AeccPoint = aPoints.Add(point_ary)
            If name <> "" Then
                ' The point number is appended to the given name, so the name "TOPO" on point
                ' number 15 becomes "TOPO_15"; an empty name leaves the point's default name.
                pntObject.Name = name & "_" & CStr(pntObject.Number)
            End If
            If desc <> "" Then
                pntObject.RawDescription = desc
            End If
            ' The layer was added above when absent, so this assignment names a layer that exists
            ' in the drawing.
            pntObject.Layer = layer
            pntObject.Rotation = r
            pntObject.Elevation = z
            pntObject.Update()
        End If
    End Sub
    Private Sub frmACADConvert_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim oNewBlk As AcadBlocks
        Dim oBlk As AcadBlock

        Dim oNewLay As AcadLayers
        Dim oLay As AcadLayer

        'set up the AcadApp and AeccApp Objects
        ThisApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        ThisDrawing = ThisApplication.ActiveDocument

        On Error Resume Next
        AeccApp = ceApp.AeccCOMApp
        If AeccApp Is Nothing Then
            MsgBox("Civil 3D 2009 is not running", vbCritical, "PointTools 3D Message")
            Me.Close()
            Exit Sub
        End If
        AeccDoc = AeccApp.ActiveDocument
        AeccDb = AeccApp.ActiveDocument.Database
        On Error GoTo 0

        oNewBlk = ThisDrawing.Blocks
        lstBlocks.Items.Clear()
        For Each oBlk In oNewBlk
            ' Names containing "*" are skipped, which leaves out the model space, paper space and
            ' anonymous blocks.
            If InStr(1, oBlk.Name, "*", CompareMethod.Text) = 0 Then
                lstBlocks.Items.Add(oBlk.Name)
            End If
        Next
        ' Selecting the first block raises lstBlocks_SelectedIndexChanged, which fills the
        ' attribute list for that block.
        If lstBlocks.Items.Count > 0 Then
            lstBlocks.SelectedIndex = 0
        End If

        oNewLay = ThisDrawing.Layers
        For Each oLay In oNewLay
            ' Layers whose names contain "|" belong to attached references and are left out.
            If InStr(1, oLay.Name, "|", CompareMethod.Text) = 0 Then
                lstLayers.Items.Add(oLay.Name)
            End If
        Next

        ' The layer filter defaults to the drawing's current layer.
        lstLayers.Text = ThisDrawing.ActiveLayer.Name

        ' These strings are matched literally in lstAcadObjType_SelectedIndexChanged and
        ' cmdConvert_Click, so their text must stay in step; the point-node type must stay at
        ' index 0 for the visibility check.
        lstAcadObjType.Items.Add("3D Point Node")
        lstAcadObjType.Items.Add("Text Elevation - Insertion Point")
        lstAcadObjType.Items.Add("Text Elevation - Attachment Point")
        lstAcadObjType.Items.Add("3D Block")
        lstAcadObjType.Items.Add("2D Block w Elev Attribute")
        lstAcadObjType.Items.Add("2D Block by Elev Attribute")

    End Sub
    ''' <summary>
    ''' Reads tags from the block definition, not from any reference. It walks the definition's
    ''' entities by index and keeps only attribute definitions, in their stored order; a block with
    ''' none yields an empty list.
    ''' </summary>
    Public Function ReturnListAttrByBlockName(ByVal BlockName As String) As List(Of String)
        '* This function returns a List of strings for TagStrings of all
        '* Attributes in a Block. The function takes the Block name as the
        '* parameter

        Dim i As Integer
        Dim ablk As AcadBlock
        Dim myObjList As New List(Of String)
        Dim obj As AcadAttribute

        ablk = ThisDrawing.Blocks.Item(BlockName)
        For i = 0 To ablk.Count - 1
            If TypeOf ablk.Item(i) Is AcadAttribute Then
                obj = ablk.Item(i)
                myObjList.Add(obj.TagString)
            End If
        Next

        ReturnListAttrByBlockName = myObjList

    End Function

    ''' <summary>
    ''' The layer list is visible only while the filter is on, matching its use in cmdConvert_Click.
    ''' </summary>
    Private Sub chkUseLayerFilter_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkUseLayerFilter.CheckedChanged
        Me.lblLayerFilter.Visible = CBool(Me.chkUseLayerFilter.Checked)
        Me.lstLayers.Visible = CBool(Me.chkUseLayerFilter.Checked)
    End Sub
End Class
