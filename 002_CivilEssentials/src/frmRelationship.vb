' A form for choosing a reference object and an object to update, each of which can be a Civil 3D
' COGO point, a block reference or text. Two combo boxes choose the kind, and each shows only the
' matching group box. The selection buttons prompt in the active AutoCAD editor and store the
' picked object as a COM interop object in the four form fields. Block picks also list the block's
' attribute tags so the user can choose among them.
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports CivilEssentials.GetExplodeBlockEntities
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports CivilEssentials.GetEntityHelper

Public Class frmRelationship
    ''' <summary>
    ''' Each field holds the latest pick for its side. A cancelled or failed pick sets the field
    ''' back to Nothing, but the label or list keeps showing the previous selection.
    ''' </summary>
    Dim ReferenceCogoPoint As AeccPoint
    Dim ReferenceBlock As AcadBlockReference
    Dim UpdateCogoPoint As AeccPoint
    Dim UpdateBlock As AcadBlockReference

    ''' <summary>
    ''' All three update group boxes are moved and sized onto the COGO box, so they share one spot
    ''' and only visibility changes. Index 0 means COGO, 1 means block and 2 means text. Any other
    ''' index, such as -1 when nothing is selected, leaves visibility as it was.
    ''' </summary>
    Private Sub cboControlled_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboControlled.SelectedIndexChanged
        gpbxUpdateBlock.Location = gpbxUpdateCogo.Location
        gpbxUpdateBlock.Width = gpbxUpdateCogo.Width
        gpbxUpdateBlock.Height = gpbxUpdateCogo.Height

        gpbxUpdateText.Location = gpbxUpdateCogo.Location
        gpbxUpdateText.Width = gpbxUpdateCogo.Width
        gpbxUpdateText.Height = gpbxUpdateCogo.Height

        If cboControlled.SelectedIndex = 0 Then
            gpbxUpdateCogo.Visible = True
            gpbxUpdateBlock.Visible = False
            gpbxUpdateText.Visible = False
        ElseIf cboControlled.SelectedIndex = 1 Then
            gpbxUpdateCogo.Visible = False
            gpbxUpdateBlock.Visible = True
            gpbxUpdateText.Visible = False
        ElseIf cboControlled.SelectedIndex = 2 Then
            gpbxUpdateCogo.Visible = False
            gpbxUpdateBlock.Visible = False
            gpbxUpdateText.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Shows the point number only after a successful pick, because SelectAeccCogoPoint returns
    ''' Nothing on cancel or error.
    ''' </summary>
    Private Sub cmdSelectCogoPoint_Click(sender As Object, e As EventArgs) Handles cmdSelectCogoPoint.Click
        ReferenceCogoPoint = SelectAeccCogoPoint()
        If ReferenceCogoPoint IsNot Nothing Then
            lblRefPointNum.Text = ReferenceCogoPoint.Number.ToString
        End If
    End Sub

    Private Sub cmdSelectBlock_Click(sender As Object, e As EventArgs) Handles cmdSelectBlock.Click
        ReferenceBlock = SelectBlock()

        If ReferenceBlock IsNot Nothing Then
            lstRefAttributes.Items.Clear()
            ' GetAttributes returns a late-bound array, so its bounds come from LBound/UBound
            ' rather than a typed length. Each element is cast to an attribute reference, and its
            ' tag is added in array order.
            Dim Attributes As Object = ReferenceBlock.GetAttributes
            Dim Attr As AcadAttributeReference
            For i = LBound(Attributes) To UBound(Attributes)
                Attr = Attributes(i)
                lstRefAttributes.Items.Add(Attr.TagString)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Mirrors cboControlled_SelectedIndexChanged for the reference side, stacking the three boxes
    ''' on gpbxRefCogo.
    ''' </summary>
    Private Sub cboReference_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboReference.SelectedIndexChanged
        gpbxRefBlock.Location = gpbxRefCogo.Location
        gpbxRefBlock.Width = gpbxRefCogo.Width
        gpbxRefBlock.Height = gpbxRefCogo.Height

        gpbxRefText.Location = gpbxRefCogo.Location
        gpbxRefText.Width = gpbxRefCogo.Width
        gpbxRefText.Height = gpbxRefCogo.Height

        If cboReference.SelectedIndex = 0 Then
            gpbxRefCogo.Visible = True
            gpbxRefBlock.Visible = False
            gpbxRefText.Visible = False
        ElseIf cboReference.SelectedIndex = 1 Then
            gpbxRefCogo.Visible = False
            gpbxRefBlock.Visible = True
            gpbxRefText.Visible = False
        ElseIf cboReference.SelectedIndex = 2 Then
            gpbxRefCogo.Visible = False
            gpbxRefBlock.Visible = False
            gpbxRefText.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Same flow as cmdSelectCogoPoint, but the result is stored as the object to update.
    ''' </summary>
    Private Sub cmeSelectCogo2_Click(sender As Object, e As EventArgs) Handles cmeSelectCogo2.Click
        UpdateCogoPoint = SelectAeccCogoPoint()
        If UpdateCogoPoint IsNot Nothing Then
            lblUpdatePointNum.Text = UpdateCogoPoint.Number.ToString
        End If
    End Sub

    Private Sub cmdSelectBlock2_Click(sender As Object, e As EventArgs) Handles cmdSelectBlock2.Click
        UpdateBlock = SelectBlock()

        If UpdateBlock IsNot Nothing Then
            lstUpdateAttributes.Items.Clear()
            Dim Attributes As Object = UpdateBlock.GetAttributes
            Dim Attr As AcadAttributeReference
            For i = LBound(Attributes) To UBound(Attributes)
                Attr = Attributes(i)
                lstUpdateAttributes.Items.Add(Attr.TagString)
            Next
        End If

    End Sub

    Private Sub cmdSelectText2_Click(sender As Object, e As EventArgs) Handles cmdSelectText2.Click

    End Sub

    ''' <summary>
    ''' Prompts for one entity, then converts it to the Civil COM point. The result is Nothing when
    ''' the user cancels, presses Enter (AllowNone lets Enter return status None instead of OK) or
    ''' conversion throws.
    ''' </summary>
    Private Function SelectAeccCogoPoint() As AeccPoint
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acBd As Database = acDoc.Database
        Dim acEditor As Editor = acDoc.Editor
        Dim ent As Entity
        Dim CogoPoint As AeccPoint = Nothing

        Dim options As PromptEntityOptions = _
            New PromptEntityOptions(vbCrLf & "Select a Aecc Cogo Point: ")
        options.AllowNone = True
        options.SetRejectMessage(vbCrLf & "Only Aecc Cogo Points can be selected.")

        ' The filter is the DXF name "aeccdbcogopoint", passed to GetEntityHelper.GetEntity rather
        ' than set through AddAllowedClass.
        Dim prEntityResult As PromptEntityResult = _
            GetEntityHelper.GetEntity(options, acEditor, "aeccdbcogopoint")

        If prEntityResult.Status = PromptStatus.OK Then
            Dim tsId As ObjectId = prEntityResult.ObjectId

            ' The entity is opened read-only, so the commit writes no changes. Any exception
            ' aborts the transaction and leaves CogoPoint as Nothing, and Dispose runs on every
            ' path.
            Dim acTrans As Transaction = acBd.TransactionManager.StartTransaction
            Try
                ent = acTrans.GetObject(tsId, OpenMode.ForRead, False)
                Dim TextStyleId = ent.ObjectId
                ' OldIdPtr is the native object pointer. Converted to Long, it lets the Civil COM
                ' document's ObjectIdToObject return the same entity as an interop object, typed
                ' by assignment to AeccPoint.
                CogoPoint = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(CLng(TextStyleId.OldIdPtr))
                acTrans.Commit()

            Catch exception As System.Exception
                acTrans.Abort()
            Finally
                acTrans.Dispose()
            End Try

        End If
        Return CogoPoint
    End Function

    Private Function SelectBlock() As AcadBlockReference
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acBd As Database = acDoc.Database
        Dim acEditor As Editor = acDoc.Editor
        Dim ent As Entity
        Dim Block As AcadBlockReference = Nothing

        Dim options As PromptEntityOptions =
            New PromptEntityOptions(vbCrLf & "Select a Block: ")
        options.AllowNone = True
        options.SetRejectMessage(vbCrLf & "Only Blocks can be selected")
        ' With exactMatch False, classes derived from BlockReference are accepted as well as
        ' BlockReference itself.
        options.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.BlockReference), False)

        Dim prEntityResult As PromptEntityResult =
            acEditor.GetEntity(options)

        If prEntityResult.Status = PromptStatus.OK Then
            Dim tsId As ObjectId = prEntityResult.ObjectId

            Dim acTrans As Transaction = acBd.TransactionManager.StartTransaction
            Try
                ent = acTrans.GetObject(tsId, OpenMode.ForRead, False)
                Dim TextStyleId = ent.ObjectId
                ' Same pointer-to-COM conversion as in SelectAeccCogoPoint, but assigned to an
                ' AcadBlockReference.
                Block = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(CLng(TextStyleId.OldIdPtr))
                acTrans.Commit()

            Catch exception As System.Exception
                acTrans.Abort()
            Finally
                acTrans.Dispose()
            End Try

        End If
        Return Block
    End Function

    ''' <summary>
    ''' Returns the raw text of a picked MText or DBText, or Nothing on cancel, Enter or error. It
    ''' uses no COM conversion because only the string is needed.
    ''' </summary>
    Private Function SelectText() As String
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acBd As Database = acDoc.Database
        Dim acEditor As Editor = acDoc.Editor
        Dim ent As Entity
        Dim Block As String = Nothing

        Dim options As PromptEntityOptions =
            New PromptEntityOptions(vbCrLf & "Select a Block: ")
        options.AllowNone = True
        options.SetRejectMessage(vbCrLf & "Only Blocks can be selected")
        ' These two AddAllowedClass calls are the only filters, each allowing derived classes too,
        ' so any entity that passes is MText or DBText.
        options.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.MText), False)
        options.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.DBText), False)

        Dim prEntityResult As PromptEntityResult =
            acEditor.GetEntity(options)

        If prEntityResult.Status = PromptStatus.OK Then
            Dim tsId As ObjectId = prEntityResult.ObjectId

            Dim acTrans As Transaction = acBd.TransactionManager.StartTransaction
            Try
                ent = acTrans.GetObject(tsId, OpenMode.ForRead, False)
                Dim TextStyleId = ent.ObjectId
                ' MText.Contents returns the stored string, including any inline formatting codes.
                ' DBText.TextString is the single-line value. The Else branch relies on the filter
                ' above to guarantee a DBText.
                If TypeOf ent Is MText Then
                    Block = CType(ent, MText).Contents
                Else
                    Block = CType(ent, DBText).TextString
                End If
                acTrans.Commit()

            Catch exception As System.Exception
                acTrans.Abort()
            Finally
                acTrans.Dispose()
            End Try

        End If
        Return Block
    End Function

End Class
