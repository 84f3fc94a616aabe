' Shows a dialog that lists the pipe networks of the active Civil 3D pipe document and, on OK,
' builds a ResultBuffer of Lisp-style records for the caller. Load fills the list box with network
' names and selects the first one. OK walks each selected network and writes two records for each
' pipe, one at its start structure and one at its end structure. It also writes one manhole record
' for each structure. The caller reads ReturnResult after the form hides, and Cancel sets
' ReturnResult to Nothing. The two check boxes enable only the radio buttons that affect the
' records they turn on.
Imports CivilEssentials
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.UiPipe
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Global.JaldeTia
Public Class frmMHSandInverts
    Dim doc As IAeccPipeDocument
    Dim CurrentPipeNetwork As AeccPipeNetwork
    ''' <summary>
    ''' Holds one list per exported point: a ListBegin marker, the key/value entries, then a ListEnd
    ''' marker. It is rebuilt from empty on each OK and set to Nothing by Cancel.
    ''' </summary>
    Public ReturnResult As ResultBuffer

    Private Sub frmMHSandInverts_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lstNetworks.Items.Clear()
        ' cmdOk reuses this document reference, so it depends on Load having run first.
        doc = ceApp.PipeCOMApp.ActiveDocument
        Dim pipeNetworkName As String
        Dim NumberOFPipeNetworks As Integer = doc.PipeNetworks.Count

        For i As Integer = 0 To NumberOFPipeNetworks - 1
            pipeNetworkName = doc.PipeNetworks.Item(i).Name
            lstNetworks.Items.Add(pipeNetworkName)
        Next
        ' Preselecting the first network means OK exports something even if the user picks
        ' nothing. With zero networks nothing is selected, so OK returns an empty buffer.
        If NumberOFPipeNetworks > 0 Then
            lstNetworks.SelectedItem = lstNetworks.Items(0)
        End If
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' Cancel drops the document and network references as well as any previous result, so the
        ' caller sees Nothing.
        doc = Nothing
        CurrentPipeNetwork = Nothing
        ReturnResult = Nothing
        Hide()

    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ReturnResult = New ResultBuffer
        Dim pipeNetworkName As String
        Dim CurrentStructureName As String = ""
        For i As Integer = 0 To lstNetworks.SelectedItems.Count - 1
            pipeNetworkName = lstNetworks.SelectedItems(i).ToString
            ' The network is looked up by the text shown in the list, so that text must match the
            ' network name exactly.
            CurrentPipeNetwork = doc.PipeNetworks.Item(pipeNetworkName)
            If chkPipes.Checked Then
                If CurrentPipeNetwork.Pipes.Count > 0 Then
                    ' Each pipe produces a start record and an end record. Both records share x, y
                    ' and CurrentStructureName, which GetStructureInformation overwrites by
                    ' reference.
                    For d As Integer = 0 To PipeFunctions.NetworkPipesCount(CurrentPipeNetwork) - 1
                        Dim CurrentPipe As AeccPipe = CurrentPipeNetwork.Pipes.Item(d)
                        Dim x As Double
                        Dim y As Double
                        Dim z As Double
                        Dim SectionString As String
                        GetStructureInformation(CurrentPipe, "START", CurrentStructureName, x, y)
                        ' The elevation is the pipe end's Z minus half the inner diameter. For
                        ' example, an end at Z 100.50 with an inner diameter of 0.60 gives an
                        ' elevation of 100.20.
                        z = CurrentPipe.StartPoint.Z - CurrentPipe.InnerDiameterOrWidth / 2
                        ' The description is "structure,diameter". A pipe end with no structure
                        ' gives an empty name, such as ",0.6".
                        SectionString = CurrentStructureName + "," + CurrentPipe.InnerDiameterOrWidth.ToString
                        Dim TempResultBuffer As New ResultBuffer
                        ceResultBuffer.AddStringToResult(TempResultBuffer, "type", "pipestartstructure")
                        ceResultBuffer.AddDoubleToResult(TempResultBuffer, "x", x)
                        ceResultBuffer.AddDoubleToResult(TempResultBuffer, "y", y)
                        ceResultBuffer.AddDoubleToResult(TempResultBuffer, "elev", z)
                        ceResultBuffer.AddStringToResult(TempResultBuffer, "desc", SectionString)
                        ceResultBuffer.AddStringToResult(TempResultBuffer, "pipname", CurrentPipe.Name)
                        ceResultBuffer.AddStringToResult(TempResultBuffer, "structure", CurrentStructureName)

                        ' Wrapping the temporary buffer in ListBegin/ListEnd keeps each point's
                        ' entries grouped as one sublist inside the flat ReturnResult.
                        ReturnResult.Add(New TypedValue(LispDataType.ListBegin, -1))
                        ceResultBuffer.AddResultBufferToResult(ReturnResult, TempResultBuffer)
                        ReturnResult.Add(New TypedValue(LispDataType.ListEnd, -1))

                        ' This call overwrites the start values, so the start record must be
                        ' appended before it runs.
                        GetStructureInformation(CurrentPipe, "END", CurrentStructureName, x, y)
                        z = CurrentPipe.EndPoint.Z - CurrentPipe.InnerDiameterOrWidth / 2
                        SectionString = CurrentStructureName + "," + CurrentPipe.InnerDiameterOrWidth.ToString
                        TempResultBuffer = New ResultBuffer
                        ceResultBuffer.AddStringToResult(TempResultBuffer, "type", "pipeendstructure")
                        ceResultBuffer.AddDoubleToResult(TempResultBuffer, "x", x)
                        ceResultBuffer.AddDoubleToResult(TempResultBuffer, "y", y)
                        ceResultBuffer.AddDoubleToResult(TempResultBuffer, "elev", z)
                        ceResultBuffer.AddStringToResult(TempResultBuffer, "desc", SectionString)
                        ceResultBuffer.AddStringToResult(TempResultBuffer, "pipname", CurrentPipe.Name)
                        ceResultBuffer.AddStringToResult(TempResultBuffer, "structure", CurrentStructureName)
                        ReturnResult.Add(New TypedValue(LispDataType.ListBegin, -1))
                        ceResultBuffer.AddResultBufferToResult(ReturnResult, TempResultBuffer)
                        ReturnResult.Add(New TypedValue(LispDataType.ListEnd, -1))


                    Next

                End If
            End If
            If chkExportManholes.Checked Then
                If CurrentPipeNetwork.Structures.Count > 0 Then
                    Dim CurrentStructure As AeccStructure
                    For d As Integer = 0 To CurrentPipeNetwork.Structures.Count - 1
                        CurrentStructure = CurrentPipeNetwork.Structures.Item(d)
                        Dim x As Double
                        Dim y As Double
                        Dim z As Double
                        x = CurrentStructure.Position.X
                        y = CurrentStructure.Position.Y
                        ' Rim and Sump choose which structure elevation is reported. If neither is
                        ' checked, z is not assigned in this block.
                        If rbRim.Checked Then
                            z = CurrentStructure.RimElevation
                        End If
                        If rbSump.Checked Then
                            z = CurrentStructure.SumpElevation
                        End If
                        Dim Description As String
                        ' For example, a structure named MH1 with an inner width of 1.2 gives the
                        ' description "mh MH1 1.2".
                        Description = "mh " + CurrentStructure.Name + " " + CurrentStructure.StructureInnerDiameterOrWidth.ToString

                        Dim TempResultBuffer As New ResultBuffer
                        ceResultBuffer.AddStringToResult(TempResultBuffer, "type", "manhole")
                        ceResultBuffer.AddDoubleToResult(TempResultBuffer, "x", x)
                        ceResultBuffer.AddDoubleToResult(TempResultBuffer, "y", y)
                        ceResultBuffer.AddDoubleToResult(TempResultBuffer, "elev", z)
                        ceResultBuffer.AddStringToResult(TempResultBuffer, "desc", Description)
                        ceResultBuffer.AddStringToResult(TempResultBuffer, "structure", CurrentStructure.Name)
                        ReturnResult.Add(New TypedValue(LispDataType.ListBegin, -1))
                        ceResultBuffer.AddResultBufferToResult(ReturnResult, TempResultBuffer)
                        ReturnResult.Add(New TypedValue(LispDataType.ListEnd, -1))

                    Next

                End If
            End If
        Next

        ' ReturnResult is kept for the caller while the working references are released.
        doc = Nothing
        CurrentPipeNetwork = Nothing
        Hide()
    End Sub
    ''' <summary>
    ''' Returns the name of the structure at the chosen pipe end and the XY where the point is
    ''' placed. With Center, that is the pipe's own end point. Otherwise the end point, the angle
    ''' from AngleBetweenPoints toward the pipe's other end, and a wall radius are passed to
    ''' PolarPoint.
    ''' </summary>
    Private Sub GetStructureInformation(ByRef CurrentPipe As AeccPipe, StartOrEnd As String, ByRef CurrentStructureName As String, ByRef x As Double, ByRef y As Double)
        Dim CurrentStructure As AeccStructure
        Dim CurrentStructurePosition As AeccGeoEntityPosition
        Dim OtherStructurePosition As AeccGeoEntityPosition
        If StartOrEnd = "START" Then
            CurrentStructure = CurrentPipe.StartStructure
            CurrentStructurePosition = CurrentPipe.StartPoint
            OtherStructurePosition = CurrentPipe.EndPoint
        Else
            CurrentStructure = CurrentPipe.EndStructure
            CurrentStructurePosition = CurrentPipe.EndPoint
            OtherStructurePosition = CurrentPipe.StartPoint
        End If
        Dim CurrentStructureRadius As Double
        Dim CurrentcenterPoint As Point3d
        ' A pipe end with no connected structure gets an empty name and the pipe end's own XY,
        ' with no wall offset.
        If CurrentStructure Is Nothing Then
            CurrentStructureName = ""
            CurrentStructureRadius = 0
            x = CurrentStructurePosition.X
            y = CurrentStructurePosition.Y
            Exit Sub
        Else
            CurrentStructureName = CurrentStructure.Name
        End If
        ' The inner radius is the default. It also stays in use when the non-center branch runs
        ' with neither wall option checked.
        CurrentStructureRadius = CurrentStructure.StructureInnerDiameterOrWidth / 2
        If rbCenter.Checked Then
            CurrentcenterPoint = New Point3d(CurrentStructurePosition.X, CurrentStructurePosition.Y, CurrentStructurePosition.Z)
        Else
            If rbOutsideWall.Checked Then
                ' Outside Wall uses the structure's outer diameter, so the point sits farther from
                ' the pipe end than with Inside Wall.
                CurrentStructureRadius = CurrentStructure.StructureDiameterOrWidth / 2
            ElseIf rbInsideWall.Checked Then
                CurrentStructureRadius = CurrentStructure.StructureInnerDiameterOrWidth / 2
            End If
            Dim p1 As New Point3d(CurrentStructurePosition.X, CurrentStructurePosition.Y, CurrentStructurePosition.Z)
            Dim p2 As New Point3d(OtherStructurePosition.X, OtherStructurePosition.Y, OtherStructurePosition.Z)
            Dim angle As Double = modGLOBAL.AngleBetweenPoints(p1, p2)
            CurrentcenterPoint = modGLOBAL.PolarPoint(p1, angle, CurrentStructureRadius)
        End If
        x = CurrentcenterPoint.X
        y = CurrentcenterPoint.Y
    End Sub

    ''' <summary>
    ''' Rim and Sump only affect manhole records, so they are enabled only while manhole export is
    ''' checked.
    ''' </summary>
    Private Sub chkExportManholes_CheckedChanged(sender As Object, e As EventArgs) Handles chkExportManholes.CheckedChanged
        If chkExportManholes.Checked Then
            rbRim.Enabled = True
            rbSump.Enabled = True
        Else
            rbRim.Enabled = False
            rbSump.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The Center, Inside Wall and Outside Wall options only affect pipe records, so their enabled
    ''' state follows the Pipes check box.
    ''' </summary>
    Private Sub chkPipes_CheckedChanged(sender As Object, e As EventArgs) Handles chkPipes.CheckedChanged
        rbCenter.Enabled = chkPipes.Checked
        rbInsideWall.Enabled = chkPipes.Checked
        rbOutsideWall.Enabled = chkPipes.Checked
    End Sub
End Class
End Namespace
