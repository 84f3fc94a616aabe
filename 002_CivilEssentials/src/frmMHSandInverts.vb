' Lists the pipe networks of the active Civil 3D pipe document and, when OK is pressed, packs
' point records for the selected networks into a ResultBuffer of nested lists. Load fills the
' network list. OK walks each selected network: it adds a start and an end invert record for each
' pipe when pipes are checked, and a record for each structure when manholes are checked.
' GetStructureInformation supplies the horizontal position of each pipe end. Both buttons hide the
' form instead of closing it, so the caller reads ReturnResult afterwards, and Cancel leaves it as
' Nothing.
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.Math

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Public Class frmMHSandInverts
    ''' <summary>
    ''' Set in Load and cleared by both buttons, so OK depends on Load having run first.
    ''' </summary>
    Private doc As Autodesk.AECC.Interop.UiPipe.IAeccPipeDocument
    ''' <summary>
    ''' OK assigns this field for each selected network. Load declares its own local of the same
    ''' name, so Load never sets this field.
    ''' </summary>
    Private CurrentPipeNetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork

    ''' <summary>
    ''' Nothing after Cancel. After OK it holds one ListBegin/ListEnd group per exported record, in
    ''' network, pipe and structure order.
    ''' </summary>
    Public ReturnResult As ResultBuffer

    Private Sub frmMHSandInverts_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Populate the networks listbox
        lstNetworks.Items.Clear()
        doc = ceApp.PipeCOMApp.ActiveDocument
        Dim PNets As Integer = doc.PipeNetworks.Count
        For i As Integer = 0 To PNets - 1
            Dim CurrentPipeNetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork
            CurrentPipeNetwork = doc.PipeNetworks.Item(i)
            Dim Name As String = CurrentPipeNetwork.Name
            lstNetworks.Items.Add(Name)
        Next
        ' Preselecting the first network lets OK export something without the user clicking. With
        ' no networks nothing is selected, and OK returns an empty buffer.
        If PNets > 0 Then
            lstNetworks.SelectedItem = lstNetworks.Items.Item(0)
        End If
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        'this is "cancel"
        doc = Nothing
        CurrentPipeNetwork = Nothing
        ReturnResult = Nothing
        Me.Hide()
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        'Fills resultbuffer with pipe and manhole data.
        ReturnResult = New ResultBuffer
        Dim NetWorkName As String
        Dim CurrentPipe As Autodesk.AECC.Interop.Pipe.AeccPipe
        Dim numpipes As Integer
        Dim g As Integer
        Dim pipedesc As String
        Dim p As Integer
        Dim [Structure] As Autodesk.AECC.Interop.Pipe.AeccStructure
        Dim StructureName As String
        Dim x As Double
        Dim y As Double
        Dim elev As Double
        Dim xAdj As Double
        Dim yAdj As Double
        Dim Size As Double
        Dim StructureDesc As String

        ' Each selected network name is looked up again by name in the document, so several
        ' selections add their records one after another into the same buffer.
        For i As Integer = 0 To lstNetworks.SelectedItems.Count - 1
            NetWorkName = lstNetworks.SelectedItems.Item(i).ToString
            CurrentPipeNetwork = doc.PipeNetworks.Item(NetWorkName)


            If chkPipes.Checked = True Then
                'Export the pipe data along with manholes and inverts

                If CurrentPipeNetwork.Pipes.Count > 0 Then
                    ' The loop bound is NetworkPipesCount minus one, while pipes are fetched from
                    ' Pipes.Item by zero-based index.
                    numpipes = NetworkPipesCount(CurrentPipeNetwork) - 1
                    For g = 0 To numpipes
                        CurrentPipe = CurrentPipeNetwork.Pipes.Item(g)
                        ' Through its ByRef arguments this call fills in the structure name and
                        ' the adjusted X and Y for the pipe's start.
                        GetStructureInformation(CurrentPipe, "START", StructureName, xAdj, yAdj)
                        ' The invert is the centreline Z minus half the inner diameter. For
                        ' example, Z 100.5 with an inner diameter of 0.3 gives 100.35.
                        elev = CurrentPipe.StartPoint.Z - (CurrentPipe.InnerDiameterOrWidth / 2)
                        pipedesc = StructureName + "," + CurrentPipe.InnerDiameterOrWidth.ToString


                        Dim newAcadEntity As New ResultBuffer
                        AddStringToResult(newAcadEntity, "type", "pipestartstructure")
                        AddDoubleToResult(newAcadEntity, "x", xAdj)
                        AddDoubleToResult(newAcadEntity, "y", yAdj)
                        AddDoubleToResult(newAcadEntity, "elev", elev)
                        AddStringToResult(newAcadEntity, "desc", pipedesc)
                        AddStringToResult(newAcadEntity, "pipname", CurrentPipe.Name)
                        AddStringToResult(newAcadEntity, "structure", StructureName)
                        ' ListBegin and ListEnd wrap each record's key/value items, so every
                        ' record becomes its own nested list in the returned buffer.
                        ReturnResult.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin, -1))
                        'Add the appended data
                        AddResultBufferToResult(ReturnResult, newAcadEntity)
                        ReturnResult.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd, -1))

                        ' The same three values are computed again for the end of the pipe.
                        ' StructureName and xAdj/yAdj are overwritten, so the start record must be
                        ' added first.
                        GetStructureInformation(CurrentPipe, "END", StructureName, xAdj, yAdj)
                        elev = CurrentPipe.EndPoint.Z - (CurrentPipe.InnerDiameterOrWidth / 2)
                        pipedesc = StructureName + "," + CurrentPipe.InnerDiameterOrWidth.ToString

                        newAcadEntity = New ResultBuffer
                        AddStringToResult(newAcadEntity, "type", "pipeendstructure")
                        AddDoubleToResult(newAcadEntity, "x", xAdj)
                        AddDoubleToResult(newAcadEntity, "y", yAdj)
                        AddDoubleToResult(newAcadEntity, "elev", elev)
                        AddStringToResult(newAcadEntity, "desc", pipedesc)
                        AddStringToResult(newAcadEntity, "pipname", CurrentPipe.Name)
                        AddStringToResult(newAcadEntity, "structure", StructureName)
                        ReturnResult.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin, -1))
                        'Add the appended data
                        AddResultBufferToResult(ReturnResult, newAcadEntity)
                        ReturnResult.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd, -1))


                    Next
                End If
            End If

            If chkExportManholes.Checked = True Then
                If CurrentPipeNetwork.Structures.Count > 0 Then

                    For p = 0 To CurrentPipeNetwork.Structures.Count - 1
                        [Structure] = CurrentPipeNetwork.Structures.Item(p)
                        x = [Structure].Position.X
                        y = [Structure].Position.Y
                        ' Only one of rim or sump sets elev. If neither is checked, elev keeps the
                        ' value it last held.
                        If rbRim.Checked = True Then
                            elev = [Structure].RimElevation
                        End If
                        If rbSump.Checked = True Then
                            elev = [Structure].SumpElevation
                        End If
                        Size = [Structure].StructureInnerDiameterOrWidth
                        ' For example, structure MH1 with an inner width of 1.2 gives the
                        ' description "mh MH1 1.2".
                        StructureDesc = "mh " + [Structure].Name + " " + Size.ToString

                        Dim manhole As New ResultBuffer
                        AddStringToResult(manhole, "type", "manhole")
                        AddDoubleToResult(manhole, "x", x)
                        AddDoubleToResult(manhole, "y", y)
                        AddDoubleToResult(manhole, "elev", elev)
                        AddStringToResult(manhole, "desc", StructureDesc)
                        AddStringToResult(manhole, "structure", [Structure].Name)
                        ReturnResult.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin, -1))
                        AddResultBufferToResult(ReturnResult, manhole)
                        ReturnResult.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd, -1))


                    Next

                End If
            End If


        Next


        'Return the result buffer and exit the dialog


        doc = Nothing
        CurrentPipeNetwork = Nothing
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Returns the name, X and Y through its ByRef arguments. A pipe end with no structure gives an
    ''' empty name and the raw pipe end point. Center mode also uses the raw point. Otherwise the
    ''' point is moved from the pipe end by Offset along the angle that AngleBetweenPoints gives
    ''' toward the pipe's opposite end.
    ''' </summary>
    Private Sub GetStructureInformation(ByRef CurrentPipe As Autodesk.AECC.Interop.Pipe.AeccPipe, StartOrEnd As String, ByRef CurrentStructureName As String, ByRef x As Double, ByRef y As Double)
        Dim Offset As Double
        Dim CurrentStructure As Autodesk.AECC.Interop.Pipe.AeccStructure
        Dim position As Autodesk.AECC.Interop.Land.AeccGeoEntityPosition
        Dim opposite As Autodesk.AECC.Interop.Land.AeccGeoEntityPosition
        Dim GePoint As Point3d
        If StartOrEnd = "START" Then
            CurrentStructure = CurrentPipe.StartStructure
            position = CurrentPipe.StartPoint
            opposite = CurrentPipe.EndPoint
        Else
            CurrentStructure = CurrentPipe.EndStructure
            position = CurrentPipe.EndPoint
            opposite = CurrentPipe.StartPoint
        End If

        ' A pipe end without a connected structure ignores the radio buttons completely.
        If CurrentStructure Is Nothing Then
            CurrentStructureName = ""
            Offset = 0
            x = position.X
            y = position.Y
        Else
            CurrentStructureName = CurrentStructure.Name
            ' Half the inner width is the default, so it is used whenever neither wall option is
            ' checked. For example, an inner width of 1.2 gives an Offset of 0.6.
            Offset = (CurrentStructure.StructureInnerDiameterOrWidth / 2)
            If rbCenter.Checked = True Then
                GePoint = New Point3d(position.X, position.Y, position.Z)
            Else
                If rbOutsideWall.Checked = True Then
                    ' Half the outer width. For example, an outer width of 1.5 gives an Offset of
                    ' 0.75.
                    Offset = (CurrentStructure.StructureDiameterOrWidth / 2)
                ElseIf rbInsideWall.Checked = True Then
                    Offset = (CurrentStructure.StructureInnerDiameterOrWidth / 2)
                End If

                Dim ptStructLoc As Point3d
                ptStructLoc = New Point3d(position.X, position.Y, position.Z)


                Dim ptPipeOpp As Point3d
                ptPipeOpp = New Point3d(opposite.X, opposite.Y, opposite.Z)
                Dim ang As Double

                ang = AngleBetweenPoints(ptStructLoc, ptPipeOpp)
                GePoint = PolarPoint(ptStructLoc, ang, Offset)


            End If
            ' Only X and Y are returned. The caller computes the elevation separately from the
            ' pipe end's Z.
            x = GePoint.X
            y = GePoint.Y
        End If

    End Sub

    ''' <summary>
    ''' Rim and sump only affect manhole records, so they are enabled only while manhole export is
    ''' on.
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
    ''' The center and wall choices only shift the pipe-end records, so they follow the pipes
    ''' checkbox.
    ''' </summary>
    Private Sub chkPipes_CheckedChanged(sender As Object, e As EventArgs) Handles chkPipes.CheckedChanged
        rbCenter.Enabled = chkPipes.Checked
        rbInsideWall.Enabled = chkPipes.Checked
        rbOutsideWall.Enabled = chkPipes.Checked
    End Sub
End Class
