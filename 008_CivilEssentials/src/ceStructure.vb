' Wraps one Civil 3D pipe network structure (the COM AeccStructure) with its profile part and
' cached values, and offers shared helpers that change or measure a structure's rim, sump and
' diameter. The sump helpers branch on the structure's ControlSumpBy mode. When it is by sump
' elevation, they find the lowest invert of the pipes connected at this structure and work from
' it. When it is by depth, they set SumpDepth and call ResizeByPipeDepths inside a transaction on
' the active document. Every invert search reads pipes through ConnectedPipe and
' ConnectedPipesCount, which skip pipe slots that throw. Instance members act on _myStructure,
' which is set through MyStructure or by Pick_From_Profile.
Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AECC.Interop.Pipe
Imports CivDb = Autodesk.Civil.DatabaseServices

Public Class ceStructure
    Private _Name As String
    Private _StructureSize As Double
    Private _RimElevation As Double
    Private _SumpElevation As Double
    Private _PartType As String
    Private _Description As String
    ''' <summary>
    ''' The structure that the instance Update_SumpElev and GetExitAngle act on. It is Nothing until
    ''' MyStructure or Pick_From_Profile sets it, and Update_SumpElev then throws.
    ''' </summary>
    Private _myStructure As AeccStructure
    Private _myProfileStructure As AeccGraphProfileNetworkPart
    ''' <summary>
    ''' Shared by every instance and every call. Update_Diameter creates it with False the first
    ''' time it is Nothing and reuses it afterwards.
    ''' </summary>
    Public Shared PipeNetworkPartVals As PipeNetworkPartValues
    Private _coverType As String

    Public Sub New()
    End Sub

    Public Property MyStructure() As AeccStructure
        Get
            Return _myStructure
        End Get
        Set
            _myStructure = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set
            _Description = Value
        End Set
    End Property

    Public Property CoverType() As String
        Get
            Return _coverType
        End Get
        Set(value As String)
            _coverType = value
        End Set
    End Property

    Public Property MyProfileStructure() As AeccGraphProfileNetworkPart
        Get
            Return _myProfileStructure
        End Get
        Set
            _myProfileStructure = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set
            _Name = Value
        End Set
    End Property

    Public Property StructureSize() As Double
        Get
            Return _StructureSize
        End Get
        Set
            _StructureSize = Value
        End Set
    End Property

    Public Property RimElevation() As Double
        Get
            Return _RimElevation
        End Get
        Set
            _RimElevation = Value
        End Set
    End Property

    Public Property SumpElevation() As Double
        Get
            Return _SumpElevation
        End Get
        Set
            _SumpElevation = Value
        End Set
    End Property

    Public Property PartType() As String
        Get
            Return _PartType
        End Get
        Set
            _PartType = Value
        End Set
    End Property

    ''' <summary>
    ''' Computed from the cached fields, not read from the structure, so it is only as current as
    ''' the last RimElevation and SumpElevation assignments. Example: rim 100.5 and sump 92.0 give
    ''' 8.5, and it is 0 when neither is set.
    ''' </summary>
    Public ReadOnly Property Depth() As Double
        Get
            Return _RimElevation - _SumpElevation
        End Get
    End Property

    ''' <summary>
    ''' Tries a direct resize first. If that throws, it falls back to the lowest connected-pipe
    ''' invert and the structure's sump control mode. The fallback can switch the structure to
    ''' control by sump elevation, which changes how Update_SumpDepth and Calculate_SumpDepth treat
    ''' it later.
    ''' </summary>
    Public Shared Sub Update_SumpElev(ByVal myStructure As AeccStructure, ByVal SumpElevation As Double)
        Dim hasexception As Boolean = False
        If myStructure Is Nothing Then
            Throw New System.Exception("ceStructure.Update_SumpDepth.myStructure")
        End If
        Try
            ' Keeps the current rim and asks for the new sump. Any exception is absorbed here and
            ' only selects the fallback below.
            myStructure.ResizeJunctionStructureByRimAndSumpElevations(GetGuid(myStructure), myStructure.RimElevation, SumpElevation)
        Catch ex As System.Exception
            hasexception = True
        End Try
        If hasexception Then
            Dim pipeNew As AeccPipe
            Dim ipipe As Integer
            Dim maxpipeinvert As Double
            ' Sentinel start value, so the first pipe found always replaces it. With no connected
            ' pipes it stays at the sentinel.
            Dim mininvert As Double = 999999
            'We sometime runs into error when code tring to match rim and sump elevation. 
            ' here we will just move sump elevation to the lowest invert allowed.
            For ipipe = 0 To ConnectedPipesCount(myStructure) - 1
                pipeNew = ConnectedPipe(myStructure, ipipe)
                ' The pipe end at this structure is chosen by Handle. When the start structure is
                ' not this one, the end point is taken. The invert is the centerline Z minus half
                ' the inner diameter, for example Z 96.0 with diameter 1.5 gives 95.25.
                If pipeNew.StartStructure IsNot Nothing AndAlso pipeNew.StartStructure.Handle = myStructure.Handle Then
                    maxpipeinvert = pipeNew.StartPoint.Z - pipeNew.InnerDiameterOrWidth / 2
                Else
                    maxpipeinvert = pipeNew.EndPoint.Z - pipeNew.InnerDiameterOrWidth / 2
                End If
                If maxpipeinvert < mininvert Then mininvert = maxpipeinvert
            Next

            DebugProc.ddebug(1, String.Format("Before_Update_SumpDepth:name={0},SumpElevation= {1}, SumpDepth={2}, ToElev={3}, RimElev={4}, ControlBy={5}, MinPipeInvert={6}", _
                myStructure.Name, myStructure.SumpElevation, myStructure.SumpDepth, SumpElevation, myStructure.RimElevation, myStructure.ControlSumpBy, mininvert))
            ' Under depth control, the pipes are re-fitted first. Then the depth is set so that
            ' the sump lands on the requested elevation below the lowest invert.
            If myStructure.ControlSumpBy = AeccStructureControlSumpBy.aeccControlByDepth Then
                Dim depth As Double
                Try
                    myStructure.ResizeByPipeDepths()
                Catch ex As System.Exception
                    DebugProc.ddebug(1, "Exception occured on ResizeByPipeDepths")
                End Try
                ' Example: inverts 95.2 and 94.8 give mininvert 94.8, and a target of 93.0 gives a
                ' depth of 1.8.
                depth = mininvert - SumpElevation
                If depth <> myStructure.SumpDepth Then
                    myStructure.SumpDepth = depth
                End If

            End If
            ' Runs after the depth branch, so it only acts if the sump still differs. Control is
            ' switched to sump elevation before the assignment so that the elevation itself
            ' governs the sump.
            If SumpElevation <> myStructure.SumpElevation Then
                myStructure.ControlSumpBy = AeccStructureControlSumpBy.aeccControlBySumpElevation
                myStructure.SumpElevation = SumpElevation
            End If
        End If
        DebugProc.ddebug(1, String.Format("After_Update_SumpDepth:name={0},SumpElevation= {1}, SumpDepth={2}, ToElev={3}, RimElev={4}", _
                myStructure.Name, myStructure.SumpElevation, myStructure.SumpDepth, SumpElevation, myStructure.RimElevation))

    End Sub

    ''' <summary>
    ''' Uses the stored structure, so MyStructure or Pick_From_Profile must run first.
    ''' </summary>
    Public Sub Update_SumpElev(ByVal sumpelev As Double)
        Update_SumpElev(_myStructure, sumpelev)
    End Sub


    ''' <summary>
    ''' Under sump-elevation control, the depth is turned into an elevation below the lowest invert
    ''' at this structure. Under depth control, the depth is written and the structure is re-fitted
    ''' inside a transaction. Changes of 0.0009 or less are ignored in both modes.
    ''' </summary>
    Public Shared Sub Update_SumpDepth(ByVal myStructure As AeccStructure, ByVal SumpDepth As Double)
        If myStructure Is Nothing Then
            Throw New System.Exception("ceStructure.Update_SumpDepth.myStructure")
        End If
        DebugProc.ddebug(1, String.Format("Before_Update_SumpDepth:name={0},SumpElevation= {1}, SumpDepth={2}, ToElev={3}, RimElev={4}, ControlBy={5}", _
            myStructure.Name, myStructure.SumpElevation, myStructure.SumpDepth, SumpDepth, myStructure.RimElevation, myStructure.ControlSumpBy))
        ' First we need to determine how sump elev is control. If control by elevatin, then 
        If myStructure.ControlSumpBy = AeccStructureControlSumpBy.aeccControlBySumpElevation Then
            Dim ii As Integer
            Dim pipeinvert As Double
            Dim mininvert As Double = 999999
            Dim pipeNew As AeccPipe
            For ii = 0 To ceStructure.ConnectedPipesCount(myStructure) - 1
                ' Reset for each pipe, so a pipe whose ends both match neither ObjectID adds only
                ' the sentinel and leaves mininvert unchanged.
                pipeinvert = mininvert
                pipeNew = ceStructure.ConnectedPipe(myStructure, ii)
                ' I added check for circular reference below.  I had a case where top invert is 0 and so
                ' it compute min elev to zero and it bombed.
                If Not pipeNew.StartStructure Is Nothing AndAlso pipeNew.StartStructure.ObjectID = myStructure.ObjectID Then
                    pipeinvert = pipeNew.StartPoint.Z - pipeNew.InnerDiameterOrWidth / 2
                End If
                ' Checked after the start end, so a pipe with both ends on this structure uses its
                ' end point.
                If Not pipeNew.EndStructure Is Nothing AndAlso pipeNew.EndStructure.ObjectID = myStructure.ObjectID Then
                    pipeinvert = pipeNew.EndPoint.Z - pipeNew.InnerDiameterOrWidth / 2
                End If

                If pipeinvert < mininvert Then
                    mininvert = pipeinvert
                End If
            Next
            ' Applied only when at least one pipe matched. Example: lowest invert 94.8 and depth
            ' 1.5 give 93.3, which is written only if the current sump differs by more than
            ' 0.0009.
            If mininvert < 999999 Then
                pipeinvert = mininvert - SumpDepth
                If Math.Abs(pipeinvert - myStructure.SumpElevation) > 0.0009 Then
                    myStructure.SumpElevation = pipeinvert
                    myStructure.ResizeJunctionStructureByRimAndSumpElevations(myStructure.PartFamily.Guid, myStructure.RimElevation, pipeinvert)
                End If
            End If
            DebugProc.ddebug(1, String.Format("After_Update_SumpElev:name={0},SumpElevation= {1}, SumpDepth={2}, ToElev={3}, RimElev={4}", _
                    myStructure.Name, myStructure.SumpElevation, myStructure.SumpDepth, SumpDepth, myStructure.RimElevation))

        End If

        If myStructure.ControlSumpBy = AeccStructureControlSumpBy.aeccControlByDepth Then
            If Math.Abs(SumpDepth - myStructure.SumpDepth) > 0.0009 Then
                Using tr As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                    Dim myStructureAcad As AeccStructure
                    ' ObjectID is the raw pointer value. It is wrapped into an ObjectId so the
                    ' transaction can open the entity, and AcadObject returns the COM structure
                    ' whose depth is then set.
                    myStructureAcad = TryCast(tr.GetObject(New ObjectId(New IntPtr(myStructure.ObjectID)), OpenMode.ForRead).AcadObject, AeccStructure)
                    myStructureAcad.SumpDepth = SumpDepth
                    Try
                        myStructureAcad.ResizeByPipeDepths()
                    Catch ex As System.Exception
                        DebugProc.ddebug(1, "Exception occured on ResizeByPipeDepths")
                    End Try
                    ' Committed whether or not ResizeByPipeDepths threw, because that failure is
                    ' only logged.
                    tr.Commit()
                End Using
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only acts under depth control, where it re-runs ResizeByPipeDepths so the structure follows
    ''' the current pipe depths. In every other mode it does nothing.
    ''' </summary>
    Public Shared Sub Refresh_Sump(ByVal myStructure As AeccStructure)

        If myStructure Is Nothing Then
            Throw New System.Exception("ceStructure.Update_SumpDepth.myStructure")
        End If
        Dim sumpcontrolby As AeccStructureControlSumpBy = myStructure.ControlSumpBy
        If myStructure.ControlSumpBy = AeccStructureControlSumpBy.aeccControlByDepth Then
            Using tr As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                Dim myStructureAcad As AeccStructure
                myStructureAcad = TryCast(tr.GetObject(New ObjectId(New IntPtr(myStructure.ObjectID)), OpenMode.ForRead).AcadObject, AeccStructure)
                Try
                    myStructureAcad.ResizeByPipeDepths()
                Catch ex As System.Exception
                    DebugProc.ddebug(1, "Exception occured on ResizeByPipeDepths")
                End Try
                tr.Commit()
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Under sump-elevation control, the depth is measured from the lowest invert at this structure
    ''' down to the current sump, for example 94.8 − 93.3 = 1.5. Under depth control, the stored
    ''' SumpDepth is returned. With no connected pipes under sump-elevation control, or in any other
    ''' mode, the default 0 is returned.
    ''' </summary>
    Public Shared Function Calculate_SumpDepth(ByVal myStructure As AeccStructure) As Double
        If myStructure Is Nothing Then
            Throw New System.Exception("ceStructure.Calculate_SumpDepth.myStructure")
        End If
        Dim depth As Double
        If myStructure.ControlSumpBy = AeccStructureControlSumpBy.aeccControlBySumpElevation Then
            Dim ii As Integer
            Dim mininvert As Double = 999999
            Dim pipeNew As AeccPipe
            For ii = 0 To ceStructure.ConnectedPipesCount(myStructure) - 1
                ' depth holds each pipe's invert during the loop and is reset to the sentinel
                ' first, following the same pattern as Update_SumpDepth.
                depth = mininvert
                pipeNew = ceStructure.ConnectedPipe(myStructure, ii)
                ' I added check for circular reference below.  I had a case where top invert is 0 and so
                ' it compute min elev to zero and it bombed.
                If Not pipeNew.StartStructure Is Nothing AndAlso pipeNew.StartStructure.ObjectID = myStructure.ObjectID Then
                    depth = pipeNew.StartPoint.Z - pipeNew.InnerDiameterOrWidth / 2
                End If
                If Not pipeNew.EndStructure Is Nothing AndAlso pipeNew.EndStructure.ObjectID = myStructure.ObjectID Then
                    depth = pipeNew.EndPoint.Z - pipeNew.InnerDiameterOrWidth / 2
                End If

                If depth < mininvert Then
                    mininvert = depth
                End If
            Next
            If mininvert < 999999 Then
                depth = mininvert - myStructure.SumpElevation
            End If
        End If
        If myStructure.ControlSumpBy = AeccStructureControlSumpBy.aeccControlByDepth Then
            depth = myStructure.SumpDepth
        End If
        Return depth
    End Function

    ''' <summary>
    ''' Keeps the current sump and only resizes when the rim moves by more than 0.0009. A failure is
    ''' swallowed silently, so the second log line is the only sign of whether the rim changed.
    ''' </summary>
    Public Shared Sub Update_RimElevation(ByVal myStructure As AeccStructure, ByVal rimelev As Double)
        If myStructure Is Nothing Then
            Throw New System.Exception("ceStructure.Update_RimElevation.myStructure")
        End If
        DebugProc.ddebug(1, String.Format("Update_RimElevation:name={0},sumpDepth={1}, rimelev={2}, to={3}, sumpElev={4}", _
            myStructure.Name, myStructure.SumpDepth, myStructure.RimElevation, rimelev, myStructure.SumpElevation))
        If Math.Abs(myStructure.RimElevation - rimelev) > 0.0009 Then
            Try
                myStructure.ResizeJunctionStructureByRimAndSumpElevations(GetGuid(myStructure), rimelev, myStructure.SumpElevation)
            Catch ex As System.Exception
            End Try
        End If
        DebugProc.ddebug(1, String.Format("Update_RimElevation-2:name={0},sumpDepth={1}, rimelev={2}, sumpElev={3}", _
          myStructure.Name, myStructure.SumpDepth, myStructure.RimElevation, myStructure.SumpElevation))
    End Sub

    ''' <summary>
    ''' Resizes through the managed Structure object. The comparison is exact, so any difference
    ''' triggers a resize. Failures are logged, and the diameter read afterwards shows the
    ''' outcome.
    ''' </summary>
    Public Shared Sub Update_Diameter(ByVal myStructure As AeccStructure, ByVal NewDiameter As Double)
        If myStructure Is Nothing Then
            Throw New System.Exception("ceStructure.Update_Diameter.myStructure")
        End If
        DebugProc.ddebug(1, String.Format("Update_Diameter_before :name={0},Old Diameter={1}, to={2}", myStructure.Name, myStructure.StructureInnerDiameterOrWidth.ToString, NewDiameter.ToString))
        If myStructure.StructureInnerDiameterOrWidth <> NewDiameter Then
            Try
                Using tr As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                    ' Created lazily inside the transaction on the first resize and kept in the
                    ' shared field for later calls.
                    If PipeNetworkPartVals Is Nothing Then PipeNetworkPartVals = New PipeNetworkPartValues(False)

                    ' Converts the COM structure to its managed object, opens it for write in this
                    ' transaction, casts it to the Civil Structure type and hands it with the
                    ' shared part values to the ResizeStructure extension.
                    StructureExtensions.ResizeStructure(DirectCast(DBObject.FromAcadObject(myStructure).GetObject(OpenMode.ForWrite), CivDb.Structure), PipeNetworkPartVals, NewDiameter)
                    tr.Commit()
                End Using
            Catch ex As System.Exception
                DebugProc.ddebug(1, "Exception occured on ResizeStructure: " & ex.Message)
            End Try
        End If
        DebugProc.ddebug(1, String.Format("Update_Diameter_after :name={0},Old Diameter={1}, to={2}", myStructure.Name, myStructure.StructureInnerDiameterOrWidth, NewDiameter))

    End Sub

    ''' <summary>
    ''' Asks the user to pick a structure in a profile and links it to its pipe network structure
    ''' </summary>
    Public Function Pick_From_Profile(ByVal ThePrompt As String) As Boolean
        Return Pick_From_Profile_core(vbLf & ThePrompt)

    End Function
    Public Function Pick_From_Profile() As Boolean
        Return Pick_From_Profile_core(vbLf & "Please pick a structure in profile: ")

    End Function
    ''' <summary>
    ''' Repeats until the user cancels or a valid pick is found. The pick is limited to the profile
    ''' network part class by name. The pick is then matched to a pipe network structure by Name
    ''' only, searching every network, and the first match in enumeration order wins. It returns
    ''' False only on a non-OK prompt status.
    ''' </summary>
    Private Function Pick_From_Profile_core(ByVal ThePrompt As String) As Boolean
        Dim ec As Boolean = False
        While Not ec
            Dim ed As Editor = CivilEssentials.ceApp.Editor
            Dim prEntOpts As New PromptEntityOptions(ThePrompt)
            Dim prEntRes As PromptEntityResult = GetEntityHelper.GetEntity(prEntOpts, ed, "AeccDbGraphProfileNetworkPart")

            If prEntRes.Status <> PromptStatus.OK Then
                Return False
            End If
            Dim objectId1 As ObjectId = prEntRes.ObjectId
            Dim oStructure As AeccGraphProfileNetworkPart
            ' OldIdPtr gives the raw pointer that the COM document's ObjectIdToObject expects.
            oStructure = CType(ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(CLng(objectId1.OldIdPtr)), AeccGraphProfileNetworkPart)
            Dim oPipeDoc As Autodesk.AECC.Interop.UiPipe.AeccPipeDocument
            Dim oPipeNetworks As AeccPipeNetworks
            Dim oPipeNetwork As AeccPipeNetwork

            Dim oStructures As AeccStructures
            Dim oThisStruct As AeccStructure
            oPipeDoc = ceApp.PipeCOMApp.ActiveDocument
            oPipeNetworks = oPipeDoc.PipeNetworks
            For Each oPipeNetwork In oPipeNetworks '^ each NETWORK
                oStructures = oPipeNetwork.Structures
                For Each oThisStruct In oStructures '^ each STRUCTURE
                    ' A single Case is a plain name equality test. Exit For leaves only the
                    ' structures loop, and ec then ends the networks loop.
                    Select Case oThisStruct.Name
                        Case oStructure.Name
                            _myProfileStructure = oStructure
                            _myStructure = oThisStruct
                            ec = True
                            Exit For
                    End Select
                Next oThisStruct
                If ec = True Then Exit For
            Next oPipeNetwork
            ' A picked part with no same-named structure leaves ec False, so the message is
            ' printed and the prompt repeats.
            If Not ec Then
                Util.Print_To_Command_Line((vbLf & "Invalid response: Requires a structure in the profile."))
            End If
        End While
        Return True
    End Function
    ''' <summary>
    ''' Returns the index-th pipe among the raw slots that can be read, skipping slots that
    ''' throw ArgumentException. Example: if slot 1 throws, index 1 returns slot 2. Other
    ''' exceptions pass to the caller. Nothing is returned when index is not reached within
    ''' ConnectedPipesCount slots.
    ''' </summary>
    Shared Function ConnectedPipe(ByVal myStructure As AeccStructure, ByVal index As Integer) As AeccPipe
        ' i counts pipes read successfully and starts at -1, so the first readable slot becomes
        ' index 0. j walks the raw slots, and the loop stops as soon as i reaches index.
        Dim pipetemp As AeccPipe
        Dim i As Integer = -1
        Dim j As Integer
        pipetemp = Nothing
        j = 0
        Do While i <> index AndAlso j < myStructure.ConnectedPipesCount
            Try
                pipetemp = myStructure.ConnectedPipe(j)
                i = i + 1

            Catch ex As ArgumentException
            End Try
            j = j + 1
        Loop
        ' When fewer pipes are readable than index + 1, pipetemp still holds the last pipe read,
        ' so it is cleared here.
        If i <> index Then pipetemp = Nothing
        Return pipetemp
    End Function
    ''' <summary>
    ''' Looks a pipe up by name. The structure's ConnectedPipeNames is split on ", " and the i-th
    ''' name is looked up in Network.Pipes. Example: names "A, B" with i = 1 look up "B". An index
    ''' past the last name gives Nothing.
    ''' </summary>
    Shared Function ConnectedPipe(ByVal myStructure As AeccStructure, ByVal i As Integer, ByVal Network As AeccPipeNetwork) As AeccPipe
        ' Return connected pipe given index number. for index i begin at 0
        ' Array is defined in ConnectedPipeNames vector
        Dim PipeName As String
        Dim return_pipe As AeccPipe
        Dim Elements() As String
        Elements = Regex.Split(myStructure.ConnectedPipeNames, ", ")
        If UBound(Elements) >= i Then
            Try
                PipeName = Trim(Elements(i))
                ' The direct lookup uses the untrimmed name. If it throws, the trimmed name is
                ' compared against each pipe's trimmed name.
                return_pipe = Network.Pipes.Item(Elements(i))
            Catch ex As Exception
                return_pipe = Nothing
                Dim ii As Integer

                For ii = 0 To Network.Pipes.Count - 1
                    If Network.Pipes.Item(ii).Name.Trim = PipeName Then
                        return_pipe = Network.Pipes.Item(ii)
                        ' Setting ii to Count ends the For early, so the first pipe with that name
                        ' is kept.
                        ii = Network.Pipes.Count
                    End If
                Next
            End Try
        Else
            return_pipe = Nothing
        End If
        Return return_pipe
    End Function
    Public ReadOnly Property GetExitAngle As Double
        Get
            Return GetExitAngle(_myStructure)
        End Get
    End Property
    ''' <summary>
    ''' First pass: among pipes whose end at this structure is higher than their far end, it keeps
    ''' the one with the lowest near end and stores its far-end XY as lowerPoint. Second pass: for
    ''' pipes whose near end is at or below the far end, it measures the plan angle between
    ''' centre→lowerPoint and centre→that pipe's far end. It returns the smallest angle in radians,
    ''' or -1 if either set is empty.
    ''' </summary>
    Public Shared ReadOnly Property GetExitAngle(ByVal TheStructure As AeccStructure) As Double
        Get
            ' This function return the smallest deflection angle for this node.  Input is a structure object
            Dim pipetemp As AeccPipe
            Dim myTopless, myTopless0 As Double
            Dim myTopStartX, myTopStartY As Double
            Dim iPipe As Integer
            Dim lowestpipe As AeccPipe = Nothing

            Dim lowerPoint As Point2d
            Dim lowestInvert As Double = 9999999
            Dim SmallestDeflectionAngle As Double = 9999999
            For iPipe = 0 To TheStructure.ConnectedPipesCount - 1 '^ each PIPE in sequence of attachment to this STRUCTURE
                Try
                    pipetemp = ConnectedPipe(TheStructure, iPipe)
                    Dim usestart As Boolean = False
                    If pipetemp.StartStructure IsNot Nothing AndAlso pipetemp.StartStructure.Handle = TheStructure.Handle Then
                        ' Both ends subtract the full inner diameter, so the comparison below
                        ' comes down to comparing the two end Z values.
                        myTopless = pipetemp.StartPoint.Z - pipetemp.InnerDiameterOrWidth
                        myTopless0 = pipetemp.EndPoint.Z - pipetemp.InnerDiameterOrWidth
                        myTopStartX = pipetemp.EndPoint.X
                        myTopStartY = pipetemp.EndPoint.Y
                        usestart = True
                    End If
                    If Not usestart Then
                        myTopless = pipetemp.EndPoint.Z - pipetemp.InnerDiameterOrWidth
                        myTopless0 = pipetemp.StartPoint.Z - pipetemp.InnerDiameterOrWidth
                        myTopStartX = pipetemp.StartPoint.X
                        myTopStartY = pipetemp.StartPoint.Y
                    End If
                    If myTopless > myTopless0 Then
                        ' This pipe connect thru 2nd check
                        If lowestpipe Is Nothing Then
                            lowestpipe = pipetemp
                            lowestInvert = myTopless
                            lowerPoint = New Point2d(myTopStartX, myTopStartY)
                        Else
                            If myTopless < lowestInvert Then
                                lowestpipe = pipetemp
                                lowestInvert = myTopless
                                lowerPoint = New Point2d(myTopStartX, myTopStartY)
                            End If
                        End If
                    End If

                Catch ex As Exception
                    ' A pipe that throws is reported in a message box and skipped, and the loop
                    ' goes on with the next index.
                    MsgBox(ex.Message + ":" + TheStructure.Name + ":" + iPipe.ToString)
                End Try
            Next
            If Not lowestpipe Is Nothing Then
                ' we have found the lowest pipe, now find smallest angle
                Dim CenterPoint As Point2d = New Point2d(TheStructure.Position.X, TheStructure.Position.Y)
                Dim LowPoint As New Point2d
                ' Loop thru all pipe, find smallest deflection angle.
                For iPipe = 0 To TheStructure.ConnectedPipesCount - 1 '^ each PIPE in sequence of attachment to this STRUCTURE
                    Try
                        pipetemp = ConnectedPipe(TheStructure, iPipe)
                        Dim usestart As Boolean = False
                        If pipetemp.StartStructure IsNot Nothing AndAlso pipetemp.StartStructure.Handle = TheStructure.Handle Then
                            myTopless = pipetemp.StartPoint.Z - pipetemp.InnerDiameterOrWidth
                            myTopless0 = pipetemp.EndPoint.Z - pipetemp.InnerDiameterOrWidth
                            myTopStartX = pipetemp.EndPoint.X
                            myTopStartY = pipetemp.EndPoint.Y
                            usestart = True
                        End If
                        If Not usestart Then
                            myTopless = pipetemp.EndPoint.Z - pipetemp.InnerDiameterOrWidth
                            myTopless0 = pipetemp.StartPoint.Z - pipetemp.InnerDiameterOrWidth
                            myTopStartX = pipetemp.StartPoint.X
                            myTopStartY = pipetemp.StartPoint.Y
                        End If
                        LowPoint = New Point2d(myTopStartX, myTopStartY)
                        If myTopless <= myTopless0 Then
                            Dim v1 As Vector2d = CenterPoint.GetVectorTo(lowerPoint)
                            Dim v2 As Vector2d = CenterPoint.GetVectorTo(LowPoint)
                            Dim angle As Double = Math.Abs(v1.Angle - v2.Angle)
                            ' Folds the raw difference into 0..π. Example: angles 0 and 3π/2
                            ' differ by 4.712, which becomes 2π − 4.712 = 1.571, a right angle.
                            If angle > Math.PI Then angle = 2 * Math.PI - angle

                            If angle < SmallestDeflectionAngle Then SmallestDeflectionAngle = angle
                        End If

                    Catch ex As Exception
                        MsgBox(ex.Message + "::" + TheStructure.Name + "::" + iPipe.ToString)
                    End Try
                Next

            End If
            ' Still at the sentinel means no pipe reached the angle step.
            If SmallestDeflectionAngle < 999999 Then
                Return SmallestDeflectionAngle
            Else
                Return -1
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns one past the highest position p at which the skipping ConnectedPipe returned a pipe,
    ''' which is the number of readable pipes. Example: 3 raw slots with slot 1 unreadable give
    ''' pipes at p = 0 and p = 1 and Nothing at p = 2, so the result is 2. Nothing as input gives 0.
    ''' </summary>
    Shared Function ConnectedPipesCount(ByVal myStructure As AeccStructure) As Integer
        Dim p As Integer
        Dim ip As Integer = 0
        If myStructure Is Nothing Then
            ip = 0
        Else
            For p = 0 To myStructure.ConnectedPipesCount - 1
                Try
                    If ConnectedPipe(myStructure, p) IsNot Nothing Then
                        ip = p + 1
                    End If
                Catch ex As InvalidCastException
                    ' Setting p to the count makes Next step past the limit, so the loop ends at
                    ' the first such exception.
                    p = myStructure.ConnectedPipesCount
                Catch ex As ArgumentException
                    p = myStructure.ConnectedPipesCount
                End Try

            Next
        End If
        Return ip
    End Function
    ''' <summary>
    ''' Reads the raw slots directly, without skipping, and stops at the first ArgumentException. It
    ''' therefore counts only the leading readable slots: with slot 1 unreadable the result is 1,
    ''' where ConnectedPipesCount gives 2.
    ''' </summary>
    Shared Function AlternateConnectedPipesCount(ByVal myStructure As AeccStructure) As Integer
        Dim p As Integer
        Dim ip As Integer = 0
        If myStructure Is Nothing Then
            ip = 0
        Else
            For p = 0 To myStructure.ConnectedPipesCount - 1
                Try
                    Dim connected As AeccPipe = myStructure.ConnectedPipe(p)
                    ip = p + 1
                Catch ex As ArgumentException
                    p = myStructure.ConnectedPipesCount
                End Try
            Next
        End If
        Return ip
    End Function
    ''' <summary>
    ''' The part family Guid string is what the resize calls above pass along with the rim and sump
    ''' elevations.
    ''' </summary>
    Private Shared Function GetGuid(ByVal myStructure As AeccStructure) As String
        Dim guid As String = myStructure.PartFamily.Guid
        Return guid
    End Function
    ''' <summary>
    ''' The instance overloads read through MyStructure, so they need a structure to be set first.
    ''' </summary>
    Private Function GetGuid() As String
        Dim guid As String = MyStructure.PartFamily.Guid
        Return guid
    End Function
    Private Function GetStructureFamily() As AeccPartFamily
        Dim myfamily As AeccPartFamily
        myfamily = MyStructure.PartFamily
        Return myfamily
    End Function

End Class
