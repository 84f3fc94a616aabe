' Registers AutoCAD and Civil 3D entry points by attribute. LISP-callable functions unpack a
' ResultBuffer, pass its values to helper classes and return their results as ResultBuffers, using
' the string "error" or nil when something throws. Interactive commands prompt the user to pick
' entities, open them in transactions, and read or change Civil 3D pipe, structure, point, label
' style and profile objects, mostly through the COM interop layer. Several commands only create a
' helper (cePipe, ceStructure, ceProfileView, cePoint) and let it do the prompting. One command
' attaches an ObjectModified handler to the working database, which then logs later modifications.
#Const ACMVER = "r23"

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.TransactionManager
Imports Autodesk.AutoCAD.Runtime
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports System.Windows.Controls
Imports System.Runtime.InteropServices
Imports System.Xml.Serialization
Imports System.Windows.Forms
Imports System.Reflection
Imports System.Resources
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms.Application
Imports System.Security
Imports System.Security.Cryptography


Imports CivilEssentials.ceEnumResult
Imports CivilEssentials.ceApp
Imports CivilEssentials.Utility
Imports CivilEssentials.ceEditor
Imports CivilEssentials.mdiACADApplication

Partial Public Class CivilEssentialsEntryPoint

    ''' <summary>
    ''' Uses the first LISP argument as a display string and asks BRANORIO.GetPipes for pipes. It
    ''' returns two lists of entity names: the pipes, then the distinct structures at either pipe
    ''' end. Example: pipes A (S1 to S2) and B (S2 to S3) give (A B) and (S1 S2 S3).
    ''' </summary>
    <LispFunctionAttribute("ce_GetPipesAndStructures")>
    Public Function ce_GetPipesAndStructures(args As ResultBuffer) As ResultBuffer
        Try
            ' A call with no arguments makes argsList(0) throw, so it lands in the catch and
            ' returns "error".
            Dim argsList As List(Of TypedValue) = args.AsArray().ToList()
            Dim displaystring As String = argsList(0).Value

            Dim list_pipes As ArrayList = BRANORIO.GetPipes(displaystring)

            Dim list_newpipes_objid As New List(Of ObjectId)
            Dim list_structures_objid As New List(Of ObjectId)
            Dim resultbuff As New ResultBuffer
            ' Each item is treated as a COM AeccPipe, and its COM ObjectID is wrapped in a managed
            ' ObjectId so LISP can receive it as an entity name.
            For Each pipe As Autodesk.AECC.Interop.Pipe.AeccPipe In list_pipes
                list_newpipes_objid.Add(New ObjectId(pipe.ObjectID))
                If (pipe.StartStructure IsNot Nothing) Then
                    Dim objid As New ObjectId(pipe.StartStructure.ObjectID)
                    ' The Contains check keeps a structure shared by two pipes from being listed
                    ' twice. The search is linear, so cost grows with the number of structures.
                    If Not list_structures_objid.Contains(objid) Then
                        list_structures_objid.Add(objid)
                    End If
                End If
                If (pipe.EndStructure IsNot Nothing) Then
                    Dim objid As New ObjectId(pipe.EndStructure.ObjectID)
                    If Not list_structures_objid.Contains(objid) Then
                        list_structures_objid.Add(objid)
                    End If
                End If
            Next
            ' RTLB and RTLE bracket each group so LISP receives a list of two lists. With no
            ' pipes, each pair is adjacent, so the result is two empty lists (nil nil).
            resultbuff.Add(New TypedValue(RTLB))
            For Each pipe_objid As ObjectId In list_newpipes_objid
                resultbuff.Add(New TypedValue(RTENAME, pipe_objid))
            Next
            resultbuff.Add(New TypedValue(RTLE))
            resultbuff.Add(New TypedValue(RTLB))
            For Each structure_objid As ObjectId In list_structures_objid
                resultbuff.Add(New TypedValue(RTENAME, structure_objid))
            Next
            resultbuff.Add(New TypedValue(RTLE))

            Return resultbuff
        Catch ex As System.Exception
            ' The LISP caller receives the string "error" instead of lists, so it must check the
            ' result type before using it.
            acApp.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & ex.Message)
            Return New ResultBuffer(New TypedValue(RTSTR, "error"))
        End Try
    End Function

    ''' <summary>
    ''' Tries to attach to a running AutoCAD COM application through GetObject. If that throws, it
    ''' creates a new instance from the ProgID and writes a debug message once an application object
    ''' exists.
    ''' </summary>
    <CommandMethod("HELLOFORM")> Public Sub HelloFormCommand()
        Dim acadApp As Autodesk.AutoCAD.Interop.IAcadApplication = Nothing

        Dim acadAppProgIdStr As String = "AutoCAD.Application"
        Dim UILandProgId As String = "AeccXUiLand.AeccApplication.5.0"

        Try
            If (IsNothing(acadApp)) Then
                acadApp = Interaction.GetObject(, "Autocad.Application")
            End If

        Catch ex As System.Exception
            ' If we failed to get a running instance
            ' we create a new one.

            ' Create a new instance of AutoCAD
            Dim acadAppType As Type = Type.GetTypeFromProgID(acadAppProgIdStr)
            ' The True argument lets Activator use a non-public default constructor.
            acadApp = Activator.CreateInstance(acadAppType, True)

            Dim msg As String = ex.Message.ToString()

        End Try

        ' Check to make sure we have an application
        If (IsNothing(acadApp) = False) Then
            DebugProc.ddebug(0, "app is ok")
        End If
    End Sub

    ''' <summary>
    ''' Returns whatever ceResultBuffer.GetGroup extracts from the LISP arguments for the tag
    ''' "test".
    ''' </summary>
    <LispFunctionAttribute("CET_test")>
    Public Function MyHello(args As ResultBuffer) As ResultBuffer
        Dim resultbuff As New ResultBuffer
        Return ceResultBuffer.GetGroup(args, "test")

    End Function
    ''' <summary>
    ''' Prompts for an entity and reads its COM object through AcadObject, accepting only an
    ''' AeccStructure. It sets the sump depth, lets cet_hello2 resize the structure by pipe depths,
    ''' then writes the name, object name and height to debug output.
    ''' </summary>
    <CommandMethod("cet_hello")>
    Sub ce_frmPipeEdit4()
        Dim db As Database = acApp.DocumentManager.MdiActiveDocument.Database
        Dim ed As Editor = acApp.DocumentManager.MdiActiveDocument.Editor

        Dim PEO As New PromptEntityOptions("Select a structure: ")
        PEO.SetRejectMessage("Only structures allowed")
        Dim per As PromptEntityResult = ed.GetEntity(PEO)

        ' Cancel, or any other non-OK status, ends the command before anything is opened.
        If per.Status <> PromptStatus.OK Then Exit Sub
        Dim myaeccstru As Autodesk.AECC.Interop.Pipe.AeccStructure
        Using myts = db.TransactionManager.StartTransaction
            Dim myents As DBObject = myts.GetObject(per.ObjectId, OpenMode.ForRead)
            ' TryCast yields Nothing for any picked entity that is not a structure. The Exit Sub
            ' below still disposes the transaction, because it sits inside the Using block.
            myaeccstru = TryCast(myents.AcadObject, Autodesk.AECC.Interop.Pipe.AeccStructure)
            If myaeccstru Is Nothing Then
                ed.WriteMessage(vbLf & "Only structures allowed")
                Exit Sub
            End If
            myaeccstru.SumpDepth = 1.0
        End Using
        cet_hello2(myaeccstru)
        If myaeccstru.StructureInnerDiameterOrWidth <> 0.9 Then
            Dim structureName As String = myaeccstru.Name
        End If

        Debug.WriteLine(myaeccstru.Name)
        Debug.WriteLine(myaeccstru.ObjectName)
        Debug.WriteLine(myaeccstru.StructureHeight)

    End Sub
    ''' <summary>
    ''' Sets the sump depth to 1.0 and calls ResizeByPipeDepths on the COM structure inside a
    ''' transaction on the active document's database, which is then committed.
    ''' </summary>
    Sub cet_hello2(aeccstru As Autodesk.AECC.Interop.Pipe.AeccStructure)
        Dim db As Database = acApp.DocumentManager.MdiActiveDocument.Database
        Using myts = db.TransactionManager.StartTransaction
            aeccstru.SumpDepth = 1.0
            aeccstru.ResizeByPipeDepths()
            myts.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Shows z_TestFrm4_UC as a modal dialog. The Finally block disposes the form whether
    ''' ShowDialog returns or throws, and any exception is shown in a message box.
    ''' </summary>
    <CommandMethod("qUCC")>
    Sub ce_z_TestFrm4_UC()

        Dim SampleModeless As New z_TestFrm4_UC        'Create the dialog
        Try
            If SampleModeless.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            End If
        Catch e As System.Exception
            MsgBox(e.ToString)
        Finally
            SampleModeless.Dispose()
            SampleModeless = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Adds an MText reading "Hello World!!" to model space at its default location, all inside one
    ''' transaction on the working database.
    ''' </summary>
    <CommandMethod("ASDK", "CET_HELLOTEXT", CommandFlags.Modal)>
    Public Sub HelloTextCommand()

        ' Get the current database
        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        ' Start a transaction
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Try
                ' create new mtext entity 
                Dim acPMText As New MText()

                ' assign text
                acPMText.Contents = "Hello World!!"

                ' open Block Table for Read
                Dim acBlkTbl As BlockTable

                ' Read access is enough because the block table is only used to look up the model
                ' space record id.
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                ' open Model Space Block for Write
                Dim acBlkTblRec As BlockTableRecord

                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                                OpenMode.ForWrite)
                ' add the new object to Model Space and the transaction
                acBlkTblRec.AppendEntity(acPMText)
                ' Registering the new MText after AppendEntity ties it to the transaction, so
                ' Commit keeps it and disposal without Commit discards it.
                acTrans.AddNewlyCreatedDBObject(acPMText, True)

                ' commit the transaction
                acTrans.Commit()
            Catch
                ' A failure before Commit leaves the transaction uncommitted, so disposing it in
                ' the Using block adds nothing to the drawing.
                MsgBox("Error in Hello World")
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Shows frmSelectProfileView through AutoCAD's ShowModalDialog, which parents the form to the
    ''' AutoCAD window, then disposes it.
    ''' </summary>
    <CommandMethod("CET_selectPV")>
    Public Sub CE_Test_selectPV()
        Dim myfrm = New frmSelectProfileView
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(myfrm)
        myfrm.Dispose()
    End Sub

    ''' <summary>
    ''' Adds a point at X 500, Y 600 through cePoint.Add_by_X_Y, passing the remaining arguments as
    ''' given.
    ''' </summary>
    <CommandMethod("CET_Test_Create_AeccPoint")>
    Public Sub CET_Create_AeccPoint2()
        cePoint.Add_by_X_Y(500, 600, "ABC", "abc", 0.0, "my description")
    End Sub

    ''' <summary>
    ''' Finds or creates the COM point named "cepoint1", places it at (100, 200), and points the
    ''' first point group's query at its number.
    ''' </summary>
    <CommandMethod("CET_Create_AeccPoint3")>
    Public Sub CET_Create_AeccPoint3()
        Dim aecc_doc As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument

        Dim pointgroups_col As Autodesk.AECC.Interop.Land.AeccPointGroups = aecc_doc.PointGroups
        ' At least one point group is required. COM collections are one-based here, so Item(1) is
        ' the first group.
        If pointgroups_col.Count = 0 Then Exit Sub
        Dim pointgroup As Autodesk.AECC.Interop.Land.AeccPointGroup = pointgroups_col.Item(1)
        ' matrix(2) holds three elements, indices 0 to 2. Index 2 stays 0, so the point is placed
        ' at (100, 200, 0).
        Dim matrix(2) As Double
        matrix(0) = 100
        matrix(1) = 200
        Dim myaeccpoint As Autodesk.AECC.Interop.Land.AeccPoint
        Dim pts As Autodesk.AECC.Interop.Land.AeccPoints = aecc_doc.Points
        Try
            ' Lookup by name throws when no such point exists, and the catch treats that as the
            ' signal to create it.
            myaeccpoint = pts.Item("cepoint1")
        Catch ex As System.Exception
            myaeccpoint = pts.Add(matrix)
            myaeccpoint.Name = "cepoint1"
            myaeccpoint.LabelStyle = aecc_doc.PointLabelStyles("")
        End Try
        ' Easting and Northing are set on every run, so an existing "cepoint1" is moved back to
        ' (100, 200).
        myaeccpoint.Easting = 100
        myaeccpoint.Northing = 200
        ' Assigning IncludeNumbers replaces the group's include filter with this one point number.
        pointgroup.QueryBuilder.IncludeNumbers = myaeccpoint.Number
        aecc_doc = Nothing
        pointgroups_col = Nothing
    End Sub

    ''' <summary>
    ''' Uses the same lookup-or-create pattern for the point label style "ABC": the indexer throws
    ''' when the style is missing, and Add creates it.
    ''' </summary>
    <CommandMethod("CET_Create_PointLabelStyle")>
    Public Sub CET_Create_PointLabelStyle()
        Dim aecc_doc As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        Dim mylabelstyle As Autodesk.AECC.Interop.Land.AeccLabelStyle
        Try
            mylabelstyle = aecc_doc.PointLabelStyles("ABC")
        Catch ex As System.Exception
            mylabelstyle = aecc_doc.PointLabelStyles.Add("ABC")
        End Try
    End Sub
    ''' <summary>
    ''' Shows the RXClass name of one picked entity in a message box. AllowNone lets the user press
    ''' Enter, which returns a non-OK status and skips the lookup.
    ''' </summary>
    <CommandMethod("CET_Select_AeccPoint")>
    Public Sub CET_Select_AeccPoint()
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Dim PEO As New PromptEntityOptions(vbCrLf & "Select a aeccpoint: ")
        PEO.AllowNone = True
        PEO.SetRejectMessage(vbCrLf & "Only Profile can be selected.")
        Dim per As PromptEntityResult = ed.GetEntity(PEO)

        If per.Status = PromptStatus.OK Then
            Dim objectId As ObjectId = per.ObjectId
            Using acadtran = db.TransactionManager.StartTransaction
                Try
                    Dim myent As Entity = acadtran.GetObject(objectId, OpenMode.ForRead, False)
                    Util.MessageBoxInfo(myent.GetRXClass.Name)
                    acadtran.Commit()
                Catch ex As System.Exception
                    ' Any failure while opening or reporting aborts the transaction, and the
                    ' command ends silently.
                    acadtran.Abort()
                End Try
            End Using
        End If
    End Sub

    ''' <summary>
    ''' All prompting and result handling happen in cePipe.Pick_From_Profile.
    ''' </summary>
    <CommandMethod("CET_Pick_Pipe_From_Profile")>
    Public Sub CET_Pick_Pipe_From_Profile()
        Dim pipe1 As New cePipe
        pipe1.Pick_From_Profile()
    End Sub

    ''' <summary>
    ''' All prompting and result handling happen in ceStructure.Pick_From_Profile.
    ''' </summary>
    <CommandMethod("CET_Pick_Structure_From_Profile")>
    Public Sub CET_Pick_Structure_From_Profile()
        Dim strucu1 As New ceStructure
        strucu1.Pick_From_Profile()
    End Sub

    <CommandMethod("CET_PICK_PIPE")>
    Public Shared Sub CET_Pick_Pipe()
        Dim docEdit As Editor = acApp.DocumentManager.MdiActiveDocument.Editor
        Dim opts1 As New PromptEntityOptions(vbLf & "Select a pipe: ")
        ' GetEntityHelper.GetEntity receives the class name "AeccDbPipe" as its filter. The
        ' thank-you message appears only on an OK status.
        Dim res1 As PromptEntityResult = GetEntityHelper.GetEntity(opts1, docEdit, "AeccDbPipe")
        If (res1.Status = PromptStatus.OK) Then docEdit.WriteMessage(vbLf & "Thank you ;)")
    End Sub

    <CommandMethod("CET_PICK_PIPE_PROFILE")>
    Public Shared Sub CET_Pick_Pipe_Profile()
        Dim docEdit As Editor = acApp.DocumentManager.MdiActiveDocument.Editor
        Dim opts1 As New PromptEntityOptions(vbLf & "Select a pipe: ")
        ' Same as CET_PICK_PIPE, but the filter is "AeccDbGraphProfileNetworkPart", the network
        ' part as drawn in a profile view.
        Dim res1 As PromptEntityResult = GetEntityHelper.GetEntity(opts1, docEdit, "AeccDbGraphProfileNetworkPart")
        If (res1.Status = PromptStatus.OK) Then docEdit.WriteMessage(vbLf & "Thank you ;)")
    End Sub

    <CommandMethod("CET_Stake")>
    Public Shared Sub CET_Stake()
        ' Prompts until a Line is picked or the prompt is cancelled, which yields ObjectId.Null.
        Dim id = CivilEssentialsEntryPoint.SelectObject(vbCrLf & "Select FeatureLine:", GetType(Line))

    End Sub
    ''' <summary>
    ''' Prompts repeatedly and opens each pick read-only in one transaction shared by all attempts.
    ''' It returns the id when the object's runtime type matches objectClass, and returns
    ''' ObjectId.Null on any non-OK status. Returning from inside the Using block disposes the
    ''' transaction.
    ''' </summary>
    Public Shared Function SelectObject(prompt As String, objectClass As Type) As ObjectId
        Dim ed As Editor
        ed = acApp.DocumentManager.MdiActiveDocument.Editor
        Using tr As Transaction = ed.Document.Database.TransactionManager.StartTransaction()
            Dim per As PromptEntityResult

            Do
                per = ed.GetEntity(prompt)
                If per.Status <> PromptStatus.OK Then
                    Return ObjectId.Null
                End If
                Dim obj As DBObject = tr.GetObject(per.ObjectId, OpenMode.ForRead)
                ' IsAssignableFrom also accepts subclasses. With objectClass Line, picking a Line
                ' returns its id, while picking a Circle prints the message and prompts again.
                If objectClass.IsAssignableFrom(obj.GetType()) Then
                    Return per.ObjectId
                Else
                    ' The DXF name comes from the RX class of the requested type, so a Line
                    ' request reports LINE.
                    ed.WriteMessage(vbCrLf & "Invalid selection, {0} entity expected.", RXObject.GetClass(objectClass).DxfName)
                End If

            Loop While 1 > 0

        End Using
    End Function


    <CommandMethod("CET_Pick_ProfileView")>
    Public Sub CET_Pick_ProfileView()
        Dim pvi As New ceProfileView

        ' Pick_From_Drawing returns True only after a successful pick, and only then are xDgn and
        ' yDgn read.
        If pvi.Pick_From_Drawing() Then
            Dim x = pvi.xDgn
            Dim y = pvi.yDgn

        End If
    End Sub

    ''' <summary>
    ''' Prints the RXClass name of a picked entity to the command line. Exceptions are swallowed,
    ''' and the transaction is then disposed without Commit.
    ''' </summary>
    <CommandMethod("CET_Get_RXClass")>
    Public Sub CET_Get_RXClass()

        Dim docEd As Editor = acApp.DocumentManager.MdiActiveDocument.Editor
        Dim opts1 As New PromptEntityOptions(vbLf & "Please pick a object to get RXClass: ")
        Dim res1 As PromptEntityResult = docEd.GetEntity(opts1)
        If (res1.Status = PromptStatus.OK) Then
            Dim objId As ObjectId = res1.ObjectId
            Dim curDb As Database = HostApplicationServices.WorkingDatabase
            Using curTran = curDb.TransactionManager.StartTransaction
                Try
                    Dim myent As Entity = curTran.GetObject(objId, OpenMode.ForRead, False)
                    CivilEssentials.Util.Print_To_Command_Line(vbCrLf & "RXClass is " & myent.GetRXClass.Name)
                    curTran.Commit()
                Catch ex As System.Exception

                End Try
            End Using
        End If

    End Sub

    <CommandMethod("CET_Add_Test_Event1")>
    Public Sub CET_Add_Test_Event()
        Dim db As Database = HostApplicationServices.WorkingDatabase

        ' Each run adds another subscription, so after two runs every modification is logged
        ' twice.
        AddHandler db.ObjectModified, AddressOf Test_callback_ObjectModified
    End Sub

    ''' <summary>
    ''' Skips linetype, regapp, text style, block and dimstyle table records, then logs the modified
    ''' object. It maps the object to its Civil 3D COM object and logs again when it is a
    ''' profile-view network part.
    ''' </summary>
    Private Sub Test_callback_ObjectModified(sender As Object, e As ObjectEventArgs)
        If TypeOf (e.DBObject) Is LinetypeTableRecord _
            Or TypeOf (e.DBObject) Is RegAppTableRecord _
            Or TypeOf (e.DBObject) Is TextStyleTableRecord _
            Or TypeOf (e.DBObject) Is BlockTableRecord _
            Or TypeOf (e.DBObject) Is DimStyleTableRecord Then
            Exit Sub
        End If
        DebugProc.ddebug(1, String.Format("ObjectModified - {0} {1}", e.DBObject.ToString(), e.DBObject.Id.ToString))
        ' Objects whose .NET wrapper type is not public are skipped before any COM lookup.
        If e.DBObject.[GetType]().IsNotPublic Then
            DebugProc.ddebug(1, String.Format("ObjectModified - IsNotPublic. "))
            Exit Sub
        End If

        Dim objID As ObjectId = e.DBObject.Id
        Dim aecc_entity
        Try
            ' OldIdPtr supplies the native pointer value that ObjectIdToObject expects. On failure
            ' the error is logged and aecc_entity stays Nothing, so the TypeOf test below is
            ' False.
            aecc_entity = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(objID.OldIdPtr.ToInt64)
        Catch ex As System.Exception
            DebugProc.ddebug(1, "ObjectModified - error", ex)
        End Try
        If TypeOf aecc_entity Is Autodesk.AECC.Interop.Pipe.AeccGraphProfileNetworkPart Then
            DebugProc.ddebug(1, String.Format("ObjectModified - this is AeccGraphProfileNetworkPart"))
            Dim mypipe As Autodesk.AECC.Interop.Pipe.AeccGraphProfileNetworkPart = aecc_entity

        End If
    End Sub

    ''' <summary>
    ''' Expects two entity names from LISP, the parcel and then the line, and returns
    ''' ParcelSegmentOptimizer.OptimizeParcel's result with the flag True. Any exception returns
    ''' nil.
    ''' </summary>
    <LispFunctionAttribute("ce_ParcelSegmentOptimizer")>
    Public Shared Function CET_ParcelSegmentOptimizer(args As ResultBuffer) As ResultBuffer
        Try
            Dim argsList As List(Of TypedValue) = args.AsArray().ToList()
            ' An RTENAME argument arrives as an ObjectId. Any other argument type fails the
            ' conversion and ends in the nil result.
            Dim parcelEnt As ObjectId = argsList(0).Value
            Dim lineEnt As ObjectId = argsList(1).Value
            Return ParcelSegmentOptimizer.OptimizeParcel(parcelEnt, lineEnt, True)

        Catch ex As System.Exception
            Return New ResultBuffer(New TypedValue(RTNIL))
        End Try
    End Function

    ''' <summary>
    ''' Returns the Seldador Xref Layer name as a string buffer to AutoCAD LISP.
    ''' </summary>
    ''' <param name="args">Sends the Xref Layer name as a resultBuffer to the method.</param>
    <LispFunctionAttribute("NET_SeldadorXrefLayer")>
    Public Shared Function CET_SeldadorXrefLayer(args As ResultBuffer) As ResultBuffer
        ' Returns the layer name computed by CompareXREFLayers as a single LISP string, or "error"
        ' with the message printed when anything throws.
        Try
            Dim argsList As List(Of TypedValue) = args.AsArray().ToList()
            'Get data from Lisp 
            Dim layerName As String = argsList(0).Value
            'Process Xref's Layer name
            Dim xrefLayerName As String = XREFLayer.CompareXREFLayers(layerName)
            'Return Result
            Return New ResultBuffer(New TypedValue(RTSTR, xrefLayerName))
        Catch ex As System.Exception
            acApp.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & ex.Message)
            Return New ResultBuffer(New TypedValue(RTSTR, "error"))

        End Try
    End Function

    ''' <summary>
    ''' Changes the VP Layer Color of the Xref in AutoCAD 
    ''' </summary>
    <LispFunctionAttribute("NET_SeldadorXrefVPLayerColor")>
    Public Shared Function CET_SeldadorXrefVPLayerColor(args As ResultBuffer) As ResultBuffer
        Try
            Dim doc = acApp.DocumentManager.MdiActiveDocument
            ' When IsInLayoutPaper reports a paper layout, LISP receives this message text and no
            ' colors are changed.
            If DocumentExtensions.IsInLayoutPaper(doc) Then
                Return New ResultBuffer(New TypedValue(RTSTR, "Must be in model space!"))
            End If
            'Process changing the VP Color
            Dim _vpCNH = XREFLayer.ChangeXREFVPLayerColor()
            'Return
            Return New ResultBuffer(New TypedValue(RTSTR, _vpCNH))
        Catch ex As System.Exception
            ' On failure the message is printed to the command line and LISP receives the string
            ' "error" instead of the color-change result.
            acApp.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & ex.Message)
            Return New ResultBuffer(New TypedValue(RTSTR, "error"))

        End Try
    End Function

End Class

' End of Class CivilEssentialsEntryPoint

' End of CivilEssentials
