' AutoLISP-callable functions (marked with LispFunctionAttribute) that read their arguments from a
' ResultBuffer and return a ResultBuffer, which LISP sees as a list, a string or nil. Most work on
' the active drawing through the Civil .NET API inside a transaction started per call, and commit
' only where they change the drawing. Two functions reach the COM object model instead: they turn
' an ObjectId into a COM object through its OldIdPtr. Failures mostly come back as nil, a status
' string or Nothing, so LISP callers must check the shape of the result before using it.
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports cApp = Autodesk.AutoCAD.ApplicationServices
Imports AeccApp = Autodesk.Civil.ApplicationServices
Imports System.Runtime.InteropServices
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AECC.Interop.Pipe


Imports Autodesk.Civil
Imports Ag = Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices.Styles
Imports CivilEssentials.ceExtensionMethods

Imports Autodesk.AutoCAD.EditorInput
Imports System.ComponentModel

Imports cEDatatable = CivilEssentials.FieldMapping
Imports System.IO
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.Runtime
Imports System.Windows.Forms

Partial Public Class CivilEssentialsEntryPoint


    ''' <summary>
    ''' Opens the field-mapping dialog, seeded from the raw LISP arguments. On OK it returns the
    ''' chosen table name followed by a nested list of field/column pairs. On cancel it returns a
    ''' status string, and on errors it returns a status string or nil.
    ''' </summary>
    <LispFunctionAttribute("NET_SeldadorGetMappings")>
    Public Shared Function CET_GetObjectDataFieldMappings(args As ResultBuffer) As ResultBuffer
        Try
            Dim ListTV As List(Of TypedValue) = args.AsArray.ToList
            Dim FldMaps As New List(Of FieldObjectDataMapping)

            Dim odTables As New DefaultFieldObjectDataTable

            ' The dialog edits this mapping object, and the result is read back from the form's
            ' NewMappedValues after it closes.
            Dim fieldMapping As New FieldMappingToOBD(ListTV)
            Dim doc As Document = cApp.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            ' Nothing in this block commits the transaction, so leaving the Using block aborts it
            ' and the drawing is left unchanged.
            Using tx As Transaction = db.TransactionManager.StartTransaction
                Using mappingForm As New frmFieldMappingToOBD(fieldMapping)
                cApp.Application.ShowModalDialog(mappingForm)
                If mappingForm.DialogResult = Windows.Forms.DialogResult.OK Then
                    Dim rbResult As ResultBuffer = Nothing
                    ' For table "Parcels" with one mapping Name to PARCEL_ID, the buffer becomes
                    ' ("Parcels" (("Name" "PARCEL_ID"))); this RTLB opens the outer list and the
                    ' RTLE after the loop closes it.
                    rbResult = New ResultBuffer(New TypedValue(RTSTR, mappingForm.NewMappedValues.DefaultObjectDataTableName))
                    rbResult.Add(New TypedValue(RTLB))

                    For Each Mapping As FieldObjectDataMapping In mappingForm.NewMappedValues.MappingsList
                        ' Each mapping is written as its own two-string sublist, so RTLB and RTLE
                        ' must stay paired here.
                        rbResult.Add(New TypedValue(RTLB))
                        rbResult.Add(New TypedValue(RTSTR, Mapping.FieldName))
                        rbResult.Add(New TypedValue(RTSTR, Mapping.DataTableFieldName))
                        rbResult.Add(New TypedValue(RTLE))
                    Next


                    rbResult.Add(New TypedValue(RTLE))
                    Return rbResult
                Else
                    ' The cancel path returns a string, not nil, so callers must compare against
                    ' this text to tell a cancel from a result.
                    Return New ResultBuffer(New TypedValue(RTSTR, "User didn't save value"))
                End If
                End Using
            End Using

        Catch ex As System.Exception
            ' This case is recognised only by exact message text. Any other exception is echoed to
            ' the command line and then falls through to the nil return below.
            If ex.Message = "No Object Data Tables in Drawing" Then
                Return New ResultBuffer(New TypedValue(RTSTR, "No Object Data Tables in Drawing"))
            End If

            cApp.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & ex.Message)
        End Try
        Return New ResultBuffer(New TypedValue(RTNIL))
    End Function

    ''' <summary>
    ''' The form receives the LISP arguments and may replace them while it is shown. Whatever the
    ''' form holds in Arguments after it closes is returned to LISP.
    ''' </summary>
    <LispFunctionAttribute("CE_LotLine")>
    Public Shared Function CE_LotLine(args As ResultBuffer) As ResultBuffer
        Dim ceDB As New frmLotLine
        ceDB.Arguments = args
        Dim rb As ResultBuffer = Nothing

        cApp.Application.ShowModalDialog(ceDB)
        ' Read before Close and Dispose, because the result lives on the form.
        rb = ceDB.Arguments
        ceDB.Close()
        ceDB.Dispose()
        ceDB = Nothing

        Return rb

    End Function

    ''' <summary>
    ''' Builds an alignment on the first site of the active COM document from a polyline, using the
    ''' first argument as the sample interval.
    ''' </summary>
    <LispFunctionAttribute("CE_CreateProfileFromArc")>
    Public Shared Function CE_CreateProfileFromArc(args As ResultBuffer) As ResultBuffer
        Dim ceDoc As AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        Dim ceSurf As AeccSurface
        ' CInt rounds a real argument to the nearest integer, with halves going to even, so 2.5
        ' becomes 2 and 3.5 becomes 4.
        Dim intSampleInter As Integer = CInt(args.AsArray(0).Value)
        Dim ceSite As AeccSite = ceDoc.Sites.Item(0)
        Dim ceAlign As AeccAlignment
        ceAlign = ceSite.Alignments.AddFromPolyline("test", "0", intSampleInter, "Standard", "Standard", False, True)

    End Function

    ''' <summary>
    ''' Expects six arguments in this order: polyline id, name, description, style name, label set
    ''' name and layer name. It returns the new alignment's id, or Nothing if any step throws.
    ''' </summary>
    <LispFunctionAttribute("NET_CreateAlignmentFromPolyline")>
    Public Shared Function NET_CreateAlignmentFromPolyline(args As ResultBuffer) As ObjectId
        Try

            Dim listRbValues = args.AsArray.ToList
            Dim ceDoc As CivilDocument = CivilApplication.ActiveDocument

            Dim AlignmentPolyId As ObjectId = CType(listRbValues(0).Value, ObjectId)
            Dim AlignmentName As String = CType(listRbValues(1).Value, String)
            Dim AlignmentDescription As String = CType(listRbValues(2).Value, String)
            Dim AlignmentStyleName As String = CType(listRbValues(3).Value, String)
            Dim AlignmentLabelSet As String = CType(listRbValues(4).Value, String)
            Dim AlignmentLayerName As String = CType(listRbValues(5).Value, String)
            ' In VB an empty string and Nothing compare equal, and this passes a null reference as
            ' the description instead of "".
            If AlignmentDescription = "" Then AlignmentDescription = vbNullString


            Dim doc As Document = cApp.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using tx As Transaction = db.TransactionManager.StartTransaction
                Dim PolyOps As New PolylineOptions
                ' The alignment follows the polyline's own segments without inserted curves, and
                ' the source polyline is kept.
                PolyOps.AddCurvesBetweenTangents = False
                PolyOps.EraseExistingEntities = False
                PolyOps.PlineId = AlignmentPolyId

                Dim AlignId As ObjectId = Nothing
                AlignId = Autodesk.Civil.DatabaseServices.Alignment.Create(ceDoc, PolyOps, AlignmentName, AlignmentDescription, AlignmentStyleName, AlignmentLabelSet, AlignmentLayerName)

                ' Commits before returning; returning from inside Using still disposes the
                ' transaction.
                tx.Commit()
                Return AlignId
            End Using
        Catch ex As System.Exception

        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Command to create 3D polylines from a lisp call
    ''' </summary>
    ''' <param name="args"></param>
    ''' <returns></returns>
    <LispFunctionAttribute("NET_SeldadorCreatePipe3DPolys")>
    Public Shared Function CET_CreatePipe3DPolys(args As ResultBuffer) As ResultBuffer
        Dim rbResult As ResultBuffer = Nothing
        ' Runs Pipe3DPoly.RunCommand and hands its string result back to LISP as a single string.
        rbResult = New ResultBuffer(New TypedValue(RTSTR, Pipe3DPoly.RunCommand()))

        Return rbResult
    End Function

    <LispFunctionAttribute("NET_SeldadorStyles")>
    Public Shared Function NET_SeldadorStyles(args As ResultBuffer) As ResultBuffer
        Try
            Dim doc As Document = cApp.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using tx As Transaction = db.TransactionManager.StartTransaction
                Dim listTValues As List(Of TypedValue) = args.AsArray.ToList
                Dim StyleCollectionName As String = CStr(listTValues(0).Value)
                Dim cDoc As CivilDocument = CivilApplication.ActiveDocument

                Dim StyleColl As StyleCollectionBase
                ' "pressurepipestyles", in any letter case, is served by GetPressurePipeStyles;
                ' every other name goes to GetStyleCollectionByName.
                If StyleCollectionName.ToLower = "pressurepipestyles" Then
                    StyleColl = cDoc.Styles.GetPressurePipeStyles
                Else
                    StyleColl = cDoc.GetStyleCollectionByName(StyleCollectionName)
                End If


                Dim returnRB As New ResultBuffer
                For Each Style As ObjectId In StyleColl
                    ' If an entry is not a StyleBase, TryCast yields Nothing and the Name access
                    ' throws, so the whole call returns nil rather than a partial list.
                    Dim styleB As StyleBase = TryCast(Style.GetObject(OpenMode.ForRead), StyleBase)
                    returnRB.Add(New TypedValue(RTSTR, styleB.Name))
                Next
                Return returnRB
            End Using
        Catch ex As System.Exception
            Return New ResultBuffer(New TypedValue(RTNIL))
        End Try
    End Function

    ''' <summary>
    ''' Command to change the profile view override of a pipe
    ''' </summary>
    ''' <param name="args">Object ID of the pipe then the name of the style then the boolean</param>
    ''' <returns></returns>
    <LispFunctionAttribute("NET_SeldadorPipeProfileView")>
    Public Shared Function NET_SeldadorPipeProfileView(args As ResultBuffer) As ResultBuffer
        Try
            Dim doc As Document = cApp.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Dim cDoc As CivilDocument = CivilApplication.ActiveDocument

            Using tx As Transaction = db.TransactionManager.StartTransaction
                Dim listTValues As List(Of TypedValue) = args.AsArray.ToList
                Dim pipeObj As ObjectId = CType(listTValues(0).Value, ObjectId)
                Dim profileView As ObjectId = CType(listTValues(1).Value, ObjectId)
                Dim styleName As String = listTValues(2).Value.ToString
                Dim onOrOff As Boolean = CType(listTValues(3).Value, Boolean)

                ' Opened for write because SetPipeOverride changes the profile view, and the
                ' change is kept by the commit below.
                Dim PV As ProfileView = TryCast(profileView.GetObject(OpenMode.ForWrite), ProfileView)

                ' The DXF class name is read from the id without opening the object. "aecc_pipe"
                ' selects the gravity pipe style collection, and anything else is treated as a
                ' pressure pipe.
                If pipeObj.ObjectClass.DxfName.ToLower = "aecc_pipe" Then
                    Dim pStyle As ObjectId = cDoc.Styles.PipeStyles.Item(styleName)
                    Dim pipe As Pipe = TryCast(pipeObj.GetObject(OpenMode.ForRead), Pipe)
                    PV.SetPipeOverride(pStyle, pipe.Name, onOrOff)
                Else
                    Dim pPipeStyleColl As PressurePipeStyleCollection = cDoc.Styles.GetPressurePipeStyles()
                    Dim pStyle As ObjectId = pPipeStyleColl.Item(styleName)
                    Dim pipe As PressurePipe = TryCast(pipeObj.GetObject(OpenMode.ForRead), PressurePipe)
                    PV.SetPipeOverride(pStyle, pipe.Name, onOrOff)
                End If


                tx.Commit()
            End Using

            ' "Finished" is returned only after the commit, and any exception above yields nil
            ' instead.
            Dim returnRB As ResultBuffer = Nothing
            returnRB = New ResultBuffer(New TypedValue(RTSTR, "Finished"))
            Return returnRB
        Catch ex As System.Exception
            Return New ResultBuffer(New TypedValue(RTNIL))
        End Try
    End Function


    ''' <summary>
    ''' Command to create feature lines or polylines along pressure pipes from a lisp call
    ''' </summary>
    ''' <param name="args"></param>
    ''' <returns></returns>
    <LispFunctionAttribute("NET_SeldadorCreatePipe3DFls")>
    Public Shared Function NET_SeldadorCreatePipe3DFls(args As ResultBuffer) As ResultBuffer
        Dim rbResult As ResultBuffer
        Try
            Dim doc As Document = cApp.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Dim cDoc As CivilDocument = CivilApplication.ActiveDocument
            rbResult = New ResultBuffer()

            Using tx As Transaction = db.TransactionManager.StartTransaction
                Dim listTValues As List(Of TypedValue) = args.AsArray.ToList
                'pipe network name
                'or
                'list of Pipe Object ID



                Dim PipeColl As New List(Of PressurePipe)
                ' Defaults apply when the caller omits the options: a 3D feature line at the
                ' invert height.
                Dim FL_Type As String = "3dfeatureline"
                Dim heightOf As String = "Invert"

                ' A string first argument selects network mode. Output type and height are then
                ' read by position, from the second and third arguments, and are lowercased.
                If listTValues(0).Value.GetType Is GetType(String) Then
                    'it's a pipe network
                    Dim pNetworkName As String = listTValues(0).Value.ToString
                    PipeColl = cDoc.GetPressureNetworkPipes(pNetworkName)
                    ' An empty network returns a message string rather than nil. The commit here
                    ' only ends the transaction, since nothing has been created yet.
                    If PipeColl.Any = False Then
                        rbResult.Add(New TypedValue(RTSTR, "There are no pressure pipes in the pipe network! " & pNetworkName))
                        tx.Commit()
                        Return rbResult
                    End If

                    If listTValues.Count > 1 Then
                        FL_Type = listTValues(1).Value.ToString.ToLower
                    End If

                    If listTValues.Count > 2 Then
                        heightOf = listTValues(2).Value.ToString.ToLower
                    End If
                Else
                    ' In id mode the arguments are scanned in any order. For example, (id1 id2
                    ' "lwpoly" "crown") gives two pipes, lwpoly output and height "crown"; a later
                    ' string of the same kind overrides an earlier one.
                    For Each itm As TypedValue In listTValues
                        If itm.Value.GetType Is GetType(ObjectId) Then
                            'it's an objectid
                            Dim pipeId As ObjectId = CType(itm.Value, ObjectId)
                            Dim pipe As PressurePipe = TryCast(pipeId.GetObject(OpenMode.ForRead), PressurePipe)
                            PipeColl.Add(pipe)
                        ElseIf itm.Value.GetType Is GetType(String) Then
                            Dim strVal As String = itm.Value.ToString.ToLower
                            ' Only these two strings select the output type. Every other string,
                            ' lowercased, becomes the height option.
                            If strVal = "lwpoly" Or strVal = "3dfeatureline" Then
                                FL_Type = strVal
                            Else
                                heightOf = strVal
                            End If
                        End If
                    Next
                    If PipeColl.Any = False Then
                        rbResult.Add(New TypedValue(RTSTR, "There are no pressure pipes passed!"))
                        tx.Commit()
                        Return rbResult
                    End If
                End If

                Dim objIds As List(Of ObjectId)
                ' The helper gets this transaction and database, so whatever it creates is kept
                ' only by the commit below and is rolled back if an exception skips it.
                objIds = PressuePipeFeatureLines.RunCommand(tx, db, PipeColl, FL_Type, heightOf)
                For Each oj As ObjectId In objIds
                    ' Each returned id becomes an RTENAME, which LISP receives as an entity name.
                    rbResult.Add(New TypedValue(RTENAME, oj))
                Next
                tx.Commit()
            End Using

            Return rbResult
        Catch ex As System.Exception
            Return New ResultBuffer(New TypedValue(RTNIL))

        End Try
    End Function

    ''' <summary>
    ''' Lists a part family of a pipe part
    ''' </summary>
    ''' <param name="args"></param>
    ''' <returns></returns>
    <LispFunctionAttribute("CE_ListPipePartFamily")>
    Public Shared Function CE_ListPipePartFamily(args As ResultBuffer) As ResultBuffer

        ' Exactly one argument, the pipe's ObjectId, is required; any other count returns Nothing.
        If args Is Nothing Then Return Nothing
        If UBound(args.AsArray) <> 0 Then Return Nothing

        Dim tv As TypedValue

        tv = args.AsArray(0)
        If tv.Value Is Nothing Then Return Nothing

        Dim oid1 As ObjectId = tv.Value
        ' OldIdPtr gives the numeric id that the COM ObjectIdToObject call expects, which links
        ' the .NET id to the COM object.
        Dim olongId As Long = oid1.OldIdPtr.ToInt64
        Dim oobject As Object = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(olongId)

        ' Only gravity pipes (AeccPipe) are handled; any other object returns Nothing.
        If TypeOf oobject Is AeccPipe = False Then Return Nothing

        Dim cePipe As AeccPipe = CType(oobject, AeccPipe)

        If cePipe Is Nothing Then Return Nothing

        Dim resultBuf As New ResultBuffer

        Dim cePartFam As AeccPartFamily = cePipe.PartFamily

        Dim Index, Index2 As Integer
        Dim pDataField As AeccPartDataField
        Dim pSizeFilt As AeccPartSizeFilter
        Dim sName As String

        ' For each size filter, builds a sub-buffer holding one entry per part data field, with
        ' its tag and description. Each filter's buffer is then added to the result under the
        ' filter's name.
        For Index = 0 To cePartFam.SizeFilters.Count - 1
            pSizeFilt = cePartFam.SizeFilters.Item(Index)
            sName = pSizeFilt.Name
            Dim sizeRb As New ResultBuffer

            For Index2 = 0 To pSizeFilt.PartDataRecord.Count - 1
                pDataField = CType(pSizeFilt.PartDataRecord.Item(Index2), AeccPartDataField)
                Dim pdRb As New ResultBuffer

                Dim partDataName As String = pDataField.Name
                ' Tag is converted with ToString before it is added as a string entry.
                ceResultBuffer.AddStringToResult(pdRb, "tag", pDataField.Tag.ToString)
                ceResultBuffer.AddStringToResult(pdRb, "description", pDataField.Description)

                ceResultBuffer.AddResultBufferToResult(sizeRb, partDataName, pdRb)
            Next

            ' Entries are keyed by size filter name, so two filters with the same name would both
            ' appear under that name.
            ceResultBuffer.AddResultBufferToResult(resultBuf, pSizeFilt.Name, sizeRb)
        Next

        Return resultBuf

    End Function

    ''' <summary>
    ''' Returns the pipe info
    ''' </summary>
    ''' <param name="args"></param>
    ''' <returns></returns>
    <LispFunctionAttribute("CE_PipeInfo")>
    Public Shared Function CE_PipeInfo(args As ResultBuffer) As ResultBuffer

        If args Is Nothing Then Return Nothing
        ' Exactly two arguments are required: the pipe id and a point selector.
        If UBound(args.AsArray) <> 1 Then Return Nothing

        Dim tv As TypedValue

        tv = args.AsArray(0)
        If tv.Value Is Nothing Then Return Nothing

        Dim oid1 As ObjectId = tv.Value
        Dim olongId As Long = oid1.OldIdPtr.ToInt64
        Dim oobject As Object = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(olongId)

        If TypeOf oobject Is AeccPipe = False Then Return Nothing

        Dim cePipe As AeccPipe = CType(oobject, AeccPipe)

        If cePipe Is Nothing Then Return Nothing


        Dim strTypeValue As String = args.AsArray(1).Value.ToString
        Dim sp As AeccGeoEntityPosition
        ' The selector is compared in upper case, so "endpoint" and "EndPoint" both pick the end
        ' point. Any other text returns Nothing.
        If strTypeValue.ToUpper = "STARTPOINT" Then
            sp = cePipe.StartPoint
        ElseIf strTypeValue.ToUpper = "ENDPOINT" Then
            sp = cePipe.EndPoint
        Else
            Return Nothing
        End If
        Dim resultBuf As New ResultBuffer

        ' The point is returned as three reals, X, Y and Z, which LISP receives as the list (x y
        ' z).
        resultBuf.Add(New TypedValue(RTREAL, sp.X))
        resultBuf.Add(New TypedValue(RTREAL, sp.Y))
        resultBuf.Add(New TypedValue(RTREAL, sp.Z))


        Return resultBuf

    End Function

End Class
