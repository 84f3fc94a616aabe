Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.UiPipe
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

''' <summary>
''' This dialog dumps pipe part data into TextBox1, and parts list contents into TextBox2 and
''' TreeView2. txtToolTip shows the tooltip of the selected tree node.
''' </summary>
Public Class frmPipePartExplorer

    Dim CurrentPipeNetwork As AeccPipeNetwork
    Dim NetworkPipeGUID As String
    Dim doc As IAeccPipeDocument
    ''' <summary>
    ''' Buffer for TextBox2 output. It is emptied at the start of each full parts listing.
    ''' </summary>
    Dim textBox2Buffer As String
    ''' <summary>
    ''' Buffer for TextBox1 output. It is emptied at the start of each pipe listing.
    ''' </summary>
    Dim textBox1Buffer As String
    Dim nodeToolTip As String  ' Stores the tooltip text for a treenode

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click


        ' Hiding keeps this form instance along with its text and tree. Load fires only before the
        ' first display, so the first network listing is not rebuilt when the form is shown again.
        Me.Hide()



    End Sub

    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' A drawing without a pipe network lists nothing; a first network without pipes, its name alone.
        Load_Pipe_Networks_List()




    End Sub

    ''' <summary>
    ''' This lists the first pipe of the first network, followed by the fields of that pipe's start
    ''' structure. Indents show the depth.
    ''' </summary>
    Private Sub Load_Pipe_Networks_List()


        TextBox1.Clear()
        textBox1Buffer = ""


        ' ADDTEXTBOX INDENT LEVEL
        '0: No Indent
        '2: Parttype, part properties
        '4: PartData record, Part properties, 
        '8: Partdata field
        '12: Partdata field properties

        doc = ceApp.PipeCOMApp.ActiveDocument

        ' Get the pipe network
        Dim nw As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork
        ' Only the first network and its first pipe are listed. Any later networks or pipes are
        ' not read.
        If doc.PipeNetworks.Count = 0 Then Exit Sub
        nw = doc.PipeNetworks.Item(0) 'indexing starts at 0
        Dim PipeNetworkName As String
        PipeNetworkName = nw.Name


        AddToTextbox(PipeNetworkName, 0)

        ' Get the first pipe
        Dim pipe As AeccPipe
        If nw.Pipes.Count = 0 Then
            TextBox1.Text = TextBox1.Text & textBox1Buffer
            Exit Sub
        End If
        pipe = nw.Pipes.Item(0) 'indexing starts at 0

        ' Get the partdatarecord
        Dim pdr As AeccPartDataRecord
        Dim pdf As AeccPartDataField


        ' At this point I want to loop through the partdatarecord and get all the fields
        ' The partdatarecord can have a variable number of partdatafields


        ' Get Structures
        AddToTextbox(pipe.Name, 2)
        AddToTextbox("Parttype: " & pipe.PartType.ToString, 2)

        ' A pipe with no start structure shows only its name and part type.
        If Not IsNothing(pipe.StartStructure) Then
            pdr = pipe.StartStructure.PartDataRecord

            ' The count is the number of fields in the record. The loop below runs zero times when
            ' it is 0.
            AddToTextbox("Pipe Part Data Record has " & pdr.Count & " records", 4)

            Dim i As Integer
            For i = 0 To pdr.Count - 1

                ' Here the count is not reduced, so a record with 5 fields shows "0 of 5" through
                ' "4 of 5".
                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbCrLf & "Processing PartDtataField " & i & " of " & pdr.Count)
                AddToTextbox("Processing PartDtataField " & i & " from Part Data Record", 8)
                ' Only AutoCAD runtime exceptions are caught. A failing field adds one error line
                ' after whatever lines it already wrote, and the loop moves on. Any other
                ' exception type leaves the method before TextBox1 is updated.
                Try
                    pdf = pdr.Item(i)

                    AddToTextbox("Name: " & pdf.Name, 12)
                    AddToTextbox("Description: " & pdf.Description.ToString, 12)
                    AddToTextbox("Context: " & pdf.Context.ToString, 12)
                    AddToTextbox("ContextString: " & pdf.ContextString.ToString, 12)
                    AddToTextbox("Index: " & pdf.Index.ToString, 12)
                    AddToTextbox("RawDataSource: " & pdf.RawDataSource.ToString, 12)
                    AddToTextbox("RefLookupPosition: " & pdf.RefLookupPosition.ToString, 12)
                    AddToTextbox("Tag: " & pdf.Tag.ToString, 12)
                    AddToTextbox("Type: " & pdf.Type.ToString, 12)
                    AddToTextbox("Units: " & pdf.Units.ToString, 12)
                    AddToTextbox("Usage: " & pdf.Usage.ToString, 12)
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    AddToTextbox("Exception in getting the fields", 12)

                End Try


            Next

        End If

        ' TextBox1 was cleared at the start, so this replaces its text with the buffered output in
        ' a single assignment.
        TextBox1.Text = TextBox1.Text & textBox1Buffer


    End Sub
    ''' <summary>
    ''' This asks the user to pick a pipe, then lists its part data fields followed by those of its
    ''' start structure.
    ''' </summary>
    Private Sub LoadAPipe()


        ' Load and dump data for a user selected pipe
        Dim pipe As AeccPipe
        Dim pdr As AeccPartDataRecord
        Dim pdf As AeccPartDataField


        ' Get PipeObjectID
        Dim doc2 As Object = Application.DocumentManager.MdiActiveDocument
        Dim db As Object = doc2.Database
        Dim ed As Object = doc2.Editor

        Dim ed2 As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim selectionOptions As New PromptEntityOptions(vbLf & "Select a pipe: ")
        ' Any status other than OK, including cancel, returns before TextBox1 is cleared, so the
        ' earlier output stays.
        Dim selectionResult As PromptEntityResult = GetEntityHelper.GetEntity(selectionOptions, ed2, "AeccDbPipe")
        If selectionResult.Status <> PromptStatus.OK Then
            Return
        End If

        Dim objId As ObjectId = selectionResult.ObjectId
        ' The COM document looks objects up by the old style pointer, so the managed ObjectId is
        ' passed as its 64-bit value.
        Dim ObjPTR As Long = objId.OldIdPtr.ToInt64 'Gets the old ID pointer.

        Dim Element As Object = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(ObjPTR) 'Gets the object belonging to the selected id
        If TypeOf Element Is AeccPipe Then
            pipe = CType(Element, AeccPipe) 'Sets the pipe to the selected object
        End If


        TextBox1.Clear()
        textBox1Buffer = ""


        ' ADDTEXTBOX INDENT LEVEL
        '0: No Indent
        '2: Parttype, part properties
        '4: PartData record, Part properties, 
        '8: Partdata field
        '12: Partdata field properties

        doc = ceApp.PipeCOMApp.ActiveDocument

        ' Get the pipe network
        Dim nw As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork
        nw = doc.PipeNetworks.Item(0) 'indexing starts at 0
        Dim PipeNetworkName As String
        PipeNetworkName = nw.Name


        ' Add the Pipe
        AddToTextbox(pipe.Name, 2)
        AddToTextbox("Parttype: " & pipe.PartType.ToString, 2)

        ' Get the partdatarecord
        pdr = pipe.PartDataRecord


        ' At this point I want to loop through the partdatarecord and get all the fields
        ' The partdatarecord can have a variable number of partdatafields


        AddToTextbox("Pipe Part Data Record has " & pdr.Count & " records", 4)

        Dim i As Integer
        For i = 0 To pdr.Count - 1

            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbCrLf & "Processing PartDtataField " & i & " of " & pdr.Count)
            AddToTextbox("Processing PartDtataField " & i & " from Part Data Record", 8)
            Try
                pdf = pdr.Item(i)

                AddToTextbox("Name: " & pdf.Name, 12)
                AddToTextbox("Description: " & pdf.Description.ToString, 12)
                AddToTextbox("Context: " & pdf.Context.ToString, 12)
                AddToTextbox("ContextString: " & pdf.ContextString.ToString, 12)
                AddToTextbox("Index: " & pdf.Index.ToString, 12)
                AddToTextbox("RawDataSource: " & pdf.RawDataSource.ToString, 12)
                AddToTextbox("RefLookupPosition: " & pdf.RefLookupPosition.ToString, 12)
                AddToTextbox("Tag: " & pdf.Tag.ToString, 12)
                AddToTextbox("Type: " & pdf.Type.ToString, 12)
                AddToTextbox("Units: " & pdf.Units.ToString, 12)
                AddToTextbox("Usage: " & pdf.Usage.ToString, 12)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                AddToTextbox("Exception in getting the fields", 12)

            End Try


        Next

        ' The start structure section is set off by a dash line at indent 1, after all of the
        ' pipe's own fields.
        If Not IsNothing(pipe.StartStructure) Then
            AddToTextbox("------------------------", 1)
            AddToTextbox(pipe.StartStructure.Name, 2)
            AddToTextbox("Start Structure Parttype: " & pipe.StartStructure.PartType.ToString, 2)

            ' Get the partdatarecord
            pdr = pipe.StartStructure.PartDataRecord

            ' At this point I want to loop through the partdatarecord and get all the fields
            ' The partdatarecord can have a variable number of partdatafields

            ' Get Structures
            AddToTextbox("Structure Part Data Record has " & pdr.Count & " records", 4)

            For i = 0 To pdr.Count - 1

                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbCrLf & "Processing PartDtataField " & i & " of " & pdr.Count)
                AddToTextbox("Processing PartDtataField " & i & " from Part Data Record", 8)
                Try
                    pdf = pdr.Item(i)

                    AddToTextbox("Name: " & pdf.Name, 12)
                    AddToTextbox("Description: " & pdf.Description.ToString, 12)
                    AddToTextbox("Context: " & pdf.Context.ToString, 12)
                    AddToTextbox("ContextString: " & pdf.ContextString.ToString, 12)
                    AddToTextbox("Index: " & pdf.Index.ToString, 12)
                    AddToTextbox("RawDataSource: " & pdf.RawDataSource.ToString, 12)
                    AddToTextbox("RefLookupPosition: " & pdf.RefLookupPosition.ToString, 12)
                    AddToTextbox("Tag: " & pdf.Tag.ToString, 12)
                    AddToTextbox("Type: " & pdf.Type.ToString, 12)
                    AddToTextbox("Units: " & pdf.Units.ToString, 12)
                    AddToTextbox("Usage: " & pdf.Usage.ToString, 12)
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    AddToTextbox("Exception in getting the fields", 12)

                End Try


            Next
        End If

        ' As in Load_Pipe_Networks_List, TextBox1 is set once from the buffer after it was
        ' cleared.
        TextBox1.Text = TextBox1.Text & textBox1Buffer


    End Sub


    ''' <summary>
    ''' The tree levels are parts list, part family, size filter and part data field. Each node's
    ''' tooltip repeats the text lines written for it.
    ''' </summary>
    Private Sub DisplayDrawingParts()

        ' Dump through the Part stuff to explore it.
        ' Populates my textbox and treeview    

        textBox2Buffer = ""
        TreeView2.Nodes.Clear()

        ' Get a pointer to the Pipe Network Settings
        ' get the autocad document object
        Dim doc2 As IAeccPipeDocument = ceApp.PipeCOMApp.ActiveDocument

        ' get the settings from the doc object
        Dim pipeSettings As AeccPipeSettingsRoot = doc2.Settings

        ' Get the partslist collection and count them
        Dim partlistCollection As AeccPartLists = pipeSettings.PartLists
        ' The count is read once and used both for the loop bound and in the status text.
        Dim PartListCount As Integer = partlistCollection.Count

        Dim Member As String
        Dim answer As String
        Dim partlist As AeccPartList
        Dim partFamily As AeccPartFamily
        Dim sizeFilters As AeccPartSizeFilters
        Dim sizefilter As AeccPartSizeFilter
        Dim pdr As AeccPartDataRecord
        Dim pdf As AeccPartDataField

        AddToTextbox2("Partslists collection has " & PartListCount & " PartLists", 0)

        For i As Integer = 0 To PartListCount - 1
            ' Loop through the PartsLists
            ' We have to use string 2 for top part, because we pouplate a treenode with a tooltip wich lets us know the branch depth

            lblStatus.Text = "List" & i & " of " & PartListCount

            ' Reset the tooltip
            partlist = partlistCollection.Item(i)
            nodeToolTip = ""

            ' The command line messages count to Count - 1, so 5 lists show "0 of 4" through "4 of
            ' 4". lblStatus uses the full count instead ("List4 of 5").
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbCrLf & "Processing Partslist " & i & " of " & PartListCount - 1)
            nodeToolTip = ""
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

            ''''''''''''''Visual display
            Member = "PartsList #" & i & " : Name: " & partlist.Name.ToString & " : Description " & partlist.Description.ToString

            Dim list1 As TreeNode = TreeView2.Nodes.Add(Member)
            ' This tooltip holds the lines from "PartsList # i" through the part family count,
            ' because nodeToolTip was emptied just before them. Emptying it after the assignment
            ' keeps those lines out of the first family node.
            list1.ToolTipText = nodeToolTip


            nodeToolTip = ""

            ' Loop through the PartFamilies
            Dim PartFamilyCount As Integer = partlist.Count

            For i2 As Integer = 0 To PartFamilyCount - 1

                lblStatus.Text = "List:" & i & " of " & PartListCount & " | Family:" & i2 & " of " & partlist.Count

                partFamily = partlist.Item(i2)

                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbCrLf & "  Processing PartFamily " & i2 & " of " & PartFamilyCount - 1)
                AddToTextbox2("Obtained PartFamily" & i2, 12)

                Try
                    nodeToolTip = ""
                    AddToTextbox2("Part Family Name: " & partFamily.Name.ToString, 16)
                    AddToTextbox2("Domain: " & partFamily.Domain.ToString, 16)
                    AddToTextbox2("Document: " & partFamily.Document.ToString, 16)
                    AddToTextbox2("GUID: " & partFamily.Guid.ToString, 16)
                    AddToTextbox2("Handle: " & partFamily.Handle.ToString, 16)
                    AddToTextbox2("ObjectID: " & partFamily.ObjectID.ToString, 16)
                    AddToTextbox2("ObjectName: " & partFamily.ObjectName.ToString, 16)
                    AddToTextbox2("OwnerID: " & partFamily.OwnerID.ToString, 16)
                    AddToTextbox2("Type: " & partFamily.Type.ToString, 16)

                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    AddToTextbox2("Exception in PartFamily", 16)

                End Try

                ''''''''''''''''      visual display
                Member = i2 & " : Name: " & partFamily.Name.ToString & " (GUID: " & partFamily.Guid.ToString & ")"

                Dim list2 As TreeNode = list1.Nodes.Add(Member)

                ' Loop through the SizeFilters
                sizeFilters = partFamily.SizeFilters
                Dim SizeFilterCount As Integer = sizeFilters.Count
                AddToTextbox2("PartFamily has " & SizeFilterCount & " Size Filters", 16)
                ' This is assigned after the size filter count line, so the family tooltip ends
                ' with that count. The reset has to follow the assignment, or the family text
                ' would carry into the first size filter node.
                list2.ToolTipText = nodeToolTip
                ' Reset the tooltip
                nodeToolTip = ""

                For i3 As Integer = 0 To SizeFilterCount - 1
                    lblStatus.Text = "List:" & i & " of " & PartListCount & " | Family:" & i2 & " of " & partlist.Count & " | Size Filter:" & i3 & " of " & SizeFilterCount

                    ' Process each sizefilter
                    sizefilter = sizeFilters.Item(i3)

                    Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbCrLf & "    Processing SizeFilter " & i3 & " of " & SizeFilterCount - 1)
                    AddToTextbox2("Obtained SizeFilter #: " & i3, 20)

                    Try
                        AddToTextbox2("Size Filter Name: " & sizefilter.Name.ToString, 24)
                        AddToTextbox2("Application: " & sizefilter.Application.ToString, 24)
                        AddToTextbox2("Document: " & sizefilter.Document.ToString, 24)
                        AddToTextbox2("Handle: " & sizefilter.Handle.ToString, 24)
                        AddToTextbox2("ObjectID: " & sizefilter.ObjectID.ToString, 24)
                        AddToTextbox2("ObjectName: " & sizefilter.ObjectName.ToString, 24)
                        AddToTextbox2("OwnerID: " & sizefilter.OwnerID.ToString, 24)
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        AddToTextbox2("Exception in Size Filter", 24)

                    End Try

                    ' Get the parts table
                    Dim list3 As TreeNode
                    list3 = list2.Nodes.Add(sizefilter.Name.ToString)

                    ' Get each part
                    pdr = sizefilter.PartDataRecord
                    Dim FieldCount As Integer = pdr.Count
                    AddToTextbox2("SizeFilter has " & FieldCount & " part data fields", 24)
                    ' Same pattern as the family node. The size filter tooltip ends with its field
                    ' count line, and nodeToolTip is emptied before the field loop starts.
                    list3.ToolTipText = nodeToolTip
                    ' Reset the tooltip
                    nodeToolTip = ""


                    For i4 As Integer = 0 To FieldCount - 1
                        pdf = pdr.Item(i4)

                        Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbCrLf & "      Processing PartDataField " & i4 & " of " & FieldCount - 1)
                        AddToTextbox2("Obtained Part Data Field #: " & i4, 28)
                        ' The node label reads "4 : <description> : <name> : <tag> :  (context
                        ' <context>)" for field 4. Note the two spaces before the bracket.
                        answer = i4 & " : "
                        ' Only AutoCAD runtime exceptions are caught here. A field that fails is
                        ' logged and still gets a tree node, and the lines appended before the
                        ' failure stay in the text output.
                        Try
                            ' The reset sits inside the Try, so the "Obtained Part Data Field"
                            ' line reaches only the text and not the field node's tooltip.
                            nodeToolTip = ""
                            AddToTextbox2("Part Data Field Name: " & pdf.Name.ToString, 32)
                            AddToTextbox2("Description: " & pdf.Description.ToString, 32)
                            AddToTextbox2("Tag: " & pdf.Tag.ToString, 32)
                            AddToTextbox2("Type: " & pdf.Type.ToString, 32)
                            AddToTextbox2("Context: " & pdf.Context.ToString, 32)
                            AddToTextbox2("Units: " & pdf.Units.ToString, 32)
                            AddToTextbox2("Usage: " & pdf.Usage.ToString, 32)
                            AddToTextbox2("RawDataSource: " & pdf.RawDataSource.ToString, 32)
                            AddToTextbox2("RefLookup: " & pdf.RefLookupPosition.ToString, 32)


                            answer = answer & pdf.Description.ToString & " : "
                            answer = answer & pdf.Name.ToString & " : "
                            answer = answer & pdf.Tag.ToString & " :  (context " & pdf.Context.ToString & ")"
                            AddToTextbox2(answer, 28)

                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            AddToTextbox2("Exception in Part Data Field", 32)
                        End Try

                        ' Add the new node in the treeview
                        Dim list4 As TreeNode = list3.Nodes.Add(answer)

                        ' Set the treenode's tooltip to the data in the current node for levels 3 and higher
                        list4.ToolTipText = nodeToolTip

                        ' Reset the tooltip
                        nodeToolTip = ""

                    Next
                Next
            Next
        Next

        ' Show What we got
        TextBox2.Text = textBox2Buffer

    End Sub

    Public Sub ProcessNetwork(ByVal PipeNetwork As AeccPipeNetwork)


    End Sub

    ''' <summary>
    ''' This prepends indent spaces, so 12 gives twelve spaces before the text. It writes only to
    ''' textBox1Buffer, and TextBox1 changes only when a caller assigns the buffer.
    ''' </summary>
    Sub AddToTextbox(thetext As String, indent As Integer)

        ' Adds text to the end of the textbox1
        Dim outtext As String
        outtext = ""
        For z As Integer = 1 To indent
            outtext = outtext & " "
        Next

        outtext = outtext & thetext & vbCrLf

        ' append to the global textbox text
        textBox1Buffer = textBox1Buffer & outtext

    End Sub

    ''' <summary>
    ''' Each line goes to textBox2Buffer with its indent and to nodeToolTip without it. A tree node's
    ''' tooltip is therefore every line written since nodeToolTip was last emptied.
    ''' </summary>
    Sub AddToTextbox2(thetext As String, indent As Integer)

        ' Adds text to the end of the textbox2
        Dim outtext As String
        outtext = ""
        For z As Integer = 1 To indent
            outtext = outtext & " "
        Next

        outtext = outtext & thetext & vbCrLf

        ' append to the global textbox text
        textBox2Buffer = textBox2Buffer & outtext

        ' Append to the node tooltip
        nodeToolTip = nodeToolTip & thetext & vbCrLf

    End Sub

    ''' <summary>
    ''' This shows the whole tooltip of the selected node in the read-only, scrollable txtToolTip
    ''' box.
    ''' </summary>
    Private Sub TreeView2_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView2.AfterSelect
        ' changed this from select since select is not an event

        ' Display the tooltip info in the tooltip textbox
        txtToolTip.Text = e.Node.ToolTipText

    End Sub

    ''' <summary>
    ''' Cancel returns before anything is cleared or disabled.
    ''' </summary>
    Private Sub cmdLoadAll_Click(sender As Object, e As EventArgs) Handles cmdLoadAll.Click
        ' This operation takes a long time.
        ' Make sure the user really wants to....
        If MsgBox("This can take a really really long time. Are you sure?", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then Return

        ' Disable the buttons
        Button1.Enabled = False
        ' Close and Load All stay disabled while the listing runs, because it walks every list,
        ' family, size filter and field.
        cmdLoadAll.Enabled = False

        DisplayDrawingParts()

        ' Re-nable buttons and go away
        Button1.Enabled = True
        cmdLoadAll.Enabled = True
    End Sub

    Private Sub cmdLoadPipe_Click(sender As Object, e As EventArgs) Handles cmdLoadPipe.Click
        LoadAPipe()

    End Sub
End Class
