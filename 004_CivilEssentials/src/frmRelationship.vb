' Lets the user pick a reference object and an object to update in the drawing, each as a COGO
' point, a block or text, and shows what was picked. Two combo boxes choose which group box is
' visible on each side; the select buttons run the AutoCAD entity prompt and keep the result in
' the form's fields for later use. Each select function opens the picked entity read-only in a
' short transaction. The point and block functions turn it into a COM object through the Civil COM
' document's ObjectIdToObject. A cancelled or failed pick returns Nothing.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports BlkRef = Autodesk.AutoCAD.Interop.Common.AcadBlockReference

Public Class frmRelationship

    ''' <summary>
    ''' Reference-side picks, kept across clicks; each new pick overwrites them, and a cancelled
    ''' pick sets them to Nothing.
    ''' </summary>
    Private ReferenceCogoPoint As Autodesk.AECC.Interop.Land.AeccPoint
    Private ReferenceBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference

    ''' <summary>
    ''' Update-side picks, filled by the second set of select buttons in the same way as the
    ''' reference fields.
    ''' </summary>
    Private UpdateCogoPoint As Autodesk.AECC.Interop.Land.AeccPoint
    Private UpdateBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference

    ''' <summary>
    ''' Moves and resizes the block and text group boxes onto the COGO group box, so the three share
    ''' one spot and only the visible one shows.
    ''' </summary>
    Private Sub cboControlled_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboControlled.SelectedIndexChanged
        gpbxUpdateBlock.Location() = gpbxUpdateCogo.Location
        gpbxUpdateBlock.Width() = gpbxUpdateCogo.Width
        gpbxUpdateBlock.Height() = gpbxUpdateCogo.Height

        gpbxUpdateText.Location() = gpbxUpdateCogo.Location
        gpbxUpdateText.Width() = gpbxUpdateCogo.Width
        gpbxUpdateText.Height() = gpbxUpdateCogo.Height

        ' Index 0 shows the COGO group, 1 the block group and 2 the text group; any other index,
        ' including -1 when nothing is selected, leaves visibility unchanged.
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
    ''' The label changes only on a successful pick, so after a cancel it still shows the previous
    ''' point number while the field is Nothing.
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
            ' GetAttributes returns a COM array as an Object, so it is indexed late-bound and each
            ' element is cast to an attribute reference.
            Dim Attributes As Object = ReferenceBlock.GetAttributes

            ' LBound and UBound are used instead of assuming a zero-based array, so whatever
            ' bounds the COM array reports are walked.
            For Idx As Integer = LBound(Attributes) To UBound(Attributes)
                Dim Attribute As Autodesk.AutoCAD.Interop.Common.AcadAttributeReference = Attributes(Idx)
                lstRefAttributes.Items.Add(Attribute.TagString)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same stacking and visibility rule as the controlled side, applied to the reference group
    ''' boxes.
    ''' </summary>
    Private Sub cboReference_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboReference.SelectedIndexChanged
        gpbxRefBlock.Location() = gpbxRefCogo.Location
        gpbxRefBlock.Width() = gpbxRefCogo.Width
        gpbxRefBlock.Height() = gpbxRefCogo.Height

        gpbxRefText.Location() = gpbxRefCogo.Location
        gpbxRefText.Width() = gpbxRefCogo.Width
        gpbxRefText.Height() = gpbxRefCogo.Height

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

    Private Sub cmeSelectCogo2_Click(sender As Object, e As EventArgs) Handles cmeSelectCogo2.Click
        UpdateCogoPoint = SelectAeccCogoPoint()

        If UpdateCogoPoint IsNot Nothing Then
            lblUpdatePointNum.Text = UpdateCogoPoint.Number.ToString
        End If
    End Sub

    ''' <summary>
    ''' Clears the update list before refilling it with the new block's attribute tags, so tags from
    ''' an earlier block never mix in.
    ''' </summary>
    Private Sub cmdSelectBlock2_Click(sender As Object, e As EventArgs) Handles cmdSelectBlock2.Click
        UpdateBlock = SelectBlock()

        If UpdateBlock IsNot Nothing Then
            lstUpdateAttributes.Items.Clear()
            Dim Attributes As Object = UpdateBlock.GetAttributes

            For Idx As Integer = LBound(Attributes) To UBound(Attributes)
                Dim Attribute As Autodesk.AutoCAD.Interop.Common.AcadAttributeReference = Attributes(Idx)
                lstUpdateAttributes.Items.Add(Attribute.TagString)
            Next
        End If
    End Sub

    Private Sub cmdSelectText2_Click(sender As Object, e As EventArgs) Handles cmdSelectText2.Click

    End Sub

    ''' <summary>
    ''' Prompts for a Civil 3D COGO point and returns its COM AeccPoint, or Nothing when the user
    ''' cancels, presses Enter or the lookup throws.
    ''' </summary>
    Private Function SelectAeccCogoPoint() As Autodesk.AECC.Interop.Land.AeccPoint
        Dim AcDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim AcCurDB As Database = AcDoc.Database
        Dim AcEditor As Editor = AcDoc.Editor

        Dim AeccCogoPoint As Autodesk.AECC.Interop.Land.AeccPoint = Nothing

        Dim Options As PromptEntityOptions
        Options = New PromptEntityOptions(vbCrLf & "Select a Aecc Cogo Point: ")
        ' With AllowNone, pressing Enter ends the prompt with a status other than OK, so the
        ' function returns Nothing instead of re-prompting.
        Options.AllowNone = True
        Options.SetRejectMessage(vbCrLf & "Only Aecc Cogo Points can be selected.")

        ' The point filter is passed to GetEntityHelper as a class-name string rather than through
        ' AddAllowedClass.
        Dim Result As PromptEntityResult = GetEntityHelper.GetEntity(Options, AcEditor, "aeccdbcogopoint")

        If Result.Status = PromptStatus.OK Then
            Dim ResultId As ObjectId = Result.ObjectId

            Dim trans As Transaction = AcCurDB.TransactionManager.StartTransaction()
            Try
                ' The final False means an erased object is not opened. A failure here jumps to
                ' the Catch block and leaves the result Nothing.
                Dim acEnt As Entity = trans.GetObject(ResultId, OpenMode.ForRead, False)
                Dim objId As ObjectId = acEnt.ObjectId

                ' OldIdPtr carries the managed ObjectId into the COM ObjectIdToObject call, which
                ' returns the point as a COM object.
                AeccCogoPoint = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(objId.OldIdPtr)

                trans.Commit()
            Catch ex As Exception
                ' Any exception aborts the transaction and is swallowed, so callers see only a
                ' Nothing result.
                trans.Abort()
            Finally
                trans.Dispose()
            End Try
        End If

        Return AeccCogoPoint
    End Function

    Private Function SelectBlock() As BlkRef
        Dim AcDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim AcCurDB As Database = AcDoc.Database
        Dim AcEditor As Editor = AcDoc.Editor

        Dim AcadBlock As BlkRef = Nothing

        Dim Options As PromptEntityOptions
        Options = New PromptEntityOptions(vbCrLf & "Select a Block: ")
        Options.AllowNone = True
        Options.SetRejectMessage(vbCrLf & "Only Blocks can be selected")
        ' False does not require an exact match, so classes derived from BlockReference are
        ' accepted as well.
        Options.AddAllowedClass(GetType(BlockReference), False)

        Dim Result As PromptEntityResult = AcEditor.GetEntity(Options)

        If Result.Status = PromptStatus.OK Then
            Dim ResultId As ObjectId = Result.ObjectId

            Dim trans As Transaction = AcCurDB.TransactionManager.StartTransaction()
            Try
                Dim acEnt As Entity = trans.GetObject(ResultId, OpenMode.ForRead, False)
                Dim objId As ObjectId = acEnt.ObjectId

                ' The block is fetched through the Civil COM document and assigned late-bound to
                ' the AcadBlockReference type.
                AcadBlock = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(objId.OldIdPtr)

                trans.Commit()
            Catch ex As Exception
                trans.Abort()
            Finally
                trans.Dispose()
            End Try
        End If

        Return AcadBlock
    End Function

    ''' <summary>
    ''' Returns the text of a picked MText or DBText entity, or Nothing when no text is picked.
    ''' </summary>
    Private Function SelectText() As String
        Dim AcDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim AcCurDB As Database = AcDoc.Database
        Dim AcEditor As Editor = AcDoc.Editor

        Dim AcadBlock As String = Nothing

        Dim Options As PromptEntityOptions
        Options = New PromptEntityOptions(vbCrLf & "Select a Block: ")
        Options.AllowNone = True
        Options.SetRejectMessage(vbCrLf & "Only Blocks can be selected")
        ' Registering both classes limits the pick to these two text kinds, which the branch below
        ' relies on.
        Options.AddAllowedClass(GetType(MText), False)
        Options.AddAllowedClass(GetType(DBText), False)

        Dim Result As PromptEntityResult = AcEditor.GetEntity(Options)

        If Result.Status = PromptStatus.OK Then
            Dim ResultId As ObjectId = Result.ObjectId

            Dim trans As Transaction = AcCurDB.TransactionManager.StartTransaction()
            Try
                Dim acEnt As Entity = trans.GetObject(ResultId, OpenMode.ForRead, False)
                Dim objId As ObjectId = acEnt.ObjectId

                ' MText returns its Contents string and DBText its TextString. With only these two
                ' classes allowed, the Else branch always receives DBText.
                If TypeOf acEnt Is MText Then
                    AcadBlock = CType(acEnt, MText).Contents
                Else
                    AcadBlock = CType(acEnt, DBText).TextString
                End If

                trans.Commit()
            Catch ex As Exception
                trans.Abort()
            Finally
                trans.Dispose()
            End Try
        End If

        ' Nothing here means cancel, Enter or a failed read. An empty string can still come back
        ' from text that has no content.
        Return AcadBlock
    End Function
End Class
