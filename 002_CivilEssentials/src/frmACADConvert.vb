' Turns drawing entities picked by the user (3D point nodes, elevation text, or blocks) into Civil
' 3D COGO points, taking each elevation from the entity's Z value, its text, or a chosen
' attribute. Load reads the AutoCAD and Civil 3D COM objects and fills the lists of blocks, layers
' and conversion types. Choosing a type shows or hides the block controls, and choosing a block
' refills its attribute tags. cmdConvert_Click builds a selection filter from the type and layer,
' wraps each selected entity as a COM object, and sends it to a per-kind branch or block helper.
' Every branch ends in SetAECCPt and may delete the source entity.
Imports AcInterop = Autodesk.AutoCAD.Interop
Imports AcDb = Autodesk.AutoCAD.DatabaseServices
Imports acCmNet = Autodesk.AutoCAD.ApplicationServices.Core
Imports AecLand = Autodesk.AECC.Interop.Land
Imports AecUILand = Autodesk.AECC.Interop.UiLand

Public Class frmACADConvert

    ''' <summary>
    ''' Both are set in frmACADConvert_Load and used by every later COM call that reads blocks or
    ''' layers or adds them to the drawing.
    ''' </summary>
    Public ThisApplication As AcInterop.AcadApplication
    Public ThisDrawing As AcInterop.AcadDocument
    Public fn As String
    Public fso As Object

    Private Sub cmdQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQuit.Click
        Me.Close()
    End Sub

#Region "Vars"
    'used to get civil3d objects
    Public AeccApp As AecUILand.IAeccApplication
    ''' <summary>
    ''' AeccDoc supplies the point collection that SetAECCPt adds to, and AeccDb supplies the points
    ''' read in cmdConvert_Click; both are filled in Load and again by GetCivil3DApp.
    ''' </summary>
    Public AeccDoc As AecUILand.AeccDocument
    Public AeccDb As AecLand.AeccDatabase
#End Region


    ''' <summary>
    ''' Refills the attribute list with the tag strings of the block definition now selected, so the
    ''' elevation attribute can be chosen from tags that really exist on that block.
    ''' </summary>
    Private Sub lstBlocks_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstBlocks.SelectedIndexChanged
        Dim sBlkName As String
        sBlkName = lstBlocks.SelectedItem.ToString
        Dim lstStr As List(Of String) = New List(Of String)
        ' Cleared first so that the tags of a previously selected block do not stay mixed in with
        ' the new ones.
        lstAtts.Items.Clear()
        lstStr.AddRange(Me.ReturnListAttrByBlockName(sBlkName))
        For Each str As String In lstStr
            lstAtts.Items.Add(str)
        Next
    End Sub

    Private Sub lstAcadObjType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstAcadObjType.SelectedIndexChanged
        ' Index 0 is "3D Point Node" (see the order added in Load) and -1 means no selection, so
        ' both fall to the Else branch and hide the block controls, as the text types do through
        ' Case Else.
        If lstAcadObjType.SelectedIndex > 0 Then
            Select Case CStr(lstAcadObjType.Items(lstAcadObjType.SelectedIndex))
                Case "3D Block" ' no need to select anything for 3D
                    lstBlocks.Visible = True
                    ' Only the attribute list is hidden here, because this type reads the
                    ' elevation from the block's insertion point Z, not from an attribute.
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

    Private Sub cmdPickBlk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPickBlk.Click

        ' The form is hidden so that the user can pick in the drawing; it is shown again at the
        ' end whether the pick succeeded, was cancelled or threw.
        Me.Hide()

        Dim prEl As Autodesk.AutoCAD.EditorInput.PromptEntityResult
        Try
            Dim peo As Autodesk.AutoCAD.EditorInput.PromptEntityOptions
            Dim ed As Autodesk.AutoCAD.EditorInput.Editor
            Dim objId As Autodesk.AutoCAD.DatabaseServices.ObjectId
            Dim objEnt As Autodesk.AutoCAD.DatabaseServices.Entity
            Dim ABlk As Autodesk.AutoCAD.DatabaseServices.BlockReference
            Dim sBlkName As String
            'start pick
            peo = New Autodesk.AutoCAD.EditorInput.PromptEntityOptions("Pick Block to Convert -> ")
            peo.SetRejectMessage("This is not a block")
            peo.AllowNone = True
            ' Restricts the pick to block references; passing False also accepts classes derived
            ' from BlockReference.
            peo.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.BlockReference), False)
            ed = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            prEl = ed.GetEntity(peo)
            If prEl.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                objId = prEl.ObjectId

                Using tr As AcDb.Transaction = acDoc.TransactionManager.StartTransaction()
                    objEnt = tr.GetObject(objId, AcDb.OpenMode.ForRead)
                    If TypeOf objEnt Is AcDb.BlockReference Then
                        ABlk = objEnt
                        sBlkName = ABlk.Name
                        ' Setting the combo text makes it the name that ProcessByBlockName
                        ' compares each selected block against.
                        Me.lstBlocks.Text = sBlkName
                    Else
                        MsgBox("This is not a block")
                    End If
                    tr.Commit()
                End Using
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        prEl = Nothing
        Me.Show()
    End Sub

    Private Sub cmdConvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConvert.Click

        ' With no conversion type there is no entity filter to build, so the command stops before
        ' touching the drawing.
        If lstAcadObjType.SelectedIndex = -1 Then
            MsgBox("Select a Conversion Type!", MsgBoxStyle.Critical, "Point Tools Message")
            Exit Sub
        End If


        Dim acType As String
        acType = lstAcadObjType.Items(lstAcadObjType.SelectedIndex)

        Dim dxfCode(1) As Integer
        Dim dxfData(1) As Object

        Dim selectionSet As AcInterop.AcadSelectionSet
        Dim ctrlPt As AecLand.AeccPoint
        Dim newPt As AecLand.AeccPoint
        Dim cad As AcInterop.AcadDocument

        Dim z As Double
        Dim LocAry(2) As Double
        Dim y As Double

        Dim ctrlPts As AecLand.AeccPoints
        Dim desc As String
        Dim sLayName As String
        Dim AcadObj() As AcInterop.Common.AcadObject


        Dim AcadBlk As AcInterop.Common.AcadObject
        Dim AcadPt As AcInterop.Common.AcadPoint
        Dim AcadTx As AcInterop.Common.AcadText
        Dim AcadBlkref As AcInterop.Common.AcadBlockReference
        Dim AcadAtts As Object
        Dim AcadAtt As AcInterop.Common.AcadAttributeReference

        Dim acadType As String
        Dim cntr As Long

        Dim desc1 As String
        Dim name1 As String
        Dim layer1 As String

        Dim TypedValue(1) As Autodesk.AutoCAD.DatabaseServices.TypedValue

        ' DXF group code 0 filters by entity type. All three block types select INSERT entities,
        ' and the two attribute types also refuse to run until a tag is chosen, because their
        ' helpers index lstAtts.SelectedIndex.
        Select Case acType
            Case "3D Point Node"
                TypedValue(0) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(0, "POINT")
            Case "Text Elevation - Insertion Point"
                TypedValue(0) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(0, "TEXT")
            Case "Text Elevation - Attachment Point"
                TypedValue(0) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(0, "TEXT")
            Case "3D Block"
                TypedValue(0) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(0, "INSERT")
            Case "2D Block w Elev Attribute"
                TypedValue(0) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(0, "INSERT")
                If lstAtts.SelectedIndex = -1 Then
                    MsgBox("Select an Attribute!", MsgBoxStyle.Critical, "Point Tools Message")
                    Exit Sub
                End If
            Case "2D Block by Elev Attribute"
                TypedValue(0) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(0, "INSERT")
                If lstAtts.SelectedIndex = -1 Then
                    MsgBox("Select an Attribute!", MsgBoxStyle.Critical, "Point Tools Message")
                    Exit Sub
                End If
        End Select

        ' DXF group code 8 filters by layer name. "*" is a wildcard that matches every layer, so
        ' an unchecked filter still yields a valid two-entry filter.
        If chkUseLayerFilter.Checked Then
            TypedValue(1) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(8, Me.lstLayers.Text)
        Else
            TypedValue(1) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(8, "*")
        End If
        Dim SelectionFilt As Autodesk.AutoCAD.EditorInput.SelectionFilter = New Autodesk.AutoCAD.EditorInput.SelectionFilter(TypedValue)


        ' Refreshes AeccApp, AeccDoc and AeccDb before they are read on the next lines.
        Call GetCivil3DApp()

        cad = ThisDrawing
        ctrlPts = AeccDb.Points

        Me.Hide()
        Try
        ' Lets the form finish hiding before the editor takes over for the selection prompt.
        System.Windows.Forms.Application.DoEvents()
        ' Ask the user to select miscellaneous entities.
        Dim pso As Autodesk.AutoCAD.EditorInput.PromptSelectionOptions = New Autodesk.AutoCAD.EditorInput.PromptSelectionOptions()
        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim per As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = ed.GetSelection(pso, SelectionFilt)
        ' Do nothing if selection is unsuccessful.
        If per.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            ' Get the selection set
            Dim SelSet As Autodesk.AutoCAD.EditorInput.SelectionSet = per.Value
            ' The following is one way to get the ObjectId values
            Dim ids As Autodesk.AutoCAD.DatabaseServices.ObjectId() = SelSet.GetObjectIds()

            'need to convert objectids to acadobjects for scripting access
            'first to arraylist then to arry of appropriate length
            Dim acadObjIds As New List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)
            For Each AcIdO As Autodesk.AutoCAD.DatabaseServices.ObjectId In ids
                acadObjIds.Add(AcIdO)
            Next
            Dim ObjectIdAry As Autodesk.AutoCAD.DatabaseServices.ObjectId() = acadObjIds.ToArray

            If ObjectIdAry.Length > 0 Then

                'convert the acadobjectids to acadobjects that can be fed to script tools
                Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = acCmNet.Application.DocumentManager.MdiActiveDocument
                Dim db As Autodesk.AutoCAD.DatabaseServices.Database = doc.Database
                Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
                Using myT As Autodesk.AutoCAD.DatabaseServices.Transaction = tm.StartTransaction()
                    'create an array of cad objects
                    ReDim AcadObj(ObjectIdAry.GetLength(0) - 1)
                    For i As Integer = 0 To ObjectIdAry.GetLength(0) - 1
                        ' The True argument also opens erased entities; each entity is opened only
                        ' to read its AcadObject, which the later loop uses outside this
                        ' transaction.
                        Dim Entity2 As Autodesk.AutoCAD.DatabaseServices.Entity = CType(tm.GetObject(ObjectIdAry(i), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, True), Autodesk.AutoCAD.DatabaseServices.Entity)
                        AcadObj(i) = Entity2.AcadObject
                    Next i
                End Using

                For Each AcadO As AcInterop.Common.AcadObject In AcadObj
                    ' The branch is chosen from the COM object name, not from the conversion type.
                    ' The type only narrowed the selection, and it then chooses between text
                    ' anchor points and block helpers.
                    Select Case AcadO.ObjectName

                        Case "AcDbPoint"

                            AcadPt = AcadO
                            ' The elevation is taken from the point's Z, while the location keeps
                            ' only X and Y; SetAECCPt also places points at Z 0 and sets the
                            ' elevation separately.
                            z = AcadPt.Coordinates(2)
                            LocAry(0) = AcadPt.Coordinates(0)
                            LocAry(1) = AcadPt.Coordinates(1)
                            LocAry(2) = 0
                            desc1 = Me.txtDesc.Text
                            name1 = Me.txtName.Text
                            If chkUseLayer.CheckState = CheckState.Checked Then
                                layer1 = AcadPt.Layer
                            Else
                                layer1 = Me.txtLayer.Text
                            End If
                            Me.SetAECCPt(LocAry(0), LocAry(1), z, desc1, layer1, name1, 0)
                            cntr = cntr + 1
                            Me.DeleteConvertedObject(chkDelete.Checked, AcadO)
                        Case "AcDbText"

                            AcadTx = AcadO
                            ' Val reads the leading number, so "123.45 ft" gives 123.45, and text
                            ' with no leading number such as "EL" gives 0, which still creates a
                            ' point at elevation 0.
                            z = Val(AcadTx.TextString)
                            ' Left-aligned text always uses its insertion point, even in
                            ' attachment mode. Other alignments in attachment mode use
                            ' TextAlignmentPoint, the point the text is justified to.
                            If acType = "Text Elevation - Insertion Point" OrElse AcadTx.Alignment = AcInterop.Common.AcAlignment.acAlignmentLeft Then
                                LocAry(0) = AcadTx.InsertionPoint(0)
                                LocAry(1) = AcadTx.InsertionPoint(1)
                                LocAry(2) = 0
                            Else
                                LocAry(0) = AcadTx.TextAlignmentPoint(0)
                                LocAry(1) = AcadTx.TextAlignmentPoint(1)
                                LocAry(2) = 0
                            End If
                            desc1 = Me.txtDesc.Text
                            name1 = Me.txtName.Text
                            If chkUseLayer.CheckState = CheckState.Checked Then
                                layer1 = AcadTx.Layer
                            Else
                                layer1 = Me.txtLayer.Text
                            End If
                            Me.SetAECCPt(LocAry(0), LocAry(1), z, desc1, layer1, name1, 0)
                            cntr = cntr + 1
                            ' The count is raised before the delete, so the final message counts
                            ' points created even when deletion is off.
                            Me.DeleteConvertedObject(chkDelete.Checked, AcadO)

                        Case "AcDbBlockReference"
                            AcadBlkref = AcadO
                            ' "2D Block by Elev Attribute" accepts any block carrying the chosen
                            ' tag. The other two block types go through ProcessByBlockName, which
                            ' also requires a name match.
                            If acType = "2D Block by Elev Attribute" Then
                                Me.Process2DBlockByElevAttribute(AcadBlkref, cntr, AcadO)
                            Else
                                Me.ProcessByBlockName(AcadBlkref, cntr, AcadO, acType)
                            End If


                    End Select
                Next
                ' cntr starts at the Long default of 0 and is raised by each branch and, through
                ' ByRef, by the block helpers.
                MsgBox("Done Converting " & cntr & " AutoCAD Objects!", MsgBoxStyle.Information, "Point Tools Message")
            Else
                MsgBox("Nothing has been selected")
            End If
        End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Me.Show()

    End Sub

    ''' <summary>
    ''' Converts one block reference only if it matches the block name in lstBlocks. It places the
    ''' point at the insertion point X,Y and takes Z from either the chosen attribute or the
    ''' insertion point, then counts the block and optionally deletes it through the ByRef
    ''' arguments.
    ''' </summary>
    Private Sub ProcessByBlockName(ByRef ablk As AcInterop.Common.AcadBlockReference, ByRef cntr As Long, _
                                    ByRef acadobj As AcInterop.Common.AcadObject, ByVal acadtype As String)
        Dim desc1 As String
        Dim layer1 As String

        Dim z As Double
        Dim PtLoc(2) As Double
        ' EffectiveName is also compared because a dynamic block reference can carry an anonymous
        ' Name while its EffectiveName is the definition name shown in the list.
        If ablk.Name = lstBlocks.Text OrElse ablk.EffectiveName = lstBlocks.Text Then

            PtLoc(0) = ablk.InsertionPoint(0)
            PtLoc(1) = ablk.InsertionPoint(1)
            PtLoc(2) = 0
            If acadtype = "2D Block w Elev Attribute" Then

                Dim sAttStr As String
                Dim i As Long
                Dim attrib As Object
                Dim AcadAtt As AcInterop.Common.AcadAttributeReference
                sAttStr = lstAtts.Items(lstAtts.SelectedIndex)
                ' z starts at 0, so a matching block without the chosen tag is still converted, at
                ' elevation 0; the by-attribute helper skips such blocks instead.
                i = 0
                z = 0
                attrib = ablk.GetAttributes
                ' GetAttributes returns the reference's attribute array; the first attribute whose
                ' tag equals the chosen tag supplies the elevation, and any later duplicates are
                ' ignored.
                For i = 0 To UBound(attrib)
                    AcadAtt = attrib(i)


                    If AcadAtt.TagString = sAttStr Then 'this is the elev att

                        z = Val(AcadAtt.TextString)
                        Exit For
                    End If

                Next i
            Else
                ' For "3D Block" the elevation is the insertion point's Z, e.g. a block inserted
                ' at (10, 20, 105.3) yields a point at elevation 105.3.
                z = ablk.InsertionPoint(2)
            End If

            desc1 = Me.txtDesc.Text
            Me.Name = Me.txtName.Text
            If chkUseLayer.CheckState = CheckState.Checked Then
                layer1 = ablk.Layer
            Else
                layer1 = Me.txtLayer.Text
            End If
            Me.SetAECCPt(PtLoc(0), PtLoc(1), z, desc1, layer1, Me.Name, 0)

            cntr = cntr + 1
            Me.DeleteConvertedObject(chkDelete.Checked, acadobj)
        End If
    End Sub

    ''' <summary>
    ''' Converts any selected block that carries the chosen attribute tag, with no block-name check.
    ''' Blocks lacking the tag are skipped entirely: they are not counted, not deleted and get no
    ''' point.
    ''' </summary>
    Private Sub Process2DBlockByElevAttribute(ByRef ablk As AcInterop.Common.AcadBlockReference, ByRef cntr As Long, ByRef acadobj As AcInterop.Common.AcadObject)
        Dim i As Long
        Dim z As Double
        Dim x As Object
        Dim AcadAtt As AcInterop.Common.AcadAttributeReference
        Dim desc1 As String
        Dim layer1 As String
        Dim PtLoc(2) As Double
        Dim attxname As String
        Dim found As Boolean
        found = False

        PtLoc(0) = ablk.InsertionPoint(0)
        PtLoc(1) = ablk.InsertionPoint(1)
        PtLoc(2) = 0
        attxname = lstAtts.Items(lstAtts.SelectedIndex)
        i = 0
        z = 0
        x = ablk.GetAttributes
        ' Stops at the first attribute whose tag matches; found records whether any matched.
        For i = 0 To UBound(x)

            AcadAtt = x(i)

            If AcadAtt.TagString = attxname Then 'this is the elev att

                z = Val(AcadAtt.TextString)
                found = True
                Exit For
            End If

        Next i
        If found = False Then Exit Sub
        desc1 = Me.txtDesc.Text
        Me.Name = Me.txtName.Text
        If chkUseLayer.CheckState = CheckState.Checked Then
            layer1 = ablk.Layer
        Else
            layer1 = Me.txtLayer.Text
        End If
        Me.SetAECCPt(PtLoc(0), PtLoc(1), z, desc1, layer1, Me.Name, 0)
        cntr = cntr + 1
        Me.DeleteConvertedObject(chkDelete.Checked, acadobj)
    End Sub

    ''' <summary>
    ''' Deletion happens only after SetAECCPt has returned for that entity, so the source is removed
    ''' only once its point has been created.
    ''' </summary>
    Private Sub DeleteConvertedObject(ByVal shouldDelete As Boolean, ByRef acadObj As AcInterop.Common.AcadObject)
        If shouldDelete Then acadObj.Delete()
    End Sub
    ''' <summary>
    ''' Reloads the Civil 3D COM application, document and database from ceApp.AeccCOMApp. Errors
    ''' raised here are suppressed and cleared before normal error handling is restored, so no error
    ''' number is left for the check in SetAECCPt.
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
    ''' Adds one COGO point at (x, y) and then sets its name, description, layer, rotation and
    ''' elevation. The layer is added to the drawing first, so a layer name typed by the user also
    ''' works.
    ''' </summary>
    Public Sub SetAECCPt(ByVal x As Double, ByVal y As Double, ByVal z As Double, _
                            ByVal desc As String, ByVal layer As String, ByVal name As String, ByVal r As Double)

        Dim Xy(2) As Double
        Dim c3dPt As AecLand.AeccPoint

        Dim cad As AcInterop.AcadDocument = ThisDrawing
        Dim ctrlPtsc3d As AecLand.AeccPoints = AeccDoc.Points

        ' The point is created only while the VB Err object holds no error number; the earlier
        ' handlers clear it after their suppressed blocks.
        If Err.Number = 0 Then
            If Err.Number = 0 Then
                ' Errors from adding the layer are cleared, so a failed or repeated Add does not
                ' stop the point from being created.
                On Error Resume Next
                cad.Layers.Add(layer)
                Err.Clear()
                Err.Number = 0
                On Error GoTo 0

                Xy(0) = x
                Xy(1) = y
                Xy(2) = 0
                ' The point is created at Z 0, and the real elevation is applied below through the
                ' Elevation property.
                c3dPt = ctrlPtsc3d.Add(Xy)


                ' The point number is appended to keep names distinct, e.g. a name of "CP" on
                ' point number 105 gives "CP_105". An empty name leaves the default name in place.
                If Not name = "" Then
                    c3dPt.Name = name & "_" & c3dPt.Number
                End If

                If Not desc = "" Then c3dPt.RawDescription = desc

                c3dPt.Layer = layer
                c3dPt.Rotation = r
                c3dPt.Elevation = z
                ' Update is called after all properties are set so the point shows its new values.
                c3dPt.Update()
            End If

        End If
    End Sub


    ''' <summary>
    ''' Reads the COM application and active drawing, then fills the block, layer and type lists.
    ''' The type strings added here must match the Case labels in the other handlers exactly.
    ''' </summary>
    Private Sub frmACADConvert_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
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

        Dim acadBlocks As AcInterop.Common.AcadBlocks
        acadBlocks = ThisDrawing.Blocks
        Dim acadBlock As AcInterop.Common.AcadBlock

        lstBlocks.Items.Clear()
        For Each acadBlock In acadBlocks
            ' Block names containing "*" are left out, which excludes anonymous blocks and the
            ' model and paper space blocks that cannot be picked as block types.
            If InStr(1, acadBlock.Name, "*", CompareMethod.Text) = 0 Then
                lstBlocks.Items.Add(acadBlock.Name)
            End If
        Next
        If lstBlocks.Items.Count > 0 Then lstBlocks.SelectedIndex = 0

        Dim acadLayers As AcInterop.Common.AcadLayers
        acadLayers = ThisDrawing.Layers
        Dim acadLayer As AcInterop.Common.AcadLayer
        For Each acadLayer In acadLayers
            ' Layer names containing "|" belong to external references, so they are left out of
            ' the filter list.
            If InStr(1, acadLayer.Name, "|", CompareMethod.Text) = 0 Then
                lstLayers.Items.Add(acadLayer.Name)
            End If
        Next

        ' The layer filter starts on the current layer.
        lstLayers.Text = ThisDrawing.ActiveLayer.Name

        lstAcadObjType.Items.Add("3D Point Node")
        lstAcadObjType.Items.Add("Text Elevation - Insertion Point")
        lstAcadObjType.Items.Add("Text Elevation - Attachment Point")
        lstAcadObjType.Items.Add("3D Block")
        lstAcadObjType.Items.Add("2D Block w Elev Attribute")
        lstAcadObjType.Items.Add("2D Block by Elev Attribute")


    End Sub

    ''' <summary>
    ''' Returns the tags of the attribute definitions inside the named block definition, in the
    ''' order the definition stores its entities; a block with no attribute definitions gives an
    ''' empty list.
    ''' </summary>
    Public Function ReturnListAttrByBlockName(ByVal BlockName As String) As List(Of String)
        Dim lstStr As List(Of String) = New List(Of String)
        Dim acadBlocks As AcInterop.Common.AcadBlocks = ThisDrawing.Blocks
        ' Blocks.Item is looked up by name, so the name must exist in the drawing; names here come
        ' from lstBlocks, which Load filled from the same collection.
        Dim acadBlock As AcInterop.Common.AcadBlock = acadBlocks.Item(BlockName)
        Dim acadLayers As AcInterop.Common.AcadLayers
        Dim acadLayer As AcInterop.Common.AcadLayer
        Dim acadAttribute As AcInterop.Common.AcadAttribute
        Dim IsArchBlock As Boolean

        For i As Integer = 0 To acadBlock.Count - 1
            ' Only attribute definitions are taken; the definition's other entities are skipped.
            If TypeOf acadBlock.Item(i) Is AcInterop.Common.AcadAttribute Then
                acadAttribute = acadBlock.Item(i)
                lstStr.Add(acadAttribute.TagString)
            End If
        Next
        Return lstStr
    End Function

    Private Sub chkUseLayerFilter_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseLayerFilter.CheckedChanged
        ' The layer label and list are shown only while the filter is on, matching the check in
        ' cmdConvert_Click that decides whether lstLayers.Text is used.
        lblLayerFilter.Visible = chkUseLayerFilter.Checked
        lstLayers.Visible = chkUseLayerFilter.Checked
    End Sub
End Class
