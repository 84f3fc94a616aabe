' Wraps a Civil 3D pipe network structure, keeping editable name, size, elevation and description
' values next to the COM structure and, after a profile pick, the matching profile part. Shared
' helpers change the sump by elevation or depth, the rim elevation and the diameter; each throws
' on a null structure and logs before and after values through DebugProc.ddebug. The sump helpers
' find the lowest pipe invert at the structure by walking ConnectedPipesCount and ConnectedPipe.
' Option Compare Text makes string comparisons here case-insensitive.
Option Compare Text
Imports Autodesk
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices

Public Class ceStructure
    Private _Name As String
    Private _StructureSize As Double
    Private _RimElevation As Double
    Private _SumpElevation As Double
    Private _PartType As String
    Private _Description As String
    Private _myStructure As AECC.Interop.Pipe.AeccStructure
    ''' <summary>
    ''' Shared by all instances and created lazily by Update_Diameter on its first resize, then
    ''' reused for every later resize.
    ''' </summary>
    Public Shared PipeNetworkPartVals As PipeNetworkPartValues
    ''' <summary>
    ''' Set only by a successful profile pick, together with _myStructure.
    ''' </summary>
    Private _myProfileStructure As AECC.Interop.Pipe.AeccGraphProfileNetworkPart
    Public Property MyStructure As AECC.Interop.Pipe.AeccStructure
        Get
            Return _myStructure
        End Get
        Set(value As AECC.Interop.Pipe.AeccStructure)
            _myStructure = value
        End Set
    End Property
    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property
    Private _coverType As String
    Public Property CoverType() As String
        Get
            Return _coverType
        End Get
        Set(value As String)
            _coverType = value
        End Set
    End Property
    Public Property MyProfileStructure() As AECC.Interop.Pipe.AeccGraphProfileNetworkPart
        Get
            Return _myProfileStructure
        End Get
        Set(value As AECC.Interop.Pipe.AeccGraphProfileNetworkPart)
            _myProfileStructure = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
    Public Property StructureSize() As Double
        Get
            Return _StructureSize
        End Get
        Set(ByVal value As Double)
            _StructureSize = value
        End Set
    End Property
    Public Property RimElevation() As Double
        Get
            Return _RimElevation
        End Get
        Set(ByVal value As Double)
            _RimElevation = value
        End Set
    End Property
    Public Property SumpElevation() As Double
        Get
            Return _SumpElevation
        End Get
        Set(ByVal value As Double)
            _SumpElevation = value
        End Set
    End Property
    Public Property PartType() As String
        Get
            Return _PartType
        End Get
        Set(ByVal value As String)
            _PartType = value
        End Set
    End Property
    ''' <summary>
    ''' Computed from the stored fields, not from the COM structure; for example, rim 105.0 and sump
    ''' 98.5 give 6.5.
    ''' </summary>
    Public ReadOnly Property Depth() As Double
        Get
            Return _RimElevation - _SumpElevation
        End Get
    End Property
    ''' <summary>
    ''' First tries a direct resize that keeps the current rim and uses the requested sump
    ''' elevation. If that COM call throws, it falls back to setting the sump properties directly,
    ''' measured against the lowest connected pipe invert.
    ''' </summary>
    Public Shared Sub Update_SumpElev(ByVal myStructure As AECC.Interop.Pipe.AeccStructure, ByVal SumpElevation As Double)
        'VBCSNT:ignore
        Dim haserror As Boolean = False
        If myStructure Is Nothing Then
            Throw New Exception("ceStructure.Update_SumpDepth.myStructure")
        End If
        Try
            myStructure.ResizeJunctionStructureByRimAndSumpElevations(ceStructure.GetGuid(myStructure), myStructure.RimElevation, SumpElevation)
        Catch ex As Exception
            haserror = True
        End Try
        ' The fallback runs only when the direct resize failed; a successful resize goes straight
        ' to the final log line.
        If (haserror) Then
            'VBCSNT:ignore
            Dim mypipe As AECC.Interop.Pipe.AeccPipe
            Dim i As Integer = 0
            Dim inv As Double
            ' 999999 serves as the starting minimum, so the first real invert replaces it.
            Dim minelev As Double = 999999
            For i = 0 To ConnectedPipesCount(myStructure) - 1
                mypipe = ConnectedPipe(myStructure, i)
                ' The structure is matched by Handle at the pipe start, and any other pipe is
                ' treated as ending here. The invert is the end Z minus half the inner diameter;
                ' for example, Z 100.0 with diameter 0.3 gives 99.85.
                If mypipe.StartStructure IsNot Nothing AndAlso mypipe.StartStructure.Handle = myStructure.Handle Then
                    inv = mypipe.StartPoint.Z - mypipe.InnerDiameterOrWidth / 2
                Else
                    inv = mypipe.EndPoint.Z - mypipe.InnerDiameterOrWidth / 2
                End If
                If inv < minelev Then minelev = inv
            Next


            DebugProc.ddebug(1, String.Format("Before_Update_SumpDepth:name={0},SumpElevation= {1}, SumpDepth={2}, ToElev={3}, RimElev={4}, ControlBy={5}, MinPipeInvert={6}", myStructure.Name, myStructure.SumpElevation, myStructure.SumpDepth, SumpElevation, myStructure.RimElevation, myStructure.ControlSumpBy, minelev))
            ' In depth mode the pipes are resized first, then the depth is set as the lowest
            ' invert minus the target elevation; for example, 99.85 - 99.35 = 0.5.
            If myStructure.ControlSumpBy = AECC.Interop.Pipe.AeccStructureControlSumpBy.aeccDepth Then
                Dim dep As Double
                Try
                    myStructure.ResizeByPipeDepths()
                Catch ex As Exception
                    DebugProc.ddebug(1, "Exception occured on ResizeByPipeDepths")
                End Try
                dep = minelev - SumpElevation
                If dep <> myStructure.SumpDepth Then
                    myStructure.SumpDepth = dep
                End If
            End If
            ' If the sump still does not sit at the target, control switches to elevation before
            ' the elevation is assigned. So after this fallback the structure is
            ' elevation-controlled whenever the target was not already met.
            If SumpElevation <> myStructure.SumpElevation Then
                myStructure.ControlSumpBy = AECC.Interop.Pipe.AeccStructureControlSumpBy.aeccElevation
                myStructure.SumpElevation = SumpElevation
            End If


        End If
        DebugProc.ddebug(1, String.Format("After_Update_SumpDepth:name={0},SumpElevation= {1}, SumpDepth={2}, ToElev={3}, RimElev={4}", myStructure.Name, myStructure.SumpElevation, myStructure.SumpDepth, SumpElevation, myStructure.RimElevation))
    End Sub

    ''' <summary>
    ''' Uses the wrapped structure, so it throws when no structure has been set or picked.
    ''' </summary>
    Public Sub Update_SumpElev(ByVal sumpelev As Double)
        Update_SumpElev(_myStructure, sumpelev)
    End Sub


    ''' <summary>
    ''' Applies a sump depth according to the current control mode. In elevation mode the depth
    ''' becomes an elevation below the lowest attached pipe invert. In depth mode SumpDepth is set
    ''' on the object reopened inside a transaction, and the structure is resized from pipe depths.
    ''' </summary>
    Public Shared Sub Update_SumpDepth(ByVal myStructure As AECC.Interop.Pipe.AeccStructure, ByVal SumpDepth As Double)
        'VBCSNT:ignore
        If myStructure Is Nothing Then
            Throw New Exception("ceStructure.Update_SumpDepth.myStructure")
        End If
        DebugProc.ddebug(1, String.Format("Before_Update_SumpDepth:name={0},SumpElevation= {1}, SumpDepth={2}, ToElev={3}, RimElev={4}, ControlBy={5}", myStructure.Name, myStructure.SumpElevation, myStructure.SumpDepth, SumpDepth, myStructure.RimElevation, myStructure.ControlSumpBy))
        If myStructure.ControlSumpBy = AECC.Interop.Pipe.AeccStructureControlSumpBy.aeccElevation Then
            Dim ii As Integer
            Dim zinv As Double
            Dim ThePipe As AECC.Interop.Pipe.AeccPipe
            Dim minelev As Double = 999999
            For ii = 0 To ceStructure.ConnectedPipesCount(myStructure) - 1
                ' zinv is reset to the current minimum for each pipe, so a pipe attached at
                ' neither end (matched by ObjectID) cannot lower it. When both ends match, the end
                ' point's invert is the one used.
                zinv = minelev
                ThePipe = ConnectedPipe(myStructure, ii)
                If ThePipe.StartStructure IsNot Nothing Then
                    If ThePipe.StartStructure.ObjectID = myStructure.ObjectID Then
                        zinv = ThePipe.StartPoint.Z - ThePipe.InnerDiameterOrWidth / 2
                    End If
                End If
                If ThePipe.EndStructure IsNot Nothing Then
                    If ThePipe.EndStructure.ObjectID = myStructure.ObjectID Then
                        zinv = ThePipe.EndPoint.Z - ThePipe.InnerDiameterOrWidth / 2
                    End If
                End If
                If zinv < minelev Then minelev = zinv

            Next
            'VBCSNT:ignore
            If minelev < 999999 Then
                zinv = minelev - SumpDepth
                If Math.Abs(zinv - myStructure.SumpElevation) > 0.0009 Then
                    myStructure.SumpElevation = zinv
                    myStructure.ResizeJunctionStructureByRimAndSumpElevations(myStructure.PartFamily.Guid, myStructure.RimElevation, zinv)
                End If
            End If
            DebugProc.ddebug(1, String.Format("After_Update_SumpElev:name={0},SumpElevation= {1}, SumpDepth={2}, ToElev={3}, RimElev={4}", myStructure.Name, myStructure.SumpElevation, myStructure.SumpDepth, SumpDepth, myStructure.RimElevation))


        End If

        ' A separate If rather than Else, so the control mode is read again after the elevation
        ' branch.
        If myStructure.ControlSumpBy = AECC.Interop.Pipe.AeccStructureControlSumpBy.aeccDepth Then
            If Math.Abs(SumpDepth - myStructure.SumpDepth) > 0.0009 Then
                ' The structure is reopened by its ObjectID in a transaction on the active
                ' document's database, so the depth change and resize are committed together. A
                ' failed resize is only logged, and the new depth is still committed.
                Using trans As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                    'VBCSNT:ignore
                    Dim myAcadObj As AECC.Interop.Pipe.AeccStructure = TryCast(trans.GetObject(New ObjectId(New IntPtr(myStructure.ObjectID)), OpenMode.ForRead).AcadObject, AECC.Interop.Pipe.AeccStructure)
                    myAcadObj.SumpDepth = SumpDepth
                    Try
                        myAcadObj.ResizeByPipeDepths()
                    Catch ex As Exception
                        DebugProc.ddebug(1, "Exception occured on ResizeByPipeDepths")
                    End Try

                    trans.Commit()
                End Using
            End If

        End If
    End Sub
    ''' <summary>
    ''' Acts only on depth-controlled structures, recomputing their size from pipe depths inside a
    ''' committed transaction so the sump follows changes in pipe inverts. Elevation-controlled
    ''' structures are left untouched.
    ''' </summary>
    Public Shared Sub Refresh_Sump(ByVal myStructure As AECC.Interop.Pipe.AeccStructure)
        'VBCSNT:ignore
        If myStructure Is Nothing Then
            Throw New Exception("ceStructure.Update_SumpDepth.myStructure")
        End If

        If myStructure.ControlSumpBy = AECC.Interop.Pipe.AeccStructureControlSumpBy.aeccDepth Then

            Using trans As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                'VBCSNT:ignore
                Dim myAcadObj As AECC.Interop.Pipe.AeccStructure = TryCast(trans.GetObject(New ObjectId(New IntPtr(myStructure.ObjectID)), OpenMode.ForRead).AcadObject, AECC.Interop.Pipe.AeccStructure)
                Try
                    myAcadObj.ResizeByPipeDepths()
                Catch ex As Exception
                    DebugProc.ddebug(1, "Exception occured on ResizeByPipeDepths")
                End Try
                trans.Commit()
            End Using

        End If
    End Sub
    ''' <summary>
    ''' Returns the sump's depth below the lowest attached pipe invert in elevation mode, or the
    ''' stored SumpDepth in depth mode. With no connected pipes the loop never runs and 0 is
    ''' returned. If pipes exist but none is attached, dep keeps the 999999 starting value.
    ''' </summary>
    Public Shared Function Calculate_SumpDepth(ByVal myStructure As AECC.Interop.Pipe.AeccStructure) As Double
        'VBCSNT:ignore
        If myStructure Is Nothing Then
            Throw New Exception("ceStructure.Calculate_SumpDepth.myStructure")
        End If
        Dim dep As Double
        If myStructure.ControlSumpBy = AECC.Interop.Pipe.AeccStructureControlSumpBy.aeccElevation Then
            Dim ii As Integer
            Dim ThePipe As AECC.Interop.Pipe.AeccPipe
            Dim minelev As Double = 999999

            For ii = 0 To ConnectedPipesCount(myStructure) - 1
                dep = minelev
                ThePipe = ConnectedPipe(myStructure, ii)
                If ThePipe.StartStructure IsNot Nothing Then
                    If ThePipe.StartStructure.ObjectID = myStructure.ObjectID Then
                        dep = ThePipe.StartPoint.Z - ThePipe.InnerDiameterOrWidth / 2
                    End If
                End If
                If ThePipe.EndStructure IsNot Nothing Then
                    If ThePipe.EndStructure.ObjectID = myStructure.ObjectID Then
                        dep = ThePipe.EndPoint.Z - ThePipe.InnerDiameterOrWidth / 2
                    End If
                End If
                If dep < minelev Then minelev = dep

            Next
            If minelev < 999999 Then
                ' For example, lowest invert 99.85 and sump elevation 99.35 give a depth of 0.5.
                dep = minelev - myStructure.SumpElevation
            End If

        End If
        If myStructure.ControlSumpBy = AECC.Interop.Pipe.AeccStructureControlSumpBy.aeccDepth Then
            dep = myStructure.SumpDepth
        End If
        Return dep
    End Function

    ''' <summary>
    ''' Resizes to the new rim while keeping the current sump elevation, but only when the rim
    ''' differs by more than 0.0009. Any exception from the resize is swallowed, so only the second
    ''' log line shows whether the change took effect.
    ''' </summary>
    Public Shared Sub Update_RimElevation(ByVal myStructure As AECC.Interop.Pipe.AeccStructure, ByVal rimelev As Double)
        'VBCSNT:ignore
        If myStructure Is Nothing Then
            Throw New Exception("ceStructure.Update_RimElevation.myStructure")
        End If


        DebugProc.ddebug(1, String.Format("Update_RimElevation:name={0},sumpDepth={1}, rimelev={2}, to={3}, sumpElev={4}", myStructure.Name, myStructure.SumpDepth, myStructure.RimElevation, rimelev, myStructure.SumpElevation))
        If Math.Abs(myStructure.RimElevation - rimelev) > 0.0009 Then
            Try
                myStructure.ResizeJunctionStructureByRimAndSumpElevations(ceStructure.GetGuid(myStructure), rimelev, myStructure.SumpElevation)
            Catch ex As Exception

            End Try
        End If
        DebugProc.ddebug(1, String.Format("Update_RimElevation-2:name={0},sumpDepth={1}, rimelev={2}, sumpElev={3}", myStructure.Name, myStructure.SumpDepth, myStructure.RimElevation, myStructure.SumpElevation))
    End Sub
    ''' <summary>
    ''' Resizes through the managed Civil API rather than COM: the COM object is converted to its
    ''' DBObject, opened for write in a transaction, and resized with the shared part values. If
    ''' anything throws, the message is logged, the transaction is disposed without commit, and the
    ''' structure stays as it was.
    ''' </summary>
    Public Shared Sub Update_Diameter(ByVal myStructure As AECC.Interop.Pipe.AeccStructure, ByVal NewDiameter As Double)
        'VBCSNT:ignore
        If myStructure Is Nothing Then
            Throw New Exception("ceStructure.Update_Diameter.myStructure")
        End If
        DebugProc.ddebug(1, String.Format("Update_Diameter_before :name={0},Old Diameter={1}, to={2}", myStructure.Name, myStructure.StructureInnerDiameterOrWidth.ToString, NewDiameter.ToString))
        If myStructure.StructureInnerDiameterOrWidth <> NewDiameter Then

            Try
                Using trans As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()

                    ' Built on first use and kept in the shared field for later calls.
                    If PipeNetworkPartVals Is Nothing Then
                        PipeNetworkPartVals = New PipeNetworkPartValues(False)
                    End If

                    Dim wkstr As Autodesk.Civil.DatabaseServices.Structure = DBObject.FromAcadObject(myStructure).GetObject(OpenMode.ForWrite)
                    wkstr.ResizeStructure(PipeNetworkPartVals, NewDiameter)
                    trans.Commit()
                End Using
            Catch ex As Exception
                DebugProc.ddebug(1, "Exception occured on ResizeStructure: " & ex.Message)
            End Try
        End If
        DebugProc.ddebug(1, String.Format("Update_Diameter_after :name={0},Old Diameter={1}, to={2}", myStructure.Name, myStructure.StructureInnerDiameterOrWidth, NewDiameter))
    End Sub

    ''' <summary>
    ''' Both overloads prefix the prompt with a line feed so it starts on a fresh command line.
    ''' </summary>
    Public Function Pick_From_Profile(ByVal ThePrompt As String) As Boolean
        Return Pick_From_Profile_core(vbLf & ThePrompt)
    End Function
    Public Function Pick_From_Profile() As Boolean
        Return Pick_From_Profile_core(vbLf & "Please pick a structure in profile: ")
    End Function
    ''' <summary>
    ''' Repeats the prompt until the picked profile part's name matches a structure in any pipe
    ''' network of the active document, then stores both the profile part and that structure. Any
    ''' prompt status other than OK returns False, so True is returned only after a match.
    ''' </summary>
    Private Function Pick_From_Profile_core(ByVal ThePrompt As String) As Boolean
        Dim isselect As Boolean = False
        While Not isselect
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            Dim tmpEro As PromptEntityResult = GetEntityHelper.GetEntity(New PromptEntityOptions(ThePrompt), ed, "AeccDbGraphProfileNetworkPart")

            If tmpEro.Status <> PromptStatus.OK Then
                Return False
            End If
            Dim objid As ObjectId = tmpEro.ObjectId
            Dim ProfileStructure As AECC.Interop.Pipe.AeccGraphProfileNetworkPart
            ' OldIdPtr turns the managed ObjectId into the COM object through the Civil COM
            ' document.
            ProfileStructure = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(objid.OldIdPtr)
            Dim myNetworks As AECC.Interop.Pipe.AeccPipeNetworks = ceApp.PipeCOMApp.ActiveDocument.PipeNetworks
            'VBCSNT:ignore
            For Each mynetwork As AECC.Interop.Pipe.AeccPipeNetwork In myNetworks

                For Each item As AECC.Interop.Pipe.AeccStructure In mynetwork.Structures
                    ' Matching is by name only and case-insensitive under Option Compare Text. The
                    ' first structure with that name, in network and structure enumeration order,
                    ' is taken.
                    If item.Name = ProfileStructure.Name Then
                        _myProfileStructure = ProfileStructure
                        _myStructure = item
                        isselect = True
                        Exit For
                    End If

                Next
                ' Leaves the outer network loop as well once a match is stored.
                If isselect Then Exit For

            Next
            ' On no match the loop prompts again instead of returning.
            If Not isselect Then
                Util.Print_To_Command_Line(vbLf & "Invalid response: Requires a structure in the profile.")
            End If

        End While
        Return True
    End Function
    ''' <summary>
    ''' Returns the index-th pipe that can actually be read. Slots whose Item call throws
    ''' ArgumentException are skipped without being counted, so index counts readable pipes, not raw
    ''' slots; for example, if slot 1 throws, index 1 returns slot 2. Returns Nothing when fewer
    ''' than index + 1 pipes are readable.
    ''' </summary>
    Public Shared Function ConnectedPipe(ByVal myStructure As AECC.Interop.Pipe.AeccStructure, ByVal index As Integer) As AECC.Interop.Pipe.AeccPipe
        Dim i As Integer = -1
        Dim retPipe As AECC.Interop.Pipe.AeccPipe = Nothing
        Dim ii = 0
        While i <> index AndAlso ii < myStructure.ConnectedPipesCount
            Try
                retPipe = myStructure.Item(ii)
                i = i + 1
            Catch ex As ArgumentException
            End Try
            ii = ii + 1
        End While
        If i <> index Then retPipe = Nothing
        Return retPipe
    End Function
    ''' <summary>
    ''' Looks the pipe up by name instead. It splits ConnectedPipeNames on ", " and fetches the i-th
    ''' name from the network's Pipes; if that throws, it scans every pipe for a trimmed name match.
    ''' Returns Nothing when i is past the last name.
    ''' </summary>
    Public Shared Function ConnectedPipe(ByVal myStructure As AECC.Interop.Pipe.AeccStructure, ByVal i As Integer, ByVal Network As AECC.Interop.Pipe.AeccPipeNetwork) As AECC.Interop.Pipe.AeccPipe
        Dim names() As String
        Dim strName As String
        Dim retPipe As AECC.Interop.Pipe.AeccPipe
        names = Regex.Split(myStructure.ConnectedPipeNames, ", ")
        If UBound(names) >= i Then
            Try
                strName = Trim(names(i))
                retPipe = Network.Pipes.Item(names(i))
            Catch ex As Exception
                retPipe = Nothing
                'VBCSNT:ignore
                For j As Integer = 0 To Network.Pipes.Count - 1

                    If Network.Pipes.Item(j).Name.Trim = strName Then
                        retPipe = Network.Pipes.Item(j)
                        ' Setting j to Count ends the For loop at the next increment, keeping the
                        ' first match.
                        j = Network.Pipes.Count
                    End If
                Next

            End Try
        Else
            retPipe = Nothing
        End If
        Return retPipe
    End Function
    Public ReadOnly Property GetExitAngle As Double
        Get
            Return GetExitAngle(_myStructure)
        End Get
    End Property

    ''' <summary>
    ''' Finds the outlet: among pipes whose invert at the structure is above the invert at the far
    ''' end, the one with the lowest invert here, with its far end stored in pnt. It then measures,
    ''' from the structure position, the plan angle between the outlet and the far end of every pipe
    ''' not sloping away. Returns the smallest angle in radians, or -1.
    ''' </summary>
    Public Shared ReadOnly Property GetExitAngle(ByVal TheStructure As AECC.Interop.Pipe.AeccStructure) As Double
        Get
            Dim angle As Double
            Dim ThePipe As AECC.Interop.Pipe.AeccPipe
            'VBCSNT:ignore
            Dim i As Integer = 0

            Dim zmin As Double = 9999999
            Dim pmin As AECC.Interop.Pipe.AeccPipe = Nothing
            Dim zinv1 As Double
            Dim zinv2 As Double
            Dim x As Double
            Dim y As Double
            Dim pnt As Point2d
            Dim angmin As Double = 9999999
            For i = 0 To TheStructure.ConnectedPipesCount - 1
                Try
                    ThePipe = ConnectedPipe(TheStructure, i)
                    Dim gotit As Boolean = False
                    If ThePipe.StartStructure IsNot Nothing Then
                        If ThePipe.StartStructure.Handle = TheStructure.Handle Then
                            ' The same full diameter is subtracted at both ends, so zinv1 > zinv2
                            ' compares the end Z values. x and y hold the pipe's far end from the
                            ' structure.
                            zinv1 = ThePipe.StartPoint.Z - ThePipe.InnerDiameterOrWidth
                            zinv2 = ThePipe.EndPoint.Z - ThePipe.InnerDiameterOrWidth
                            x = ThePipe.EndPoint.X
                            y = ThePipe.EndPoint.Y
                            gotit = True
                        End If
                    End If
                    ' A pipe whose start is not this structure, or has no start structure, is
                    ' treated as ending here.
                    If Not gotit Then
                        zinv1 = ThePipe.EndPoint.Z - ThePipe.InnerDiameterOrWidth
                        zinv2 = ThePipe.StartPoint.Z - ThePipe.InnerDiameterOrWidth
                        x = ThePipe.StartPoint.X
                        y = ThePipe.StartPoint.Y
                    End If
                    If zinv1 > zinv2 Then
                        If pmin Is Nothing Then
                            pmin = ThePipe
                            zmin = zinv1
                            pnt = New Point2d(x, y)
                        Else
                            If zinv1 < zmin Then
                                pmin = ThePipe
                                zmin = zinv1
                                pnt = New Point2d(x, y)
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ' A failing pipe is reported in a message box and skipped, so the scan goes on
                    ' with the next pipe.
                    MsgBox(ex.Message & ":" & TheStructure.Name & ":" & i.ToString, MsgBoxStyle.OkOnly, Nothing)
                End Try
            Next
            If pmin IsNot Nothing Then
                Dim center As Point2d = New Point2d(TheStructure.Position.X, TheStructure.Position.Y)
                Dim angle_from_start As Double
                Dim pnt2 As New Point2d
                'VBCSNT:ignore
                For i = 0 To TheStructure.ConnectedPipesCount - 1
                    Try
                        ThePipe = ConnectedPipe(TheStructure, i)
                        Dim gotit As Boolean = False
                        If ThePipe.StartStructure IsNot Nothing Then
                            If ThePipe.StartStructure.Handle = TheStructure.Handle Then
                                zinv1 = ThePipe.StartPoint.Z - ThePipe.InnerDiameterOrWidth
                                zinv2 = ThePipe.EndPoint.Z - ThePipe.InnerDiameterOrWidth
                                x = ThePipe.EndPoint.X
                                y = ThePipe.EndPoint.Y
                                gotit = True
                            End If
                        End If
                        If Not gotit Then
                            zinv1 = ThePipe.EndPoint.Z - ThePipe.InnerDiameterOrWidth
                            zinv2 = ThePipe.StartPoint.Z - ThePipe.InnerDiameterOrWidth
                            x = ThePipe.StartPoint.X
                            y = ThePipe.StartPoint.Y
                        End If

                        pnt2 = New Point2d(x, y)
                        ' Only pipes at or below level toward the structure are compared, which
                        ' excludes the outlet, since it failed this test in the first loop.
                        If zinv1 <= zinv2 Then

                            ' The angle difference is folded into the range 0 to π. For example,
                            ' an outlet toward angle 0 and an inlet toward 5.5 rad give 5.5, which
                            ' becomes 2π - 5.5 ≈ 0.78.
                            angle_from_start = center.GetVectorTo(pnt).Angle
                            Dim ang2 As Double = center.GetVectorTo(pnt2).Angle
                            Dim diff As Double = (angle_from_start - ang2)
                            'VBCSNT:ignore
                            diff = Math.Abs(diff)
                            If diff > Math.PI Then
                                diff = (2 * Math.PI - diff)
                            End If
                            If diff < angmin Then angmin = diff
                        End If

                    Catch ex As Exception
                        MsgBox(ex.Message & "::" & TheStructure.Name & "::" & i.ToString, MsgBoxStyle.OkOnly, Nothing)
                    End Try
                Next

            End If
            ' -1 means no outlet was found, or no pipe qualified for comparison.
            If angmin < 999999 Then
                angle = angmin
            Else
                angle = -1
            End If
            'VBCSNT:ignore
            Return angle
        End Get

    End Property
    ''' <summary>
    ''' Returns 0 for Nothing; otherwise one more than the largest i for which ConnectedPipe finds a
    ''' pipe. Because ConnectedPipe skips unreadable slots, this equals the number of readable
    ''' pipes; for example, raw count 3 with slot 1 unreadable gives 2. A cast or argument exception
    ''' ends the scan by pushing i past the limit.
    ''' </summary>
    Public Shared Function ConnectedPipesCount(ByVal myStructure As AECC.Interop.Pipe.AeccStructure) As Integer
        Dim connectedcount As Integer = 0
        If myStructure Is Nothing Then
            connectedcount = 0
        Else
            Dim i As Integer
            'VBCSNT:ignore
            For i = 0 To myStructure.ConnectedPipesCount - 1
                Try
                    Dim mypipe As AECC.Interop.Pipe.AeccPipe = ConnectedPipe(myStructure, i)
                    If mypipe IsNot Nothing Then
                        connectedcount = i + 1
                    End If
                Catch ex As InvalidCastException
                    i = myStructure.ConnectedPipesCount
                Catch ex As ArgumentException
                    i = myStructure.ConnectedPipesCount
                End Try
            Next
        End If
        Return connectedcount
    End Function


    ''' <summary>
    ''' Counts raw slots directly through Item and stops at the first slot that throws
    ''' ArgumentException. For example, raw count 3 with slot 1 throwing gives 1, where
    ''' ConnectedPipesCount gives 2.
    ''' </summary>
    Public Shared Function AlternateConnectedPipesCount(ByVal myStructure As AECC.Interop.Pipe.AeccStructure) As Integer
        Dim connectedcount As Integer = 0
        If myStructure Is Nothing Then
            connectedcount = 0
        Else
            Dim i As Integer
            'VBCSNT:ignore
            For i = 0 To myStructure.ConnectedPipesCount - 1
                Try
                    'VBCSNT:ignore
                    Dim mypipe As AECC.Interop.Pipe.AeccPipe = myStructure.Item(i)
                    connectedcount = i + 1
                Catch ex As ArgumentException
                    i = myStructure.ConnectedPipesCount
                End Try
            Next
        End If
        Return connectedcount
    End Function
    ''' <summary>
    ''' Supplies the part family GUID that ResizeJunctionStructureByRimAndSumpElevations needs in
    ''' the sump and rim helpers.
    ''' </summary>
    Private Shared Function GetGuid(ByVal myStructure As AECC.Interop.Pipe.AeccStructure) As String
        Dim myfamily As AECC.Interop.Pipe.AeccPartFamily
        myfamily = myStructure.PartFamily
        Return myfamily.Guid
    End Function
    ''' <summary>
    ''' Instance forms read the wrapped structure, so they throw when none is set.
    ''' </summary>
    Private Function GetGuid() As String
        Dim myfamily As AECC.Interop.Pipe.AeccPartFamily
        myfamily = MyStructure.PartFamily
        Return myfamily.Guid
    End Function
    Private Function GetStructureFamily() As AECC.Interop.Pipe.AeccPartFamily

        Return MyStructure.PartFamily
    End Function
End Class
