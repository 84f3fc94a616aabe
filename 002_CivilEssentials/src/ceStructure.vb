' Wraps a Civil 3D pipe-network structure through its COM interop object and supplies shared
' helpers that resize a structure by rim elevation, sump elevation, sump depth or diameter,
' logging values before and after through DebugProc. Sump work reads connected pipes via
' ConnectedPipe and ConnectedPipesCount, which skip connection slots that throw, and takes a
' pipe's invert as end Z minus half its inner diameter. Depth-controlled edits run in a
' transaction on the active document, and diameter changes use the .NET Civil API with a shared
' PipeNetworkPartValues. Pick_From_Profile sets the structure that an instance's own members then
' act on.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices

Public Class ceStructure
    Private _Name As String
    Private _StructureSize As Double
    Private _RimElevation As Double
    Private _SumpElevation As Double
    Private _PartType As String
    Private _Description As String

    ''' <summary>
    ''' Both are set by Pick_From_Profile, which pairs a profile-view part with the plan structure
    ''' of the same name; instance members that take no structure argument act on _myStructure.
    ''' </summary>
    Private _myStructure As Autodesk.AECC.Interop.Pipe.AeccStructure
    Private _myProfileStructure As Autodesk.AECC.Interop.Pipe.AeccGraphProfileNetworkPart


    ''' <summary>
    ''' Shared by every instance, created on the first Update_Diameter call and reused for all later
    ''' resizes.
    ''' </summary>
    Public Shared PipeNetworkPartVals As PipeNetworkPartValues

    Public Sub New()
    End Sub

    Public Property MyStructure As Autodesk.AECC.Interop.Pipe.AeccStructure
        Get
            Return _myStructure
        End Get
        Set(value As Autodesk.AECC.Interop.Pipe.AeccStructure)
            _myStructure = value
        End Set
    End Property

    Public Property Description As String
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property

    Private _coverType As String


    Public Property CoverType As String
        Get
            Return _coverType
        End Get
        Set(value As String)
            _coverType = value
        End Set
    End Property

    Public Property MyProfileStructure As Autodesk.AECC.Interop.Pipe.AeccGraphProfileNetworkPart
        Get
            Return _myProfileStructure
        End Get
        Set(value As Autodesk.AECC.Interop.Pipe.AeccGraphProfileNetworkPart)
            _myProfileStructure = value
        End Set
    End Property

    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property

    Public Property StructureSize As Double
        Get
            Return _StructureSize
        End Get
        Set(value As Double)
            _StructureSize = value
        End Set
    End Property

    Public Property RimElevation As Double
        Get
            Return _RimElevation
        End Get
        Set(value As Double)
            _RimElevation = value
        End Set
    End Property

    Public Property SumpElevation As Double
        Get
            Return _SumpElevation
        End Get
        Set(value As Double)
            _SumpElevation = value
        End Set
    End Property

    Public Property PartType As String
        Get
            Return _PartType
        End Get
        Set(value As String)
            _PartType = value
        End Set
    End Property

    ''' <summary>
    ''' Computed from the stored fields rather than from the Civil object; for example, rim 105.0
    ''' and sump 99.2 give 5.8.
    ''' </summary>
    Public ReadOnly Property Depth As Double
        Get
            Return _RimElevation - _SumpElevation
        End Get
    End Property

#Region "double methods to update diameters and elevation"

    ''' <summary>
    ''' Tries first to resize to the requested sump elevation while keeping the current rim. If that
    ''' throws, it falls back: a depth-controlled structure is resized by pipe depths and given the
    ''' sump depth that puts the sump at the target. Then, if the elevation still differs, the
    ''' structure is switched to elevation control and the elevation is written directly.
    ''' </summary>
    Public Shared Sub Update_SumpElev(myStructure As Autodesk.AECC.Interop.Pipe.AeccStructure, SumpElevation As Double)
        Dim exclusionError As Boolean = False
        If myStructure Is Nothing Then Throw New Exception("ceStructure.Update_SumpDepth.myStructure")

        Try ' Try, If fails, try to change to SumpDepth

            myStructure.ResizeJunctionStructureByRimAndSumpElevations(GetGuid(myStructure), myStructure.RimElevation, SumpElevation)
        Catch ex As Exception
            exclusionError = True
        End Try

        If exclusionError = True Then

            Dim JunctionInver As Double
            ' JunctionInver is overwritten on every pass, so the invert used is the one from the
            ' last connected pipe; a pipe that does not start at this structure is taken to end
            ' there.
            For i As Integer = 0 To ConnectedPipesCount(myStructure) - 1
                Dim mypipe As Autodesk.AECC.Interop.Pipe.AeccPipe = ConnectedPipe(myStructure, i)

                If Not mypipe.StartStructure Is Nothing AndAlso mypipe.StartStructure.Handle = myStructure.Handle Then
                    JunctionInver = (mypipe.StartPoint.Z - (mypipe.InnerDiameterOrWidth / 2))
                Else
                    JunctionInver = (mypipe.EndPoint.Z - (mypipe.InnerDiameterOrWidth / 2))
                End If
            Next


            DebugProc.ddebug(1, String.Format("Before_Update_SumpDepth:name={0},SumpElevation= {1}, SumpDepth={2}, ToElev={3}, RimElev={4}, ControlBy={5}", _
                                              myStructure.Name, myStructure.SumpElevation, myStructure.SumpDepth, SumpElevation, myStructure.RimElevation, myStructure.ControlSumpBy))

            If myStructure.ControlSumpBy = Autodesk.AECC.Interop.Pipe.AeccStructureControlSumpBy.aeccDepth Then

                Try
                    myStructure.ResizeByPipeDepths()
                Catch ex As Exception
                    DebugProc.ddebug(1, "Exception occured on ResizeByPipeDepths")
                End Try
                Dim SumpDepth As Double
                ' Example: an invert of 99.7 and a target of 99.2 give a sump depth of 0.5.
                SumpDepth = JunctionInver - SumpElevation
                If SumpDepth <> myStructure.SumpDepth Then
                    myStructure.SumpDepth = SumpDepth
                End If
            End If


            ' This is an exact comparison, unlike the 0.0009 tolerance used by the other update
            ' methods in this class.
            If SumpElevation <> myStructure.SumpElevation Then
                myStructure.ControlSumpBy = Autodesk.AECC.Interop.Pipe.AeccStructureControlSumpBy.aeccElevation
                myStructure.SumpElevation = SumpElevation
            End If
        End If

        DebugProc.ddebug(1, String.Format("After_Update_SumpDepth:name={0},SumpElevation= {1}, SumpDepth={2}, ToElev={3}, RimElev={4}", _
                                     myStructure.Name, myStructure.SumpElevation, myStructure.SumpDepth, SumpElevation, myStructure.RimElevation))
    End Sub

    ''' <summary>
    ''' Acts on the structure set by Pick_From_Profile or MyStructure; when none is set, the shared
    ''' method throws.
    ''' </summary>
    Public Sub Update_SumpElev(sumpelev As Double)

        Update_SumpElev(_myStructure, sumpelev)

    End Sub


    ''' <summary>
    ''' Moves the sump so it lies SumpDepth below the lowest connected pipe invert.
    ''' Elevation-controlled structures get a computed sump elevation and a resize by rim and sump.
    ''' Depth-controlled structures get SumpDepth written and a resize by pipe depths inside a
    ''' transaction. Both branches ignore differences of 0.0009 or less.
    ''' </summary>
    Public Shared Sub Update_SumpDepth(myStructure As Autodesk.AECC.Interop.Pipe.AeccStructure, SumpDepth As Double)

        If myStructure Is Nothing Then Throw New Exception("ceStructure.Update_SumpDepth.myStructure")
        DebugProc.ddebug(1, String.Format("Before_Update_SumpDepth:name={0},SumpElevation= {1}, SumpDepth={2}, ToElev={3}, RimElev={4}, ControlBy={5}", _
                                     myStructure.Name, myStructure.SumpElevation, myStructure.SumpDepth, SumpDepth, myStructure.RimElevation, myStructure.ControlSumpBy))
        If myStructure.ControlSumpBy = Autodesk.AECC.Interop.Pipe.AeccStructureControlSumpBy.aeccElevation Then

            ' Starting value for the minimum; if it is still this value after the loop, no
            ' attached pipe end was found and nothing is changed.
            Dim JunctionInver As Double = 999999
            Dim JunctionTemp As Double
            Dim count = ConnectedPipesCount(myStructure)

            For i = 0 To count - 1
                ' Resetting JunctionTemp to the running minimum means a pipe attached at neither
                ' end leaves the minimum unchanged.
                JunctionTemp = JunctionInver
                Dim mypipe As Autodesk.AECC.Interop.Pipe.AeccPipe = ConnectedPipe(myStructure, i)
                If Not mypipe.StartStructure Is Nothing Then
                    If mypipe.StartStructure.ObjectID = myStructure.ObjectID Then
                        JunctionTemp = (mypipe.StartPoint.Z - (mypipe.InnerDiameterOrWidth / 2))
                    End If
                End If
                If Not mypipe.EndStructure Is Nothing Then
                    If mypipe.EndStructure.ObjectID = myStructure.ObjectID Then
                        JunctionTemp = (mypipe.EndPoint.Z - (mypipe.InnerDiameterOrWidth / 2))
                    End If
                End If
                If JunctionTemp < JunctionInver Then
                    JunctionInver = JunctionTemp
                End If
            Next

            If JunctionInver = 999999 Then
                'Nothing to do
            Else
                Dim toelv As Double

                ' Example: a lowest invert of 99.7 (pipe end Z 100.0, inner diameter 0.6) with
                ' SumpDepth 0.5 gives a target sump elevation of 99.2.
                toelv = JunctionInver - SumpDepth

                If Math.Abs(toelv - myStructure.SumpElevation) > 0.0009 Then
                    ' The elevation is written first, then the part is resized with the same rim
                    ' and the new sump through its part family GUID.
                    myStructure.SumpElevation = toelv
                    myStructure.ResizeJunctionStructureByRimAndSumpElevations(myStructure.PartFamily.Guid, myStructure.RimElevation, toelv)
                End If

            End If
            DebugProc.ddebug(1, String.Format("After_Update_SumpElev:name={0},SumpElevation= {1}, SumpDepth={2}, ToElev={3}, RimElev={4}", _
                                                      myStructure.Name, myStructure.SumpElevation, myStructure.SumpDepth, SumpDepth, myStructure.RimElevation))
        End If

        ' The elevation branch above does not change ControlSumpBy, so at most one of the two
        ' branches runs per call.
        If myStructure.ControlSumpBy = Autodesk.AECC.Interop.Pipe.AeccStructureControlSumpBy.aeccDepth Then
            If Math.Abs(SumpDepth - myStructure.SumpDepth) > 0.0009 Then

                Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                Dim db As Database = doc.Database
                Using tr As Transaction = db.TransactionManager.StartTransaction()

                    ' The COM ObjectID is turned into a database ObjectId so the object can be
                    ' fetched inside this transaction, and its COM wrapper is then edited. The
                    ' transaction is committed even when ResizeByPipeDepths throws, because that
                    ' exception is only logged.
                    Dim myObj As DBObject = tr.GetObject(New ObjectId(New IntPtr(myStructure.ObjectID)), OpenMode.ForRead)
                    Dim dbStructure As Autodesk.AECC.Interop.Pipe.AeccStructure = TryCast(myObj.AcadObject, Autodesk.AECC.Interop.Pipe.AeccStructure)
                    dbStructure.SumpDepth = SumpDepth
                    Try
                        dbStructure.ResizeByPipeDepths()
                    Catch ex As Exception
                        DebugProc.ddebug(1, "Exception occured on ResizeByPipeDepths")
                    End Try

                    tr.Commit()
                End Using

            End If
        End If
    End Sub
    ''' <summary>
    ''' Re-applies pipe-depth sizing to a depth-controlled structure inside a transaction on the
    ''' active document; elevation-controlled structures are left as they are.
    ''' </summary>
    Public Shared Sub Refresh_Sump(myStructure As Autodesk.AECC.Interop.Pipe.AeccStructure)
        If myStructure Is Nothing Then Throw New Exception("ceStructure.Update_SumpDepth.myStructure")
        If myStructure.ControlSumpBy = Autodesk.AECC.Interop.Pipe.AeccStructureControlSumpBy.aeccElevation Then

        End If

        If myStructure.ControlSumpBy = Autodesk.AECC.Interop.Pipe.AeccStructureControlSumpBy.aeccDepth Then

            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()

                Dim myObj As DBObject = tr.GetObject(New ObjectId(New IntPtr(myStructure.ObjectID)), OpenMode.ForRead)
                Dim dbStructure As Autodesk.AECC.Interop.Pipe.AeccStructure = TryCast(myObj.AcadObject, Autodesk.AECC.Interop.Pipe.AeccStructure)

                Try
                    dbStructure.ResizeByPipeDepths()
                Catch ex As Exception
                    DebugProc.ddebug(1, "Exception occured on ResizeByPipeDepths")
                End Try

                tr.Commit()
            End Using

        End If
    End Sub


    ''' <summary>
    ''' Returns the sump depth. Under depth control it is read directly; under elevation control it
    ''' is the lowest attached pipe invert minus the sump elevation, e.g. 99.7 − 99.2 = 0.5. With no
    ''' connected pipes, or under any other control mode, the result is 0.
    ''' </summary>
    Public Shared Function Calculate_SumpDepth(myStructure As Autodesk.AECC.Interop.Pipe.AeccStructure) As Double
        If myStructure Is Nothing Then Throw New Exception("ceStructure.Calculate_SumpDepth.myStructure")
        Dim x As Double
        If myStructure.ControlSumpBy = Autodesk.AECC.Interop.Pipe.AeccStructureControlSumpBy.aeccElevation Then

            Dim JunctionInver As Double = 999999
            Dim count = ConnectedPipesCount(myStructure)

            For i = 0 To count - 1
                ' x also serves as the per-pipe invert; seeding it with the running minimum keeps
                ' unattached pipes from lowering that minimum.
                x = JunctionInver
                Dim mypipe As Autodesk.AECC.Interop.Pipe.AeccPipe = ConnectedPipe(myStructure, i)
                If Not mypipe.StartStructure Is Nothing Then
                    If mypipe.StartStructure.ObjectID = myStructure.ObjectID Then
                        x = (mypipe.StartPoint.Z - (mypipe.InnerDiameterOrWidth / 2))
                    End If
                End If
                If Not mypipe.EndStructure Is Nothing Then
                    If mypipe.EndStructure.ObjectID = myStructure.ObjectID Then
                        x = (mypipe.EndPoint.Z - (mypipe.InnerDiameterOrWidth / 2))
                    End If
                End If
                If x < JunctionInver Then
                    JunctionInver = x
                End If
            Next

            If JunctionInver = 999999 Then
                'Nothing to do
            Else
                x = JunctionInver - myStructure.SumpElevation
            End If
        End If

        If myStructure.ControlSumpBy = Autodesk.AECC.Interop.Pipe.AeccStructureControlSumpBy.aeccDepth Then
            x = myStructure.SumpDepth
        End If
        Return x
    End Function

    ''' <summary>
    ''' Changes the rim by resizing through the part family GUID while keeping the current sump
    ''' elevation. Changes of 0.0009 or less are skipped, and a failed resize is ignored without any
    ''' log entry.
    ''' </summary>
    Public Shared Sub Update_RimElevation(myStructure As Autodesk.AECC.Interop.Pipe.AeccStructure, rimelev As Double)
        If myStructure Is Nothing Then Throw New Exception("ceStructure.Update_RimElevation.myStructure")
        DebugProc.ddebug(1, String.Format("Update_RimElevation:name={0},sumpDepth={1}, rimelev={2}, to={3}, sumpElev={4}", _
                                             myStructure.Name, myStructure.SumpDepth, myStructure.RimElevation, rimelev, myStructure.SumpElevation))
        If Math.Abs(myStructure.RimElevation - rimelev) > 0.0009 Then

            Try ' Try, If fails, try to change to SumpDepth
                myStructure.ResizeJunctionStructureByRimAndSumpElevations(GetGuid(myStructure), rimelev, myStructure.SumpElevation)
            Catch ex As Exception

            End Try
        End If
        DebugProc.ddebug(1, String.Format("Update_RimElevation-2:name={0},sumpDepth={1}, rimelev={2}, sumpElev={3}", _
                                             myStructure.Name, myStructure.SumpDepth, myStructure.RimElevation, myStructure.SumpElevation))
    End Sub
    ''' <summary>
    ''' Resizes the structure to a new inner diameter or width through the .NET Civil API. The COM
    ''' object is mapped to its ObjectId, opened for write in a new transaction and passed to
    ''' StructureExtensions.ResizeStructure with the shared part values. Equal diameters skip the
    ''' work, and any exception is logged rather than rethrown.
    ''' </summary>
    Public Shared Sub Update_Diameter(myStructure As Autodesk.AECC.Interop.Pipe.AeccStructure, NewDiameter As Double)
        If myStructure Is Nothing Then Throw New Exception("ceStructure.Update_Diameter.myStructure")
        DebugProc.ddebug(1, String.Format("Update_Diameter_before :name={0},Old Diameter={1}, to={2}", _
                                           myStructure.Name, myStructure.StructureInnerDiameterOrWidth.ToString, NewDiameter.ToString))
        If myStructure.StructureInnerDiameterOrWidth <> NewDiameter Then

            Try ' Try, If fails, try to change to SumpDepth
                Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                Dim db As Database = doc.Database
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    ' ResizeStructure needs these values, so they are built here once, on first
                    ' use.
                    If PipeNetworkPartVals Is Nothing Then PipeNetworkPartVals = New PipeNetworkPartValues(False)

                    Dim objid As ObjectId = DBObject.FromAcadObject(myStructure)
                    ' GetObject without a transaction argument uses the top transaction, which is
                    ' the one started just above.
                    Dim civilStructure As Autodesk.Civil.DatabaseServices.Structure = CType(objid.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Structure)
                    StructureExtensions.ResizeStructure(civilStructure, PipeNetworkPartVals, NewDiameter)
                    tr.Commit()
                End Using
            Catch ex As Exception
                DebugProc.ddebug(1, "Exception occured on ResizeStructure: " & ex.Message)
            End Try
        End If
        DebugProc.ddebug(1, String.Format("Update_Diameter_after :name={0},Old Diameter={1}, to={2}", _
                                           myStructure.Name, myStructure.StructureInnerDiameterOrWidth, NewDiameter))
    End Sub


#End Region

#Region "Pick Profile"
    ''' <summary>
    ''' Both overloads prefix the prompt with a line feed so it starts on a new command-line line.
    ''' </summary>
    Public Function Pick_From_Profile(ByVal ThePrompt As String) As Boolean
        Return Pick_From_Profile_core("" + vbLf + ThePrompt)
    End Function

    Public Function Pick_From_Profile() As Boolean
        Return Pick_From_Profile_core("" + vbLf + "Please pick a structure in profile: ")
    End Function
    ''' <summary>
    ''' Keeps prompting until the user picks a profile network part whose name matches a structure
    ''' in any pipe network of the active document, then stores both and returns True. Any prompt
    ''' status other than OK, such as a cancel, returns False and leaves the fields unchanged.
    ''' </summary>
    Private Function Pick_From_Profile_core(ByVal ThePrompt As String) As Boolean
        Dim Picked As Boolean = False

        While Picked = False

            Dim caddoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim ed As Editor = caddoc.Editor

            Dim poptions As PromptEntityOptions = _
                    New PromptEntityOptions(ThePrompt)
            Dim res As PromptEntityResult = GetEntityHelper.GetEntity(poptions, ed, "AeccDbGraphProfileNetworkPart")

            If res.Status = PromptStatus.OK Then

                Dim id As ObjectId = res.ObjectId
                ' The picked ObjectId's OldIdPtr is the numeric id the COM document uses to look
                ' up the object.
                Dim profilePart As Autodesk.AECC.Interop.Pipe.AeccGraphProfileNetworkPart = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(CLng(id.OldIdPtr))


                Dim PipeDoc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument = ceApp.PipeCOMApp.ActiveDocument

                Dim MyNetwoks As Autodesk.AECC.Interop.Pipe.AeccPipeNetworks = PipeDoc.PipeNetworks
                For Each Network As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork In MyNetwoks
                    For Each AECCMCMstr As Autodesk.AECC.Interop.Pipe.AeccStructure In Network.Structures

                        ' Matching is by name only; the first structure with that name across all
                        ' networks wins.
                        If AECCMCMstr.Name = profilePart.Name Then
                            Me._myProfileStructure = profilePart
                            Me._myStructure = AECCMCMstr
                            Picked = True
                            Exit For
                        End If

                    Next
                    ' Exit For leaves only the inner loop, so this second check is needed to stop
                    ' the outer loop.
                    If Picked = True Then Exit For
                Next
                If Picked = False Then
                    ' A pick that matches no structure reports the error, and the While loop
                    ' prompts again.
                    Print_To_Command_Line(vbLf & "Invalid response: Requires a structure in the profile.")
                End If
            Else
                Return False

            End If
        End While
        Return True
    End Function
#End Region

    ''' <summary>
    ''' Returns the index-th connected pipe that can actually be read, skipping slots where Item
    ''' throws ArgumentException. For example, if Item(0) throws and Item(1) works, index 0 returns
    ''' the pipe at slot 1. Returns Nothing when there are fewer readable pipes than index + 1.
    ''' </summary>
    Public Shared Function ConnectedPipe(ByVal myStructure As Autodesk.AECC.Interop.Pipe.AeccStructure, ByVal index As Integer) As Autodesk.AECC.Interop.Pipe.AeccPipe

        Dim found As Integer = -1
        Dim myPipe As Autodesk.AECC.Interop.Pipe.AeccPipe = Nothing
        Dim k As Integer = 0
        While found <> index AndAlso k < myStructure.ConnectedPipesCount
            Try

                myPipe = myStructure.Item(k)
                found += 1
            Catch ex As System.ArgumentException

            End Try
            k += 1
        End While
        ' The loop also ends when the slots run out; this line makes a short count return Nothing
        ' rather than the last pipe read.
        If found <> index Then myPipe = Nothing

        Return myPipe

    End Function

    ''' <summary>
    ''' Looks up a connected pipe by name in the given network, using the structure's
    ''' comma-separated ConnectedPipeNames; returns Nothing when i is beyond the list.
    ''' </summary>
    Public Shared Function ConnectedPipe(ByVal myStructure As Autodesk.AECC.Interop.Pipe.AeccStructure, ByVal i As Integer, ByVal Network As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork) As Autodesk.AECC.Interop.Pipe.AeccPipe

        Dim myPipe As Autodesk.AECC.Interop.Pipe.AeccPipe
        Dim AllPipes As String = myStructure.ConnectedPipeNames
        Dim arr As String() = AllPipes.Split(",")

        Dim name As String

        If UBound(arr) < i Then
            Return Nothing
        End If

        Try
            ' The lookup tries the untrimmed name first; if that throws, the network's pipes are
            ' scanned and compared by trimmed name.
            name = Trim(arr(i))
            myPipe = Network.Pipes.Item(arr(i))
        Catch ex As Exception
            myPipe = Nothing
            For j As Integer = 0 To Network.Pipes.Count - 1
                If Network.Pipes.Item(j).Name.Trim = name Then
                    myPipe = Network.Pipes.Item(j)
                    ' Setting j past the end stops the scan at the first match.
                    j = Network.Pipes.Count
                End If
            Next
        End Try
        Return myPipe
    End Function

    Public ReadOnly Property GetExitAngle As Double
        Get
            Return GetExitAngle(_myStructure)

        End Get
    End Property

    ''' <summary>
    ''' Measures, in radians, how far the nearest inflow pipe's direction lies from the outflow
    ''' direction. The first pass picks as outlet the pipe that drops away from this structure with
    ''' the lowest invert here. The second pass compares the plan direction to each other pipe's far
    ''' end with the direction to the outlet's far end and keeps the smallest difference. Returns -1
    ''' when there is no outlet or no inflow pipe.
    ''' </summary>
    Public Shared ReadOnly Property GetExitAngle(TheStructure As Autodesk.AECC.Interop.Pipe.AeccStructure) As Double
        Get

            Dim Mypipe As Autodesk.AECC.Interop.Pipe.AeccPipe
            Dim i1 As Double
            Dim i2 As Double
            Dim x As Double
            Dim y As Double

            Dim LowPipe As Autodesk.AECC.Interop.Pipe.AeccPipe

            Dim LowInvert As Double = 9999999
            Dim lowpoint As Point2d

            Dim smallestangle As Double = 9999999
            Dim angle As Double

            For i = 0 To TheStructure.ConnectedPipesCount - 1
                Try
                    Mypipe = ConnectedPipe(TheStructure, i)

                    Dim Found As Boolean = False
                    If Not Mypipe.StartStructure Is Nothing Then
                        If Mypipe.StartStructure.Handle = TheStructure.Handle Then
                            ' i1 is the invert at this structure and i2 the invert at the far end,
                            ' here taken as end Z minus the full inner diameter; x and y hold the
                            ' far end in plan.
                            i1 = (Mypipe.StartPoint.Z - Mypipe.InnerDiameterOrWidth)
                            i2 = (Mypipe.EndPoint.Z - Mypipe.InnerDiameterOrWidth)
                            x = Mypipe.EndPoint.X
                            y = Mypipe.EndPoint.Y
                            Found = True
                        End If
                    End If

                    ' A pipe that does not start here is treated as ending here.
                    If Found = False Then
                        i1 = (Mypipe.EndPoint.Z - Mypipe.InnerDiameterOrWidth)
                        i2 = (Mypipe.StartPoint.Z - Mypipe.InnerDiameterOrWidth)
                        x = Mypipe.StartPoint.X
                        y = Mypipe.StartPoint.Y
                    End If

                    ' i1 > i2 means the pipe falls away from the structure; among such pipes, the
                    ' one with the lowest i1 becomes the outlet.
                    If i1 > i2 Then
                        If LowPipe Is Nothing Then
                            LowPipe = Mypipe
                            LowInvert = i1
                            lowpoint = New Point2d(x, y)
                        Else
                            If i1 < LowInvert Then
                                LowPipe = Mypipe
                                LowInvert = i1
                                lowpoint = New Point2d(x, y)
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ' An error on one pipe is shown in a message box, and the loop moves on to the
                    ' next pipe.
                    MsgBox(ex.Message() + ":" + TheStructure.Name + ":" + i.ToString())
                End Try
            Next

            If LowPipe Is Nothing Then
                GoTo found1er
            End If

            Dim StrucPoint As Point2d = New Point2d(TheStructure.Position.X, TheStructure.Position.Y)
            Dim pt As Point2d
            pt = New Point2d

            For i = 0 To TheStructure.ConnectedPipesCount - 1
                Try
                    Mypipe = ConnectedPipe(TheStructure, i)

                    Dim Found As Boolean = False
                    If Not Mypipe.StartStructure Is Nothing Then
                        If Mypipe.StartStructure.Handle = TheStructure.Handle Then
                            i1 = (Mypipe.StartPoint.Z - Mypipe.InnerDiameterOrWidth)
                            i2 = (Mypipe.EndPoint.Z - Mypipe.InnerDiameterOrWidth)
                            x = Mypipe.EndPoint.X
                            y = Mypipe.EndPoint.Y
                            Found = True
                        End If
                    End If

                    If Found = False Then
                        i1 = (Mypipe.EndPoint.Z - Mypipe.InnerDiameterOrWidth)
                        i2 = (Mypipe.StartPoint.Z - Mypipe.InnerDiameterOrWidth)
                        x = Mypipe.StartPoint.X
                        y = Mypipe.StartPoint.Y
                    End If
                    pt = New Point2d(x, y)

                    ' i1 <= i2 selects pipes that rise away from the structure or are level, which
                    ' also excludes the outlet.
                    If i1 <= i2 Then
                        angle = StrucPoint.GetVectorTo(lowpoint).Angle
                        Dim a2 As Double = StrucPoint.GetVectorTo(pt).Angle
                        Dim a22 As Double = Math.Abs(angle - a2)
                        ' Folds the difference into the range 0 to π; for example, angles 6.1 and
                        ' 0.2 differ by 5.9, which becomes 2π − 5.9 ≈ 0.38.
                        If a22 > Math.PI Then a22 = 2 * Math.PI - a22
                        If a22 < smallestangle Then
                            smallestangle = a22
                        End If

                    End If
                Catch ex As Exception
                    MsgBox(ex.Message() + "::" + TheStructure.Name + "::" + i.ToString())
                End Try

            Next

found1er:
            ' smallestangle keeps its starting value when no pipe reached the comparison, which
            ' gives -1.
            If smallestangle < 9999999 Then
                Return smallestangle
            Else
                Return -1
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns one more than the highest index i for which ConnectedPipe returns a pipe, and 0 for
    ''' a Nothing structure. For example, with 3 slots where slot 1 throws, only indexes 0 and 1
    ''' find pipes, so the count is 2. An InvalidCastException or ArgumentException sets i past the
    ''' end, which ends the For loop early.
    ''' </summary>
    Public Shared Function ConnectedPipesCount(ByVal myStructure As Autodesk.AECC.Interop.Pipe.AeccStructure) As Integer

        Dim count As Integer = 0
        If myStructure Is Nothing Then
            count = 0
        Else
            Dim mypipecount As Integer = myStructure.ConnectedPipesCount
            For i = 0 To mypipecount - 1
                Try
                    Dim mypipe = ConnectedPipe(myStructure, i)
                    If Not mypipe Is Nothing Then
                        count = i + 1
                    End If
                Catch ex As System.InvalidCastException
                    i = myStructure.ConnectedPipesCount
                Catch ex As System.ArgumentException
                    i = myStructure.ConnectedPipesCount
                End Try

            Next
        End If
        Return count

    End Function

    ''' <summary>
    ''' Counts leading slots that can be read directly through Item, stopping at the first
    ''' ArgumentException; e.g. slots 0 and 1 readable and slot 2 throwing give 2. Unlike
    ''' ConnectedPipesCount, it does not skip over unreadable slots.
    ''' </summary>
    Public Shared Function AlternateConnectedPipesCount(ByVal myStructure As Autodesk.AECC.Interop.Pipe.AeccStructure) As Integer

        Dim count As Integer = 0
        If myStructure Is Nothing Then
            count = 0
        Else
            Dim mypipecount As Integer = myStructure.ConnectedPipesCount
            For i = 0 To mypipecount - 1
                Try
                    Dim mypipe = myStructure.Item(i)
                    count = i + 1
                Catch ex As System.ArgumentException
                    i = myStructure.ConnectedPipesCount
                End Try
            Next
        End If
        Return count
    End Function

    ''' <summary>
    ''' Throughout this class, ResizeJunctionStructureByRimAndSumpElevations takes the part family
    ''' GUID as its first argument.
    ''' </summary>
    Private Shared Function GetGuid(ByVal myStructure As Autodesk.AECC.Interop.Pipe.AeccStructure) As String
        Dim Guid As String
        Guid = myStructure.PartFamily.Guid

        Return Guid

    End Function

    Private Function GetGuid() As String
        Dim Guid As String
        Guid = MyStructure.PartFamily.Guid

        Return Guid

    End Function

    ''' <summary>
    ''' Reads through MyStructure, so it fails when no structure has been set.
    ''' </summary>
    Private Function GetStructureFamily() As Autodesk.AECC.Interop.Pipe.AeccPartFamily
        Return MyStructure.PartFamily

    End Function

End Class
