' Creates missing point label styles, and pairs a Civil 3D pipe with the profile view part that
' draws it. A cePipe gets its pipe in one of three ways: the caller sets it, the user picks a part
' in a profile, or a handle is resolved. A handle may point at either a plan pipe or a profile
' part. A profile part is matched to its pipe by comparing its ModelPartId with each pipe's COM
' ObjectID across every network. Shared helpers find the network that holds a pipe or structure,
' and resize a pipe's start structure to a given sump.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports AeccDb = Autodesk.AECC.Interop.Pipe
Imports AeccUi = Autodesk.AECC.Interop.UiPipe
Imports Autodesk.AutoCAD.Colors
Imports System.Runtime.InteropServices
Public Class ceLabelStyle
    ''' <summary>
    ''' Looks up the style by name and treats any exception from the lookup as "missing", so an
    ''' existing style is never modified. Only the names PTNOR and PTNO get text component
    ''' adjustments after being added; any other name keeps the defaults of the newly added style.
    ''' </summary>
    Public Shared Sub IsPointLabelStylePtNoExisted(pointStyleName As String)
        Dim primary_ltsf As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        Dim pt_ltsf As Autodesk.AECC.Interop.Land.AeccLabelStyle

        Try
            pt_ltsf = primary_ltsf.PointLabelStyles(pointStyleName)
        Catch ex As Exception
            pt_ltsf = primary_ltsf.PointLabelStyles.Add(pointStyleName)
            Dim proper As Autodesk.AECC.Interop.Land.AeccLabelStyleProperties = pt_ltsf.LabelProperties
            Dim num As Double
            ' Feet drawings use an offset of 0.0041 and all other unit settings use 0.001.
            If (primary_ltsf.Settings.DrawingSettings.UnitZoneSettings.DrawingUnits = Autodesk.AECC.Interop.Land.AeccDrawingUnitType.aeccDrawingUnitFeet) Then
                num = 0.0041
            Else
                num = 0.001
            End If
            If pointStyleName = "PTNOR" Then
                pt_ltsf.TextComponents(0).AnchorPoint.Value = Autodesk.AECC.Interop.Land.AeccAnchorLocationType.aeccAnchorTopRight
                pt_ltsf.TextComponents(0).Attachment.Value = Autodesk.AECC.Interop.Land.AeccTextAttachmentType.aeccAttachTextBottomRight
                pt_ltsf.TextComponents(1).AnchorPoint.Value = Autodesk.AECC.Interop.Land.AeccAnchorLocationType.aeccAnchorMiddleCenter
                pt_ltsf.TextComponents(1).Attachment.Value = Autodesk.AECC.Interop.Land.AeccTextAttachmentType.aeccAttachTextBottomRight
                ' Shifts component 1 left by the unit offset, for example to -0.0041 in a feet
                ' drawing.
                pt_ltsf.TextComponents(1).XOffset.Value = num * -1
                pt_ltsf.TextComponents(2).AnchorPoint.Value = Autodesk.AECC.Interop.Land.AeccAnchorLocationType.aeccAnchorBottomRight
                pt_ltsf.TextComponents(2).Attachment.Value = Autodesk.AECC.Interop.Land.AeccTextAttachmentType.aeccAttachTextTopRight
            End If
            If pointStyleName = "PTNO" Then
                pt_ltsf.TextComponents(1).AnchorPoint.Value = Autodesk.AECC.Interop.Land.AeccAnchorLocationType.aeccAnchorMiddleCenter
                pt_ltsf.TextComponents(1).Attachment.Value = Autodesk.AECC.Interop.Land.AeccTextAttachmentType.aeccAttachTextBottomLeft
                ' Unlike PTNOR, this offset is positive, so component 1 is shifted right of its
                ' anchor.
                pt_ltsf.TextComponents(1).XOffset.Value = num
            End If
        End Try
    End Sub
End Class

Public Class cePipe
    ''' <summary>
    ''' The profile paths set both fields together. A handle to a plan pipe, or the property
    ''' setters, can leave the profile part Nothing.
    ''' </summary>
    Private _myPipe As AeccDb.AeccPipe
    Private _myProfilePipe As AeccDb.AeccGraphProfileNetworkPart
    Public Property MyPipe As AeccDb.AeccPipe
        Get
            Return _myPipe
        End Get
        Set(value As AeccDb.AeccPipe)
            _myPipe = value
        End Set
    End Property
    Public Property MyProfilePipe As AeccDb.AeccGraphProfileNetworkPart
        Get
            Return _myProfilePipe
        End Get
        Set(value As AeccDb.AeccGraphProfileNetworkPart)
            _myProfilePipe = value
        End Set
    End Property
    Public Const xnamePipe As String = "LDS_PIPE"
    ''' <summary>
    ''' Keeps the start structure's current rim elevation and applies only the new sump. A null pipe
    ''' throws before any lookup. The data field is found by context 208 on the start structure, and
    ''' its tag is passed to the resize call.
    ''' </summary>
    Public Shared Sub CheckSumps(myPipe As AeccDb.AeccPipe, sump As Double)
        If myPipe Is Nothing Then
            Throw New System.Exception("cePipe.CheckSumps.myPipe")
        End If
        Dim pipeStartingDepth As AeccDb.AeccPartDataField = myPipe.StartStructure.PartDataRecord.FindByContext(208)
        Dim dataName As String
        dataName = pipeStartingDepth.Tag
        myPipe.StartStructure.ResizeJunctionStructureByRimAndSumpElevations(dataName, myPipe.StartStructure.RimElevation, sump)
    End Sub

    ''' <summary>
    ''' Scans every network's pipes and needs both the name and the ObjectID to match. Pipes that
    ''' raise an AutoCAD runtime exception while being read are skipped. Returns an empty string
    ''' when no pipe matches.
    ''' </summary>
    Shared Function GetNetworkName(ByVal mypipe As AeccDb.AeccPipe) As String
        Dim pipes_AeccCOMApp As AeccUi.IAeccPipeDocument = ceApp.PipeCOMApp.ActiveDocument
        Dim i As Integer
        Dim ii As Integer
        Dim found As Boolean = False
        Dim network As AeccDb.AeccPipeNetwork
        Dim Apipe As AeccDb.AeccPipe
        For i = 0 To pipes_AeccCOMApp.PipeNetworks.Count - 1
            network = pipes_AeccCOMApp.PipeNetworks.Item(i)
            For ii = 0 To network.Pipes.Count - 1
                Try
                    Apipe = network.Pipes.Item(ii)
                    If (Apipe.Name = mypipe.Name) And (Apipe.ObjectID = mypipe.ObjectID) Then
                        ' Pushing both counters to Count ends both loops on the next Next, so
                        ' network still refers to the network that matched.
                        ii = network.Pipes.Count
                        i = pipes_AeccCOMApp.PipeNetworks.Count
                        found = True
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                End Try
            Next
        Next
        ' With no networks, or no match, found stays False and network is never read.
        If found Then
            Return network.Name
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Same search as the pipe overload, but over each network's Structures collection.
    ''' </summary>
    Shared Function GetNetworkName(ByVal mypipe As AeccDb.AeccStructure) As String
        Dim pipes_AeccCOMApp As AeccUi.IAeccPipeDocument = ceApp.PipeCOMApp.ActiveDocument
        Dim i As Integer
        Dim ii As Integer
        Dim found As Boolean = False
        Dim network As AeccDb.AeccPipeNetwork
        Dim Astructure As AeccDb.AeccStructure
        For i = 0 To pipes_AeccCOMApp.PipeNetworks.Count - 1
            network = pipes_AeccCOMApp.PipeNetworks.Item(i)
            For ii = 0 To network.Structures.Count - 1
                Try
                    Astructure = network.Structures.Item(ii)
                    If (Astructure.Name = mypipe.Name) And (Astructure.ObjectID = mypipe.ObjectID) Then
                        ii = network.Structures.Count
                        i = pipes_AeccCOMApp.PipeNetworks.Count
                        found = True
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                End Try
            Next
        Next
        If found Then
            Return network.Name
        Else
            Return ""
        End If
    End Function

    Public Function Pick_From_Profile(ThePrompt As String) As Boolean
        ' Prefixes a line feed so the caller's prompt starts on a fresh command line.
        Return Pick_From_Profile_core("" & vbLf & ThePrompt)
    End Function

    Public Function Pick_From_Profile() As Boolean
        Return Pick_From_Profile_core(vbLf & "Please pick a pipe in profile: ")
    End Function

    ''' <summary>
    ''' Keeps prompting until the picked profile part draws a pipe. Returns False only when the
    ''' prompt ends without an OK status, for example on cancel.
    ''' </summary>
    Private Function Pick_From_Profile_core(ThePrompt As String) As Boolean
        Dim myfound As Boolean = False
        While myfound = False
            Dim acDocEd As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor

            Dim prEntOpt As PromptEntityOptions
            prEntOpt = New PromptEntityOptions(ThePrompt)

            Dim prEntRes As PromptEntityResult

            ' Passes the class name of profile network parts to the helper. Any non-OK status,
            ' such as a cancel, ends the pick with False.
            prEntRes = GetEntityHelper.GetEntity(prEntOpt, acDocEd, "AeccDbGraphProfileNetworkPart")
            If prEntRes.Status <> PromptStatus.OK Then
                Return False
            End If

            Dim ObjectId As ObjectId
            ObjectId = prEntRes.ObjectId
            ' COM object for the picked profile part, kept so it can be paired with the pipe found
            ' below.
            Dim GraphProfile_Pipe As AeccDb.AeccGraphProfileNetworkPart = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(ObjectId.OldIdPtr)
            Dim modelPartId As ObjectId
            Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                ' ModelPartId identifies the plan-model part this profile part draws. The
                ' transaction is only read from and is disposed without a commit.
                modelPartId = CType(tr.GetObject(ObjectId, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.ProfileViewPart).ModelPartId
            End Using
            Dim pipes_AeccCOMApp As AeccUi.IAeccPipeDocument = ceApp.PipeCOMApp.ActiveDocument
            Dim networks As AeccDb.AeccPipeNetworks = pipes_AeccCOMApp.PipeNetworks

            For Each network As AeccDb.AeccPipeNetwork In networks
                For Each Apipe As AeccDb.AeccPipe In network.Pipes
                    ' The pipe drawn by the picked part, not another network's pipe of that name.
                    If (Apipe.ObjectID = modelPartId.OldIdPtr.ToInt64) Then
                        _myProfilePipe = GraphProfile_Pipe
                        _myPipe = Apipe
                        myfound = True
                        Exit For
                    End If
                Next
                ' Exit For only leaves the inner loop, so the outer loop needs its own exit.
                If myfound = True Then
                    Exit For
                End If
            Next

            ' If the picked part draws something other than a pipe, such as a structure, the
            ' message is printed and the While loop prompts again.
            If myfound = False Then
                Util.Print_To_Command_Line("" & vbLf & "Invalid response: Requires a pipe in the profile.")
            End If
        End While
        ' Reached only after a match, since every failed prompt returns earlier.
        Return True
    End Function

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The handle is a hexadecimal string. Plan pipes are stored directly, and profile parts are
    ''' resolved to the pipe they draw.
    ''' </summary>
    Public Sub New(handle As String)
        DebugProc.ddebug(1, $"<cePipe.New")
        Try
            Dim xxx = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(handle)
            If (TypeOf (xxx) Is AeccDb.AeccPipe) Then
                DebugProc.ddebug(1, $"cePipe.New AeccPipe")
                _myPipe = xxx
            ElseIf (TypeOf (xxx) Is AeccDb.AeccGraphProfileNetworkPart) Then
                DebugProc.ddebug(1, $"cePipe.New AeccGraphProfileNetworkPart")
                Dim GraphProfile_Pipe As AeccDb.AeccGraphProfileNetworkPart = xxx
                Dim modelPartId As ObjectId
                Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                    ' Parses the handle string as base 16 to get the database ObjectId, for
                    ' example "2A3" gives 675. ModelPartId is then read the same way as in the
                    ' interactive pick.
                    modelPartId = CType(tr.GetObject(HostApplicationServices.WorkingDatabase.GetObjectId(False, New Handle(Convert.ToInt64(handle, 16)), 0), OpenMode.ForRead), Autodesk.Civil.DatabaseServices.ProfileViewPart).ModelPartId
                End Using
                Dim pipes_AeccCOMApp As AeccUi.IAeccPipeDocument = ceApp.PipeCOMApp.ActiveDocument
                Dim networks As AeccDb.AeccPipeNetworks = pipes_AeccCOMApp.PipeNetworks
                Dim myfound As Boolean = False
                For Each network As AeccDb.AeccPipeNetwork In networks
                    For Each Apipe As AeccDb.AeccPipe In network.Pipes
                        ' Like the interactive pick, this takes the pipe the part draws.
                        If (Apipe.ObjectID = modelPartId.OldIdPtr.ToInt64) Then
                            _myProfilePipe = GraphProfile_Pipe
                            _myPipe = Apipe
                            myfound = True
                            Exit For
                        End If
                    Next
                    If myfound = True Then
                        Exit For
                    End If
                Next

            End If
            ' When the handle resolves to neither type, or no pipe matches, the instance stays
            ' without a pipe. This is only logged and does not throw.
            If _myPipe Is Nothing Then
                DebugProc.ddebug(1, $"cePipe.New unrecognize object.")
            End If
        Catch ex As System.Exception
            ' Logs the message and stack trace before the exception is passed on to the caller.
            DebugProc.ddebug(1, $"cePipe.New Error:{ex.Message}{ControlChars.CrLf}{ex.StackTrace}")
            Throw ex
        End Try
        DebugProc.ddebug(1, $">cePipe.New")
    End Sub

End Class
