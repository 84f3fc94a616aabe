' Lets the user pick a reference object and an object to update in the drawing, each as a Civil 3D
' COGO point, a block reference or a text entity. Two combo boxes switch which group box is shown
' on each side. The select buttons call the private selector functions, which prompt in the editor
' and turn the picked entity's ObjectId into a COM object (or into the text string) inside a
' read-only transaction. The picked objects are stored in form fields, and their point number or
' attribute tags are shown in labels and list boxes.
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.Runtime
Public Class frmRelationship
    ''' <summary>
    ''' The reference and update objects persist across clicks so that both sides stay available
    ''' together; each is overwritten, possibly with Nothing, every time its select button is used.
    ''' </summary>
    Private ReferenceCogoPoint As AeccPoint
    Private ReferenceBlock As AcadBlockReference
    Private UpdateCogoPoint As AeccPoint
    Private UpdateBlock As AcadBlockReference

    ''' <summary>
    ''' Before choosing which box to show, the block and text boxes are given the COGO box's
    ''' position and size, so all three options appear in the same spot on the form.
    ''' </summary>
    Private Sub cboControlled_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboControlled.SelectedIndexChanged
        ' Match block update groupboxes to cogo update groupbox
        gpbxUpdateBlock.Location = gpbxUpdateCogo.Location
        gpbxUpdateBlock.Width = gpbxUpdateCogo.Width
        gpbxUpdateBlock.Height = gpbxUpdateCogo.Height
        gpbxUpdateText.Location = gpbxUpdateCogo.Location
        gpbxUpdateText.Width = gpbxUpdateCogo.Width
        gpbxUpdateText.Height = gpbxUpdateCogo.Height

        ' Index 0 shows COGO, 1 shows block and 2 shows text; any other index, such as -1 when
        ' nothing is selected, leaves visibility as it was.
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


    Private Sub cmdSelectCogoPoint_Click(sender As Object, e As EventArgs) Handles cmdSelectCogoPoint.Click
        ' A failed or cancelled pick returns Nothing, which still replaces any earlier reference
        ' point, but the label keeps the old number because it is only updated on success.
        ReferenceCogoPoint = SelectAeccCogoPoint()
        If ReferenceCogoPoint IsNot Nothing Then
            lblRefPointNum.Text = ReferenceCogoPoint.Number.ToString()
        End If
    End Sub

    Private Sub cmdSelectBlock_Click(sender As Object, e As EventArgs) Handles cmdSelectBlock.Click
        ReferenceBlock = SelectBlock()
        If ReferenceBlock IsNot Nothing Then
            ' GetAttributes returns a COM variant array, so it is held as Object and indexed
            ' late-bound from LBound to UBound rather than with a typed For Each.
            Dim Attributes As Object = ReferenceBlock.GetAttributes
            ' The list is cleared only after a block has been picked, so a cancelled pick keeps
            ' the earlier tags on screen even though the field is now Nothing.
            lstRefAttributes.Items.Clear()
            For i = LBound(Attributes) To UBound(Attributes)
                Dim Att As Autodesk.AutoCAD.Interop.Common.AcadAttributeReference = CType(Attributes(i), Autodesk.AutoCAD.Interop.Common.AcadAttributeReference)

                ' Access attribute information
                lstRefAttributes.Items.Add(Att.TagString)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same layout logic as the update side: the block and text boxes take the COGO box's position
    ''' and size, then one box is shown per index 0, 1 or 2.
    ''' </summary>
    Private Sub cboReference_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboReference.SelectedIndexChanged
        ' Match block and text reference groupboxes to cogo reference groupbox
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

    Private Sub cmeSelectCogo2_Click(sender As Object, e As EventArgs) Handles cmeSelectCogo2.Click
        ' Works like the reference-point button but fills the update field and label.
        UpdateCogoPoint = SelectAeccCogoPoint()
        If UpdateCogoPoint IsNot Nothing Then
            lblUpdatePointNum.Text = UpdateCogoPoint.Number.ToString()
        End If
    End Sub

    Private Sub cmdSelectBlock2_Click(sender As Object, e As EventArgs) Handles cmdSelectBlock2.Click
        ' Works like the reference-block button, listing the update block's attribute tags by
        ' TagString.
        UpdateBlock = SelectBlock()
        If UpdateBlock IsNot Nothing Then
            Dim Attributes As Object = UpdateBlock.GetAttributes
            lstUpdateAttributes.Items.Clear()
            For i = LBound(Attributes) To UBound(Attributes)
                Dim Att As Autodesk.AutoCAD.Interop.Common.AcadAttributeReference = CType(Attributes(i), Autodesk.AutoCAD.Interop.Common.AcadAttributeReference)

                ' Access attribute information
                lstUpdateAttributes.Items.Add(Att.TagString)
            Next
        End If
    End Sub

    Private Sub cmdSelectText2_Click(sender As Object, e As EventArgs) Handles cmdSelectText2.Click

    End Sub
    ''' <summary>
    ''' Returns the Civil 3D COM point for a picked entity, or Nothing if the lookup throws inside
    ''' the transaction.
    ''' </summary>
    Private Function SelectAeccCogoPoint() As AeccPoint
        ' Keeps its default value unless the prompt returns OK, and the transaction below runs
        ' either way.
        Dim SelectedEntityObjectId As ObjectId
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Dim Point As AeccPoint = Nothing

        Dim peo As New PromptEntityOptions(vbLf & "Select a Aecc Cogo Point: ")
        ' AllowNone lets the user press Enter without picking, which gives a non-OK status instead
        ' of repeating the prompt.
        peo.AllowNone = True
        peo.SetRejectMessage(vbLf & "Only Aecc Cogo Points can be selected.")
        ' The entity filter is the DXF-style class name string passed to the helper, not an
        ' AddAllowedClass call as in the other selectors.
        Dim per As PromptEntityResult = GetEntityHelper.GetEntity(peo, ed, "aeccdbcogopoint")

        If per.Status = PromptStatus.OK Then
            SelectedEntityObjectId = per.ObjectId
        End If

        ' Start a transaction
        Using TRex As Transaction = db.TransactionManager.StartTransaction()
            Try
                Dim BlockReference As AcadBlockReference
                Dim selectedObj As DBObject
                Dim SelectedObjectId As ObjectId

                ' Open the entity for reading
                selectedObj = TRex.GetObject(SelectedEntityObjectId, OpenMode.ForRead, False)

                ' Get the selected object's ObjectId
                SelectedObjectId = selectedObj.ObjectId

                ' Get the AeccPoint component
                Point = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(SelectedObjectId.OldIdPtr)

                ' Commit the transaction
                TRex.Commit()

            Catch ex As System.Exception
                ' Abort the transaction on any unhandled exceptions
                TRex.Abort()
            End Try
        End Using
        ' Point stays Nothing unless every step in the Try block succeeded.
        Return Point
    End Function

    ''' <summary>
    ''' Prompts for a block reference and returns its AutoCAD COM wrapper, or Nothing if the prompt
    ''' or the conversion fails.
    ''' </summary>
    Private Function SelectBlock() As AcadBlockReference
        Dim Document As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim Database As Database = Document.Database
        Dim Editor As Editor = Document.Editor
        Dim SelectedBlock As AcadBlockReference = Nothing

        ' Set the filter for the selection set
        Dim selectOptions As New PromptEntityOptions(vbLf & "Select a Block: ")
        selectOptions.AllowNone = True
        selectOptions.SetRejectMessage(vbLf & "Only Blocks can be selected")
        ' Passing False for exact match also accepts classes derived from BlockReference.
        selectOptions.AddAllowedClass(GetType(BlockReference), False)

        ' Prompt user for selection, and hang onto results
        Dim selectResult As PromptEntityResult
        selectResult = Editor.GetEntity(selectOptions)

        ' If the selection was unsuccessful, exit
        ' (Error messages would have already been displayed from the filter)
        If selectResult.Status <> PromptStatus.OK Then
            ' This early return skips the transaction entirely when the user cancels or presses
            ' Enter.
            Return Nothing
        End If

        ' Otherwise, store the selected object's ObjectId
        Dim SelectedObjectId As ObjectId = selectResult.ObjectId

        ' Start a transaction
        Using TRex As Transaction = Database.TransactionManager.StartTransaction()
            Try
                Dim selectedObj As DBObject
                Dim BlockReference As ObjectId

                ' Open the entity for reading
                selectedObj = TRex.GetObject(SelectedObjectId, OpenMode.ForRead, False)

                ' Get the selected object's ObjectId
                BlockReference = selectedObj.ObjectId

                ' Get the COM block reference
                SelectedBlock = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(BlockReference.OldIdPtr)
                ' Commit the transaction
                TRex.Commit()

            Catch ex As System.Exception
                ' Abort the transaction on any unhandled exceptions
                TRex.Abort()
            End Try
        End Using
        ' Nothing here means the prompt was not OK or an exception was caught during the lookup.
        Return SelectedBlock

    End Function

    ''' <summary>
    ''' Prompts for a single-line or multiline text entity and returns its raw string, or Nothing on
    ''' a cancelled pick or an exception.
    ''' </summary>
    Private Function SelectText() As String
        Dim Document As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim Database As Database = Document.Database
        Dim Editor As Editor = Document.Editor
        Dim SelectedBlock As String = Nothing

        ' Set the filter for the selection set
        Dim selectOptions As New PromptEntityOptions(vbLf & "Select a Block: ")
        selectOptions.AllowNone = True
        selectOptions.SetRejectMessage(vbLf & "Only Blocks can be selected")
        ' Both MText and DBText are allowed, so the branch below must handle both types.
        selectOptions.AddAllowedClass(GetType(MText), False)
        selectOptions.AddAllowedClass(GetType(DBText), False)

        ' Prompt user for selection, and hang onto results
        Dim selectResult As PromptEntityResult
        selectResult = Editor.GetEntity(selectOptions)

        ' If the selection was unsuccessful, exit
        ' (Error messages would have already been displayed from the filter)
        If selectResult.Status <> PromptStatus.OK Then
            Return Nothing
        End If

        ' Otherwise, store the selected object's ObjectId
        Dim SelectedObjectId As ObjectId = selectResult.ObjectId

        ' Start a transaction
        Using TRex As Transaction = Database.TransactionManager.StartTransaction()
            Try
                Dim selectedObj As DBObject
                Dim SelectedTextObjectId As ObjectId

                ' Open the entity for reading
                selectedObj = TRex.GetObject(SelectedObjectId, OpenMode.ForRead, False)

                ' Get the selected object's ObjectId
                SelectedTextObjectId = selectedObj.ObjectId

                ' Get the text string
                If TypeOf selectedObj Is MText Then
                    ' MText Contents returns the string with its inline formatting codes, so the
                    ' result can differ from the text displayed in the drawing.
                    SelectedBlock = CType(selectedObj, MText).Contents
                Else
                    ' Any other allowed object is DBText, whose TextString is plain text.
                    SelectedBlock = CType(selectedObj, DBText).TextString
                End If
                ' Commit the transaction
                TRex.Commit()

            Catch ex As System.Exception
                ' Abort the transaction on any unhandled exceptions
                TRex.Abort()
            End Try
        End Using
        ' The transaction only reads, so committing or aborting leaves the drawing unchanged
        ' either way.
        Return SelectedBlock

    End Function

End Class
