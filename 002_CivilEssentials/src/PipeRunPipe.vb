Imports Autodesk.AECC.Interop.Pipe
''' <summary>
''' One pipe in a run. Names, elevations and upstream branches are read once here; only
''' GetHighestPipeElevation and GetPipeRunName reread pipeAeccObj later.
''' </summary>
Public Class PipeRunPipe

    ''' <summary>
    ''' Representative AeccPipe object
    ''' </summary>
    Property pipeAeccObj As AeccPipe

    ''' <summary>
    ''' Name of pipe
    ''' </summary>
    Property PipeName As String
    ''' <summary>
    ''' Name of structure on upstream end of pipe
    ''' </summary>
    Property StructureNameStart As String
    ''' <summary>
    ''' Name of structure on downstream end of pipe
    ''' </summary>
    Property StructureNameEnd As String

    ''' <summary>
    ''' Name of structure on low elevation end of pipe
    ''' </summary>
    Property StructureNameLowEnd As String
    ''' <summary>
    ''' Name of structure on high elevation end of pipe
    ''' </summary>
    Property StructureNameHighEnd As String

    ''' <summary>
    ''' Elevation at high end of pipe
    ''' </summary>
    Property HighEndElev As Double
    ''' <summary>
    ''' Elevation at low end of pipe
    ''' </summary>
    Property LowEndElev As Double

    ''' <summary>
    ''' True if this pipe run pipe connects to its upstream pipe at its starting structure
    ''' </summary>
    Property IsUpstreamDirection As Boolean

    ''' <summary>
    ''' True if there are multiple upstream pipes for this pipe
    ''' </summary>
    Property HasSecondUpstreamBranch As Boolean

    ''' <summary>
    ''' List of additional pipes contributing to the upstream pipeline
    ''' </summary>
    Property upstreamBranchPipes As List(Of AeccPipe)

    ''' <summary>
    ''' whether checkbox for showing upstream branch should be hidden or not
    ''' </summary>
    Property ShouldHideUpstreamCheckBox As Boolean

    ''' <summary>
    ''' The Upstream PipeRun, if applicable
    ''' </summary>
    Property UpstreamPipeRun As PipeRun

    ''' <summary>
    ''' A missing start, end, low or high structure leaves the matching name Nothing instead of
    ''' failing.
    ''' </summary>
    Public Sub New(ByRef pipeToUse As AeccPipe)
        Me.pipeAeccObj = pipeToUse
        PipeName = pipeToUse.Name
        If pipeToUse.StartStructure Is Nothing Then
            StructureNameStart = Nothing
        Else
            StructureNameStart = pipeToUse.StartStructure.Name
        End If
        If pipeToUse.EndStructure Is Nothing Then
            StructureNameEnd = Nothing
        Else
            StructureNameEnd = pipeToUse.EndStructure.Name
        End If

        HighEndElev = pipeToUse.GetHighestPipeElevation
        LowEndElev = GetLowestPipeElevation(pipeToUse)

        HasSecondUpstreamBranch = False
        ShouldHideUpstreamCheckBox = False
        upstreamBranchPipes = New List(Of AeccPipe)
        'get the pipes that feed into this structure
        Dim currentStructure As AeccStructure = pipeToUse.GetLowEndStructure

        If currentStructure Is Nothing Then
            StructureNameLowEnd = Nothing
        Else
            StructureNameLowEnd = currentStructure.Name

            ' Only pipes whose own low end is this same structure count as upstream branches.
            ' Pipes with no low end are skipped, and so is this pipe, by name.
            For i = 0 To currentStructure.ConnectedPipesCount - 1
                Dim incomingPipe As AeccPipe = currentStructure(i)
                If incomingPipe.GetLowEndStructure IsNot Nothing Then 'if these are the same, we have a high branch, not a low one
                    'add the pipe to the list if it's a real pipe (I suppose it might return itself (not vals), in weird bad data)
                    If pipeToUse.Name <> incomingPipe.Name And currentStructure.Name = incomingPipe.GetLowEndStructure.Name Then
                        upstreamBranchPipes.Add(incomingPipe)
                    End If
                End If
            Next
        End If

        currentStructure = pipeToUse.GetHighEndStructure

        If currentStructure Is Nothing Then
            StructureNameHighEnd = Nothing
        Else
            StructureNameHighEnd = currentStructure.Name
        End If

        ' Set after the scan, so this is True exactly when at least one branch pipe was found.
        HasSecondUpstreamBranch = upstreamBranchPipes.Count > 0

    End Sub
    ''' <summary>
    ''' Get the highest invert elevation of this pipe
    ''' </summary>
    Public Function GetHighestPipeElevation() As Double
        Return pipeAeccObj.GetHighestPipeElevation
    End Function
    ''' <summary>
    ''' Get the "Profile Name" field value. This is a text field that sometimes accompanies pressure networks
    ''' </summary>
    Public Function GetPipeRunName() As String
        Return pipeAeccObj.GetPipeRunName
    End Function
    Public Function GetUpStreamPipe(pipes As List(Of PipeRunPipe)) As PipeRunPipe
        If pipeAeccObj.StartStructure Is Nothing Then Return Nothing
        ' A count of one leaves no other pipe to follow. Structures that are not manholes also end
        ' the search.
        If pipeAeccObj.StartStructure.PartType <> CeStructureTypes.Manhole Or pipeAeccObj.StartStructure.ConnectedPipesCount = 1 Then Return Nothing

        ' A pipe missing either end structure is treated as the end of the run.
        If pipeAeccObj.EndStructure Is Nothing Then Return Nothing

        For i = 0 To pipeAeccObj.StartStructure.ConnectedPipesCount - 1
            ' The first match wins. A new PipeRunPipe is built, not the instance held in pipes, so
            ' a reference comparison against that list will not find it.
            If pipeAeccObj.StartStructure(i).Name <> pipeAeccObj.Name And HasPipeRunPipe(pipes, pipeAeccObj.StartStructure(i).Name) Then

                Return New PipeRunPipe(pipeAeccObj.StartStructure(i))
            End If
        Next
        'if we get this far, there's no pipe upstream
        Return Nothing
    End Function

    Public Function GetDownStreamPipe(pipes As List(Of PipeRunPipe)) As PipeRunPipe
        If pipeAeccObj.EndStructure Is Nothing Then Return Nothing
        ' Same stopping rules as GetUpStreamPipe, applied at the end structure.
        If pipeAeccObj.EndStructure.PartType <> CeStructureTypes.Manhole Or pipeAeccObj.EndStructure.ConnectedPipesCount = 1 Then Return Nothing

        If pipeAeccObj.StartStructure Is Nothing Then Return Nothing
        For i = 0 To pipeAeccObj.EndStructure.ConnectedPipesCount - 1
            If pipeAeccObj.EndStructure(i).Name <> pipeAeccObj.Name And HasPipeRunPipe(pipes, pipeAeccObj.EndStructure(i).Name) Then

                Return New PipeRunPipe(pipeAeccObj.EndStructure(i))
            End If
        Next
        'if we get this far, there's no pipe downstream
        Return Nothing
    End Function
    ''' <summary>
    ''' Matches by name only, and rebuilds the name list on every call.
    ''' </summary>
    Function HasPipeRunPipe(ByRef pipes As List(Of PipeRunPipe), pipeNameToFind As String) As Boolean
        Dim names As List(Of String) = pipes.Select(Function(p) p.PipeName).ToList
        Return names.Contains(pipeNameToFind)
    End Function
End Class
