' Exposes AutoLISP-callable functions that read and change Civil 3D pipes, pipe structures and
' profile views. The NET_ functions work through the .NET Civil API inside a database transaction.
' The CE_ functions instead turn each ObjectId's OldIdPtr into a 64-bit integer and resolve it to
' a COM AECC object through ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject. Results go back as
' ResultBuffers tagged with the RT codes below. Failure is signalled by nil, by Nothing or by the
' integer 0, depending on the function. Option Compare Text makes every String "=" comparison in
' this file case-insensitive.
Option Compare Text

Imports System.Collections.Generic
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AECC.Interop.Land
Imports AECC = Autodesk.AECC.Interop
Imports Autodesk.AutoCAD.Geometry
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports CivSurf = Autodesk.Civil.DatabaseServices.TinSurface
Imports CivPoint = Autodesk.Civil.DatabaseServices.CogoPoint
Imports CivPart = Autodesk.Civil.DatabaseServices.Part
Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices.Styles

Partial Public Class CivilEssentialsEntryPoint
    ''' <summary>
    ''' AutoLISP result-type codes used to tag TypedValues: 5001 a real, 5005 a string, 5006 an
    ''' entity name, 5019 nil.
    ''' </summary>
    Public Const RTREAL As Int32 = 5001
    Public Const RTSTR As Int32 = 5005
    Public Const RTENAME As Int32 = 5006
    Public Const RTNIL As Int32 = 5019
#Region "Set pipe style override in ProfileView"
    ''' <summary>
    ''' Expects four arguments in order: the pipe's ObjectId, the profile view's ObjectId, a style
    ''' name and a flag. It returns the string "Finished" on success. Any exception returns nil,
    ''' such as a missing argument, an unknown style name or an object of the wrong type.
    ''' </summary>
    <LispFunction("NET_SeldadorPipeProfileView")>
    Public Shared Function NET_SeldadorPipeProfileView(ByVal args As ResultBuffer) As ResultBuffer
        Try
            Dim database As Database = AcApp.DocumentManager.MdiActiveDocument.Database
            Dim civilDoc As CivilDocument = CivilApplication.ActiveDocument
            Using trans As Transaction = database.TransactionManager.StartTransaction()
                Dim myArgs = args.AsArray.ToList
                ' Get the parameters from the ResultBuffer
                Dim oidPipe As ObjectId = CType(myArgs(0).Value, ObjectId)
                ' The profile view is opened for write because SetPipeOverride changes it; the
                ' pipe itself is only read for its name.
                Dim oidProfileView As ObjectId = CType(myArgs(1).Value, ObjectId)
                Dim pipeStyle As String = myArgs(2).Value.ToString
                Dim applyOverride As Boolean = CBool(myArgs(3).Value)

                Dim profView As ProfileView = TryCast(oidProfileView.GetObject(OpenMode.ForWrite), ProfileView)
                ' A gravity pipe is recognised by its DXF name and takes its style from the pipe
                ' style collection. Every other object is treated as a pressure pipe and looked up
                ' in the pressure pipe style collection.
                If oidPipe.ObjectClass.DxfName.ToLower = "aecc_pipe" Then
                    ' Item looks the style up by name; a name that does not exist throws, which
                    ' ends in the nil result.
                    Dim pStyle As ObjectId = civilDoc.Styles.PipeStyles.Item(pipeStyle)
                    Dim pipe As Pipe = TryCast(oidPipe.GetObject(OpenMode.ForRead), Pipe)
                    ' The override is keyed by the pipe's name, not its ObjectId, so the profile
                    ' view matches the pipe by that name.
                    profView.SetPipeOverride(pStyle, pipe.Name, applyOverride)
                Else
                    Dim pStyle As ObjectId = civilDoc.Styles.GetPressurePipeStyles.Item(pipeStyle)
                    Dim pipe As PressurePipe = TryCast(oidPipe.GetObject(OpenMode.ForRead), PressurePipe)
                    profView.SetPipeOverride(pStyle, pipe.Name, applyOverride)
                End If

                ' Without Commit the override would be rolled back when the Using block disposes
                ' the transaction.
                trans.Commit()
            End Using
            Return New ResultBuffer(New TypedValue(Convert.ToInt32(RTSTR), "Finished"))
        Catch ex As System.Exception
            Return New ResultBuffer(New TypedValue(RTNIL))
        End Try
    End Function

#End Region
#Region "Create 3D Feature line on pressure pipes"
    ''' <summary>
    ''' Accepts two calling forms. In the first, the first argument is a pressure network name,
    ''' optionally followed by a map type and then an elevation type. In the second, pipe ObjectIds
    ''' and option strings are mixed in any order. It returns the entity names of the objects
    ''' created, a message string when no pipes are found, or nil on any exception.
    ''' </summary>
    <LispFunction("NET_SeldadorCreatePipe3DFls")>
    Public Shared Function NET_SeldadorCreatePipe3DFls(ByVal args As ResultBuffer) As ResultBuffer
        Try
            Dim database As Database = AcApp.DocumentManager.MdiActiveDocument.Database
            Dim civilDoc As CivilDocument = CivilApplication.ActiveDocument
            Dim resbuf As New ResultBuffer
            Using trans As Transaction = database.TransactionManager.StartTransaction()
                Dim myArgs = args.AsArray.ToList
                Dim oidPressurePipes As New List(Of PressurePipe)
                ' Defaults used when the caller gives no map type or elevation type.
                Dim mapType As String = "3dfeatureline"
                Dim elevType As String = "Invert"
                ' The type of the first argument alone decides which calling form is parsed.
                If myArgs(0).Value.GetType Is GetType(String) Then
                    Dim structureName As String = myArgs(0).Value.ToString
                    ' Pipes are gathered by network name through the CivilDocument extension
                    ' GetPressureNetworkPipes.
                    oidPressurePipes = civilDoc.GetPressureNetworkPipes(structureName)
                    If Not oidPressurePipes.Any Then
                        resbuf.Add(New TypedValue(RTSTR, "There are no pressure pipes in the pipe network! " & structureName))
                        ' Committing before the early return ends the transaction normally; only
                        ' the message string goes back to LISP.
                        trans.Commit()
                        Return resbuf
                    End If
                    ' In the name form the options are positional, so a lone elevation type cannot
                    ' be given without a map type before it.
                    If myArgs.Count > 1 Then
                        Dim maptypearg As TypedValue = myArgs(1)
                        mapType = maptypearg.Value.ToString.ToLower
                    End If
                    If myArgs.Count > 2 Then
                        Dim eeltypearg As TypedValue = myArgs(2)
                        elevType = eeltypearg.Value.ToString.ToLower
                    End If
                Else
                    ' Arguments that are neither ObjectIds nor strings are skipped.
                    For Each arg In myArgs
                        If arg.Value.GetType Is GetType(ObjectId) Then
                            Dim oIdpp As ObjectId = CType(arg.Value, ObjectId)
                            Dim pipe As PressurePipe = TryCast(oIdpp.GetObject(OpenMode.ForRead), PressurePipe)
                            oidPressurePipes.Add(pipe)
                        ElseIf arg.Value.GetType Is GetType(String) Then
                            Dim strng As String = arg.Value.ToString.ToLower
                            ' "lwpoly" and "3dfeatureline" select the map type, and any other
                            ' string becomes the elevation type, so a later string overrides an
                            ' earlier one of the same kind. Example: (id1 "invert" "lwpoly" id2)
                            ' yields two pipes, map type "lwpoly" and elevation type "invert".
                            If strng = "lwpoly" Or strng = "3dfeatureline" Then
                                mapType = strng
                            Else
                                elevType = strng
                            End If
                        End If
                    Next
                    If Not oidPressurePipes.Any Then
                        resbuf.Add(New TypedValue(RTSTR, "There are no pressure pipes passed!"))
                        trans.Commit()
                        Return resbuf
                    End If
                End If
                ' RunCommand works inside this open transaction, so the objects it creates are
                ' kept only by the Commit below.
                Dim oids = PressuePipeFeatureLines.RunCommand(trans, database, oidPressurePipes, mapType, elevType)
                For Each oid As ObjectId In oids
                    ' Each created ObjectId is tagged RTENAME so LISP receives it as an entity
                    ' name.
                    resbuf.Add(New TypedValue(RTENAME, oid))
                Next
                trans.Commit()
            End Using
            Return resbuf
        Catch ex As System.Exception
            Return New ResultBuffer(New TypedValue(RTNIL))
        End Try
    End Function


#End Region
    ''' <summary>
    ''' Unlike the NET_ functions there is no Try, so COM errors raised while walking the part
    ''' family reach the LISP caller.
    ''' </summary>
    <LispFunction("CE_ListPipePartFamily")>
    Public Shared Function CE_ListPipePartFamily(ByVal args As ResultBuffer) As ResultBuffer
        ' This function gets the Pipe object from the passed ObjectId
        '@parameter: objectid of the pipe
        '@returns: a ResultBuffer that can be extracted to a lisp List
        ' of the size filters of the pipe's part family with the tag and description of each data field

        If args Is Nothing Then
            Return Nothing
        End If
        ' UBound of 0 means exactly one argument; zero or several arguments return nil.
        If UBound(args.AsArray) <> 0 Then
            Return Nothing
        End If
        Dim oValue As Object
        Dim lACEObjectID As Long
        Dim oPipe As AECC.Pipe.AeccPipe

        Dim myidpipe As ObjectId
        Dim atValue As TypedValue
        atValue = args.AsArray()(0)
        If atValue.Value Is Nothing Then Return Nothing
        ' OldIdPtr converted to Int64 is the form the COM ObjectIdToObject lookup below expects.
        myidpipe = CType(atValue.Value, ObjectId)
        ' Get the Vanilla padded value of the Object ID
        lACEObjectID = myidpipe.OldIdPtr.ToInt64

        ' Get a PipeObject from the ObjectId
        oValue = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(lACEObjectID)
        ' Any object that is not a COM gravity pipe makes the function return nil.
        If Not (TypeOf oValue Is AECC.Pipe.AeccPipe) Then Return Nothing
        oPipe = CType(oValue, AECC.Pipe.AeccPipe)
        If oPipe Is Nothing Then Return Nothing

        Dim newrbuf As New ResultBuffer
        Dim aeccPartFamily = oPipe.PartFamily
        ' The result nests two levels. Each size filter's name keys a buffer, and in that buffer
        ' each data field's name keys a sub-buffer holding "tag" and "description" pairs. A family
        ' with no size filters yields an empty buffer.
        For K = 0 To aeccPartFamily.SizeFilters.Count - 1

            Dim aeccPartSizeFilter As AECC.Pipe.AeccPartSizeFilter
            aeccPartSizeFilter = aeccPartFamily.SizeFilters.Item(K)
            Dim sizeName As String
            sizeName = aeccPartSizeFilter.Name
            Dim partsizerbuf As New ResultBuffer

            For J = 0 To aeccPartSizeFilter.PartDataRecord.Count - 1
                Dim aeccPartDataField As AECC.Pipe.AeccPartDataField
                aeccPartDataField = aeccPartSizeFilter.PartDataRecord.Item(J)
                Dim fieldBuf As New ResultBuffer
                Dim fieldName As String
                fieldName = aeccPartDataField.Name
                ' Tag is converted with ToString because it is stored as text in the pair.
                ceResultBuffer.AddStringToResult(fieldBuf, "tag", aeccPartDataField.Tag.ToString)
                ceResultBuffer.AddStringToResult(fieldBuf, "description", aeccPartDataField.Description)
                ceResultBuffer.AddResultBufferToResult(partsizerbuf, fieldName, fieldBuf)
            Next
            ceResultBuffer.AddResultBufferToResult(newrbuf, aeccPartSizeFilter.Name, partsizerbuf)
        Next
        Return newrbuf
    End Function
    ''' <summary>
    ''' Exactly two arguments are required: the pipe and a point keyword. Example: (CE_PipeInfo ent
    ''' "startpoint") returns three reals, X, Y and Z, in that order.
    ''' </summary>
    <LispFunction("CE_PipeInfo")>
    Public Shared Function CE_PipeInfo(ByVal args As ResultBuffer) As ResultBuffer
        ' This function gets the Pipe object from the passed ObjectId
        '@parameter: objectid of the pipe and "STARTPOINT" or "ENDPOINT"
        '@returns: a ResultBuffer with the X, Y and Z of the requested point

        If args Is Nothing Then
            Return Nothing
        End If
        If UBound(args.AsArray) <> 1 Then
            Return Nothing
        End If
        Dim oValue As Object
        Dim lACEObjectID As Long
        Dim oPipe As AECC.Pipe.AeccPipe
        Dim oPipePoint As AeccGeoEntityPosition
        Dim myidpipe As ObjectId
        Dim atValue As TypedValue

        atValue = args.AsArray()(0)
        If atValue.Value Is Nothing Then Return Nothing
        myidpipe = CType(atValue.Value, ObjectId)
        ' Get the Vanilla padded value of the Object ID
        lACEObjectID = myidpipe.OldIdPtr.ToInt64

        ' Get a PipeObject from the ObjectId
        oValue = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(lACEObjectID)

        If Not (TypeOf oValue Is AECC.Pipe.AeccPipe) Then Return Nothing
        oPipe = CType(oValue, AECC.Pipe.AeccPipe)
        If oPipe Is Nothing Then Return Nothing
        ' The keyword is upper-cased before comparison, so any letter case works; any other
        ' keyword returns nil.
        If args.AsArray()(1).Value.ToString.ToUpper = "STARTPOINT" Then
            oPipePoint = oPipe.StartPoint
        ElseIf args.AsArray()(1).Value.ToString.ToUpper = "ENDPOINT" Then
            oPipePoint = oPipe.EndPoint
        Else
            Return Nothing
        End If
        Dim XYZReturn As New ResultBuffer
        XYZReturn.Add(New TypedValue(RTREAL, oPipePoint.X))
        XYZReturn.Add(New TypedValue(RTREAL, oPipePoint.Y))
        XYZReturn.Add(New TypedValue(RTREAL, oPipePoint.Z))
        Return XYZReturn

    End Function

    ''' <summary>
    ''' Takes one ObjectId and returns whatever the GetProperties extension yields for a structure
    ''' or a gravity pipe, chosen by DXF name. The .NET method name differs from the LISP name
    ''' registered in the attribute.
    ''' </summary>
    <LispFunction("NET_SeldadorGetPipeStructureProperties")>
    Public Shared Function CET_GetPipeStructureProperties(ByVal args As ResultBuffer) As ResultBuffer 'ObjectId objectId
        Try

            Dim oidObject As ObjectId = CType(args.AsArray.ToList().Item(0).Value, ObjectId)
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = AcApp.DocumentManager.MdiActiveDocument
            ' The transaction is only used to read and is never committed. Returning from inside
            ' the Using blocks disposes the document lock first and then the transaction.
            Using doc.Database.TransactionManager.StartTransaction
                Using doc.LockDocument
                    ' Anything whose DXF name is not AECC_STRUCTURE is cast as a gravity pipe. A
                    ' non-pipe gives Nothing, GetProperties then fails, the error is swallowed and
                    ' execution reaches the nil result.
                    If oidObject.ObjectClass.DxfName.ToUpper = "AECC_STRUCTURE" Then
                        Dim acStruct = TryCast(oidObject.GetObject(OpenMode.ForRead), [Structure])
                        Return acStruct.GetProperties
                    Else
                        Dim acPipe = TryCast(oidObject.GetObject(OpenMode.ForRead), Pipe)
                        Return acPipe.GetProperties
                    End If

                End Using
            End Using
        Catch ex As System.Exception
        End Try
        Return New ResultBuffer(New TypedValue(RTNIL))
    End Function
    ''' <summary>
    ''' Expects the pipe, "STARTPOINT" or "ENDPOINT", and a Point3d. There is no argument-count
    ''' check and no Try, so fewer than three arguments, or a third value that is not a Point3d,
    ''' raises an exception to the caller instead of returning 0.
    ''' </summary>
    <LispFunction("CE_UpdatePipeInfo")>
    Public Shared Function CE_UpdatePipeInfo(ByVal args As ResultBuffer) As Int32
        ' This function gets the Pipe object from the passed ObjectId
        '@parameter: objectid of the pipe, "STARTPOINT" or "ENDPOINT" and the new point
        '@returns: Integer 1 if successful 0 if error

        If args Is Nothing Then
            Return 0
        End If
        Dim oValue As Object
        Dim lACEObjectID As Long

        Dim myidpipe As ObjectId
        Dim atValue As TypedValue
        Dim oPipe As AECC.Pipe.AeccPipe
        atValue = args.AsArray()(0)
        If atValue.Value Is Nothing Then Return 0
        myidpipe = CType(atValue.Value, ObjectId)

        ' Get the Vanilla padded value of the Object ID
        lACEObjectID = myidpipe.OldIdPtr.ToInt64

        ' Get a PipeObject from the ObjectId
        oValue = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(lACEObjectID)

        If Not (TypeOf oValue Is AECC.Pipe.AeccPipe) Then Return 0
        oPipe = CType(oValue, AECC.Pipe.AeccPipe)
        atValue = args.AsArray()(2)
        ' The new point is read before the pipe is checked for Nothing, so a bad third argument
        ' fails even for a valid pipe.
        Dim pptXYZ As Point3d = CType(atValue.Value, Point3d)

        If oPipe Is Nothing Then Return 0
        ' Each coordinate is written separately through the COM point property. An unrecognised
        ' keyword changes nothing yet still returns 1.
        If args.AsArray()(1).Value.ToString.ToUpper = "STARTPOINT" Then
            oPipe.StartPoint.X = pptXYZ.X
            oPipe.StartPoint.Y = pptXYZ.Y
            oPipe.StartPoint.Z = pptXYZ.Z
        ElseIf args.AsArray()(1).Value.ToString.ToUpper = "ENDPOINT" Then
            oPipe.EndPoint.X = pptXYZ.X
            oPipe.EndPoint.Y = pptXYZ.Y
            oPipe.EndPoint.Z = pptXYZ.Z
        End If
        Return 1

    End Function

    ''' <summary>
    ''' Requires exactly two arguments: the pipe and the new inner diameter or width. It returns 1
    ''' once the resize call completes and 0 when an argument or the pipe lookup is rejected.
    ''' </summary>
    <LispFunction("CE_ResizeBySwapPart")>
    Public Shared Function CE_ResizeBySwapPart(ByVal args As ResultBuffer) As Int32

        ' Takes a pipe ID (entity for lisp) and new inner diam or width (real) value.
        ' The pipe is resized with ResizeByInnerDiaOrWidthViaSwapPart

        If args Is Nothing Then
            Return 0
        End If
        If UBound(args.AsArray) <> 1 Then
            Return 0
        End If
        Dim oValue As Object
        Dim lACEObjectID As Long

        Dim myidpipe As ObjectId
        Dim oPipe As AECC.Pipe.AeccPipe
        Dim atValue As TypedValue
        atValue = args.AsArray()(0)
        If atValue.Value Is Nothing Then Return 0
        myidpipe = CType(atValue.Value, ObjectId)

        ' Get the Vanilla padded value of the Object ID
        lACEObjectID = myidpipe.OldIdPtr.ToInt64

        ' Get a PipeObject from the ObjectId
        oValue = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(lACEObjectID)

        If Not (TypeOf oValue Is AECC.Pipe.AeccPipe) Then Return 0
        oPipe = CType(oValue, AECC.Pipe.AeccPipe)
        atValue = args.AsArray()(1)
        If atValue.Value Is Nothing Then Return 0

        ' CDbl accepts any numeric LISP value, so an integer such as 12 becomes 12.0.
        Dim newDiamWidth As Double = CDbl(atValue.Value)
        ' The True and 0.0 arguments are passed unchanged on every call; only the size varies.
        oPipe.ResizeByInnerDiaOrWidthViaSwapPart(newDiamWidth, True, 0.0)

        Return 1

    End Function



    ''' <summary>
    ''' Ignores its arguments entirely. The string returned by PartMatch.PipeRunCommand is wrapped
    ''' as a single LISP string.
    ''' </summary>
    <LispFunction("CE_MatchPipeSize")>
    Public Shared Function CE_MatchPipeSize(ByVal args As ResultBuffer) As ResultBuffer
        ' This function calls PartMatch.PipeRunCommand to match the size of a pipe
        '@returns: a ResultBuffer with the size of the Matched Pipe

        Dim partStringValue As String
        partStringValue = PartMatch.PipeRunCommand()
        Dim newrbuf As New ResultBuffer
        newrbuf.Add(New TypedValue(RTSTR, partStringValue))
        Return newrbuf
    End Function

    ''' <summary>
    ''' The first argument is the source pipe and the second the target. Only the target's Style is
    ''' assigned. A missing second argument throws instead of returning 0, since the argument count
    ''' is not checked.
    ''' </summary>
    <LispFunction("CE_MatchPipeStyle")>
    Public Shared Function CE_MatchPipeStyle(ByVal args As ResultBuffer) As Int32
        ' This function sets the style of the second pipe
        'to that of the first pipe.
        '@returns: Integer 1 if successful 0 if error
        If args Is Nothing Then
            Return 0
        End If


        ' Get the Vanilla padded value of the Object ID
        Dim lACEObjectID As Long
        Dim oValue As Object

        ' Both pipes must resolve to COM gravity pipes before anything is changed; otherwise 0 is
        ' returned with the target untouched.
        Dim firstpipeIdArg = args.AsArray()(0)
        If firstpipeIdArg.Value Is Nothing Then Return 0
        Dim myidPipe1 = CType(firstpipeIdArg.Value, ObjectId)
        lACEObjectID = myidPipe1.OldIdPtr.ToInt64

        ' Get an AeccPipeObject from the ObjectId
        oValue = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(lACEObjectID)

        If Not (TypeOf oValue Is AECC.Pipe.AeccPipe) Then Return 0
        Dim oPipe As AECC.Pipe.AeccPipe = CType(oValue, AECC.Pipe.AeccPipe)

        Dim secondPipeIdArg = args.AsArray()(1)
        If secondPipeIdArg.Value Is Nothing Then Return 0
        Dim myidPipe2 = CType(secondPipeIdArg.Value, ObjectId)

        ' Get the Vanilla padded value of the Object ID
        lACEObjectID = myidPipe2.OldIdPtr.ToInt64
        oValue = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(lACEObjectID)
        If Not (TypeOf oValue Is AECC.Pipe.AeccPipe) Then Return 0
        Dim otherPipe As AECC.Pipe.AeccPipe = CType(oValue, AECC.Pipe.AeccPipe)
        ' The style object is shared by reference from the source pipe, not copied by name.
        otherPipe.Style = oPipe.Style
        Return 1

    End Function

    ''' <summary>
    ''' Requires exactly two arguments: the pipe and the alignment. It returns nil on both success
    ''' and failure, so LISP callers cannot tell whether the alignment was set.
    ''' </summary>
    <LispFunction("CE_PipeAlignment")>
    Public Shared Function CE_PipeAlignment(ByVal args As ResultBuffer) As ResultBuffer
        ' This function sets the Alignment of a pipe to the passed alignment

        '@returns: Nil
        If args Is Nothing Then
            Return Nothing
        End If
        If UBound(args.AsArray) <> 1 Then
            Return Nothing
        End If

        Dim oValue As Object
        Dim lACEAlignObjectID As Long

        Dim myidpipe As ObjectId
        Dim myidAlign As ObjectId
        Dim atValue As TypedValue
        Dim oPipe As AECC.Pipe.AeccPipe
        atValue = args.AsArray()(0)
        If atValue.Value Is Nothing Then Return Nothing
        myidpipe = CType(atValue.Value, ObjectId)
        ' Get the Vanilla padded value of the Object ID
        Dim lACEObjectID As Long = myidpipe.OldIdPtr.ToInt64

        ' Get a PipeObject from the ObjectId
        oValue = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(lACEObjectID)

        If Not (TypeOf oValue Is AECC.Pipe.AeccPipe) Then Return Nothing
        oPipe = CType(oValue, AECC.Pipe.AeccPipe)
        If oPipe Is Nothing Then Return Nothing

        atValue = args.AsArray()(1)
        If atValue.Value Is Nothing Then Return Nothing
        myidAlign = CType(atValue.Value, ObjectId)
        lACEAlignObjectID = myidAlign.OldIdPtr.ToInt64
        Dim oAlignment As Object = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(lACEAlignObjectID)
        ' The second object must resolve to a COM alignment; any other object leaves the pipe
        ' unchanged.
        If Not (TypeOf oAlignment Is AeccAlignment) Then Return Nothing
        Dim aeccAlign = CType(oAlignment, AeccAlignment)
        oPipe.Alignment = aeccAlign
        Return Nothing

    End Function

    ''' <summary>
    ''' Mirrors CE_PipeAlignment: the pipe and a surface, exactly two arguments, with nil returned
    ''' whatever the outcome.
    ''' </summary>
    <LispFunction("CE_PipeSurface")>
    Public Shared Function CE_PipeSurface(ByVal args As ResultBuffer) As ResultBuffer
        ' This function sets the Surface value of a pipe 

        '@returns: Nil
        If args Is Nothing Then
            Return Nothing
        End If
        If UBound(args.AsArray) <> 1 Then
            Return Nothing
        End If

        Dim oValue As Object
        Dim lACESurfObjectID As Long

        Dim myidpipe As ObjectId
        Dim myidSurf As ObjectId
        Dim atValue As TypedValue
        Dim oPipe As AECC.Pipe.AeccPipe
        atValue = args.AsArray()(0)
        If atValue.Value Is Nothing Then Return Nothing
        myidpipe = CType(atValue.Value, ObjectId)
        ' Get the Vanilla padded value of the Object ID
        Dim lACEObjectID = myidpipe.OldIdPtr.ToInt64

        ' Get a PipeObject from the ObjectId
        oValue = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(lACEObjectID)
        If Not (TypeOf oValue Is AECC.Pipe.AeccPipe) Then Return Nothing
        oPipe = CType(oValue, AECC.Pipe.AeccPipe)
        If oPipe Is Nothing Then Return Nothing
        atValue = args.AsArray()(1)
        If atValue.Value Is Nothing Then Return Nothing
        myidSurf = CType(atValue.Value, ObjectId)
        lACESurfObjectID = myidSurf.OldIdPtr.ToInt64
        Dim oSurface = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(lACESurfObjectID)
        ' Only an object the COM layer exposes as an AeccSurface is accepted; anything else leaves
        ' the pipe's surface unchanged.
        If Not (TypeOf oSurface Is AeccSurface) Then Return Nothing
        Dim aeccSurf = CType(oSurface, AeccSurface)
        oPipe.Surface = aeccSurf
        Return Nothing

    End Function

End Class
