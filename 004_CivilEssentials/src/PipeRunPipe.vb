Option Compare Text

Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AutoCAD.DatabaseServices

Public Class PipeRunPipe
	Public Property pipeAeccObj As AeccPipe
	Public Property PipeName As String
	Public Property StructureNameStart As String
	Public Property StructureNameEnd As String
	Public Property StructureNameLowEnd As String
	Public Property StructureNameHighEnd As String
	Public Property HighEndElev As Double
	Public Property LowEndElev As Double
	Public Property IsUpstreamDirection As Boolean
	Public Property HasSecondUpstreamBranch As Boolean
	Public Property upstreamBranchPipes As List(Of AeccPipe)
	Public Property ShouldHideUpstreamCheckBox As Boolean
	Public Property UpstreamPipeRun As PipeRun
	Public Property ObjId As ObjectId

	''' <summary>
	''' Snapshots names, elevations and upstream branches at construction; later edits to the
	''' pipe do not update these properties.
	''' </summary>
	Sub New(ByRef pipeToUse As AeccPipe)
		pipeAeccObj = pipeToUse
		PipeName = pipeToUse.Name
		ObjId = DBObject.FromAcadObject(pipeToUse)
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
		HighEndElev = pipeToUse.GetHighestPipeElevation()
		LowEndElev = pipeToUse.GetLowestPipeElevation()
		HasSecondUpstreamBranch = False
		ShouldHideUpstreamCheckBox = False
		upstreamBranchPipes = New List(Of AeccPipe)
		Dim lowEndStructure As AeccStructure = pipeToUse.GetLowEndStructure()
		If lowEndStructure Is Nothing Then
			StructureNameLowEnd = Nothing
		Else
			StructureNameLowEnd = lowEndStructure.Name
			' Collects the other pipes at the low-end structure whose own low end is that same
			' structure, matched by name, so only branches draining into this junction count.
			For i As Integer = 0 To lowEndStructure.ConnectedPipesCount - 1
				'Did this to filter afterwards, but it did NOT work. There were exceptions thrown on certain 'AeccPipe' objects saying that the RX object was unavailable. The only way to grab objects was to use the AeccStructure.ConnectedPipes property.
				If Not lowEndStructure.ConnectedPipes(i).GetLowEndStructure Is Nothing AndAlso Not pipeToUse.Name = lowEndStructure.ConnectedPipes(i).Name AndAlso lowEndStructure.Name = lowEndStructure.ConnectedPipes(i).GetLowEndStructure.Name Then
					upstreamBranchPipes.Add(lowEndStructure.ConnectedPipes(i))
				End If
			Next
		End If

		' Reuses the variable to hold the high-end structure.
		lowEndStructure = pipeToUse.GetHighEndStructure()
		If lowEndStructure Is Nothing Then
			StructureNameHighEnd = Nothing
		Else
			StructureNameHighEnd = lowEndStructure.Name
		End If

		' True when at least one other pipe drains into this pipe's low-end structure.
		HasSecondUpstreamBranch = upstreamBranchPipes.Count > 0
	End Sub
	''' <summary>
	''' Queries the pipe each call, unlike HighEndElev, which is fixed at construction.
	''' </summary>
	Public Function GetHighestPipeElevation() As Double
		Return pipeAeccObj.GetHighestPipeElevation()
	End Function
	Public Function GetPipeRunName() As String
		Return pipeAeccObj.GetPipeRunName()
	End Function
	''' <summary>
	''' Searches for the next, can be more than one, PipeRunPipe upstream of the current PipeRun. If none is found, then nothing is returned. 
	''' It walks upstream until it finds a AeccPipe that could be part of another PipeRun. Checks to see if the Name property exists as part of the proposed PipeRunPipes. If not, then return Nothing.
	''' If it is, then return the PipeRunPipe that was identified as the other PipeRun.
	''' </summary>
	Public Function GetUpStreamPipe(pipes As List(Of PipeRunPipe)) As PipeRunPipe
		If pipeAeccObj.StartStructure Is Nothing Then Return Nothing
		' Direction follows the pipe's start structure, not its elevations. Returns Nothing
		' unless that structure has PartType 101 and connects more pipes than this one.
		If Not pipeAeccObj.StartStructure.PartType = 101 Or pipeAeccObj.StartStructure.ConnectedPipesCount = 1 Then Return Nothing
		If pipeAeccObj.EndStructure Is Nothing Then Return Nothing
		For i As Integer = 0 To pipeAeccObj.StartStructure.ConnectedPipesCount - 1
			Dim aeccPipe As AeccPipe = pipeAeccObj.StartStructure.ConnectedPipes(i)
			' The first match in ConnectedPipes order wins, and the name test ignores case
			' under Option Compare Text.
			If Not aeccPipe.Name = pipeAeccObj.Name And HasPipeRunPipe(pipes, pipeAeccObj.StartStructure.ConnectedPipes(i).Name) Then
				' Builds a new instance rather than returning the matching entry from pipes.
				Return New PipeRunPipe(aeccPipe)
			End If
		Next
		Return Nothing
	End Function
	''' <summary>
	''' Searches for the next PipeRunPipe downstream of the current PipeRun. If none is found, then nothing is returned. 
	''' It walks downstream until it finds an AeccPipe that could be part of another PipeRunPipe. Checks to see if the Name property exists as part of the proposed PipeRunPipes. If not, then return Nothing.
	''' If it is, then return the PipeRunPipe that was identified as the other PipeRun.
	''' </summary>
	Public Function GetDownStreamPipe(pipes As List(Of PipeRunPipe)) As PipeRunPipe
		If pipeAeccObj.EndStructure Is Nothing Then Return Nothing
		' Mirrors the upstream search, going through the end structure instead.
		If Not pipeAeccObj.EndStructure.PartType = 101 Or pipeAeccObj.EndStructure.ConnectedPipesCount = 1 Then Return Nothing
		If pipeAeccObj.StartStructure Is Nothing Then Return Nothing
		For i As Integer = 0 To pipeAeccObj.EndStructure.ConnectedPipesCount - 1
			Dim aeccPipe As AeccPipe = pipeAeccObj.EndStructure.ConnectedPipes(i)
			If Not aeccPipe.Name = pipeAeccObj.Name And HasPipeRunPipe(pipes, pipeAeccObj.EndStructure.ConnectedPipes(i).Name) Then
				Return New PipeRunPipe(aeccPipe)
			End If
		Next
		Return Nothing
	End Function
	''' <summary>
	''' Checks to see if a PipeRunPipe exists in the 'pipes' List. The comparison is a String comparison using the 'PipeName' property.
	''' </summary>
	Public Function HasPipeRunPipe(ByRef pipes As List(Of PipeRunPipe), pipeNameToFind As String) As Boolean
		' Exact, case-sensitive match on PipeName; an empty list gives False.
		Return pipes.Select(Function(p) p.PipeName).ToList.Contains(pipeNameToFind)
	End Function
End Class
