' Windows form that shows Civil 3D pipe network data, read through the COM pipe API, in two text
' boxes and a tree. When the form loads it writes the first pipe network's first pipe into
' TextBox1, with the part data fields of that pipe's start structure. The pipe button instead asks
' the user to pick a pipe, then writes that pipe's own fields and its start structure's fields.
' The load-all button walks every parts list in the drawing settings, down through families, size
' filters and part data fields, filling TextBox2 and building a four-level TreeView2. Text is
' collected in a string buffer and assigned to the box once at the end, and the TextBox2 lines
' also build the tooltip of each tree node, which txtToolTip shows when the node is selected.
Imports Autodesk.AECC.Interop
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Public Class frmPipePartExplorer

    Dim CurrentPipeNetwork As Pipe.AeccPipeNetwork
    Dim NetworkPipeGUID As String
    ''' <summary>
    ''' Set from ceApp.PipeCOMApp.ActiveDocument each time a TextBox1 dump starts, so it follows
    ''' whichever drawing is active at that moment.
    ''' </summary>
    Dim doc As UiPipe.IAeccPipeDocument
    ''' <summary>
    ''' Holds the TextBox2 text while DisplayDrawingParts runs. It is emptied at the start of that
    ''' method and copied into TextBox2 at the end.
    ''' </summary>
    Dim textBox2Buffer As String
    ''' <summary>
    ''' Same role for TextBox1. AddToTextbox fills it, and Load_Pipe_Networks_List and LoadAPipe
    ''' reset it before each dump.
    ''' </summary>
    Dim textBox1Buffer As String
    ''' <summary>
    ''' The tooltip for the next node that will be added. It gets filled up and we set it to ""
    ''' </summary>
    Dim nodeToolTip As String
    ''' <summary>
    ''' Hide keeps the form instance alive, so its text boxes, tree and fields are still filled when
    ''' it is shown again.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Hide()
    End Sub

    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Load_Pipe_Networks_List()
    End Sub

    ''' <summary>
    ''' Only network Item(0) and its pipe Item(0) are read. The part data fields listed come from
    ''' the pipe's start structure, not from the pipe.
    ''' </summary>
    Private Sub Load_Pipe_Networks_List()
        Dim CurrentPipeNetwork As Pipe.AeccPipeNetwork

        TextBox1.Clear()
        textBox1Buffer = ""
        doc = ceApp.PipeCOMApp.ActiveDocument

        ' With no networks the method returns while the box and buffer are both empty, so TextBox1
        ' stays blank.
        If doc.PipeNetworks.Count = 0 Then Exit Sub
        CurrentPipeNetwork = doc.PipeNetworks.Item(0)
        AddToTextbox(CurrentPipeNetwork.Name, 0)

        'Now lets also load information about some other parts: pipe, fitting, structure, etc.

        Dim CurrentPipe As Pipe.AeccPipe
        ' A network with no pipes still shows its name, because the buffer is flushed before the
        ' early exit.
        If CurrentPipeNetwork.Pipes.Count = 0 Then
            TextBox1.Text += textBox1Buffer
            Exit Sub
        End If
        CurrentPipe = CurrentPipeNetwork.Pipes.Item(0)
        AddToTextbox(CurrentPipe.Name, 2)
        AddToTextbox("Parttype: " & CurrentPipe.PartType.ToString, 2)
        If CurrentPipe.StartStructure Is Nothing Then 'If it's a pipe file Part, then the Part is not in the DOC. But if the pipe is loaded from the doc, then the parts are also in the doc
            'needs different treatment, on this code
        Else
            Dim CurrentPipePartDataRecord As Pipe.AeccPartDataRecord = CurrentPipe.StartStructure.PartDataRecord
            AddToTextbox("Pipe Part Data Record has " & CurrentPipePartDataRecord.Count & " records", 4)
            ' The loop runs from 0 to Count - 1, so an empty record writes only the "has 0
            ' records" line.
            For i = 0 To CurrentPipePartDataRecord.Count - 1
                ' Each field is also announced on the AutoCAD command line of the active drawing,
                ' so progress is visible outside the form.
                Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbCrLf & "Processing PartDtataField " & i & " of " & CurrentPipePartDataRecord.Count)
                AddToTextbox("Processing PartDtataField " & i & " from Part Data Record", 8)
                ' Only Autodesk.AutoCAD.Runtime.Exception is caught. Lines written before the
                ' failing property stay in the buffer. For example, if Context throws, the Name
                ' and Description lines remain, followed by the exception line.
                Try
                    Dim CurrentPipePartDataField As Pipe.AeccPartDataField = CurrentPipePartDataRecord.Item(i)
                    AddToTextbox("Name: " & CurrentPipePartDataField.Name, 12)
                    AddToTextbox("Description: " & CurrentPipePartDataField.Description.ToString, 12)
                    AddToTextbox("Context: " & CurrentPipePartDataField.Context.ToString, 12)
                    AddToTextbox("ContextString: " & CurrentPipePartDataField.ContextString.ToString, 12)
                    AddToTextbox("Index: " & CurrentPipePartDataField.Index.ToString, 12)
                    AddToTextbox("RawDataSource: " & CurrentPipePartDataField.RawDataSource.ToString, 12)
                    AddToTextbox("RefLookupPosition: " & CurrentPipePartDataField.RefLookupPosition.ToString, 12)
                    AddToTextbox("Tag: " & CurrentPipePartDataField.Tag.ToString, 12)
                    AddToTextbox("Type: " & CurrentPipePartDataField.Type.ToString, 12)
                    AddToTextbox("Units: " & CurrentPipePartDataField.Units.ToString, 12)
                    AddToTextbox("Usage: " & CurrentPipePartDataField.Usage.ToString, 12)
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    AddToTextbox("Exception in getting the fields", 12)
                End Try
            Next
        End If

        ' Text is collected in textBox1Buffer and written once, so the text box is updated a single time
        ' per load instead of once per line.
        TextBox1.Text += textBox1Buffer
        Exit Sub

    End Sub

    ''' <summary>
    ''' The text box is only touched if the pick succeeds. After a good pick it lists the pipe's own
    ''' part data record and then, if one exists, the start structure's record, both with the same
    ''' field layout as Load_Pipe_Networks_List.
    ''' </summary>
    Private Sub LoadAPipe()
        Dim CurrentDrawing As Object = Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Object = CurrentDrawing.Database
        Dim acCurEd As Object = CurrentDrawing.Editor
        Dim SelectedEntityID As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Dim SelectedEntityType As Pipe.AeccPipe
        Dim CurrentPipePartDataRecord As Pipe.AeccPartDataRecord
        Dim CurrentPipePartDataField As Pipe.AeccPartDataField
        Dim SelectedPipeAccadObjectID As Long
        Dim SelectedPipe As Object

        'Prompt the user to select a pipe (or press escape)
        Dim acSSPrEntOpt As Autodesk.AutoCAD.EditorInput.Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        ' GetEntityHelper.GetEntity receives the prompt options, the editor and the string
        ' "AeccDbPipe". Any status other than OK, such as Escape, skips the whole dump.
        Dim sent As PromptEntityResult = GetEntityHelper.GetEntity(New PromptEntityOptions(vbLf & "Select a pipe: "), acSSPrEntOpt, "AeccDbPipe")

        If sent.Status = PromptStatus.OK Then
            SelectedEntityID = sent.ObjectId

            ' The COM ObjectIdToObject call takes a numeric id, so the picked ObjectId is turned
            ' into a 64-bit integer through OldIdPtr.
            SelectedPipeAccadObjectID = SelectedEntityID.OldIdPtr.ToInt64
            SelectedPipe = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(SelectedPipeAccadObjectID)

            If TypeOf SelectedPipe Is Pipe.AeccPipe Then
                SelectedEntityType = DirectCast(SelectedPipe, Pipe.AeccPipe)
            End If

            ' The box and buffer are cleared only after a good pick, so a cancelled prompt leaves
            ' the previous dump on screen.
            TextBox1.Clear()
            textBox1Buffer = ""
            doc = ceApp.PipeCOMApp.ActiveDocument
            Dim Tstring As String = doc.PipeNetworks.Item(0).Name
            AddToTextbox(SelectedEntityType.Name, 2)
            AddToTextbox("Parttype: " & SelectedEntityType.PartType.ToString, 2)
            CurrentPipePartDataRecord = SelectedEntityType.PartDataRecord
            AddToTextbox("Pipe Part Data Record has " & CurrentPipePartDataRecord.Count & " records", 4)
            For i = 0 To CurrentPipePartDataRecord.Count - 1
                Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbCrLf & "Processing PartDtataField " & i & " of " & CurrentPipePartDataRecord.Count)

                AddToTextbox("Processing PartDtataField " & i & " from Part Data Record", 8)
                Try
                    CurrentPipePartDataField = CurrentPipePartDataRecord.Item(i)
                    AddToTextbox("Name: " & CurrentPipePartDataField.Name, 12)
                    AddToTextbox("Description: " & CurrentPipePartDataField.Description.ToString, 12)
                    AddToTextbox("Context: " & CurrentPipePartDataField.Context.ToString, 12)
                    AddToTextbox("ContextString: " & CurrentPipePartDataField.ContextString.ToString, 12)
                    AddToTextbox("Index: " & CurrentPipePartDataField.Index.ToString, 12)
                    AddToTextbox("RawDataSource: " & CurrentPipePartDataField.RawDataSource.ToString, 12)
                    AddToTextbox("RefLookupPosition: " & CurrentPipePartDataField.RefLookupPosition.ToString, 12)
                    AddToTextbox("Tag: " & CurrentPipePartDataField.Tag.ToString, 12)
                    AddToTextbox("Type: " & CurrentPipePartDataField.Type.ToString, 12)
                    AddToTextbox("Units: " & CurrentPipePartDataField.Units.ToString, 12)
                    AddToTextbox("Usage: " & CurrentPipePartDataField.Usage.ToString, 12)
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    AddToTextbox("Exception in getting the fields", 12)
                End Try
            Next

            'Do the same for the start structure
            If SelectedEntityType.StartStructure IsNot Nothing Then
                ' A separator line indented by one space divides the pipe's fields from the start
                ' structure's fields.
                AddToTextbox("------------------------", 1)
                AddToTextbox(SelectedEntityType.StartStructure.Name, 2)
                AddToTextbox("Start Structure Parttype: " & SelectedEntityType.StartStructure.PartType.ToString, 2)
                CurrentPipePartDataRecord = SelectedEntityType.StartStructure.PartDataRecord
                AddToTextbox("Structure Part Data Record has " & CurrentPipePartDataRecord.Count & " records", 4)
                For i = 0 To CurrentPipePartDataRecord.Count - 1
                    Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbCrLf & "Processing PartDtataField " & i & " of " & CurrentPipePartDataRecord.Count)
                    AddToTextbox("Processing PartDtataField " & i & " from Part Data Record", 8)
                    Try
                        CurrentPipePartDataField = CurrentPipePartDataRecord.Item(i)
                        AddToTextbox("Name: " & CurrentPipePartDataField.Name, 12)
                        AddToTextbox("Description: " & CurrentPipePartDataField.Description.ToString, 12)
                        AddToTextbox("Context: " & CurrentPipePartDataField.Context.ToString, 12)
                        AddToTextbox("ContextString: " & CurrentPipePartDataField.ContextString.ToString, 12)
                        AddToTextbox("Index: " & CurrentPipePartDataField.Index.ToString, 12)
                        AddToTextbox("RawDataSource: " & CurrentPipePartDataField.RawDataSource.ToString, 12)
                        AddToTextbox("RefLookupPosition: " & CurrentPipePartDataField.RefLookupPosition.ToString, 12)
                        AddToTextbox("Tag: " & CurrentPipePartDataField.Tag.ToString, 12)
                        AddToTextbox("Type: " & CurrentPipePartDataField.Type.ToString, 12)
                        AddToTextbox("Units: " & CurrentPipePartDataField.Units.ToString, 12)
                        AddToTextbox("Usage: " & CurrentPipePartDataField.Usage.ToString, 12)
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        AddToTextbox("Exception in getting the fields", 12)
                    End Try
                Next
            End If

            ' The box was cleared earlier in this branch, so this append amounts to replacing its
            ' text with the new dump.
            TextBox1.Text += textBox1Buffer
        End If
    End Sub


    ''' <summary>
    ''' The walk is Settings.PartLists, then each PartList, its families, each family's SizeFilters,
    ''' and each filter's PartDataRecord fields. Tree levels follow the same order: list, family,
    ''' size filter, field. Each node's tooltip is whatever AddToTextbox2 collected in nodeToolTip
    ''' since its last reset.
    ''' </summary>
    Private Sub DisplayDrawingParts()

        Dim Partslists As Pipe.AeccPartLists
        Dim TreeviewString As String

        Dim i As Integer

        'Display the parts of the pipe part lists settings: pressure, gravity networks, etc -
        'also, place data into a TreeControl, because in this drawing they will be visible!
        Dim partlistcount As Integer
        Dim PartListsRoot As Pipe.AeccPipeSettingsRoot
        Dim XPartsLists As Pipe.AeccPartLists
        Dim XPartsList As Pipe.AeccPartList
        Dim XPartFamily As Pipe.AeccPartFamily
        Dim XPartSizeFilters As Pipe.AeccPartSizeFilters
        Dim XPartSizeFilter As Pipe.AeccPartSizeFilter
        Dim CurrentPipePartDataRecord As Pipe.AeccPartDataRecord
        Dim CurrentPipePartDataField As Pipe.AeccPartDataField

        Dim ST As String

        textBox2Buffer = ""
        ' The tree is emptied before rebuilding, so running the load twice does not duplicate the
        ' top-level list nodes.
        TreeView2.Nodes.Clear()
        PartListsRoot = ceApp.PipeCOMApp.ActiveDocument.Settings
        XPartsLists = PartListsRoot.PartLists
        partlistcount = XPartsLists.Count

        AddToTextbox2("Partslists collection has " & partlistcount & " PartLists", 0)

        ' The loop runs over the count read once above. Zero parts lists writes only the summary
        ' line and leaves the tree empty.
        For i = 0 To partlistcount - 1
            '== Adding to Form's Lbl ==
            Me.lblStatus.Text = "List" & i & " of " & partlistcount
            XPartsList = XPartsLists.Item(i)
            nodeToolTip = ""
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbCrLf & "Processing Partslist " & i & " of " & partlistcount - 1)
            ' The reset here means the list node's tooltip holds only the lines from "PartsList #"
            ' down to the family count, which are the ten lines written next.
            nodeToolTip = ""
            AddToTextbox2("PartsList # " & i, 4)
            AddToTextbox2("Parts List Name: " & XPartsList.Name.ToString, 8)
            AddToTextbox2("Description: " & XPartsList.Description.ToString, 8)
            AddToTextbox2("Application: " & XPartsList.Application.ToString, 8)
            AddToTextbox2("Created by: " & XPartsList.CreatedBy.ToString, 8)
            AddToTextbox2("Document: " & XPartsList.Document.ToString, 8)
            AddToTextbox2("ObjectID: " & XPartsList.ObjectID.ToString, 8)
            AddToTextbox2("Object Name: " & XPartsList.ObjectName.ToString, 8)
            AddToTextbox2("Owner ID: " & XPartsList.OwnerID.ToString, 8)
            AddToTextbox2("Handle: " & XPartsList.Handle.ToString, 8)
            AddToTextbox2("It has " & XPartsList.Count.ToString & " Part Families", 8)

            '=====================
            'Now to populate the treeview with the background of this
            '=====================

            TreeviewString = "PartsList #" & i & " : Name: " & XPartsList.Name.ToString & " : Description " & XPartsList.Description.ToString
            Dim S1 As TreeNode
            ' Top-level node text uses the list index, name and description. For example:
            ' "PartsList #0 : Name: X : Description Y".
            S1 = TreeView2.Nodes.Add(TreeviewString)
            S1.ToolTipText = nodeToolTip
            nodeToolTip = ""
            For j = 0 To XPartsList.Count - 1
                '== Adding to Form's Lbl ==
                Me.lblStatus.Text = "List:" & i & " of " & partlistcount & " | Family:" & j & " of " & XPartsList.Count

                XPartFamily = XPartsList.Item(j)
                Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbCrLf & "  Processing PartFamily " & j & " of " & XPartsList.Count - 1)
                ' This line is written before the reset inside the Try, so it goes into the text
                ' dump but into no node's tooltip.
                AddToTextbox2("Obtained PartFamily" & j, 12)
                'For each part family in each part list
                Try
                    ' After this reset, the family node's tooltip collects the nine family
                    ' property lines and the size filter count line written before the node takes
                    ' the tooltip.
                    nodeToolTip = ""

                    AddToTextbox2("Part Family Name: " & XPartFamily.Name.ToString, 16)
                    AddToTextbox2("Domain: " & XPartFamily.Domain.ToString, 16)
                    AddToTextbox2("Document: " & XPartFamily.Document.ToString, 16)
                    AddToTextbox2("GUID: " & XPartFamily.Guid.ToString, 16)
                    AddToTextbox2("Handle: " & XPartFamily.Handle.ToString, 16)
                    AddToTextbox2("ObjectID: " & XPartFamily.ObjectID.ToString, 16)
                    AddToTextbox2("ObjectName: " & XPartFamily.ObjectName.ToString, 16)
                    AddToTextbox2("OwnerID: " & XPartFamily.OwnerID.ToString, 16)
                    AddToTextbox2("Type: " & XPartFamily.Type.ToString, 16)
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    AddToTextbox2("Exception in PartFamily", 16)
                End Try


                ' Name and Guid are read again here, outside the Try, so an exception from them is
                ' not caught in this method.
                TreeviewString = j & " : Name: " & XPartFamily.Name.ToString & " (GUID: " & XPartFamily.Guid.ToString & ")"

                Dim K As Integer
                Dim S2 As TreeNode
                S2 = S1.Nodes.Add(TreeviewString)
                XPartSizeFilters = XPartFamily.SizeFilters
                K = XPartSizeFilters.Count
                AddToTextbox2("PartFamily has " & XPartSizeFilters.Count & " Size Filters", 16)
                S2.ToolTipText = nodeToolTip
                nodeToolTip = ""
                ' K holds the filter count read above. A family with zero filters gets a node with
                ' no children.
                For L = 0 To K - 1
                    '== Adding to Form's Lbl ==
                    Me.lblStatus.Text = "List:" & i & " of " & partlistcount & " | Family:" & j & " of " & XPartsList.Count & " | Size Filter:" & L & " of " & K
                    XPartSizeFilter = XPartSizeFilters.Item(L)
                    Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbCrLf & "    Processing SizeFilter " & L & " of " & K - 1)
                    AddToTextbox2("Obtained SizeFilter #: " & L, 20)

                    'For each SizeFilter of each PartFamily

                    Try
                        AddToTextbox2("Size Filter Name: " & XPartSizeFilter.Name.ToString, 24)
                        AddToTextbox2("Application: " & XPartSizeFilter.Application.ToString, 24)
                        AddToTextbox2("Document: " & XPartSizeFilter.Document.ToString, 24)
                        AddToTextbox2("Handle: " & XPartSizeFilter.Handle.ToString, 24)
                        AddToTextbox2("ObjectID: " & XPartSizeFilter.ObjectID.ToString, 24)
                        AddToTextbox2("ObjectName: " & XPartSizeFilter.ObjectName.ToString, 24)
                        AddToTextbox2("OwnerID: " & XPartSizeFilter.OwnerID.ToString, 24)
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        AddToTextbox2("Exception in Size Filter", 24)
                    End Try

                    Dim S3 As TreeNode
                    ' The size filter node shows only its name. Its tooltip collects the "Obtained
                    ' SizeFilter" line, the property lines and the field count line, all written
                    ' since the previous reset.
                    S3 = S2.Nodes.Add(XPartSizeFilter.Name.ToString)

                    CurrentPipePartDataRecord = XPartSizeFilter.PartDataRecord
                    ' M is the field count of this filter's record and bounds the field loop. Each
                    ' field becomes a child of S3.
                    Dim M As Integer = CurrentPipePartDataRecord.Count
                    AddToTextbox2("SizeFilter has " & M & " part data fields", 24)

                    S3.ToolTipText = nodeToolTip
                    nodeToolTip = ""

                    For P = 0 To M - 1
                        ' Item(P) is read outside the Try, so a failure here is not caught by the
                        ' field handler.
                        CurrentPipePartDataField = CurrentPipePartDataRecord.Item(P)

                        'For each partdatafield => acivate tooltips

                        Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbCrLf & "      Processing PartDataField " & P & " of " & M - 1)
                        AddToTextbox2("Obtained Part Data Field #: " & P, 28)
                        ' ST starts as the index and a separator, and becomes the field node's
                        ' text. If a property throws before the additions below, the node text
                        ' stays as, for example, "3 : ".
                        ST = P & " : "

                        Try
                            ' This reset drops the "Obtained Part Data Field" line from the field
                            ' tooltip. The tooltip keeps the nine property lines and the summary
                            ' line, or the lines written before a failure plus the exception line.
                            nodeToolTip = ""
                            AddToTextbox2("Part Data Field Name: " & CurrentPipePartDataField.Name.ToString, 32)
                            AddToTextbox2("Description: " & CurrentPipePartDataField.Description.ToString, 32)
                            AddToTextbox2("Tag: " & CurrentPipePartDataField.Tag.ToString, 32)
                            AddToTextbox2("Type: " & CurrentPipePartDataField.Type.ToString, 32)
                            AddToTextbox2("Context: " & CurrentPipePartDataField.Context.ToString, 32)
                            AddToTextbox2("Units: " & CurrentPipePartDataField.Units.ToString, 32)
                            AddToTextbox2("Usage: " & CurrentPipePartDataField.Usage.ToString, 32)
                            AddToTextbox2("RawDataSource: " & CurrentPipePartDataField.RawDataSource.ToString, 32)
                            AddToTextbox2("RefLookup: " & CurrentPipePartDataField.RefLookupPosition.ToString, 32)

                            ' Example node text: with description D, name N, tag T and context C,
                            ' ST becomes "0 : D : N : T :  (context C)", and that same string is
                            ' also written to the text dump at indent 28.
                            ST &= CurrentPipePartDataField.Description.ToString & " : "
                            ST &= CurrentPipePartDataField.Name.ToString & " : "
                            ST &= CurrentPipePartDataField.Tag.ToString & " :  (context " & CurrentPipePartDataField.Context.ToString & ")"
                            AddToTextbox2(ST, 28)

                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            AddToTextbox2("Exception in Part Data Field", 32)
                        End Try

                        Dim S4 As TreeNode
                        ' A field whose properties throw gets its node too, after the Catch has
                        ' logged the error. Its partial lines stay in the text dump.
                        S4 = S3.Nodes.Add(ST)
                        S4.ToolTipText = nodeToolTip
                        nodeToolTip = ""

                    Next
                Next

            Next


        Next

        ' textBox2Buffer was emptied at the start, and this assignment replaces the box text. The tree,
        ' by contrast, keeps nodes from earlier runs.
        TextBox2.Text = textBox2Buffer

    End Sub


    Public Sub ProcessNetwork(ByVal PipeNetwork As Pipe.AeccPipeNetwork)
    End Sub

    ''' <summary>
    ''' Pads the text with one space per indent unit, adds a newline and appends the result to
    ''' textBox1Buffer. Indent 4 with "abc" gives four spaces, "abc" and a line break. A zero or
    ''' negative indent adds no padding.
    ''' </summary>
    Sub AddToTextbox(ByVal thetext As String, ByVal indent As Integer)
        Dim spacing As String = ""
        For i = 1 To indent
            spacing = spacing & " "
        Next
        spacing = spacing & thetext & vbNewLine
        textBox1Buffer += spacing
    End Sub

    ''' <summary>
    ''' OK, so we're going to use this to add Text to the second textbox
    ''' </summary>
    ''' <param name="thetext"></param>
    ''' <param name="indent"></param>
    Sub AddToTextbox2(ByVal thetext As String, ByVal indent As Integer)
        Dim spacing As String = ""
        For i = 1 To indent
            spacing = spacing & " "
        Next
        spacing = spacing & thetext & vbNewLine

        textBox2Buffer += spacing
        nodeToolTip += thetext & vbNewLine
    End Sub

    Private Sub TreeView2_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView2.AfterSelect
        ' Shows the full tooltip text of the selected node in txtToolTip, so the multi-line
        ' property dump can be read without hovering.
        txtToolTip.Text = e.Node.ToolTipText
    End Sub

    Private Sub cmdLoadAll_Click(sender As Object, e As EventArgs) Handles cmdLoadAll.Click
        ' Only Cancel aborts. OK runs the full walk synchronously.
        If MsgBox("This can take a really really long time. Are you sure?", vbOKCancel) <> MsgBoxResult.Cancel Then
            '== Disabling All Buttons ==
            Button1.Enabled = False
            ' Button1 and cmdLoadAll stay disabled while DisplayDrawingParts runs and are enabled
            ' again once it returns. cmdLoadPipe is not disabled.
            cmdLoadAll.Enabled = False
            '^^ Disabling All Buttons ^^

            DisplayDrawingParts()


            '== Enabling All Buttons ==
            Button1.Enabled = True
            cmdLoadAll.Enabled = True
            '^^ Enabling All Buttons ^^
        End If
    End Sub

    Private Sub cmdLoadPipe_Click(sender As Object, e As EventArgs) Handles cmdLoadPipe.Click
        ' Each click starts a new pick prompt and, if the pick succeeds, replaces the TextBox1
        ' dump.
        LoadAPipe()
    End Sub
End Class
