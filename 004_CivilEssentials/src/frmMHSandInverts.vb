' Lists the pipe networks of the active pipe document, lets the user choose networks and export
' options, and on OK builds a LISP-style ResultBuffer describing pipe ends and manhole structures.
' Load fills the list box and keeps the document in a field for later lookup. OK walks each
' selected network and adds one bracketed record per pipe start, per pipe end (its XY comes from
' GetStructureInformation) and per structure. Cancel leaves ReturnResult as Nothing, and both
' buttons only hide the form, so the caller reads ReturnResult afterwards. Option Compare Text
' makes the "START" test case-insensitive.
Option Compare Text

#Region "Imports"

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

#End Region

Public Class frmMHSandInverts

#Region "Variables"

    Dim doc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument
    Dim CurrentPipeNetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork
    ''' <summary>
    ''' Nothing after Cancel; after OK it holds a flat run of ListBegin, fields, ListEnd groups, one
    ''' group per exported pipe end or structure.
    ''' </summary>
    Public ReturnResult As ResultBuffer

#End Region

    Private Sub frmMHSandInverts_Load(sender As Object, e As EventArgs) Handles Me.Load
        lstNetworks.Items.Clear()
        ' Kept in a field because cmdOk_Click looks networks up by name through it, so Load must
        ' have run before OK.
        doc = ceAPP.PipeCOMApp.ActiveDocument
        Dim PNname As String
        Dim NumberOfNetworks As Integer = doc.PipeNetworks.Count
        For i As Integer = 0 To NumberOfNetworks - 1
            PNname = doc.PipeNetworks.Item(i).Name
            lstNetworks.Items.Add(PNname)
        Next
        ' Preselects the first network so OK exports something by default; with no networks
        ' nothing is selected and OK returns an empty buffer.
        If NumberOfNetworks > 0 Then lstNetworks.SelectedItem = lstNetworks.Items(0)
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        doc = Nothing
        CurrentPipeNetwork = Nothing
        ReturnResult = Nothing
        Me.Hide()
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click

        ReturnResult = New ResultBuffer
        Dim networkname As String
        Dim CurrentPipe As Autodesk.AECC.Interop.Pipe.AeccPipe
        Dim CurrentStructure As Autodesk.AECC.Interop.Pipe.AeccStructure

        For z As Integer = 0 To lstNetworks.SelectedItems.Count - 1
            networkname = lstNetworks.SelectedItems(z).ToString
            CurrentPipeNetwork = doc.PipeNetworks.Item(networkname)

            'PIPES AND StructureS
            Dim pipename As String
            Dim structurename As String
            Dim x As Double
            Dim y As Double
            Dim Elev As Double
            If chkPipes.Checked = True Then
                If CurrentPipeNetwork.Pipes.Count > 0 Then
                    ' The bound comes from PipeFunctions.NetworkPipesCount, while the guard above
                    ' uses Pipes.Count.
                    For i As Integer = 0 To PipeFunctions.NetworkPipesCount(CurrentPipeNetwork) - 1
                        CurrentPipe = CurrentPipeNetwork.Pipes.Item(i)
                        'start
                        GetStructureInformation(CurrentPipe, "START", structurename, x, y)
                        ' Invert is the start point's Z less half the inner diameter, e.g. Z
                        ' 101.25 with inner diameter 0.5 gives 101.0.
                        Elev = CurrentPipe.StartPoint.Z - CurrentPipe.InnerDiameterOrWidth / 2
                        ' desc is "structure,diameter", e.g. "MH1,0.5".
                        pipename = structurename & "," & CurrentPipe.InnerDiameterOrWidth.ToString
                        Dim ResultBuffer As New ResultBuffer
                        ceResultBuffer.AddStringToResult(ResultBuffer, "type", "pipestartstructure")
                        ceResultBuffer.AddDoubleToResult(ResultBuffer, "x", x)
                        ceResultBuffer.AddDoubleToResult(ResultBuffer, "y", y)
                        ceResultBuffer.AddDoubleToResult(ResultBuffer, "elev", Elev)
                        ceResultBuffer.AddStringToResult(ResultBuffer, "desc", pipename)
                        ceResultBuffer.AddStringToResult(ResultBuffer, "pipname", CurrentPipe.Name)
                        ceResultBuffer.AddStringToResult(ResultBuffer, "structure", structurename)
                        ' Wrapping each record in ListBegin/ListEnd makes it a separate nested
                        ' list in the LISP result instead of merging its fields into the outer
                        ' list.
                        ReturnResult.Add(New TypedValue(LispDataType.ListBegin, -1))
                        ceResultBuffer.AddResultBufferToResult(ReturnResult, ResultBuffer) 'This will add this result as a resultbuffer to the returnresult buffer
                        ReturnResult.Add(New TypedValue(LispDataType.ListEnd, -1))
                        'end
                        GetStructureInformation(CurrentPipe, "END", structurename, x, y)
                        ' Same invert rule as the start, using the end point's Z.
                        Elev = CurrentPipe.EndPoint.Z - CurrentPipe.InnerDiameterOrWidth / 2
                        pipename = structurename & "," & CurrentPipe.InnerDiameterOrWidth.ToString
                        ResultBuffer = New ResultBuffer
                        ceResultBuffer.AddStringToResult(ResultBuffer, "type", "pipeendstructure")
                        ceResultBuffer.AddDoubleToResult(ResultBuffer, "x", x)
                        ceResultBuffer.AddDoubleToResult(ResultBuffer, "y", y)
                        ceResultBuffer.AddDoubleToResult(ResultBuffer, "elev", Elev)
                        ceResultBuffer.AddStringToResult(ResultBuffer, "desc", pipename)
                        ceResultBuffer.AddStringToResult(ResultBuffer, "pipname", CurrentPipe.Name)
                        ceResultBuffer.AddStringToResult(ResultBuffer, "structure", structurename)
                        ReturnResult.Add(New TypedValue(LispDataType.ListBegin, -1))
                        ceResultBuffer.AddResultBufferToResult(ReturnResult, ResultBuffer) 'This will add this result as a resultbuffer to the returnresult buffer
                        ReturnResult.Add(New TypedValue(LispDataType.ListEnd, -1))
                    Next
                End If
            End If

            'MANHOLES
            If chkExportManholes.Checked = True Then
                If CurrentPipeNetwork.Structures.Count > 0 Then
                    For i As Integer = 0 To CurrentPipeNetwork.Structures.Count - 1
                        CurrentStructure = CurrentPipeNetwork.Structures.Item(i)
                        x = CurrentStructure.Position.X
                        y = CurrentStructure.Position.Y
                        ' Elev is only assigned when one of these two is checked; otherwise it
                        ' keeps the last value set earlier in this handler.
                        If rbRim.Checked Then Elev = CurrentStructure.RimElevation
                        If rbSump.Checked Then Elev = CurrentStructure.SumpElevation
                        ' Gives a desc such as "mh MH1 1.2", built from the structure's name and
                        ' inner diameter or width.
                        pipename = "mh " & CurrentStructure.Name & " " & CurrentStructure.StructureInnerDiameterOrWidth.ToString

                        'Add Structure To Result Buffer(type, x,y, elev,descc)
                        Dim ResultBuffer As New ResultBuffer
                        ceResultBuffer.AddStringToResult(ResultBuffer, "type", "manhole")
                        ceResultBuffer.AddDoubleToResult(ResultBuffer, "x", x)
                        ceResultBuffer.AddDoubleToResult(ResultBuffer, "y", y)
                        ceResultBuffer.AddDoubleToResult(ResultBuffer, "elev", Elev)
                        ceResultBuffer.AddStringToResult(ResultBuffer, "desc", pipename)
                        ceResultBuffer.AddStringToResult(ResultBuffer, "structure", CurrentStructure.Name)

                        ReturnResult.Add(New TypedValue(LispDataType.ListBegin, -1))
                        ceResultBuffer.AddResultBufferToResult(ReturnResult, ResultBuffer) 'This will add this result as a resultbuffer to the returnresult buffer
                        ReturnResult.Add(New TypedValue(LispDataType.ListEnd, -1))
                    Next
                End If
            End If

        Next 'End Current

        ' Only the document references are cleared; ReturnResult stays filled, and hiding instead
        ' of closing leaves it readable by the caller.
        doc = Nothing
        CurrentPipeNetwork = Nothing
        Me.Hide()
    End Sub

    ''' <summary>
    ''' The structure name and XY are returned through ByRef parameters. StartOrEnd picks the pipe
    ''' end: "START" means the start, and any other text is treated as the end.
    ''' </summary>
    Private Sub GetStructureInformation(ByRef CurrentPipe As Autodesk.AECC.Interop.Pipe.AeccPipe, StartOrEnd As String,
                                        ByRef CurrentStructureName As String, ByRef x As Double, ByRef y As Double)

        Dim SCenter As Point3d
        Dim StructureWidth As Double 'Just a temp do not neccessarily use the width
        Dim CurrentStructure As Autodesk.AECC.Interop.Pipe.AeccStructure
        Dim PipeConnectionPoint As Autodesk.AECC.Interop.Land.AeccGeoEntityPosition
        Dim OtherPoint As Autodesk.AECC.Interop.Land.AeccGeoEntityPosition

        If StartOrEnd = "START" Then
            CurrentStructure = CurrentPipe.StartStructure
            PipeConnectionPoint = CurrentPipe.StartPoint
            OtherPoint = CurrentPipe.EndPoint
        Else
            'ELSE IS END
            CurrentStructure = CurrentPipe.EndStructure
            PipeConnectionPoint = CurrentPipe.EndPoint
            OtherPoint = CurrentPipe.StartPoint
        End If

        ' A pipe end with no structure reports its own connection point and an empty name.
        If CurrentStructure Is Nothing Then
            'KEEP PIPE POINT
            CurrentStructureName = ""
            StructureWidth = 0
            x = PipeConnectionPoint.X
            y = PipeConnectionPoint.Y
        Else
            CurrentStructureName = CurrentStructure.Name
            ' Half the inner width is the default offset, used when neither wall option is
            ' checked.
            StructureWidth = CurrentStructure.StructureInnerDiameterOrWidth / 2
            If rbCenter.Checked Then
                ' With the center option the connection point itself is reported, with no offset.
                SCenter = New Point3d(PipeConnectionPoint.X, PipeConnectionPoint.Y, PipeConnectionPoint.Z)
            Else
                If rbOutsideWall.Checked Then
                    StructureWidth = CurrentStructure.StructureDiameterOrWidth / 2
                ElseIf rbInsideWall.Checked Then
                    StructureWidth = CurrentStructure.StructureInnerDiameterOrWidth / 2
                End If
                Dim p1 As Point3d = New Point3d(PipeConnectionPoint.X, PipeConnectionPoint.Y, PipeConnectionPoint.Z)
                Dim p2 As Point3d = New Point3d(OtherPoint.X, OtherPoint.Y, OtherPoint.Z)
                ' The angle runs from the connection point toward the pipe's other end, so the
                ' offset is applied along the pipe's direction in plan.
                Dim angle As Double = modGLOBAL.AngleBetweenPoints(p1, p2)
                ' The reported XY is modGLOBAL.PolarPoint of the connection point along that angle
                ' at the chosen half-width; only its X and Y are used.
                SCenter = modGLOBAL.PolarPoint(p1, angle, StructureWidth)
            End If
            x = SCenter.X
            y = SCenter.Y
        End If

    End Sub

    ''' <summary>
    ''' Rim and sump apply only to manhole export, so they are enabled only while that box is
    ''' checked.
    ''' </summary>
    Private Sub chkExportManholes_CheckedChanged(sender As Object, e As EventArgs) Handles chkExportManholes.CheckedChanged
        If chkExportManholes.Checked = True Then
            rbRim.Enabled = True
            rbSump.Enabled = True
        Else
            rbRim.Enabled = False
            rbSump.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The center and wall options only affect where pipe-end points are placed, so they follow the
    ''' pipes checkbox.
    ''' </summary>
    Private Sub chkPipes_CheckedChanged(sender As Object, e As EventArgs) Handles chkPipes.CheckedChanged
        rbCenter.Enabled = chkPipes.Checked
        rbInsideWall.Enabled = chkPipes.Checked
        rbOutsideWall.Enabled = chkPipes.Checked
    End Sub
End Class
