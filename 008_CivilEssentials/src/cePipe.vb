' Wraps a Civil pipe and, when it came from a profile view, the profile part that draws it, and
' offers shared helpers for pipe networks. An instance is filled either interactively, by
' prompting for a profile part, or from a drawing handle. Both paths read the part's ModelPartId
' inside a read transaction and scan every network's pipes for the pipe whose COM ObjectID matches
' that id. The shared helpers find the network owning a pipe or structure by a similar scan, and
' resize a pipe's start structure to a new sump elevation.
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.UiPipe
Imports Autodesk.AutoCAD.EditorInput

Public Class cePipe
    Public Property MyPipe As AeccPipe
    Public Property MyProfilePipe As AeccGraphProfileNetworkPart
    Public Const xnamePipe As String = "LDS_PIPE"

    ''' <summary>
    ''' Resizes the pipe's start structure, keeping its current rim elevation and setting the sump
    ''' to the given elevation. The name passed to the resize call is the Tag of the start
    ''' structure's part data field found by context 208.
    ''' </summary>
    Public Shared Sub CheckSumps(ByVal myPipe As AeccPipe, ByVal sump As Double)
        If myPipe Is Nothing Then Throw New System.Exception("cePipe.CheckSumps.myPipe")

        Dim mypiperecord As AeccPartDataField
        mypiperecord = myPipe.StartStructure.PartDataRecord.FindByContext(208)
        Dim sumpname As String
        sumpname = mypiperecord.Tag
        myPipe.StartStructure.ResizeJunctionStructureByRimAndSumpElevations(sumpname, myPipe.StartStructure.RimElevation, sump)

    End Sub
    ''' <summary>
    ''' Scans every network of the active pipe document for a pipe matching both name and ObjectID.
    ''' On a match both loop counters are pushed to their ends, so the loops stop with myNetwork
    ''' still holding the owning network. Returns an empty string when no network holds the pipe,
    ''' and skips pipes whose reads raise an AutoCAD runtime exception.
    ''' </summary>
    Public Shared Function GetNetworkName(ByVal mypipe As AeccPipe) As String
        Dim i, ii As Integer
        Dim bollPipeinNetwork As Boolean = False
        Dim myNetwork As AeccPipeNetwork
        Dim otherPipe As AeccPipe

        Dim mypipedoc As AeccPipeDocument
        mypipedoc = ceApp.PipeCOMApp.ActiveDocument
        With mypipedoc.PipeNetworks
            For i = 0 To .Count - 1
                myNetwork = .Item(i)
                With myNetwork.Pipes
                    For ii = 0 To .Count - 1
                        Try
                            otherPipe = myNetwork.Pipes.Item(ii)
                            If otherPipe.Name = mypipe.Name And otherPipe.ObjectID = mypipe.ObjectID Then
                                ii = .Count : i = mypipedoc.PipeNetworks.Count : bollPipeinNetwork = True
                            End If
                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            'Just toss erroring pipe(s)
                        End Try
                    Next
                End With
            Next
        End With
        If bollPipeinNetwork Then GetNetworkName = myNetwork.Name Else GetNetworkName = ""
    End Function
    ''' <summary>
    ''' Same scan as the pipe overload, but over each network's structures.
    ''' </summary>
    Public Shared Function GetNetworkName(ByVal mypipe As AeccStructure) As String
        Dim i, ii As Integer
        Dim bollPipeinNetwork As Boolean = False
        Dim myNetwork As AeccPipeNetwork
        Dim otherStruct As AeccStructure

        Dim mypipedoc As AeccPipeDocument
        mypipedoc = ceApp.PipeCOMApp.ActiveDocument
        With mypipedoc.PipeNetworks
            For i = 0 To .Count - 1
                myNetwork = .Item(i)
                With myNetwork.Structures
                    For ii = 0 To .Count - 1
                        Try
                            otherStruct = myNetwork.Structures.Item(ii)
                            If otherStruct.Name = mypipe.Name And otherStruct.ObjectID = mypipe.ObjectID Then
                                ii = .Count : i = mypipedoc.PipeNetworks.Count : bollPipeinNetwork = True
                            End If
                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            'Just toss erroring pipe(s)
                        End Try
                    Next
                End With
            Next
        End With
        If bollPipeinNetwork Then GetNetworkName = myNetwork.Name Else GetNetworkName = ""
    End Function

    ''' <summary>
    ''' Both overloads prefix the prompt with a line feed so it starts on a new command line.
    ''' </summary>
    Public Function Pick_From_Profile(ThePrompt As String) As Boolean
        Return Pick_From_Profile_core(ControlChars.Lf & ThePrompt)
    End Function
    Public Function Pick_From_Profile() As Boolean
        Return Pick_From_Profile_core(ControlChars.Lf & "Please pick a pipe in profile: ")
    End Function
    ''' <summary>
    ''' Repeats until the picked profile part draws a pipe. Returns False only when the
    ''' pick does not end with OK, such as on cancel. Otherwise it returns True with MyPipe and
    ''' MyProfilePipe set.
    ''' </summary>
    Private Function Pick_From_Profile_core(ByVal ThePrompt As String) As Boolean
        Dim done As Boolean = False
        Do Until done

            Dim mydoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim ed As Editor = mydoc.Editor

            Dim mypiperesults As PromptEntityResult = GetEntityHelper.GetEntity(New PromptEntityOptions(ThePrompt), ed, "AeccDbGraphProfileNetworkPart")

            If mypiperesults.Status <> PromptStatus.OK Then Return False

            Dim getobjectID As Autodesk.AutoCAD.DatabaseServices.ObjectId = mypiperesults.ObjectId
            Dim mygraphpart As AeccGraphProfileNetworkPart
            ' OldIdPtr turns the .NET ObjectId into the value the COM ObjectIdToObject call
            ' expects, giving the COM object for the same profile part.
            mygraphpart = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(getobjectID.OldIdPtr)
            Dim modelPartId As Autodesk.AutoCAD.DatabaseServices.ObjectId
            ' The profile part only draws the pipe; its ModelPartId, read in a short read-only
            ' transaction, is the id of the pipe itself in the model.
            Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                modelPartId = CType(tr.GetObject(getobjectID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.Civil.DatabaseServices.ProfileViewPart).ModelPartId
            End Using

            Dim mypipenetworks As AeccPipeNetworks
            mypipenetworks = ceApp.PipeCOMApp.ActiveDocument.PipeNetworks
            ' Stops at the first match, leaving MyPipe and MyProfilePipe set from the same pick.
            For Each mypipenetwork As AeccPipeNetwork In mypipenetworks
                For Each somepipe As AeccPipe In mypipenetwork.Pipes
                    ' The pipe drawn by the picked part, not another network's pipe of that name.
                    If somepipe.ObjectID = modelPartId.OldIdPtr.ToInt64 Then
                        Me.MyProfilePipe = mygraphpart
                        Me.MyPipe = somepipe
                        done = True
                        Exit For
                    End If
                Next
                If done Then Exit For
            Next

            ' The picked part draws no pipe of any network, so the user is told and prompted
            ' again.
            If Not done Then Util.Print_To_Command_Line(ControlChars.CrLf & "Invalid response: Requires a pipe in the profile.")
        Loop
        Return True
    End Function

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Accepts the handle of a pipe or of a pipe part in a profile view. The latter is resolved to
    ''' the pipe it draws. Any other object leaves MyPipe Nothing and is only logged. Errors are
    ''' logged and rethrown.
    ''' </summary>
    Public Sub New(ByVal handle As String)
        DebugProc.ddebug(1, String.Format("<cePipe.New"))
        Try
            ' HandleToObject resolves the handle through the land document; the type tests below
            ' decide how the object becomes a pipe.
            Dim myobject As Object = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(handle)
            If TypeOf myobject Is AeccPipe Then
                DebugProc.ddebug(1, String.Format("cePipe.New AeccPipe"))
                Me.MyPipe = myobject

            ElseIf TypeOf myobject Is AeccGraphProfileNetworkPart Then
                DebugProc.ddebug(1, String.Format("cePipe.New AeccGraphProfileNetworkPart"))
                Dim mygraphpart As AeccGraphProfileNetworkPart
                mygraphpart = myobject
                Dim modelPartId As Autodesk.AutoCAD.DatabaseServices.ObjectId
                Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                    ' The handle string is read as hexadecimal, for example "1A3" becomes 419, to
                    ' rebuild the ObjectId of the profile part so its ModelPartId can be read.
                    modelPartId = CType(tr.GetObject(Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase.GetObjectId(False, New Autodesk.AutoCAD.DatabaseServices.Handle(Convert.ToInt64(handle, 16)), 0), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.Civil.DatabaseServices.ProfileViewPart).ModelPartId
                End Using
                Dim mypipenetworks As AeccPipeNetworks = ceApp.PipeCOMApp.ActiveDocument.PipeNetworks
                Dim done As Boolean = False
                For Each mypipenetwork As AeccPipeNetwork In mypipenetworks
                    For Each somepipe As AeccPipe In mypipenetwork.Pipes
                        ' Matched on the COM ObjectID against the ModelPartId's OldIdPtr, as in
                        ' Pick_From_Profile_core.
                        If somepipe.ObjectID = modelPartId.OldIdPtr.ToInt64 Then
                            Me.MyProfilePipe = mygraphpart
                            Me.MyPipe = somepipe
                            done = True
                            Exit For
                        End If
                    Next
                    If done Then Exit For
                Next
            End If
            ' Also reached when a profile part draws no pipe of any network, since MyPipe is only
            ' set on a match.
            If MyPipe Is Nothing Then
                DebugProc.ddebug(1, String.Format("cePipe.New unrecognize object."))
            End If
        Catch ex As Exception
            DebugProc.ddebug(1, String.Format("cePipe.New Error:{0}" & ControlChars.CrLf & "{1}", ex.Message, ex.StackTrace))
            Throw ex
        End Try
        DebugProc.ddebug(1, String.Format(">cePipe.New"))
    End Sub
End Class
