Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Civil = Autodesk.Civil.ApplicationServices
Imports Civil2 = Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput

Partial Public Class CivilEssentialsEntryPoint


#Region "Import .IniFile (39  ) with Lisp----------------------------------------------------------"


    'IniFile
    'CE_GetIni
    <LispFunction("CE_GetIni")>
    Public Shared Function DOS_GetIni(ByVal args As ResultBuffer) As String

        ' Accepts three or four arguments: section, key, file and an optional default.
        If args IsNot Nothing AndAlso args.AsArray.Length > 4 Then
            Util.Print_To_Command_Line("; error: too many arguments")
            Return Nothing

        ElseIf args Is Nothing OrElse args.AsArray.Length < 3 Then
            Util.Print_To_Command_Line("; error: too few arguments")
            Return Nothing
        End If

        Dim section As String = args.AsArray(0).Value
        Dim key As String = args.AsArray(1).Value
        ' The file path is the third argument here but the fourth in CE_SetIni, where the value
        ' comes before the file.
        Dim sFile As String = args.AsArray(2).Value

        Dim default_value As String = ""
        ' Without a fourth argument the fallback is an empty string.
        If args.AsArray.Length = 4 Then
            default_value = args.AsArray(3).Value
        End If

        Dim reader As New Org.Mentalis.Files.IniReader(sFile)
        Dim valuestr As Object = reader.ReadString(section, key)

        If valuestr = Nothing And args.AsArray.Length Then
            valuestr = default_value

        End If
        Return valuestr

    End Function

    'CE_SetIni
    <LispFunction("CE_SetIni")>
    Public Shared Function DOS_SetIni(ByVal args As ResultBuffer) As Object


        ' Exactly four arguments are required: section, key, value, file.
        If args IsNot Nothing AndAlso args.AsArray.Length > 4 Then
            Util.Print_To_Command_Line("; error: too many arguments")
            Return Nothing

        ElseIf args Is Nothing OrElse args.AsArray.Length < 4 Then
            Util.Print_To_Command_Line("; error: too few arguments")
            Return Nothing
        End If

        Dim section As String = args.AsArray(0).Value
        Dim key As String = args.AsArray(1).Value
        Dim value As String = args.AsArray(2).Value
        Dim sFile As String = args.AsArray(3).Value

        Dim rb_result As Object = DosLib.Dos_SetIni(section, key, value, sFile)
        ' The DosLib result goes back to Lisp unchanged. Nothing becomes nil.
        If rb_result Is Nothing Then
            Return Nothing
        Else
            Return rb_result
        End If


    End Function

#End Region


#Region "Pipes"


    'Command Name must have different syntax to avoid confusion between the two DLL files
    <Autodesk.AutoCAD.Runtime.LispFunction("NET_SeldadorGetPipeStructureProperties")> _
    Public Shared Function CET_GetPipeStructureProperties(ByVal args As ResultBuffer) As ResultBuffer

        Try
            Dim argl As List(Of TypedValue) = args.AsArray.ToList
            ' The first argument must be an entity name. Extra arguments are ignored.
            Dim civ2Str As ObjectId = argl(0).Value 'the Id of the Civil3D pipe or structure

            'get an instance of the current drawing document in the Editor
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            ' The transaction is opened before the lock and disposed after it. GetObject below
            ' runs inside this transaction. Nothing is written, so leaving through Return without
            ' Commit only ends a read.
            Using trans As Transaction = db.TransactionManager.StartTransaction
                Using docLock As DocumentLock = doc.LockDocument
                    'Figure out if a Civ2 structure or pipe
                    If civ2Str.ObjectClass.DxfName.ToUpper = "AECC_STRUCTURE" Then 'It is a Civil3D structure
                        Dim civStructure As Civil2.Structure = TryCast(civ2Str.GetObject(OpenMode.ForRead), Civil2.Structure)
                        Return civStructure.GetProperties
                    Else 'it is a Civil3D pipe
                        Dim civPipe As Civil2.Pipe = TryCast(civ2Str.GetObject(OpenMode.ForRead), Civil2.Pipe)
                        Return civPipe.GetProperties
                    End If
                End Using
            End Using
        Catch ex As System.Exception
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & ex.Message)
        End Try
        ' Lisp gets nil from every path that did not return properties, including any exception
        ' caught above after its message is printed.
        Dim nilResult As New ResultBuffer(New TypedValue(RTNIL))

        Return nilResult
    End Function


    <Autodesk.AutoCAD.Runtime.LispFunction("CE_UpdatePipeInfo")> _
    Public Shared Function CE_UpdatePipeInfo(ByVal args As ResultBuffer) As Integer
        'This function is used to update the pipe and structure info after a pipe has been moved. This main use for this function
        'is to keep the pipe edit boxes up to date with the pipe geometry when clicked from the dialog box.
        ' If the arguments are null, then exit
        If args Is Nothing Then Return 0
        ' Only a Nothing buffer or a Nothing first value is guarded. An empty buffer fails on this
        ' index.
        Dim vArg As Autodesk.AutoCAD.DatabaseServices.TypedValue = args.AsArray(0)

        Dim vPipe As Object
        'Get the object ID of the pipe to modify..
        ' If the value of the typed value is nothing then exit
        If vArg.Value Is Nothing Then Return 0
        Dim pipeID As Autodesk.AutoCAD.DatabaseServices.ObjectId = vArg.Value
        'Get the PipeNetwork object from the ID.....
        Dim PipeNetworkHandle As Long
        ' OldIdPtr is the old-style object id that the COM document's ObjectIdToObject expects, so
        ' this is how a .NET ObjectId from Lisp becomes a COM AeccPipe. Every COM-based function
        ' below uses the same conversion.
        PipeNetworkHandle = pipeID.OldIdPtr
        vPipe = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(PipeNetworkHandle)
        'Check that the object is a Pipe type
        'Modify the Start and Endpoints of the pipe
        If Not TypeOf vPipe Is Autodesk.AECC.Interop.Pipe.AeccPipe Then
            Return 0
        End If

        Dim tPipe As Autodesk.AECC.Interop.Pipe.AeccPipe
        tPipe = vPipe

        Dim slocation As Autodesk.AutoCAD.Geometry.Point3d
        ' Expects three arguments: the pipe entity name, the string "STARTPOINT" or "ENDPOINT"
        ' (case ignored), and a 3D point. The argument count is never checked, so a shorter list
        ' fails when indexed here.
        vArg = args.AsArray(2)
        slocation = vArg.Value

        'Check that the object ID is not nothing.....
        If tPipe Is Nothing Then Return 0

        'Figure out if the operation is for updating start or endpoint.....
        If args.AsArray(1).Value.ToString.ToUpper = "STARTPOINT" Then
            tPipe.StartPoint.X = slocation.X
            tPipe.StartPoint.Y = slocation.Y
            tPipe.StartPoint.Z = slocation.Z
        ElseIf args.AsArray(1).Value.ToString.ToUpper = "ENDPOINT" Then
            tPipe.EndPoint.X = slocation.X
            tPipe.EndPoint.Y = slocation.Y
            tPipe.EndPoint.Z = slocation.Z
        End If
        ' Returns 1 whenever the pipe was found, even if the second argument matched neither
        ' keyword and no point was changed.
        Return 1
    End Function

    <Autodesk.AutoCAD.Runtime.LispFunction("CE_ResizeBySwapPart")> _
    Public Shared Function CE_ResizeBySwapPart(ByVal args As ResultBuffer) As Integer

        ' This function is to resize a pipe based on the pipe diameter. It is programmed to swap to 
        ' the closest available part that has an inner diameter close to the needed value.

        ' Check that the arguments were successfully passed.
        If args Is Nothing Then Return 0
        ' Only works when the there are two elements passed
        If UBound(args.AsArray, 1) <> 1 Then Return 0
        ' Declare a typed value to store the pipe ID
        Dim vArg As Autodesk.AutoCAD.DatabaseServices.TypedValue = args.AsArray(0)
        ' Declare the variable for storing the pipe object
        Dim vPipe As Object
        'Get the object ID of the pipe to modify..
        ' If the value of the typed value is nothing then exit
        If vArg.Value Is Nothing Then Return 0
        Dim pipeID As Autodesk.AutoCAD.DatabaseServices.ObjectId = vArg.Value
        'Get the PipeNetwork object from the ID.....
        Dim PipeNetworkHandle As Long
        PipeNetworkHandle = pipeID.OldIdPtr
        vPipe = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(PipeNetworkHandle)
        'Check that the object is a Pipe type
        If Not TypeOf vPipe Is Autodesk.AECC.Interop.Pipe.AeccPipe Then
            Return 0
        End If
        'Define the pipe COM member
        Dim tPipe As Autodesk.AECC.Interop.Pipe.AeccPipe = vPipe
        ' Get the pipe diameter
        vArg = args.AsArray(1)
        ' The diameter must arrive as a real. A value that cannot convert to Double raises here.
        If vArg.Value Is Nothing Then Return 0
        Dim pipeDiameter As Double = vArg.Value
        ' Resize the pipe
        tPipe.ResizeByInnerDiaOrWidthViaSwapPart(pipeDiameter, True, 0)
        Return 1
    End Function

    <Autodesk.AutoCAD.Runtime.LispFunction("CE_MatchPipeSize")> _
    Public Shared Function CE_MatchPipeSize(ByVal args As ResultBuffer) As ResultBuffer
        ' This code matches the pipe description to the diameter as long as it can find the pipe 
        ' in the current part family. 
        ' Call the the match function
        Dim matchedPart As String = PartMatch.PipeRunCommand
        ' Declare the resultbuffer to store the answer.....
        Dim sPartDescription As ResultBuffer = New ResultBuffer
        ' add the pipe geometry information
        sPartDescription.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(RTSTR, matchedPart))
        ' Return the result back to the collection in the Lisp environment
        Return sPartDescription
    End Function

    <Autodesk.AutoCAD.Runtime.LispFunction("CE_MatchPipeStyle")> _
    Public Shared Function CE_MatchPipeStyle(ByVal args As ResultBuffer) As Integer
        ' This lisp modifies the style of a pipe to match a second pipe. 
        'Check that the arguments were successfuly passed.
        If args Is Nothing Then Return 0
        ' Declare a typed value to store the pipe ID
        Dim vArg As Autodesk.AutoCAD.DatabaseServices.TypedValue = args.AsArray(0)
        ' Declare the variable for storing the pipe object
        Dim vPipe As Object
        'Get the object ID of the pipe to modify..
        ' If the value of the typed value is nothing then exit
        If vArg.Value Is Nothing Then Return 0
        Dim pipeID As Autodesk.AutoCAD.DatabaseServices.ObjectId = vArg.Value
        'Get the PipeNetwork object from the ID.....
        Dim PipeNetworkHandle As Long
        PipeNetworkHandle = pipeID.OldIdPtr
        vPipe = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(PipeNetworkHandle)
        'Check that the object is a Pipe type
        If Not TypeOf vPipe Is Autodesk.AECC.Interop.Pipe.AeccPipe Then
            Return 0
        End If
        'Define the pipe COM member
        Dim tPipe As Autodesk.AECC.Interop.Pipe.AeccPipe
        tPipe = vPipe
        ' Second object section
        vArg = args.AsArray(1)
        If vArg.Value Is Nothing Then Return 0
        Dim pipeID2 As Autodesk.AutoCAD.DatabaseServices.ObjectId = vArg.Value
        Dim vPipe2 As Object
        'Get the PipeNetwork object from the ID.....
        Dim PipeNetworkHandle2 As Long
        PipeNetworkHandle2 = pipeID2.OldIdPtr
        vPipe2 = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(PipeNetworkHandle2)
        'Check that the object is a Pipe type
        If Not TypeOf vPipe2 Is Autodesk.AECC.Interop.Pipe.AeccPipe Then
            Return 0
        End If
        'Define the pipe COM member
        Dim tPipe2 As Autodesk.AECC.Interop.Pipe.AeccPipe
        tPipe2 = vPipe2
        ' Change the style of the pipe
        tPipe2.Style = tPipe.Style
        Return 1
    End Function

    <Autodesk.AutoCAD.Runtime.LispFunction("CE_PipeAlignment")> _
    Public Shared Function CE_PipeAlignment(ByVal args As ResultBuffer) As ResultBuffer

        'This simple function is for setting the alignment of an alignment-based pipe.

        'Check that the arguments were successfuly passed.
        If args Is Nothing Then Return Nothing
        ' Only works when the there are two elements passed
        If UBound(args.AsArray, 1) <> 1 Then Return Nothing

        'Get the pipe.
        Dim vArg = args.AsArray(0)
        If vArg.Value Is Nothing Then Return Nothing
        'Get the object ID of the pipe to modify, given the value of the typed value.
        Dim pipeID As Autodesk.AutoCAD.DatabaseServices.ObjectId = vArg.Value
        ' Declare the variable for storing the pipe object
        Dim vPipe As Object
        'Get the PipeNetwork object from the ID.....
        Dim PipeNetworkHandle As Long
        PipeNetworkHandle = pipeID.OldIdPtr
        vPipe = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(PipeNetworkHandle)
        'Check that the object is a Pipe type
        If Not TypeOf vPipe Is Autodesk.AECC.Interop.Pipe.AeccPipe Then
            Return Nothing
        End If
        'Define the pipe COM member
        Dim tPipe As Autodesk.AECC.Interop.Pipe.AeccPipe = vPipe
        'Check that the object ID is not nothing.....
        If tPipe Is Nothing Then Return Nothing

        'Get the alignment.
        vArg = args.AsArray(1)
        'Check the validity of the value of the typed value. If the value of the typed value is nothing then exit
        If vArg.Value Is Nothing Then Return Nothing
        'Get the object ID of the alignment, given the value of the typed value.
        Dim alignmentID As Autodesk.AutoCAD.DatabaseServices.ObjectId = vArg.Value
        ' Declare the variable for storing the alignment object
        Dim vAlignment As Object
        'Get the Alignment object from the ID.....
        Dim alignmentHandle As Long
        alignmentHandle = alignmentID.OldIdPtr
        vAlignment = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(alignmentHandle)
        'Check that the object is an Alignment type
        'Modify the Alignment
        If Not TypeOf vAlignment Is Autodesk.AECC.Interop.Land.AeccAlignment Then
            Return Nothing
        End If
        Dim tAlignment As Autodesk.AECC.Interop.Land.AeccAlignment
        tAlignment = vAlignment
        ' This returns nil on success and on every failure, so Lisp cannot tell whether the
        ' alignment was set. The same holds for CE_PipeSurface and both structure functions.
        tPipe.Alignment = tAlignment
        Return Nothing
    End Function

    <Autodesk.AutoCAD.Runtime.LispFunction("CE_PipeSurface")> _
    Public Shared Function CE_PipeSurface(ByVal args As ResultBuffer) As ResultBuffer

        'This simple function is for setting the surface of the pipe.

        'Check that the arguments were successfuly passed.
        If args Is Nothing Then Return Nothing
        ' Only works when the there are two elements passed
        If UBound(args.AsArray, 1) <> 1 Then Return Nothing

        ' First argument
        Dim vArg = args.AsArray(0)
        'Check the validity of the value of the typed value. If the value of the typed value is nothing then exit
        If vArg.Value Is Nothing Then Return Nothing
        'Get the object ID of the pipe to modify, given the value of the typed value.
        Dim pipeID As Autodesk.AutoCAD.DatabaseServices.ObjectId = vArg.Value
        ' Declare the variable for storing the pipe object
        Dim vPipe As Object
        'Get the PipeNetwork object from the ID.....
        Dim PipeNetworkHandle As Long
        PipeNetworkHandle = pipeID.OldIdPtr
        vPipe = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(PipeNetworkHandle)
        'Check that the object is a Pipe type
        If Not TypeOf vPipe Is Autodesk.AECC.Interop.Pipe.AeccPipe Then
            Return Nothing
        End If

        Dim tPipe As Autodesk.AECC.Interop.Pipe.AeccPipe = vPipe
        'Check that the object ID is not nothing.....
        If tPipe Is Nothing Then Return Nothing

        'Get the surface.
        vArg = args.AsArray(1)
        'Check the validity of the value of the typed value. If the value of the typed value is nothing then exit
        If vArg.Value Is Nothing Then Return Nothing
        'Get the object ID of the surface, given the value of the typed value.
        Dim surfaceID As Autodesk.AutoCAD.DatabaseServices.ObjectId = vArg.Value
        ' Declare the variable for storing the surface object
        Dim vSurface As Object
        'Get the surface object from the ID.....
        Dim surfaceNetworkHandle As Long
        surfaceNetworkHandle = surfaceID.OldIdPtr
        vSurface = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(surfaceNetworkHandle)
        'Check that the object is a Surface type
        'Modify the Surface of the pipe
        If Not TypeOf vSurface Is Autodesk.AECC.Interop.Land.AeccSurface Then Return Nothing
        Dim tSurface As Autodesk.AECC.Interop.Land.AeccSurface = vSurface
        tPipe.Surface = tSurface
        Return Nothing
    End Function

    <Autodesk.AutoCAD.Runtime.LispFunction("CE_StructureAlignment")> _
    Public Shared Function CE_StructureAlignment(ByVal args As ResultBuffer) As ResultBuffer

        ' This simple function is for setting the alignment of an alignment-based structure.

        'Check that the arguments were successfuly passed.
        If args Is Nothing Then Return Nothing
        ' Only works when the there are two elements passed
        If UBound(args.AsArray, 1) <> 1 Then Return Nothing

        ' First argument
        Dim vArg = args.AsArray(0)
        'Check the validity of the value of the typed value. If the value of the typed value is nothing then exit
        If vArg.Value Is Nothing Then Return Nothing
        'Get the object ID of the structure to modify, given the value of the typed value.
        Dim structureID As Autodesk.AutoCAD.DatabaseServices.ObjectId = vArg.Value
        ' Declare the variable for storing the structure object
        Dim vStructure As Object
        'Get the structure object from the ID.....
        Dim structureHandle As Long
        structureHandle = structureID.OldIdPtr
        vStructure = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(structureHandle)
        'Check that the object is a Structure type.
        If Not TypeOf vStructure Is Autodesk.AECC.Interop.Pipe.AeccStructure Then
            Return Nothing
        End If
        'Define the COM member for a Structure
        Dim tStructure As Autodesk.AECC.Interop.Pipe.AeccStructure = vStructure
        'Check that the object ID is not nothing.....
        If tStructure Is Nothing Then Return Nothing

        'Get the alignment.
        vArg = args.AsArray(1)
        'Check the validity of the value of the typed value. If the value of the typed value is nothing then exit
        If vArg.Value Is Nothing Then Return Nothing
        'Get the object ID of the alignment, given the value of the typed value.
        Dim alignmentID As Autodesk.AutoCAD.DatabaseServices.ObjectId = vArg.Value
        ' Declare the variable for storing the alignment object
        Dim vAlignment As Object
        'Get the Alignment object from the ID.....
        Dim alignmentHandle As Long
        alignmentHandle = alignmentID.OldIdPtr
        vAlignment = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(alignmentHandle)
        'Check that the object is an Alignment type
        'Modify the structure alignment
        If Not TypeOf vAlignment Is Autodesk.AECC.Interop.Land.AeccAlignment Then
            Return Nothing
        End If
        Dim tAlignment As Autodesk.AECC.Interop.Land.AeccAlignment
        tAlignment = vAlignment
        tStructure.Alignment = tAlignment
        Return Nothing
    End Function

    <Autodesk.AutoCAD.Runtime.LispFunction("CE_StructureSurface")> _
    Public Shared Function CE_StructureSurface(ByVal args As ResultBuffer) As ResultBuffer

        'This simple function is for setting the surface of a structure.

        'Check that the arguments were successfuly passed.
        If args Is Nothing Then Return Nothing
        ' Only works when the there are two elements passed
        If UBound(args.AsArray, 1) <> 1 Then Return Nothing

        ' First argument
        Dim vArg = args.AsArray(0)
        'Check the validity of the value of the typed value. If the value of the typed value is nothing then exit
        If vArg.Value Is Nothing Then Return Nothing
        'Get the object ID of the structure to modify, given the value of the typed value.
        Dim structureID As Autodesk.AutoCAD.DatabaseServices.ObjectId = vArg.Value
        ' Declare the variable for storing the structure object
        Dim vStructure As Object
        'Get the structure object from the ID.....
        Dim structureHandle As Long
        structureHandle = structureID.OldIdPtr
        vStructure = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(structureHandle)
        'Check that the object is a Structure type.
        If Not TypeOf vStructure Is Autodesk.AECC.Interop.Pipe.AeccStructure Then
            Return Nothing
        End If
        'Define the COM member for a Structure
        Dim tStructure As Autodesk.AECC.Interop.Pipe.AeccStructure = vStructure
        'Check that the object ID is not nothing.....
        If tStructure Is Nothing Then Return Nothing

        'Get the surface.
        vArg = args.AsArray(1)
        'Check the validity of the value of the typed value. If the value of the typed value is nothing then exit
        If vArg.Value Is Nothing Then Return Nothing
        'Get the object ID of the surface, given the value of the typed value.
        Dim surfaceID As Autodesk.AutoCAD.DatabaseServices.ObjectId = vArg.Value
        ' Declare the variable for storing the surface object
        Dim vSurface As Object
        'Get the Surface object from the ID.....
        Dim surfaceHandle As Long
        surfaceHandle = surfaceID.OldIdPtr
        vSurface = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(surfaceHandle)
        'Check that the object is a Surface type
        'Modify the structure surface
        If Not TypeOf vSurface Is Autodesk.AECC.Interop.Land.AeccSurface Then
            Return Nothing
        End If
        Dim tSurface As Autodesk.AECC.Interop.Land.AeccSurface
        tSurface = vSurface
        tStructure.Surface = tSurface
        Return Nothing
    End Function


#End Region

#Region "Set Pipe and Structure Layers"

    ''' <summary>
    ''' These layer functions are instance members, unlike the Shared pipe functions above. Each one
    ''' forwards the whole buffer to ObjectLayers.
    ''' </summary>
    <LispFunction("ce_GetPipeLayer")>
    Public Function Getpipe(myLispArgs As ResultBuffer) As String
        Return ObjectLayers._Getpipe(myLispArgs)
    End Function

    <LispFunction("ce_GetPipe-LabellingLayer")>
    Public Function GetPipeLabellingLayer(myLispArgs As ResultBuffer) As String
        Return ObjectLayers._GetPipeLabellingLayer(myLispArgs)
    End Function

    <LispFunction("ce_GetStructureLayer")> _
    Public Function GetStructureLayer(ByVal myLispArgs As ResultBuffer) As String
        Return ObjectLayers._GetStructureLayer(myLispArgs)
    End Function

    <LispFunction("ce_GetStructure-LabellingLayer")> _
    Public Function GetStructureLabellingLayer(ByVal myLispArgs As ResultBuffer) As String
        Return ObjectLayers._GetStructureLabellingLayer(myLispArgs)
    End Function

    <LispFunction("ce_SetPipeLayer")> _
    Public Function Setpipe(ByVal myLispArgs As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As String
        ObjectLayers._Setpipe(myLispArgs)
        ' "done" is returned whatever the setter did, so Lisp cannot detect a failed layer change
        ' from it.
        Return "done"
    End Function

    <LispFunction("ce_SetPipe-LabellingLayer")>
    Public Function SetpipeLabellingLayer(myLispArgs As ResultBuffer) As String
        ObjectLayers._SetpipeLabellingLayer(myLispArgs)
        Return "done"
    End Function

    <LispFunction("ce_SetStructureLayer")> _
    Public Function SetStructureLayer(ByVal myLispArgs As ResultBuffer) As String
        ObjectLayers._SetStructureLayer(myLispArgs)
        Return "done"
    End Function

    <LispFunction("ce_SetStructure-LabellingLayer")> _
    Public Function SetStructureLayerLabellingLayer(ByVal myLispArgs As ResultBuffer) As String
        ObjectLayers._SetStructureLayerLabellingLayer(myLispArgs)
        Return "done"
    End Function


    <LispFunction("NET_UpdatePipeDescription")> _
    Public Function NET_UpdatePipeDescription(ByVal args As ResultBuffer) As ResultBuffer

        ' No Nothing or count check is made. The first argument must be an entity name.
        Dim objecctId = args.AsArray(0).Value
        Dim cePipeOID As ObjectId = objecctId
        Dim fp As Object = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(cePipeOID.OldIdPtr) 'convert the ce pipeOid to an AeccPipe

        ' Anything that does not resolve to a pipe is skipped silently, and Lisp gets nil either
        ' way.
        If TypeOf (fp) Is Autodesk.AECC.Interop.Pipe.AeccPipe Then
            Dim ceP As Autodesk.AECC.Interop.Pipe.AeccPipe
            ceP = CType(fp, Autodesk.AECC.Interop.Pipe.AeccPipe)
            Dim pipeFamily = PipeFunctions.FigureOutPipPartFamily(ceP)
            ' The part family is worked out first because the description lookup is matched
            ' against that family.
            ceP.Description = PipeFunctions.GetPipeDescriptionToMatchPipeSize(ceP, pipeFamily)
        End If
        Return Nothing

    End Function

    <LispFunction("NET_CheckSumps")>
    Public Function NET_CheckSumps(ByVal args As ResultBuffer) As ResultBuffer
        Dim argum = args.AsArray(0)
        ' Takes the pipe's entity name, as the other pipe functions do, or its old id as a number.
        Dim cePipeOLDId As Long = If(TypeOf argum.Value Is ObjectId, CType(argum.Value, ObjectId).OldIdPtr.ToInt64, argum.Value)

        Dim res As Object = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(cePipeOLDId) 'convert the ce pipeOid to an AeccPipe
        ' There is no explicit Return, so the function yields Nothing and Lisp always receives
        ' nil.
        If TypeOf (res) Is Autodesk.AECC.Interop.Pipe.AeccPipe Then
            Dim ceP As Autodesk.AECC.Interop.Pipe.AeccPipe
            ceP = CType(res, Autodesk.AECC.Interop.Pipe.AeccPipe)
            PipeFunctions.CheckSumps(ceP)
        End If
    End Function

    <Autodesk.AutoCAD.Runtime.LispFunction("NET_SeldadorPipeNetworkUDP")> _
    Public Shared Function CET_PipeNetworkUDP(ByVal args As ResultBuffer) As ResultBuffer
        Dim result As ResultBuffer = Nothing
        ' Whatever string ModifyPipeNetworkUDP.RunCommand produces is handed back to Lisp as a
        ' single string value.
        result = New ResultBuffer(New TypedValue(Convert.ToInt32(RTSTR), ModifyPipeNetworkUDP.RunCommand))
        Return result
    End Function

#End Region

    <CommandMethodAttribute("ce_convertcivil3d")> _
    Public Sub ce_convertcivil3d()
        'Civil 3D CONVERSION:
        If IsRegisteredNo30Day("Civil3dConversion") = 2 Then
            Dim cNDialog As New frmConvert
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(cNDialog)
            ' ShowModalDialog blocks until the form closes. A modally shown WinForms form is
            ' hidden on close rather than disposed, so Dispose here releases it.
            cNDialog.Close()
            cNDialog.Dispose()
            cNDialog = Nothing
        Else
            Exit Sub
        End If
    End Sub

    <CommandMethodAttribute("ce_ACADConvert")> _
    Public Sub ce_ACADConvert()
        'AUTOCAD CONVERSION:
        If IsRegisteredNo30Day("Point Groups") = 2 Then
            Dim cNDialog As New frmACADConvert
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(cNDialog)
            cNDialog.Close()
            cNDialog.Dispose()
            cNDialog = Nothing
        Else
            Exit Sub
        End If
    End Sub

    <CommandMethodAttribute("lp_ACADConvert")> _
    Public Sub lp_ACADConvert()
        'AUTOCAD CONVERSION:
        If IsRegisteredNo30Day("LandPointTools") = 2 Then
            Dim cNDialog As New frmACADConvert
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(cNDialog)
            cNDialog.Close()
            cNDialog.Dispose()
            cNDialog = Nothing
        Else
            Exit Sub
        End If
    End Sub

    <CommandMethodAttribute("ce_lp_ACADConvert")> _
    Public Sub ce_lp_ACADConvert()
        'AUTOCAD CONVERSION:
        Dim cNDialog As New frmACADConvert
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(cNDialog)
        cNDialog.Close()
        cNDialog.Dispose()
        cNDialog = Nothing
    End Sub

    <LispFunction("net_ACADConvert")> _
    Public Sub ce_ACADConvert(ByVal args As ResultBuffer)
        'AUTOCAD CONVERSION:
        If IsRegisteredNo30Day("Point Groups") = 2 Then
            Dim cNDialog As New frmACADConvert
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(cNDialog)
            cNDialog.Close()
            cNDialog.Dispose()
            cNDialog = Nothing
        Else
            Exit Sub
        End If
    End Sub

#Region "Standard VBA code for 3D-Scale tool"

    <Autodesk.AutoCAD.Runtime.CommandMethod("ce_ChangeCutFillSurfaceStyle")> _
    Public Sub ce_ChangeCutFillSurfaceStyle()
        'VARIABLES SCALE TOOL:
        If IsRegisteredNo30Day("manyareas") = 2 Then
            Dim cNDialog As New frmChangeStyle
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(cNDialog)
            cNDialog.Close()
            cNDialog.Dispose()
            cNDialog = Nothing
        Else
            Exit Sub
        End If
    End Sub

#End Region

End Class
