''' <summary>
''' A window that lists pipe part data in TextBox1 and the drawing's parts lists in TreeView2 and
''' TextBox2. Text is gathered in textBox1Buffer and textBox2Buffer and written to the boxes in one step.
''' </summary>
Public Class frmPipePartExplorer

    Dim CurrentPipeNetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork
    Dim NetworkPipeGUID As String

    ''' <summary>
    ''' Reassigned from ceApp.PipeCOMApp.ActiveDocument at the start of each pipe load, so it refers
    ''' to whichever drawing was active at the last load.
    ''' </summary>
    Dim doc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument
    Dim textBox2Buffer As String
    Dim textBox1Buffer As String

    ''' <summary>
    ''' Collects the unindented text of every AddToTextbox2 call since the last reset. Each tree
    ''' node copies the current value as its tooltip and then clears it, so a node's tooltip holds
    ''' the lines logged since the preceding reset.
    ''' </summary>
    Dim nodeToolTip As String


    ''' <summary>
    ''' Hides rather than closes, so the form instance keeps its fields, text boxes and tree for the
    ''' next time it is shown.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' In WinForms, Load is raised once per form instance, on first display. Because Button1 only
    ''' hides the form, showing it again does not rebuild TextBox1; only cmdLoadPipe replaces the
    ''' content afterwards.
    ''' </summary>
    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Load_Pipe_Networks_List()


    End Sub

    ''' <summary>
    ''' Access the pipe networks in the drawing- list the first pipe network in the drawing, and the part data of the start structure of its first pipe
    ''' </summary>
    Private Sub Load_Pipe_Networks_List()


        ' Both the box and the buffer are emptied first. The later "TextBox1.Text &
        ' textBox1Buffer" therefore ends up equal to the buffer alone, with no text from an
        ' earlier load.
        TextBox1.Clear()
        textBox1Buffer = ""

        doc = ceApp.PipeCOMApp.ActiveDocument

        Dim network As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork
        Dim networks As Autodesk.AECC.Interop.Pipe.IAeccPipeNetworks
        Dim pipe As Autodesk.AECC.Interop.Pipe.AeccPipe


        networks = doc.PipeNetworks
        ' A drawing without a pipe network lists nothing; a first network without pipes, its name alone.
        If networks.Count = 0 Then Exit Sub
        ' Only the first network in the collection is reported; any other networks in the drawing
        ' are not read.
        network = networks.Item(0)

        Dim myName As String
        myName = network.Name
        ' An indent of 0 puts the network name flush left, and the pipe lines below are nested
        ' under it at indent 2.
        AddToTextbox(myName, 0)

        ' The buffer is flushed before the early exit, so the network name still reaches TextBox1
        ' when the network has no pipes.
        If network.Pipes.Count = 0 Then
            TextBox1.Text = TextBox1.Text & textBox1Buffer
            Exit Sub
        End If
        pipe = network.Pipes.Item(0)

        AddToTextbox(pipe.Name, 2)
        AddToTextbox("Parttype: " & pipe.PartType.ToString, 2)

        ' This method reports the part data of the pipe's start structure, not of the pipe itself.
        ' A pipe with no start structure leaves only its name and part type in the buffer.
        If Not pipe.StartStructure Is Nothing Then
            Dim aPartDataRecord2 As Autodesk.AECC.Interop.Pipe.AeccPartDataRecord
            aPartDataRecord2 = pipe.StartStructure.PartDataRecord
            AddToTextbox("Pipe Part Data Record has " & aPartDataRecord2.Count & " records", 4)
            Dim i As Integer
            ' The loop bounds run from 0 to Count - 1, so a record with Count 0 adds only the
            ' count line and no field blocks.
            For i = 0 To aPartDataRecord2.Count - 1
                ' Progress also goes to the AutoCAD command line. It numbers from 0 against the
                ' full count, so a record of 3 fields prints "0 of 3", "1 of 3" and "2 of 3".
                Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbNewLine & "Processing PartDtataField " & i & " of " & aPartDataRecord2.Count)
                AddToTextbox("Processing PartDtataField " & i & " from Part Data Record", 8)
                Dim aPartDataField As Autodesk.AECC.Interop.Pipe.AeccPartDataField
                ' Only Autodesk.AutoCAD.Runtime.Exception is absorbed. Any other exception type
                ' leaves the method, and lines already added for this field stay in textBox1Buffer.
                Try
                    aPartDataField = aPartDataRecord2.Item(i)

                    AddToTextbox("Name: " & aPartDataField.Name, 12)

                    AddToTextbox("Description: " & aPartDataField.Description.ToString, 12)
                    AddToTextbox("Context: " & aPartDataField.Context.ToString, 12)
                    AddToTextbox("ContextString: " & aPartDataField.ContextString.ToString, 12)
                    AddToTextbox("Index: " & aPartDataField.Index.ToString, 12)
                    AddToTextbox("RawDataSource: " & aPartDataField.RawDataSource.ToString, 12)
                    AddToTextbox("RefLookupPosition: " & aPartDataField.RefLookupPosition.ToString, 12)
                    AddToTextbox("Tag: " & aPartDataField.Tag.ToString, 12)
                    AddToTextbox("Type: " & aPartDataField.Type.ToString, 12)
                    AddToTextbox("Units: " & aPartDataField.Units.ToString, 12)
                    AddToTextbox("Usage: " & aPartDataField.Usage.ToString, 12)

                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' This line lands at the same indent as the field lines, after any lines that
                    ' were added for this field before the failing property read.
                    AddToTextbox("Exception in getting the fields", 12)
                End Try
            Next
        End If


        ' TextBox1 is written once, after all fields are gathered, instead of once per line.
        TextBox1.Text = TextBox1.Text & textBox1Buffer
    End Sub

    Private Sub LoadAPipe()


        With Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

            Dim db As Autodesk.AutoCAD.DatabaseServices.Database = .Database
            Dim docEditor As Autodesk.AutoCAD.EditorInput.Editor = .Editor
        End With

        Dim polyid As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Dim myPipe As Autodesk.AECC.Interop.Pipe.AeccPipe

        Dim oDbObj As Object
        Dim lID As Long


        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        ' Prompts the user to pick an entity through GetEntityHelper, passing the editor and
        ' "AeccDbPipe". Only an OK status continues; any other status leaves TextBox1 and its
        ' buffer unchanged.
        Dim poPtRes2 As Autodesk.AutoCAD.EditorInput.PromptEntityResult = GetEntityHelper.GetEntity(New Autodesk.AutoCAD.EditorInput.PromptEntityOptions(vbLf & "Select a pipe: "), ed, "AeccDbPipe")
        If poPtRes2.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            polyid = poPtRes2.ObjectId
            ' The managed ObjectId is turned into a 64-bit number via OldIdPtr. That number is
            ' what the COM document's ObjectIdToObject takes to return the matching COM object.
            lID = polyid.OldIdPtr.ToInt64
            oDbObj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(lID)
            ' myPipe is set only when the COM object is an AeccPipe; otherwise it keeps its
            ' default of Nothing.
            If TypeOf oDbObj Is Autodesk.AECC.Interop.Pipe.AeccPipe Then myPipe = oDbObj
            ' The display is reset only after a successful selection, so a cancelled pick keeps
            ' the previous report on screen.
            TextBox1.Clear()
            textBox1Buffer = ""

            doc = ceApp.PipeCOMApp.ActiveDocument

            Dim network As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork
            Dim networks As Autodesk.AECC.Interop.Pipe.IAeccPipeNetworks
            Dim pipe As Autodesk.AECC.Interop.Pipe.AeccPipe


            networks = doc.PipeNetworks
            network = networks.Item(0)

            Dim myName As String
            myName = network.Name

            ' From here the selected pipe is reported, not a pipe from the network fetched above.
            pipe = myPipe

            AddToTextbox(pipe.Name, 2)
            AddToTextbox("Parttype: " & pipe.PartType.ToString, 2)

            Dim aPartDataRecord2 As Autodesk.AECC.Interop.Pipe.AeccPartDataRecord
            ' Unlike Load_Pipe_Networks_List, this reads the pipe's own part data record first and
            ' reports its start structure's record afterwards.
            aPartDataRecord2 = pipe.PartDataRecord
            AddToTextbox("Pipe Part Data Record has " & aPartDataRecord2.Count & " records", 4)
            Dim i As Integer
            For i = 0 To aPartDataRecord2.Count - 1
                Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbNewLine & "Processing PartDtataField " & i & " of " & aPartDataRecord2.Count)
                AddToTextbox("Processing PartDtataField " & i & " from Part Data Record", 8)
                Dim aPartDataField As Autodesk.AECC.Interop.Pipe.AeccPartDataField
                ' The same exception rule applies as in Load_Pipe_Networks_List: only
                ' Autodesk.AutoCAD.Runtime.Exception is turned into an error line, and any other
                ' type ends the method.
                Try
                    aPartDataField = aPartDataRecord2.Item(i)

                    AddToTextbox("Name: " & aPartDataField.Name, 12)

                    AddToTextbox("Description: " & aPartDataField.Description.ToString, 12)
                    AddToTextbox("Context: " & aPartDataField.Context.ToString, 12)
                    AddToTextbox("ContextString: " & aPartDataField.ContextString.ToString, 12)
                    AddToTextbox("Index: " & aPartDataField.Index.ToString, 12)
                    AddToTextbox("RawDataSource: " & aPartDataField.RawDataSource.ToString, 12)
                    AddToTextbox("RefLookupPosition: " & aPartDataField.RefLookupPosition.ToString, 12)
                    AddToTextbox("Tag: " & aPartDataField.Tag.ToString, 12)
                    AddToTextbox("Type: " & aPartDataField.Type.ToString, 12)
                    AddToTextbox("Units: " & aPartDataField.Units.ToString, 12)
                    AddToTextbox("Usage: " & aPartDataField.Usage.ToString, 12)

                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    AddToTextbox("Exception in getting the fields", 12)
                End Try
            Next
            ' An indent of 1 sets the separator slightly apart from the flush-left and indent-2
            ' header lines around it.
            AddToTextbox("------------------------", 1)

            ' The structure section is skipped when the pipe has no start structure, and the
            ' buffer then ends at the separator.
            If Not pipe.StartStructure Is Nothing Then
                AddToTextbox(pipe.StartStructure.Name, 2)
                AddToTextbox("Start Structure Parttype: " & pipe.StartStructure.PartType.ToString, 2)

                ' aPartDataRecord2 and i are reused for the structure, so the pipe's record is no
                ' longer referenced after this assignment.
                aPartDataRecord2 = pipe.StartStructure.PartDataRecord
                AddToTextbox("Structure Part Data Record has " & aPartDataRecord2.Count & " records", 4)
                For i = 0 To aPartDataRecord2.Count - 1
                    Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbNewLine & "Processing PartDtataField " & i & " of " & aPartDataRecord2.Count)
                    AddToTextbox("Processing PartDtataField " & i & " from Part Data Record", 8)
                    Dim aPartDataField As Autodesk.AECC.Interop.Pipe.AeccPartDataField
                    Try
                        aPartDataField = aPartDataRecord2.Item(i)

                        AddToTextbox("Name: " & aPartDataField.Name, 12)

                        AddToTextbox("Description: " & aPartDataField.Description.ToString, 12)
                        AddToTextbox("Context: " & aPartDataField.Context.ToString, 12)
                        AddToTextbox("ContextString: " & aPartDataField.ContextString.ToString, 12)
                        AddToTextbox("Index: " & aPartDataField.Index.ToString, 12)
                        AddToTextbox("RawDataSource: " & aPartDataField.RawDataSource.ToString, 12)
                        AddToTextbox("RefLookupPosition: " & aPartDataField.RefLookupPosition.ToString, 12)
                        AddToTextbox("Tag: " & aPartDataField.Tag.ToString, 12)
                        AddToTextbox("Type: " & aPartDataField.Type.ToString, 12)
                        AddToTextbox("Units: " & aPartDataField.Units.ToString, 12)
                        AddToTextbox("Usage: " & aPartDataField.Usage.ToString, 12)

                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        AddToTextbox("Exception in getting the fields", 12)
                    End Try
                Next
            End If


            ' TextBox1 was cleared at the start of this selection, so the result equals the buffer
            ' for this pipe alone.
            TextBox1.Text = TextBox1.Text & textBox1Buffer
        End If

    End Sub


    Private Sub DisplayDrawingParts()


        ' The buffer and tree are cleared at the start, but nodeToolTip is not. It is cleared at
        ' the start of the first list's iteration instead, so the collection-count line below
        ' shows in TextBox2 but in no tooltip.
        textBox2Buffer = ""
        TreeView2.Nodes.Clear()

        Dim partlists As Autodesk.AECC.Interop.Pipe.AeccPartLists
        Dim partlist As Autodesk.AECC.Interop.Pipe.AeccPartList
        Dim List2 As String
        Dim nodeText As String
        nodeText = "abc"

        ' ActiveDocument is cast to IAeccPipeDocument to reach Settings, and Settings is cast to
        ' AeccPipeSettingsRoot to reach PartLists.
        partlists = CType(CType(ceApp.PipeCOMApp.ActiveDocument, Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument).Settings, Autodesk.AECC.Interop.Pipe.AeccPipeSettingsRoot).PartLists
        Dim listsCount As Integer
        listsCount = partlists.Count
        AddToTextbox2("Partslists collection has " & listsCount & " PartLists", 0)

        Dim i As Integer
        ' Builds a four-level tree of parts list, part family, size filter and part data field,
        ' while writing the same data at rising indents (4, 12/16, 20/24, 28/32) to
        ' textBox2Buffer.
        For i = 0 To listsCount - 1
            ' Counts from 0 against the full total, so the first of three lists reads "List0 of
            ' 3".
            lblStatus.Text = "List" & i & " of " & listsCount

            partlist = partlists.Item(i)
            nodeToolTip = ""
            ' The command-line messages use Count - 1 as the upper bound. For three lists they
            ' read "0 of 2" through "2 of 2", while lblStatus shows "0 of 3" through "2 of 3".
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbNewLine & "Processing Partslist " & i & " of " & listsCount - 1)
            nodeToolTip = ""
            ' The lines from here through the family count become this parts list node's tooltip
            ' when it is added below.
            AddToTextbox2("PartsList # " & i, 4)
            AddToTextbox2("Parts List Name: " & partlist.Name.ToString, 8)
            AddToTextbox2("Description: " & partlist.Description.ToString, 8)

            AddToTextbox2("Application: " & partlist.Application.ToString, 8)
            AddToTextbox2("Created by: " & partlist.CreatedBy.ToString, 8)
            AddToTextbox2("Document: " & partlist.Document.ToString, 8)
            AddToTextbox2("ObjectID: " & partlist.ObjectID.ToString, 8)
            AddToTextbox2("Object Name: " & partlist.ObjectName.ToString, 8)
            AddToTextbox2("Owner ID: " & partlist.OwnerID.ToString, 8)
            AddToTextbox2("Handle: " & partlist.Handle.ToString, 8)
            AddToTextbox2("It has " & partlist.Count.ToString & " Part Families", 8)


            List2 = "PartsList #" & i & " : Name: " & partlist.Name.ToString & " : Description " & partlist.Description.ToString
            Dim l1node As TreeNode = TreeView2.Nodes.Add(List2)
            ' The tooltip is assigned and then cleared, so the first family's lines start from an
            ' empty accumulator.
            l1node.ToolTipText = nodeToolTip
            nodeToolTip = ""


            Dim j As Integer
            For j = 0 To partlist.Count - 1
                lblStatus.Text = "List:" & i & " of " & listsCount & " | Family:" & j & " of " & partlist.Count

                Dim PartFamily As Autodesk.AECC.Interop.Pipe.AeccPartFamily
                PartFamily = partlist.Item(j)


                Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbNewLine & "  Processing PartFamily " & j & " of " & partlist.Count - 1)
                ' This line reaches TextBox2 but not the family's tooltip, because the Try block
                ' clears nodeToolTip before reading the properties.
                AddToTextbox2("Obtained PartFamily" & j, 12)

                ' Only the property reads are guarded. The node label below reads Name and Guid
                ' again outside the Try, so an exception there leaves the method with TextBox2 not
                ' yet written.
                Try
                    nodeToolTip = ""

                    AddToTextbox2("Part Family Name: " & PartFamily.Name.ToString, 16)
                    AddToTextbox2("Domain: " & PartFamily.Domain.ToString, 16)
                    AddToTextbox2("Document: " & PartFamily.Document.ToString, 16)
                    AddToTextbox2("GUID: " & PartFamily.Guid.ToString, 16)
                    AddToTextbox2("Handle: " & PartFamily.Handle.ToString, 16)
                    AddToTextbox2("ObjectID: " & PartFamily.ObjectID.ToString, 16)
                    AddToTextbox2("ObjectName: " & PartFamily.ObjectName.ToString, 16)
                    AddToTextbox2("OwnerID: " & PartFamily.OwnerID.ToString, 16)
                    AddToTextbox2("Type: " & PartFamily.Type.ToString, 16)

                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    AddToTextbox2("Exception in PartFamily", 16)
                End Try


                ' Each family node is labelled with its index, name and GUID, for example "0 :
                ' Name: <name> (GUID: <guid>)".
                List2 = j.ToString & " : Name: " & PartFamily.Name.ToString & " (GUID: " & PartFamily.Guid.ToString & ")"
                Dim l2Node As TreeNode = l1node.Nodes.Add(List2)

                Dim partfilters As Autodesk.AECC.Interop.Pipe.AeccPartSizeFilters
                Dim partfilterscount As Integer
                Dim k As Integer

                partfilters = PartFamily.SizeFilters
                partfilterscount = partfilters.Count
                AddToTextbox2("PartFamily has " & partfilterscount & " Size Filters", 16)

                ' The family tooltip is set only after the size-filter count is logged, so it
                ' holds the family properties (or the error line) plus that count line.
                l2Node.ToolTipText = nodeToolTip
                nodeToolTip = ""


                For k = 0 To partfilterscount - 1
                    ' Extends the status text to all three loop positions, so it shows which list,
                    ' family and size filter are being read.
                    lblStatus.Text = "List:" & i & " of " & listsCount & " | Family:" & j & " of " & partlist.Count & " | Size Filter:" & k & " of " & partfilterscount

                    Dim partfilter As Autodesk.AECC.Interop.Pipe.AeccPartSizeFilter
                    partfilter = partfilters.Item(k)

                    Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbNewLine & "    Processing SizeFilter " & k & " of " & partfilterscount - 1)
                    AddToTextbox2("Obtained SizeFilter #: " & k, 20)

                    Try
                        AddToTextbox2("Size Filter Name: " & partfilter.Name.ToString, 24)
                        AddToTextbox2("Application: " & partfilter.Application.ToString, 24)
                        AddToTextbox2("Document: " & partfilter.Document.ToString, 24)
                        AddToTextbox2("Handle: " & partfilter.Handle.ToString, 24)
                        AddToTextbox2("ObjectID: " & partfilter.ObjectID.ToString, 24)
                        AddToTextbox2("ObjectName: " & partfilter.ObjectName.ToString, 24)
                        AddToTextbox2("OwnerID: " & partfilter.OwnerID.ToString, 24)
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        AddToTextbox2("Exception in Size Filter", 24)
                    End Try

                    ' The filter name is read again outside the Try above, so a failure here is
                    ' not absorbed.
                    Dim l3Node As TreeNode = l2Node.Nodes.Add(partfilter.Name.ToString)
                    Dim PartDataRecord As Autodesk.AECC.Interop.Pipe.AeccPartDataRecord
                    Dim countPartDataFields As Integer

                    PartDataRecord = partfilter.PartDataRecord
                    countPartDataFields = PartDataRecord.Count

                    AddToTextbox2("SizeFilter has " & countPartDataFields & " part data fields", 24)

                    ' Holds the lines from "Obtained SizeFilter" through the field count.
                    l3Node.ToolTipText = nodeToolTip
                    nodeToolTip = ""

                    Dim l As Integer : For l = 0 To countPartDataFields - 1

                        Dim PartDataField As Autodesk.AECC.Interop.Pipe.AeccPartDataField
                        PartDataField = PartDataRecord.Item(l)

                        Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbNewLine & "      Processing PartDataField " & l & " of " & countPartDataFields - 1)
                        AddToTextbox2("Obtained Part Data Field #: " & l, 28)


                        ' The label starts as the field index, such as "2 : ". If a property read
                        ' fails, it stays in that bare form.
                        nodeText = l & " : "

                        Try
                            ' Clearing here discards the "Obtained Part Data Field" line from the
                            ' tooltip. The field's node therefore shows the property lines and the
                            ' label line, or the lines read before a failure plus the error line.
                            nodeToolTip = ""

                            AddToTextbox2("Part Data Field Name: " & PartDataField.Name.ToString, 32)
                            AddToTextbox2("Description: " & PartDataField.Description.ToString, 32)
                            AddToTextbox2("Tag: " & PartDataField.Tag.ToString, 32)
                            AddToTextbox2("Type: " & PartDataField.Type.ToString, 32)
                            AddToTextbox2("Context: " & PartDataField.Context.ToString, 32)
                            AddToTextbox2("Units: " & PartDataField.Units.ToString, 32)
                            AddToTextbox2("Usage: " & PartDataField.Usage.ToString, 32)
                            AddToTextbox2("RawDataSource: " & PartDataField.RawDataSource.ToString, 32)
                            AddToTextbox2("RefLookup: " & PartDataField.RefLookupPosition.ToString, 32)

                            nodeText = nodeText & PartDataField.Description.ToString & " : "
                            nodeText = nodeText & PartDataField.Name.ToString & " : "
                            ' A successful read gives a label of the form "2 : <description> :
                            ' <name> : <tag> :  (context <context>)", which is used both as the
                            ' tree node text and as a TextBox2 line.
                            nodeText = nodeText & PartDataField.Tag.ToString & " :  (context " & PartDataField.Context.ToString & ")"

                            ' The label is logged at indent 28, level with the "Obtained" line,
                            ' and is also appended to the field's tooltip.
                            AddToTextbox2(nodeText, 28)

                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            AddToTextbox2("Exception in Part Data Field", 32)
                        End Try
                        ' Every field gets a node, a failing one after its error line is logged.
                        Dim l4node As TreeNode = l3Node.Nodes.Add(nodeText)
                        l4node.ToolTipText = nodeToolTip
                        nodeToolTip = ""
                    Next
                Next '...of that PartFamily
            Next 'of that PartList

        Next ' of the Partslists collection


        ' Replaces TextBox2's contents. textBox2Buffer was reset at the start, so each run shows only the
        ' current pass.
        TextBox2.Text = textBox2Buffer
    End Sub

    Public Sub ProcessNetwork(ByVal PipeNetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork)

    End Sub

    ''' <summary>
    ''' Adds a line to textBox1Buffer, with indent spaces and a CRLF. With indent 4, "Name" becomes "
    ''' Name". An indent of 0 or less adds no spaces.
    ''' </summary>
    Sub AddToTextbox(ByVal thetext As String, ByVal indent As Integer)
        Dim indents As String = ""
        Dim i As Integer
        For i = 1 To indent
            indents = indents & " "
        Next
        textBox1Buffer = textBox1Buffer & indents & thetext & vbCrLf
    End Sub

    ''' <summary>
    ''' Works like AddToTextbox but writes to textBox2Buffer, and also adds the unindented text to
    ''' nodeToolTip for the next tree node.
    ''' </summary>
    Sub AddToTextbox2(ByVal thetext As String, ByVal indent As Integer)
        Dim indents As String = ""
        Dim i As Integer
        For i = 1 To indent
            indents = indents & " "
        Next
        textBox2Buffer = textBox2Buffer & indents & thetext & vbCrLf
        nodeToolTip = nodeToolTip & thetext & vbCrLf
    End Sub

    ''' <summary>
    ''' Copies the selected node's accumulated tooltip into txtToolTip, so the full multi-line text
    ''' can be read there. Selecting a node with an empty tooltip empties the box.
    ''' </summary>
    Private Sub TreeView2_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView2.AfterSelect
        txtToolTip.Text = e.Node.ToolTipText

    End Sub

    ''' <summary>
    ''' Cancel in the confirmation box ends the handler before any work is done; only OK goes on to
    ''' the full parts scan.
    ''' </summary>
    Private Sub cmdLoadAll_Click(sender As Object, e As EventArgs) Handles cmdLoadAll.Click
        If MsgBox("This can take a really really long time. Are you sure?", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then Exit Sub

        ' Both buttons stay disabled while DisplayDrawingParts runs, so the scan cannot be started
        ' twice or the form hidden partway through.
        Button1.Enabled = False
        cmdLoadAll.Enabled = False
        DisplayDrawingParts()
        Button1.Enabled = True
        cmdLoadAll.Enabled = True

    End Sub

    ''' <summary>
    ''' Delegates to LoadAPipe, which prompts in the drawing for a pipe and replaces TextBox1 with
    ''' that pipe's report.
    ''' </summary>
    Private Sub cmdLoadPipe_Click(sender As Object, e As EventArgs) Handles cmdLoadPipe.Click
        LoadAPipe()
    End Sub
End Class
