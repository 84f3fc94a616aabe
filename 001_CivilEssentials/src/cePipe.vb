' Wraps a Civil pipe-network pipe and, when it was chosen in a profile view, the profile part that
' draws it, alongside shared helpers that work from a pipe or structure. The wrapper is filled
' either by the handle constructor or by Pick_From_Profile. Both resolve a profile part to its
' pipe the same way: they read the part's model part id in a short read-only transaction, then
' scan the networks' pipes until one has a matching COM ObjectID. GetNetworkName reports which
' network holds a pipe or structure, and CheckSumps resizes a pipe's start structure.
Imports AcadHelper.My
Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports System.Runtime.CompilerServices

Public Class cePipe
    ''' <summary>
    ''' Stays Nothing when a handle names neither a pipe nor a profile part, or when a profile part
    ''' draws no pipe, so callers cannot assume it is set.
    ''' </summary>
    Private _myPipe As AeccPipe
    ''' <summary>
    ''' Set only when the wrapper came from a profile part; a handle naming a plain pipe leaves it
    ''' Nothing.
    ''' </summary>
    Private _myProfilePipe As AeccGraphProfileNetworkPart

    Public Property MyPipe As AeccPipe
        Get
            Return _myPipe
        End Get
        Set(value As AeccPipe)
            _myPipe = value
        End Set
    End Property
    Public Property MyProfilePipe As AeccGraphProfileNetworkPart
        Get
            Return _myProfilePipe
        End Get
        Set(value As AeccGraphProfileNetworkPart)
            _myProfilePipe = value
        End Set
    End Property
    Public Const xnamePipe As String = "LDS_PIPE"

    '================================================================
    Public Shared Sub CheckSumps(ByVal myPipe As AeccPipe, ByVal sump As Double)
        ' Keeps the start structure's current rim elevation and moves only its sump to the given
        ' elevation, passing the size name read from the structure's own part data record; the end
        ' structure is never changed.
        If myPipe Is Nothing Then
            Throw New System.Exception("cePipe.CheckSumps.myPipe")
        End If

        Dim structname As String

        structname = CStr(myPipe.StartStructure.PartDataRecord.FindByContext(208).Tag)
        myPipe.StartStructure.ResizeJunctionStructureByRimAndSumpElevations(structname, myPipe.StartStructure.RimElevation, sump)

    End Sub
    ''' <summary>
    ''' Matches on both Name and ObjectID across the networks. Setting j and i to their counts ends
    ''' both loops right after the match, so myAeccNetwork still holds the matching network when
    ''' gotit is read. Returns an empty string when no pipe matches.
    ''' </summary>
    Shared Function GetNetworkName(ByVal mypipe As AeccPipe) As String

        Dim gotit As Boolean = False
        Dim netname As String

        Dim myIAeccPipeDocument As UiPipe.AeccPipeDocument
        Dim myAeccNetwork As AeccPipeNetwork
        Dim PipeNetworks As AeccPipeNetworks
        Dim myAeccPipe As AeccPipe
        Dim i, j As Integer

        myIAeccPipeDocument = ceApp.PipeCOMApp.ActiveDocument()

        'look through pipe networks
        PipeNetworks = myIAeccPipeDocument.PipeNetworks
        For i = 0 To PipeNetworks.Count - 1
            myAeccNetwork = PipeNetworks.Item(i)

            'look through the pipes
            For j = 0 To myAeccNetwork.Pipes.Count - 1
                ' An AutoCAD runtime exception while reading one pipe skips just that pipe, and
                ' the scan goes on.
                Try
                    myAeccPipe = myAeccNetwork.Pipes.Item(j)
                    If (myAeccPipe.Name = mypipe.Name) And myAeccPipe.ObjectID = mypipe.ObjectID Then
                        j = myAeccNetwork.Pipes.Count
                        i = PipeNetworks.Count
                        gotit = True
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception

                End Try

            Next
        Next

        If gotit Then
            netname = myAeccNetwork.Name
        Else
            netname = ""
        End If

        Return netname
    End Function

    ''' <summary>
    ''' Same scan as the pipe overload, but over each network's Structures collection, with the same
    ''' empty-string result when nothing matches.
    ''' </summary>
    Shared Function GetNetworkName(ByVal mypipe As AeccStructure) As String

        Dim gotit As Boolean = False
        Dim netname As String

        Dim myIAeccPipeDocument As UiPipe.AeccPipeDocument
        Dim myAeccNetwork As AeccPipeNetwork
        Dim PipeNetworks As AeccPipeNetworks
        Dim mystruct As AeccStructure
        Dim i, j As Integer

        myIAeccPipeDocument = ceApp.PipeCOMApp.ActiveDocument()

        'look through pipe networks
        PipeNetworks = myIAeccPipeDocument.PipeNetworks
        For i = 0 To PipeNetworks.Count - 1
            myAeccNetwork = PipeNetworks.Item(i)

            'look through the structures
            For j = 0 To myAeccNetwork.Structures.Count - 1
                Try
                    mystruct = myAeccNetwork.Structures.Item(j)
                    If (mystruct.Name = mypipe.Name) And mystruct.ObjectID = mypipe.ObjectID Then
                        j = myAeccNetwork.Structures.Count
                        i = PipeNetworks.Count
                        gotit = True
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception

                End Try

            Next
        Next

        If gotit Then
            netname = myAeccNetwork.Name
        Else
            netname = ""
        End If

        Return netname

    End Function
#Region "Pick"
    ''' <summary>
    ''' The line feed prefix makes the prompt start on a fresh command line.
    ''' </summary>
    Public Function Pick_From_Profile(ThePrompt As String) As Boolean
        Return Pick_From_Profile_core(vbLf & ThePrompt)
    End Function
    Public Function Pick_From_Profile() As Boolean
        Return Pick_From_Profile_core(vbLf & "Please pick a pipe in profile: ")
    End Function
    Private Function Pick_From_Profile_core(ThePrompt As String) As Boolean

        Dim res As Boolean = False


        Dim PipeNetworks As AeccPipeNetworks

        ' Keeps prompting until the picked profile part draws a pipe. Cancelling or any other
        ' non-OK status returns False, so True always means both fields are set.
        While res = False
            Dim ed = Application.DocumentManager.MdiActiveDocument.Editor
            Dim peo As New PromptEntityOptions(ThePrompt)
            Dim per As PromptEntityResult

            per = GetEntityHelper.GetEntity(peo, ed, "AeccDbGraphProfileNetworkPart")

            If per.Status <> PromptStatus.OK Then Return False

            Dim entId As ObjectId = per.ObjectId
            ' The COM object is reached through the ObjectId's old pointer. The managed
            ' ProfileViewPart is opened only to read ModelPartId, and the transaction is disposed
            ' without Commit since nothing is written.
            Dim mypnp As AeccGraphProfileNetworkPart = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(entId.OldIdPtr)
            Dim modelPartId As ObjectId
            Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                modelPartId = CType(tr.GetObject(entId, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.ProfileViewPart).ModelPartId
            End Using

            PipeNetworks = CivilEssentials.ceApp.PipeCOMApp.ActiveDocument.PipeNetworks
            For Each PipeNetwork As AeccPipeNetwork In PipeNetworks
                For Each Pipe As AeccPipe In PipeNetwork.Pipes
                    ' The pipe drawn by the picked part, not another network's pipe of that name.
                    If Pipe.ObjectID = modelPartId.OldIdPtr.ToInt64 Then
                        _myProfilePipe = mypnp
                        _myPipe = Pipe
                        res = True
                        Exit For
                    End If
                Next
                If res Then
                    Exit For
                End If
            Next
            ' A picked part that draws no pipe, such as a structure, matches nothing here, so the
            ' message prints and the loop prompts again.
            If res = False Then Util.Print_To_Command_Line(vbLf & "Invalid response: Requires a pipe in the profile.")

        End While
        ' Reached only after a pipe matched, since every other way out of the loop returns False.
        Return True
    End Function

#End Region

    ''' <summary>
    ''' Leaves both fields Nothing until Pick_From_Profile or the property setters fill them.
    ''' </summary>
    Sub New()


    End Sub
    ''' <summary>
    ''' The handle is a hexadecimal string. It is resolved through COM to decide the object type,
    ''' and for a profile part it is also parsed with Convert.ToInt64(handle, 16) to open the
    ''' managed part; for example, "2A3" becomes handle 675.
    ''' </summary>
    Sub New(ByVal handle As String)
        ddebug(1, $"<cePipe.New")
        Try
            Dim ent As Object = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(handle)
            If TypeOf ent Is AeccPipe Then
                ddebug(1, $"cePipe.New AeccPipe")
                _myPipe = CType(ent, AeccPipe)
            ElseIf TypeOf ent Is AeccGraphProfileNetworkPart Then
                ddebug(1, $"cePipe.New AeccGraphProfileNetworkPart")
                Dim myProfilePipe As AeccGraphProfileNetworkPart = CType(ent, AeccGraphProfileNetworkPart)
                Dim modelPartId As ObjectId
                Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                    modelPartId = CType(tr.GetObject(HostApplicationServices.WorkingDatabase.GetObjectId(False, New Handle(Convert.ToInt64(handle, 16)), 0), OpenMode.ForRead), Autodesk.Civil.DatabaseServices.ProfileViewPart).ModelPartId
                End Using
                Dim PipeNetworks As AeccPipeNetworks
                PipeNetworks = CivilEssentials.ceApp.PipeCOMApp.ActiveDocument.PipeNetworks
                Dim res As Boolean = False
                For Each PipeNetwork As AeccPipeNetwork In PipeNetworks
                    For Each Pipe As AeccPipe In PipeNetwork.Pipes
                        If Pipe.ObjectID = modelPartId.OldIdPtr.ToInt64 Then
                            _myProfilePipe = myProfilePipe
                            _myPipe = Pipe
                            res = True
                            Exit For
                        End If
                    Next
                    If res Then
                        Exit For

                    End If
                Next

            End If
            ' An unrecognised object is only logged, not thrown, so the caller gets a wrapper with
            ' empty fields.
            If _myPipe Is Nothing Then

                ddebug(1, $"cePipe.New unrecognize object.")
            End If
        Catch ex As System.Exception
            ' Failures in lookup or conversion are logged with the stack trace, then rethrown to
            ' the caller.
            ddebug(1, $"cePipe.New Error:{ex.Message}{ControlChars.CrLf}{ex.StackTrace}")
            Throw ex
        End Try


        ddebug(1, $">cePipe.New")
    End Sub

End Class
