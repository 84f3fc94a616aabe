' Exposes Civil 3D pipe-network operations, file and INI helpers and small dialogs to AutoLISP
' through LispFunction entry points, plus a few CommandMethod commands that open conversion and
' style forms. LISP entity names arrive as ObjectIds and are turned into COM objects by passing
' OldIdPtr to ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject before properties are set. Layer
' and file work is handed to ObjectLayers, PipeFunctions, DosLib and IniReader, and their results
' are passed back to LISP. Most DOS-style functions check the argument count first and print a ";
' error" line to the command line and return nil on a mismatch. Option Compare Text makes this
' file's string comparisons case-insensitive.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Partial Public Class CivilEssentialsEntryPoint

    ''' <summary>
    ''' Integer copies of the LispDataType codes, so TypeCode values read from a ResultBuffer can be
    ''' compared directly; RTLB and RTLE mark where a quoted LISP list starts and ends inside the
    ''' flat argument array.
    ''' </summary>
    Public Const RTSTR As Integer = LispDataType.Text
    Public Const RTLB As Integer = LispDataType.ListBegin
    Public Const RTLE As Integer = LispDataType.ListEnd

#Region "Structure"
    ''' <summary>
    ''' Sets a pipe-network structure's reference alignment from two LISP entity names, the
    ''' structure first and the alignment second; any mismatch returns nil with no message, and
    ''' success also returns nil.
    ''' </summary>
    <LispFunction("CE_StructureAlignment")>
    Public Shared Function CE_StructureAlignment(args As ResultBuffer) As ResultBuffer
        If args Is Nothing Then Return Nothing
        ' UBound of 1 means exactly two elements, so calls with one or three arguments return nil.
        If UBound(args.AsArray, 1) <> 1 Then Return Nothing

        Dim arg As TypedValue = args.AsArray(0)
        If arg.Value Is Nothing Then Return Nothing
        ' The COM document looks objects up by the old pointer form of the id, so the ObjectId is
        ' converted through OldIdPtr to a Long.
        Dim structureId As Long = CType(arg.Value, ObjectId).OldIdPtr.ToInt64
        Dim structureObj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(structureId)
        ' The type check rejects a swapped argument order, for example an alignment passed first,
        ' before any property is touched.
        If Not TypeOf structureObj Is Autodesk.AECC.Interop.Pipe.AeccStructure Then Return Nothing
        Dim aeccStructure As Autodesk.AECC.Interop.Pipe.AeccStructure = structureObj
        If aeccStructure Is Nothing Then Return Nothing

        arg = args.AsArray(1)
        If arg.Value Is Nothing Then Return Nothing
        Dim alignmentId As Long = CType(arg.Value, ObjectId).OldIdPtr.ToInt64
        Dim alignmentObj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(alignmentId)
        If Not TypeOf alignmentObj Is Autodesk.AECC.Interop.Land.AeccAlignment Then Return Nothing
        Dim aeccAlignment As Autodesk.AECC.Interop.Land.AeccAlignment = alignmentObj
        aeccStructure.Alignment = aeccAlignment

        Return Nothing 'return nothing for lisp

    End Function

    ''' <summary>
    ''' Same flow as CE_StructureAlignment, but the second entity must be a surface, and it becomes
    ''' the structure's reference surface.
    ''' </summary>
    <LispFunction("CE_StructureSurface")>
    Public Shared Function CE_StructureSurface(args As ResultBuffer) As ResultBuffer
        If args Is Nothing Then Return Nothing
        If UBound(args.AsArray, 1) <> 1 Then Return Nothing

        Dim arg As TypedValue = args.AsArray(0)
        If arg.Value Is Nothing Then Return Nothing
        Dim structureId As Long = CType(arg.Value, ObjectId).OldIdPtr.ToInt64
        Dim structureObj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(structureId)
        If Not TypeOf structureObj Is Autodesk.AECC.Interop.Pipe.AeccStructure Then Return Nothing
        Dim aeccStructure As Autodesk.AECC.Interop.Pipe.AeccStructure = structureObj
        If aeccStructure Is Nothing Then Return Nothing

        arg = args.AsArray(1)
        If arg.Value Is Nothing Then Return Nothing
        Dim surfaceId As Long = CType(arg.Value, ObjectId).OldIdPtr.ToInt64
        Dim surfaceObj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(surfaceId)
        If Not TypeOf surfaceObj Is Autodesk.AECC.Interop.Land.AeccSurface Then Return Nothing
        Dim aeccSurface As Autodesk.AECC.Interop.Land.AeccSurface = surfaceObj
        aeccStructure.Surface = aeccSurface

        Return Nothing 'return nothing for lisp

    End Function
#End Region

#Region "Pipe and Structure Layering"

    ''' <summary>
    ''' Layer getters and setters are thin instance wrappers; the layer lookup and the handling of
    ''' the LISP arguments all happen in ObjectLayers.
    ''' </summary>
    <LispFunction("ce_GetPipeLayer")>
    Public Function Getpipe(myLispArgs As ResultBuffer) As String
        Return ObjectLayers._Getpipe(myLispArgs)
    End Function

    <LispFunction("ce_GetPipe-LabellingLayer")>
    Public Function GetPipeLabellingLayer(myLispArgs As ResultBuffer) As String
        Return ObjectLayers._GetPipeLabellingLayer(myLispArgs)
    End Function

    <LispFunction("ce_GetStructureLayer")>
    Public Function GetStructureLayer(myLispArgs As ResultBuffer) As String
        Return ObjectLayers._GetStructureLayer(myLispArgs)
    End Function

    <LispFunction("ce_GetStructure-LabellingLayer")>
    Public Function GetStructureLabellingLayer(myLispArgs As ResultBuffer) As String
        Return ObjectLayers._GetStructureLabellingLayer(myLispArgs)
    End Function

    ''' <summary>
    ''' Returns "done" whenever ObjectLayers._Setpipe returns without throwing, whatever it did to
    ''' the layer.
    ''' </summary>
    <LispFunction("ce_SetPipeLayer")>
    Public Function Setpipe(myLispArgs As ResultBuffer) As String
        ObjectLayers._Setpipe(myLispArgs)

        Return "done"
    End Function

    <LispFunction("ce_SetPipe-LabellingLayer")>
    Public Function SetpipeLabellingLayer(myLispArgs As ResultBuffer) As String
        ObjectLayers._SetpipeLabellingLayer(myLispArgs)

        Return "done"
    End Function

    <LispFunction("ce_SetStructureLayer")>
    Public Function SetStructureLayer(myLispArgs As ResultBuffer) As String
        ObjectLayers._SetStructureLayer(myLispArgs)

        Return "done"
    End Function

    <LispFunction("ce_SetStructure-LabellingLayer")>
    Public Function SetStructureLayerLabellingLayer(myLispArgs As ResultBuffer) As String
        ObjectLayers._SetStructureLayerLabellingLayer(myLispArgs)

        Return "done"
    End Function
#End Region

#Region "net_SetStructureHGL_And_EGL SetStructureHGLandEGL"

#End Region

    ''' <summary>
    ''' Rewrites a pipe's description to match its size; objects that are not pipes are ignored and
    ''' LISP always gets nil.
    ''' </summary>
    <LispFunction("NET_UpdatePipeDescription")>
    Public Function NET_UpdatePipeDescription(args As ResultBuffer) As ResultBuffer
        Dim PipObjID As Long = CType(args.AsArray(0).Value, ObjectId).OldIdPtr.ToInt64
        Dim PipObj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(PipObjID)
        If TypeOf PipObj Is Autodesk.AECC.Interop.Pipe.AeccPipe Then
            Dim Pipe As Autodesk.AECC.Interop.Pipe.AeccPipe = PipObj
            ' The part family is resolved first because GetPipeDescriptionToMatchPipeSize takes it
            ' as input together with the pipe.
            Dim family As Autodesk.AECC.Interop.Pipe.AeccPartFamily = PipeFunctions.FigureOutPipPartFamily(Pipe)
            Pipe.Description = PipeFunctions.GetPipeDescriptionToMatchPipeSize(Pipe, family)
        End If

        Return Nothing

    End Function

    <LispFunction("NET_CheckSumps")>
    Public Function NET_CheckSumps(args As ResultBuffer) As ResultBuffer
        ' Accepts either an entity name, converted through OldIdPtr, or a value that already holds
        ' the numeric id, which is converted implicitly to Long.
        Dim PipObjID As Long = If(TypeOf args.AsArray(0).Value Is ObjectId, CType(args.AsArray(0).Value, ObjectId).OldIdPtr.ToInt64, args.AsArray(0).Value)
        Dim PipObj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(PipObjID)
        If TypeOf PipObj Is Autodesk.AECC.Interop.Pipe.AeccPipe Then
            Dim Pipe As Autodesk.AECC.Interop.Pipe.AeccPipe = PipObj
            ' The start sump is checked before the end sump; the function has no Return, so LISP
            ' receives nil.
            PipeFunctions.CheckStartSump(Pipe)
            PipeFunctions.CheckEndSump(Pipe)
        End If
    End Function

    ''' <summary>
    ''' Ignores its arguments, runs ModifyPipeNetworkUDP.RunCommand and wraps the returned string in
    ''' one Text value so LISP receives a plain string.
    ''' </summary>
    <LispFunction("NET_SeldadorPipeNetworkUDP")>
    Public Shared Function CET_PipeNetworkUDP(args As ResultBuffer) As ResultBuffer
        Dim s As String = ModifyPipeNetworkUDP.RunCommand()
        Dim rb As New ResultBuffer(New TypedValue(CInt(LispDataType.Text), s))
        Return rb
    End Function

    ''' <summary>
    ''' Opens the form only when IsRegisteredNo30Day returns 2 for the given feature name; any other
    ''' value ends the command silently.
    ''' </summary>
    <CommandMethod("ce_convertcivil3d")>
    Public Sub ce_convertcivil3d()
        If IsRegisteredNo30Day("Civil3dConversion") <> 2 Then Exit Sub
        Dim Form As New frmConvert
        ' ShowModalDialog blocks until the user closes the form, and only then is the form closed
        ' and disposed.
        Application.ShowModalDialog(Form)
        Form.Close()
        Form.Dispose()
    End Sub

    <CommandMethod("ce_ACADConvert")>
    Public Sub ce_ACADConvert()
        If IsRegisteredNo30Day("Point Groups") <> 2 Then Exit Sub
        Dim Form As New frmACADConvert
        Application.ShowModalDialog(Form)
        Form.Close()
        Form.Dispose()
    End Sub

    <CommandMethod("lp_ACADConvert")>
    Public Sub lp_ACADConvert()
        If IsRegisteredNo30Day("LandPointTools") <> 2 Then Exit Sub
        Dim Form As New frmACADConvert
        Application.ShowModalDialog(Form)
        Form.Close()
        Form.Dispose()
    End Sub

    ''' <summary>
    ''' Opens the same form as ce_ACADConvert and lp_ACADConvert but skips the IsRegisteredNo30Day
    ''' check.
    ''' </summary>
    <CommandMethod("ce_lp_ACADConvert")>
    Public Sub ce_lp_ACADConvert()
        Dim Form As New frmACADConvert
        Application.ShowModalDialog(Form)
        Form.Close()
        Form.Dispose()
    End Sub

    ''' <summary>
    ''' LISP entry point for the same dialog as the ce_ACADConvert command; being a Sub, it returns
    ''' nil to LISP.
    ''' </summary>
    <LispFunction("net_ACADConvert")>
    Public Sub ce_ACADConvert(args As ResultBuffer)
        If IsRegisteredNo30Day("Point Groups") <> 2 Then Exit Sub
        Dim Form As New frmACADConvert
        Application.ShowModalDialog(Form)
        Form.Close()
        Form.Dispose()
    End Sub

    <CommandMethod("ce_ChangeCutFillSurfaceStyle")>
    Public Sub ce_ChangeCutFillSurfaceStyle()
        If IsRegisteredNo30Day("manyareas") <> 2 Then Exit Sub
        Dim Form As New frmChangeStyle
        Application.ShowModalDialog(Form)
        Form.Close()
        Form.Dispose()
    End Sub



#Region "DOS Suite"

#Region "Get/Set/MakeDirectory.FindFiles"

    ''' <summary>
    ''' Argument order is section, item, file name and an optional default, while CE_SetIni takes
    ''' the file name first.
    ''' </summary>
    <LispFunction("CE_GetIni")>
    Public Shared Function DOS_GetIni(args As ResultBuffer) As String
        If args Is Nothing Then Call Util.Print_To_Command_Line("; error: too few arguments") : Return Nothing

        If args.AsArray.Length > 4 Then Call Util.Print_To_Command_Line("; error: too many arguments") : Return Nothing
        If args.AsArray.Length < 3 Then Call Util.Print_To_Command_Line("; error: too few arguments") : Return Nothing
        Dim Section As String = CStr(args.AsArray(0).Value)
        Dim Item As String = CStr(args.AsArray(1).Value)
        Dim FileName As String = CStr(args.AsArray(2).Value)
        Dim DefaultValue As String = ""

        If args.AsArray.Length = 4 Then DefaultValue = CStr(args.AsArray(3).Value)

        Dim DOSini As New Org.Mentalis.Files.IniReader(FileName)
        Dim retVal As Object = DOSini.ReadString(Section, Item)
        ' Comparison binds before And, and a Boolean And an Integer is a bitwise And, so True (-1)
        ' And 4 gives 4, which is nonzero; the length (3 or 4 here) never changes the outcome, and
        ' a missing or empty read falls back to DefaultValue, which is "" when only three
        ' arguments were passed.
        If retVal = Nothing And args.AsArray.Length Then retVal = DefaultValue

        Return CStr(retVal)
    End Function

    ''' <summary>
    ''' Needs exactly four arguments, file name, section, item and value, and returns whatever
    ''' DosLib.Dos_SetIni returns, or nil.
    ''' </summary>
    <LispFunction("CE_SetIni")>
    Public Shared Function DOS_SetIni(args As ResultBuffer) As ResultBuffer
        If args Is Nothing Then Call Util.Print_To_Command_Line("; error: too few arguments") : Return Nothing

        If args.AsArray.Length > 4 Then Call Util.Print_To_Command_Line("; error: too many arguments") : Return Nothing
        If args.AsArray.Length < 4 Then Call Util.Print_To_Command_Line("; error: too few arguments") : Return Nothing
        Dim FileName As String = CStr(args.AsArray(0).Value)
        Dim Section As String = CStr(args.AsArray(1).Value)
        Dim Item As String = CStr(args.AsArray(2).Value)
        Dim Value As String = CStr(args.AsArray(3).Value)

        Dim rval = DosLib.Dos_SetIni(FileName, Section, Item, Value)
        If rval Is Nothing Then Return Nothing
        Return CType(rval, ResultBuffer)
    End Function

    ''' <summary>
    ''' Takes exactly one directory name and passes DosLib.Dos_MkDir's result back to LISP.
    ''' </summary>
    <LispFunction("CE_MkDir")>
    Public Shared Function DOS_MkDir(args As ResultBuffer) As ResultBuffer
        If args Is Nothing Then Call Util.Print_To_Command_Line("; error: too few arguments") : Return Nothing

        If args.AsArray.Length > 1 Then Call Util.Print_To_Command_Line("; error: too many arguments") : Return Nothing
        If args.AsArray.Length < 1 Then Call Util.Print_To_Command_Line("; error: too few arguments") : Return Nothing
        Dim DirName As String = CStr(args.AsArray(0).Value)

        Dim rval = DosLib.Dos_MkDir(DirName)
        If rval Is Nothing Then Return Nothing
        Return CType(rval, ResultBuffer)
    End Function
#End Region

#Region "Utility Call ce_ok_cancel, ce_tooltip_Start, ce_tooltip_Stop"

    ''' <summary>
    ''' Returns 1 for OK and 0 for Cancel, so a LISP caller gets the same 0 for a cancelled box and
    ''' for a wrong argument count.
    ''' </summary>
    <LispFunction("CE_OkCancel")>
    Public Shared Function CE_OkCancel(args As ResultBuffer) As Integer
        If args Is Nothing Then Call Util.Print_To_Command_Line("; error: too few arguments") : Return 0
        If args.AsArray.Length > 2 Then Call Util.Print_To_Command_Line("; error: too many arguments") : Return 0
        If args.AsArray.Length < 2 Then Call Util.Print_To_Command_Line("; error: too few arguments") : Return 0
        Dim TitleBar As String = CStr(args.AsArray(0).Value)
        Dim Message As String = CStr(args.AsArray(1).Value)

        If MsgBox(Message, MsgBoxStyle.OkCancel, TitleBar) = MsgBoxResult.Ok Then Return 1 Else Return 0
    End Function

    ''' <summary>
    ''' The message is stored before the monitor starts; the monitor is started only once, and later
    ''' calls just replace the text it shows.
    ''' </summary>
    <LispFunction("CE_SetTooltip")>
    Public Shared Function CE_StartTooltip(args As ResultBuffer) As ResultBuffer
        Tooltip.Message = CStr(args.AsArray(0).Value)
        If Tooltip.IsTooltipStarted = False Then Tooltip.StartMonitor()
        Return Nothing
    End Function
    ''' <summary>
    ''' Clears the text before stopping the monitor, so nothing is left from the last message if it
    ''' is started again.
    ''' </summary>
    <LispFunction("CE_ClearTooltip")>
    Public Shared Function CE_CleartTooltip(args As ResultBuffer) As ResultBuffer
        Tooltip.Message = ""
        Tooltip.StopMonitor()
        Return Nothing
    End Function
#End Region

    ''' <summary>
    ''' Exactly two arguments, source then target; the copy is done by DosLib.Dos_Copy.
    ''' </summary>
    <LispFunction("CE_Copy")>
    Public Shared Function DOS_Copy(args As ResultBuffer) As ResultBuffer
        If args Is Nothing Then Call Util.Print_To_Command_Line("; error: too few arguments") : Return Nothing

        If args.AsArray.Length > 2 Then Call Util.Print_To_Command_Line("; error: too many arguments") : Return Nothing
        If args.AsArray.Length < 2 Then Call Util.Print_To_Command_Line("; error: too few arguments") : Return Nothing
        Dim SourceName As String = CType(args.AsArray(0).Value, String)
        Dim TargetName As String = CStr(args.AsArray(1).Value)

        Dim rval = DosLib.Dos_Copy(SourceName, TargetName)
        If rval Is Nothing Then Return Nothing
        Return CType(rval, ResultBuffer)
    End Function

    ''' <summary>
    ''' Exactly one file name, deleted by DosLib.Dos_Delete, whose result is passed back to LISP.
    ''' </summary>
    <LispFunction("CE_Delete")>
    Public Shared Function DOS_Delete(args As ResultBuffer) As ResultBuffer
        If args Is Nothing Then Call Util.Print_To_Command_Line("; error: too few arguments") : Return Nothing

        If args.AsArray.Length > 1 Then Call Util.Print_To_Command_Line("; error: too many arguments") : Return Nothing
        If args.AsArray.Length < 1 Then Call Util.Print_To_Command_Line("; error: too few arguments") : Return Nothing
        Dim FileName As String = CType(args.AsArray(0).Value, String)


        Dim rval = DosLib.Dos_Delete(FileName)
        If rval Is Nothing Then Return Nothing
        Return CType(rval, ResultBuffer)
    End Function

    ''' <summary>
    ''' Expects a title, a message, a quoted list of strings and an optional preselected item, for
    ''' example (CE_ListBox "T" "M" '("a" "b") "b"), which arrives flattened as T, M, RTLB, a, b,
    ''' RTLE, b.
    ''' </summary>
    <LispFunction("CE_ListBox")>
    Public Shared Function DOS_ListBox(args As ResultBuffer) As String
        If args Is Nothing Then Call Util.Print_To_Command_Line("; error: too few arguments") : Return Nothing
        If args.AsArray.Length < 3 Then Call Util.Print_To_Command_Line("; error: too few arguments") : Return Nothing
        Dim TitleBar As String = CStr(args.AsArray(0).Value)
        Dim Message As String = CStr(args.AsArray(1).Value)

        Dim Lst As New List(Of String)
        ' Index 2 holds the RTLB marker, so the items start at index 3; in the example the loop
        ' stops at i = 5, the RTLE.
        Dim i As Integer = 3
        If args.AsArray(2).TypeCode = RTLB Then
            ' Collection depends on an RTLE marker closing the list, since the loop has no bound
            ' on the array length.
            While (args.AsArray(i).TypeCode <> RTLE)
                Lst.Add(CStr(args.AsArray(i).Value))
                i += 1
            End While
        Else
            Call Util.Print_To_Command_Line("; error: too few arguments") : Return Nothing
        End If

        ' A list that opens and closes with no items is rejected here, just like a missing list.
        If Lst.Count = 0 Then Call Util.Print_To_Command_Line("; error: too few arguments") : Return Nothing
        Dim ReturnItem As String = ""
        ' The preselected item sits right after RTLE; in the example the length 7 is greater than
        ' 6, so ReturnItem is element 6, "b".
        If args.AsArray.Length > i + 1 Then ReturnItem = CStr(args.AsArray(i + 1).Value)

        Dim dlg As New frmDosListBox(TitleBar, Message, Lst, ReturnItem, frmDosListBox.ListType.ListBox)
        Util.ShowModalDialog(dlg)
        ' ReturnVal is read before Dispose so the choice is kept once the form is released.
        Dim rVal = dlg.ReturnVal
        dlg.Dispose()

        Return CStr(rVal)
    End Function


#End Region

End Class
