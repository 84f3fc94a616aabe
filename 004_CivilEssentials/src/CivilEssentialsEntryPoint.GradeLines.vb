' Two LISP functions that write one number into the hydraulic (CE_SetStructureHGL) or energy
' (CE_SetStructureEGL) grade line of every pipe joined to a structure. Each checks its arguments
' and opens the structure from the working database inside a transaction. On each connected pipe
' it then sets the end that meets the structure: the down end for a pipe flowing in, the up end
' for one flowing out. Results go back to LISP as text: "Success", a single error text for missing
' arguments, or "Error" followed by the exception message.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

''' <summary>
''' Entry points that only part 004 has, taken out of its CivilEssentialsEntryPoint.PipeLayersAndFileUtilities.vb (whose other members are repeats of 002's pieces).
''' </summary>
Partial Public Class CivilEssentialsEntryPoint

    ''' <summary>
    ''' Expects (structure-id value); a call with no arguments returns nil, not an error text.
    ''' </summary>
    <LispFunction("CE_SetStructureHGL")>
    Public Shared Function CE_SetStructureHGL(args As ResultBuffer) As ResultBuffer
        Dim ReturnBuffer As New ResultBuffer()
        Try
            If args Is Nothing Then Return Nothing
            Dim List As List(Of TypedValue) = args.AsArray.ToList()
            ' Only the first argument's value is checked here; it must hold an object id, since
            ' the next assignment converts it.
            If List(0).Value Is Nothing Then ReturnBuffer.Add(New TypedValue(CInt(LispDataType.Text), "Error: Need to pass an object")) : Return ReturnBuffer

            Dim IDtoChange As ObjectId = List(0).Value
            If List.Count = 1 Then ReturnBuffer.Add(New TypedValue(CInt(LispDataType.Text), "Error: Need to pass HGL")) : Return ReturnBuffer

            ' A LISP integer or real becomes a Double here, and the same number goes to every
            ' connected pipe.
            Dim Value As Double = List(1).Value
            Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction

                ' When the id is not a structure the cast gives Nothing, the loop's first access
                ' throws, and the catch returns the error list without committing.
                Dim [Structure] As Autodesk.Civil.DatabaseServices.Structure = TryCast(IDtoChange.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Structure)
                For i As Integer = 0 To [Structure].ConnectedPipesCount - 1
                    Dim Pipe As Autodesk.Civil.DatabaseServices.Pipe = Nothing
                    Pipe = TryCast([Structure].ConnectedPipe(i).GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Pipe)
                    If Pipe Is Nothing Then Continue For
                    ' Example: value 102.5 with pipe A flowing in and pipe B flowing out sets A's
                    ' HydraulicGradeLineDown and B's HydraulicGradeLineUp to 102.5, the two ends
                    ' that meet this structure.
                    If [Structure].IsConnectedPipeFlowingIn(i) Then
                        Pipe.HydraulicGradeLineDown = Value
                    Else
                        Pipe.HydraulicGradeLineUp = Value
                    End If
                Next
                ' Commit keeps the pipe edits; leaving the Using without it, as on an exception,
                ' drops them.
                tr.Commit()
            End Using
        Catch ex As System.Exception
            ' The error result is a two-item list: "Error", then the exception text.
            Dim ErrorBuffer As New ResultBuffer
            ErrorBuffer.Add(New TypedValue(CInt(LispDataType.Text), "Error"))
            ErrorBuffer.Add(New TypedValue(CInt(LispDataType.Text), ex.Message))
            Return ErrorBuffer
        End Try

        ReturnBuffer.Add(New TypedValue(CInt(LispDataType.Text), "Success"))
        Return ReturnBuffer
    End Function

    ''' <summary>
    ''' Same steps as CE_SetStructureHGL, but this one writes the energy grade line ends instead.
    ''' </summary>
    <LispFunction("CE_SetStructureEGL")>
    Public Shared Function CE_SetStructureEGL(args As ResultBuffer) As ResultBuffer

        Dim ReturnBuffer As New ResultBuffer()
        Try
            If args Is Nothing Then Return Nothing
            Dim List As List(Of TypedValue) = args.AsArray.ToList()
            If List(0).Value Is Nothing Then ReturnBuffer.Add(New TypedValue(CInt(LispDataType.Text), "Error: Need to pass an object")) : Return ReturnBuffer

            Dim IDtoChange As ObjectId = List(0).Value
            If List.Count = 1 Then ReturnBuffer.Add(New TypedValue(CInt(LispDataType.Text), "Error: Need to pass HGL")) : Return ReturnBuffer

            Dim Value As Double = List(1).Value
            Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction

                Dim [Structure] As Autodesk.Civil.DatabaseServices.Structure = TryCast(IDtoChange.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Structure)
                For i As Integer = 0 To [Structure].ConnectedPipesCount - 1
                    Dim Pipe As Autodesk.Civil.DatabaseServices.Pipe = Nothing
                    Pipe = TryCast([Structure].ConnectedPipe(i).GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Pipe)
                    If Pipe Is Nothing Then Continue For

                    If [Structure].IsConnectedPipeFlowingIn(i) Then
                        Pipe.EnergyGradeLineDown = Value
                    Else
                        Pipe.EnergyGradeLineUp = Value
                    End If
                Next

                tr.Commit()
            End Using
        Catch ex As System.Exception
            Dim ErrorBuffer As New ResultBuffer
            ErrorBuffer.Add(New TypedValue(CInt(LispDataType.Text), "Error"))
            ErrorBuffer.Add(New TypedValue(CInt(LispDataType.Text), ex.Message))
            Return ErrorBuffer
        End Try


        ReturnBuffer.Add(New TypedValue(CInt(LispDataType.Text), "Success"))
        Return ReturnBuffer
    End Function

End Class
