' Wraps a pipe-network pipe, optionally paired with the profile-view part that draws it, and holds
' shared pipe-network helpers. Instances are filled either by interactive picking or by a
' handle-string constructor. Both paths resolve a profile part to its pipe the same way: they read
' ProfileViewPart.ModelPartId inside a transaction, then scan every network's pipes for one whose
' COM ObjectID equals that id's OldIdPtr. The shared GetNetworkName overloads scan networks for a
' matching pipe or structure and return the network's name, or an empty string. CheckSumps resizes
' a pipe's start structure.
Option Compare Text

#Region "Imports"

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System

Imports com.garrilio.licensing
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.UiPipe
Imports System.Runtime.InteropServices
#End Region

Public Class cePipe
    ''' <summary>
    ''' Set by the handle constructor or by a successful pick; stays Nothing when neither found a
    ''' pipe.
    ''' </summary>
    Private _myPipe As AeccPipe
    Public Property MyPipe() As AeccPipe
        Get
            Return _myPipe
        End Get
        Set(ByVal value As AeccPipe)
            _myPipe = value
        End Set
    End Property
    ''' <summary>
    ''' Only filled when the source was a profile part, so a plain pipe handle leaves it Nothing.
    ''' </summary>
    Private _myProfilePipe As AeccGraphProfileNetworkPart
    Public Property MyProfilePipe() As AeccGraphProfileNetworkPart
        Get
            Return _myProfilePipe
        End Get
        Set(ByVal value As AeccGraphProfileNetworkPart)
            _myProfilePipe = value
        End Set
    End Property
    ''' <summary>
    ''' Passes the start structure's current rim elevation back unchanged, so only the sump
    ''' elevation changes. The rim tag is read from the part data field found by context 208. A
    ''' Nothing pipe throws with the method name as the message.
    ''' </summary>
    Public Shared Sub CheckSumps(ByVal myPipe As AeccPipe, ByVal sump As Double)
        If myPipe Is Nothing Then
            Throw New System.Exception("cePipe.CheckSumps.myPipe")
        End If

        Dim RimTag As String = CType(myPipe.StartStructure.PartDataRecord.FindByContext(208), AeccPartDataField).Tag

        myPipe.StartStructure.ResizeJunctionStructureByRimAndSumpElevations(RimTag, myPipe.StartStructure.RimElevation, sump)

    End Sub
    ''' <summary>
    ''' A match needs both Name and ObjectID to agree. To leave both loops, the counters are pushed
    ''' to Count. Next then steps them past the upper bound fixed at loop entry. Example: a match in
    ''' network 1 sets x to Count, the loops end, and pipeNetwork still holds network 1.
    ''' </summary>
    Public Shared Function GetNetworkName(ByVal mypipe As AeccPipe) As String
        Dim WWOK As Boolean = False
        Dim pipeNetwork As AeccPipeNetwork
        Dim pipeBefore As AeccPipe
        Dim x As Int32
        Dim y As Int32

        Dim theBook As IAeccPipeDocument = ceApp.PipeCOMApp.ActiveDocument
        For x = 0 To theBook.PipeNetworks.Count - 1
            pipeNetwork = theBook.PipeNetworks.Item(x)
            ' count of pipes in network
            ' pipes collection
            For y = 0 To pipeNetwork.Pipes.Count - 1
                ' AutoCAD runtime exceptions while reading one pipe are swallowed so the scan
                ' continues. Other exception types propagate.
                Try
                    pipeBefore = pipeNetwork.Pipes.Item(y)
                    If pipeBefore.Name = mypipe.Name And pipeBefore.ObjectID = mypipe.ObjectID Then
                        y = pipeNetwork.Pipes.Count
                        x = theBook.PipeNetworks.Count
                        WWOK = True
                    End If
                Catch myE As Autodesk.AutoCAD.Runtime.Exception
                End Try
            Next
        Next
        ' pipeNetwork is not reassigned after the match, so it still refers to the matching
        ' network here.
        If WWOK Then
            Return pipeNetwork.Name
        Else
            Return ""
        End If
    End Function


    ''' <summary>
    ''' Same search as the pipe overload, but over each network's Structures collection.
    ''' </summary>
    Public Shared Function GetNetworkName(ByVal mypipe As AeccStructure) As String
        Dim WWOK As Boolean = False
        Dim pipeNetwork As AeccPipeNetwork
        Dim pipeBefore As AeccStructure
        Dim x As Int32
        Dim y As Int32

        Dim theBook As IAeccPipeDocument = ceApp.PipeCOMApp.ActiveDocument
        For x = 0 To theBook.PipeNetworks.Count - 1
            pipeNetwork = theBook.PipeNetworks.Item(x)
            ' count of structures in network
            ' structures collection
            For y = 0 To pipeNetwork.Structures.Count - 1
                Try
                    pipeBefore = pipeNetwork.Structures.Item(y)
                    If pipeBefore.Name = mypipe.Name And pipeBefore.ObjectID = mypipe.ObjectID Then
                        y = pipeNetwork.Structures.Count
                        x = theBook.PipeNetworks.Count
                        WWOK = True
                    End If
                Catch myE As Autodesk.AutoCAD.Runtime.Exception
                End Try
            Next
        Next
        If WWOK Then
            Return pipeNetwork.Name
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Prompt the user for selection of a profile component with the given prompt
    ''' </summary>
    ''' <returns>boolean user did not cancel; private fields MyPipe and MyProfilePipe filled</returns>
    ''' <remarks></remarks>
    Public Function Pick_From_Profile(ThePrompt As String) As Boolean
        Return Pick_From_Profile_core(vbLf & ThePrompt)
    End Function

    ''' <summary>
    ''' Prompt the user for selection of a profile component with default prompt
    ''' </summary>
    ''' <returns>boolean user did not cancel; private fields MyPipe and MyProfilePipe filled</returns>
    ''' <remarks></remarks>
    Public Function Pick_From_Profile() As Boolean
        Return Pick_From_Profile_core(vbLf & "Please pick a pipe in profile: ")
    End Function

    ''' <summary>
    ''' Keeps prompting until the picked profile part draws a pipe. Cancelling or any other non-OK
    ''' status returns False.
    ''' </summary>
    Private Function Pick_From_Profile_core(ThePrompt As String) As Boolean
        ' Repeats the prompt until the picked profile part draws a pipe. A profile part that draws
        ' something else prints a message and prompts again. The active document and editor are
        ' re-read on each round.
        Dim GoodSelection As Boolean = False
        While GoodSelection = False
            Dim oDocument As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim oEditor As Editor = oDocument.Editor

            Dim PromptResEnt As Autodesk.AutoCAD.EditorInput.PromptEntityResult = GetEntityHelper.GetEntity(New Autodesk.AutoCAD.EditorInput.PromptEntityOptions(ThePrompt), oEditor, "AeccDbGraphProfileNetworkPart")

            ' Cancel or any other non-OK status returns False immediately. MyPipe and
            ' MyProfilePipe keep their previous values.
            If PromptResEnt.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                Return False
            End If
            Dim ent As ObjectId = PromptResEnt.ObjectId
            ' The picked entity's OldIdPtr, widened to Long, is the id the Civil COM document uses
            ' to hand back the graph part object.
            Dim oGraphPart As AeccGraphProfileNetworkPart = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(CLng(ent.OldIdPtr))
            Dim modelPartId As ObjectId
            ' The transaction only reads ModelPartId. It is disposed without Commit, which is fine
            ' for a read.
            Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                modelPartId = CType(tr.GetObject(ent, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.ProfileViewPart).ModelPartId
            End Using
            Dim pipeNetworks As AeccPipeNetworks = CType(ceApp.PipeCOMApp.ActiveDocument, IAeccPipeDocument).PipeNetworks
            For Each pipeNetwork As AeccPipeNetwork In pipeNetworks
                For Each pipeBefore As AeccPipe In pipeNetwork.Pipes
                    ' The COM ObjectID is compared against OldIdPtr of the model part id, the same
                    ' id form used above.
                    If pipeBefore.ObjectID = CLng(modelPartId.OldIdPtr) Then
                        _myProfilePipe = oGraphPart
                        _myPipe = pipeBefore
                        GoodSelection = True
                        Exit For
                    End If
                Next
                ' The inner Exit For only leaves the pipe loop, so the flag is rechecked to stop
                ' the network loop.
                If GoodSelection Then
                    Exit For
                End If
            Next
            If GoodSelection = False Then
                Util.Print_To_Command_Line(vbLf & "Invalid response: Requires a pipe in the profile.")
            End If
        End While
        ' Reached only after a pipe was found, because every failure path returns False inside the
        ' loop.
        Return True
    End Function

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Takes a hexadecimal handle string. A pipe handle fills only MyPipe, and a profile-part
    ''' handle fills both fields. Any other object, or a profile part with no matching pipe, leaves
    ''' MyPipe Nothing and only logs it, without throwing.
    ''' </summary>
    Public Sub New(ByVal handle As String)
        DebugProc.ddebug(1, String.Format("<cePipe.New"))
        Try

            Dim h As Object = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(handle)
            If TypeOf h Is AeccPipe Then
                DebugProc.ddebug(1, String.Format("cePipe.New AeccPipe"))
                _myPipe = CType(h, AeccPipe)
            ElseIf TypeOf h Is AeccGraphProfileNetworkPart Then
                DebugProc.ddebug(1, String.Format("cePipe.New AeccGraphProfileNetworkPart"))
                Dim graphprofilenpart As AeccGraphProfileNetworkPart = CType(h, AeccGraphProfileNetworkPart)
                Dim modelPartId As ObjectId
                Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                    ' The same handle is parsed as base 16 to get an ObjectId. For example, "2A3"
                    ' becomes 2*256 + 10*16 + 3 = 675.
                    modelPartId = CType(tr.GetObject(HostApplicationServices.WorkingDatabase.GetObjectId(False, New Handle(Convert.ToInt64(handle, 16)), 0), OpenMode.ForRead), Autodesk.Civil.DatabaseServices.ProfileViewPart).ModelPartId
                End Using
                Dim pipeNetworks As AeccPipeNetworks = CType(ceApp.PipeCOMApp.ActiveDocument, IAeccPipeDocument).PipeNetworks
                Dim Found As Boolean = False
                For Each pipeNetwork As AeccPipeNetwork In pipeNetworks
                    For Each pipeBefore As AeccPipe In pipeNetwork.Pipes
                        ' The profile part is matched to the pipe it draws.
                        If pipeBefore.ObjectID = CLng(modelPartId.OldIdPtr) Then
                            _myProfilePipe = graphprofilenpart
                            _myPipe = pipeBefore
                            Found = True
                            Exit For
                        End If
                    Next
                    If Found Then
                        Exit For
                    End If
                Next
            End If
            If _myPipe Is Nothing Then
                DebugProc.ddebug(1, String.Format("cePipe.New unrecognize object."))
            End If
        Catch ex As Exception
            ' Errors are logged with message and stack trace and then rethrown to the caller.
            DebugProc.ddebug(1, String.Format("cePipe.New Error:{0}" & ControlChars.CrLf & "{1}", ex.Message, ex.StackTrace))
            Throw ex
        End Try
        ' The closing trace line is written only when no exception escaped.
        DebugProc.ddebug(1, String.Format(">cePipe.New"))
    End Sub


    Public Const xnamePipe As String = "LDS_PIPE"

End Class
