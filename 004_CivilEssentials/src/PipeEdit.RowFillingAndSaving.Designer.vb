Option Compare Text
Option Strict Off
Option Explicit On

Imports Autodesk.AutoCAD.ApplicationServices

Partial Public Class PipeEdit
    Inherits Global.System.Data.DataSet

    Partial Public Class PipeEditTableDataTable
        Inherits Global.System.Data.TypedTableBase(Of PipeEditTableRow)

        Public Part_PipeSizeUnits As String

        Private Function Add_Row_To_Datawindow(ByVal Currentpipe As Autodesk.AECC.Interop.Pipe.AeccPipe) As PipeEditTableRow

            If CurrentPipeNetwork Is Nothing Then MsgBox("error")

            Dim NewRowtoadd As PipeEditTableRow = Me.NewRow
            FillPipeEditTableRowForNoNulls(NewRowtoadd)

            If Not (Currentpipe.Alignment Is Nothing) Then NewRowtoadd.pipeEditAlignmentName = Currentpipe.Alignment.Name

            Dim tempside As Double
            Dim PipeStartXstructure As Autodesk.AECC.Interop.Pipe.AeccStructure
            Dim tempdouble As Double
            tempdouble = AeccPipeExtensions.GetPipeInnerDepth(Currentpipe)
            If Currentpipe.FlowDirection = Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection.aeccPipeFlowDirectionEndToStart Then
                NewRowtoadd.pipeEditStartInvert = Currentpipe.EndPoint.Z - tempdouble / 2
                NewRowtoadd.pipeEditStartObvert = Currentpipe.EndPoint.Z + tempdouble / 2

                NewRowtoadd.pipeEditEndInvert = Currentpipe.StartPoint.Z - tempdouble / 2
                NewRowtoadd.pipeEditEndObvert = Currentpipe.StartPoint.Z + tempdouble / 2
            Else
                NewRowtoadd.pipeEditEndInvert = Currentpipe.EndPoint.Z - tempdouble / 2
                NewRowtoadd.pipeEditEndObvert = Currentpipe.EndPoint.Z + tempdouble / 2

                NewRowtoadd.pipeEditStartInvert = Currentpipe.StartPoint.Z - tempdouble / 2
                NewRowtoadd.pipeEditStartObvert = Currentpipe.StartPoint.Z + tempdouble / 2
            End If

            NewRowtoadd.pipeEditMaterial = Currentpipe.Material
            NewRowtoadd.pipeEditNetworkName = CurrentPipeNetwork.Name
            NewRowtoadd.pipeEditPipeShapeType = CInt(Currentpipe.SweptShape)
            If Currentpipe.SweptShape = Autodesk.AECC.Interop.Pipe.AeccSweptShape.eShapeBox Then
                NewRowtoadd.pipeEditPipeDiameterValue = CStr(Currentpipe.InnerDiameterOrWidth)
                NewRowtoadd.pipeEditPipeWidthValue = CStr(Currentpipe.InnerDiameterOrWidth)
                NewRowtoadd.pipeEditPipeHeightValue = CStr(Currentpipe.InnerHeight)
                NewRowtoadd.pipeEditPipeDiameterDropDown = Currentpipe.InnerDiameterOrWidth.ToString + "x" + Currentpipe.InnerHeight.ToString
            Else
                NewRowtoadd.pipeEditPipeDiameterValue = CStr(Currentpipe.InnerDiameterOrWidth)
                NewRowtoadd.pipeEditPipeWidthValue = CStr(Currentpipe.InnerDiameterOrWidth)
                NewRowtoadd.pipeEditPipeHeightValue = CStr(Currentpipe.InnerHeight)
                NewRowtoadd.pipeEditPipeDiameterDropDown = Currentpipe.InnerDiameterOrWidth.ToString
            End If
            NewRowtoadd.pipeEditPipeDiameterDropDown = AeccPipeExtensions.GetPipeDiamterValueForPipeEdit(Currentpipe)

            NewRowtoadd.pipeEditPipePartFamilyDropDown = Currentpipe.PartFamily.Name
            NewRowtoadd.pipeEditPipeLength = Currentpipe.Length2D
            NewRowtoadd.pipeEditPipeName = Currentpipe.Name
            NewRowtoadd.pipeEditPipeDescription = Currentpipe.Description
            NewRowtoadd.pipeEditPipeThickness = Currentpipe.WallThickness
            NewRowtoadd.pipeEditSlope = Currentpipe.Slope * 100

            PipeStartXstructure = PipeStartStructure(Currentpipe)
            If Not (PipeStartXstructure Is Nothing) Then
                NewRowtoadd.pipeEditStartStructDiameter = PipeStartXstructure.StructureInnerDiameterOrWidth
                NewRowtoadd.pipeEditStartStructRadius = PipeStartXstructure.StructureInnerDiameterOrWidth / 2
                NewRowtoadd.pipeEditStartStructname = PipeStartXstructure.Name
                NewRowtoadd.pipeEditStartStructRim = PipeStartXstructure.RimElevation
                NewRowtoadd.pipeEditStartStructSumpelev = PipeStartXstructure.SumpElevation
                If PipeStartXstructure.ControlSumpBy = Autodesk.AECC.Interop.Pipe.AeccStructureSumpValueBy.aeccStructureSumpValueByDepth Then
                    NewRowtoadd.pipeEditStartStructSump = PipeStartXstructure.SumpDepth
                Else
                    NewRowtoadd.pipeEditStartStructSump = ceStructure.Calculate_SumpDepth(PipeStartXstructure)
                End If
                tempside = ceStructure.GetExitAngle(PipeStartXstructure) * 180 / Math.PI
                If tempside >= 0 Then
                    NewRowtoadd.pipeEditStartStructAngle = tempside
                End If
            Else
                NewRowtoadd.pipeEditStartStructDiameter = 0
                NewRowtoadd.pipeEditStartStructRim = 0
                NewRowtoadd.pipeEditStartStructSumpelev = 0
                NewRowtoadd.pipeEditStartStructSump = 0
                NewRowtoadd.pipeEditStartStructAngle = 0
            End If

            PipeStartXstructure = PipeEndStructure(Currentpipe)
            If Not (PipeStartXstructure Is Nothing) Then
                NewRowtoadd.pipeEditEndStructDiameter = PipeStartXstructure.StructureInnerDiameterOrWidth
                NewRowtoadd.pipeEditEndStructRadius = PipeStartXstructure.StructureInnerDiameterOrWidth / 2
                NewRowtoadd.pipeEditEndStructName = PipeStartXstructure.Name
                NewRowtoadd.pipeEditEndStructRim = PipeStartXstructure.RimElevation
                NewRowtoadd.pipeEditEndStructSumpElev = PipeStartXstructure.SumpElevation
                If PipeStartXstructure.ControlSumpBy = Autodesk.AECC.Interop.Pipe.AeccStructureSumpValueBy.aeccStructureSumpValueByDepth Then
                    NewRowtoadd.pipeEditEndStructSump = PipeStartXstructure.SumpDepth
                Else
                    NewRowtoadd.pipeEditEndStructSump = ceStructure.Calculate_SumpDepth(PipeStartXstructure)
                End If
                tempside = ceStructure.GetExitAngle(PipeStartXstructure) * 180 / Math.PI
                If tempside >= 0 Then
                    NewRowtoadd.pipeEditEndStructAngle = tempside
                End If
            Else
                NewRowtoadd.pipeEditEndStructDiameter = 0
                NewRowtoadd.pipeEditEndStructRim = 0
                NewRowtoadd.pipeEditEndStructSumpElev = 0
                NewRowtoadd.pipeEditEndStructSump = 0
                NewRowtoadd.pipeEditEndStructAngle = 0
            End If

            NewRowtoadd.pipeEditPipeRunName = ""

            NewRowtoadd.pipeEditSortOrder = TempSortOrder
            TempSortOrder = TempSortOrder + 1

            ' Pipe connections
            PipeStartXstructure = PipeStartStructure(Currentpipe)
            If Not PipeStartXstructure Is Nothing Then
                Dim ConnectedPipe1 As Autodesk.AECC.Interop.Pipe.AeccPipe
                Dim numPipesConn1 As Integer
                Dim i As Integer
                Dim connpipeindex As Integer = 1
                Dim conncolumnname As String

                numPipesConn1 = ceStructure.ConnectedPipesCount(PipeStartXstructure)
                If numPipesConn1 > 11 Then
                    MsgBox("Structure " + PipeStartXstructure.Name + " has " + numPipesConn1.ToString + " pipes connected. Only 11 can be handled by the pipe editor")
                    numPipesConn1 = 11
                End If

                For i = 0 To numPipesConn1 - 1
                    ConnectedPipe1 = ceStructure.ConnectedPipe(PipeStartXstructure, i, CurrentPipeNetwork)

                    If Not (PipeEndStructure(ConnectedPipe1) Is Nothing) Then
                        If PipeEndStructure(ConnectedPipe1).ObjectID = PipeStartXstructure.ObjectID And ConnectedPipe1.ObjectID <> Currentpipe.ObjectID Then
                            conncolumnname = "pipeEditPrevPipe" + CStr(connpipeindex)
                            NewRowtoadd.Item(conncolumnname) = ConnectedPipe1.Name
                            connpipeindex = connpipeindex + 1
                        End If
                    End If
                Next
            End If

            ' Pipe connections
            PipeStartXstructure = PipeEndStructure(Currentpipe)
            If Not PipeStartXstructure Is Nothing Then
                Dim ConnectedPipe1 As Autodesk.AECC.Interop.Pipe.AeccPipe
                Dim numPipesConn1 As Integer
                Dim i As Integer
                Dim connpipeindex As Integer = 1
                Dim conncolumnname As String

                numPipesConn1 = ceStructure.ConnectedPipesCount(PipeStartXstructure)
                If numPipesConn1 > 11 Then
                    MsgBox("Structure " + PipeStartXstructure.Name + " has " + numPipesConn1.ToString + " pipes connected. Only 11 can be handled by the pipe editor")
                    numPipesConn1 = 11
                End If

                For i = 0 To numPipesConn1 - 1
                    ConnectedPipe1 = ceStructure.ConnectedPipe(PipeStartXstructure, i, CurrentPipeNetwork)

                    If Not (PipeStartStructure(ConnectedPipe1) Is Nothing) Then
                        If PipeStartStructure(ConnectedPipe1).ObjectID = PipeStartXstructure.ObjectID And ConnectedPipe1.ObjectID <> Currentpipe.ObjectID Then
                            conncolumnname = "pipeEditNextPipe" + CStr(connpipeindex)
                            NewRowtoadd.Item(conncolumnname) = ConnectedPipe1.Name
                            connpipeindex = connpipeindex + 1
                        End If
                    End If
                Next
            End If

            Me.Rows.Add(NewRowtoadd)

            Return NewRowtoadd


        End Function

        Private Function Add_Final_Structure_To_Segment(ByVal Currentpipe As Autodesk.AECC.Interop.Pipe.AeccPipe) As PipeEditTableRow

            Dim NewRowtoadd As PipeEditTableRow
            Dim PipeStartXstructure As Autodesk.AECC.Interop.Pipe.AeccStructure

            Dim tempside As Double
            PipeStartXstructure = PipeEndStructure(Currentpipe)
            If Not (PipeStartXstructure Is Nothing) Then
                NewRowtoadd = Me.NewRow
                FillPipeEditTableRowForNoNulls(NewRowtoadd)
                NewRowtoadd.pipeEditNetworkName = CurrentPipeNetwork.Name
                NewRowtoadd.pipeEditStartStructDiameter = PipeStartXstructure.StructureInnerDiameterOrWidth
                NewRowtoadd.pipeEditStartStructRadius = PipeStartXstructure.StructureInnerDiameterOrWidth / 2
                NewRowtoadd.pipeEditStartStructname = PipeStartXstructure.Name
                NewRowtoadd.pipeEditStartStructRim = PipeStartXstructure.RimElevation
                NewRowtoadd.pipeEditStartStructSumpelev = PipeStartXstructure.SumpElevation
                NewRowtoadd.pipeEditPipeRunName = ""
                NewRowtoadd.pipeEditPipeName = Currentpipe.Name
                NewRowtoadd.pipeEditPipeLength = -1
                If PipeStartXstructure.ControlSumpBy = Autodesk.AECC.Interop.Pipe.AeccStructureSumpValueBy.aeccStructureSumpValueByDepth Then
                    NewRowtoadd.pipeEditStartStructSump = PipeStartXstructure.SumpDepth
                Else
                    NewRowtoadd.pipeEditStartStructSump = ceStructure.Calculate_SumpDepth(PipeStartXstructure)
                End If

                tempside = ceStructure.GetExitAngle(PipeStartXstructure) * 180 / Math.PI
                If tempside >= 0 Then
                    NewRowtoadd.pipeEditStartStructAngle = tempside
                End If
                NewRowtoadd.pipeEditSortOrder = TempSortOrder
                TempSortOrder = TempSortOrder + 1

                ' Pipe connections
                PipeStartXstructure = PipeEndStructure(Currentpipe)
                If Not PipeStartXstructure Is Nothing Then
                    Dim ConnectedPipe1 As Autodesk.AECC.Interop.Pipe.AeccPipe
                    Dim numPipesConn1 As Integer
                    Dim i As Integer
                    Dim connpipeindex As Integer = 1
                    Dim conncolumnname As String

                    numPipesConn1 = ceStructure.ConnectedPipesCount(PipeStartXstructure)
                    If numPipesConn1 > 11 Then
                        MsgBox("Structure " + PipeStartXstructure.Name + " has " + numPipesConn1.ToString + " pipes connected. Only 11 can be handled by the pipe editor")
                        numPipesConn1 = 11
                    End If

                    For i = 0 To numPipesConn1 - 1
                        ConnectedPipe1 = ceStructure.ConnectedPipe(PipeStartXstructure, i, CurrentPipeNetwork)

                        If Not (PipeEndStructure(ConnectedPipe1) Is Nothing) Then
                            If PipeEndStructure(ConnectedPipe1).ObjectID = PipeStartXstructure.ObjectID And ConnectedPipe1.ObjectID <> Currentpipe.ObjectID Then
                                conncolumnname = "pipeEditPrevPipe" + CStr(connpipeindex)
                                NewRowtoadd.Item(conncolumnname) = ConnectedPipe1.Name
                                connpipeindex = connpipeindex + 1
                            End If
                        End If
                    Next
                End If

                ' Pipe connections
                PipeStartXstructure = PipeEndStructure(Currentpipe)
                If Not PipeStartXstructure Is Nothing Then
                    Dim ConnectedPipe1 As Autodesk.AECC.Interop.Pipe.AeccPipe
                    Dim numPipesConn1 As Integer
                    Dim i As Integer
                    Dim connpipeindex As Integer = 1
                    Dim conncolumnname As String

                    numPipesConn1 = ceStructure.ConnectedPipesCount(PipeStartXstructure)
                    If numPipesConn1 > 11 Then
                        MsgBox("Structure " + PipeStartXstructure.Name + " has " + numPipesConn1.ToString + " pipes connected. Only 11 can be handled by the pipe editor")
                        numPipesConn1 = 11
                    End If

                    For i = 0 To numPipesConn1 - 1
                        ConnectedPipe1 = ceStructure.ConnectedPipe(PipeStartXstructure, i, CurrentPipeNetwork)

                        If Not (PipeStartStructure(ConnectedPipe1) Is Nothing) Then
                            If PipeStartStructure(ConnectedPipe1).ObjectID = PipeStartXstructure.ObjectID And ConnectedPipe1.ObjectID <> Currentpipe.ObjectID Then
                                conncolumnname = "pipeEditNextPipe" + CStr(connpipeindex)
                                NewRowtoadd.Item(conncolumnname) = ConnectedPipe1.Name
                                connpipeindex = connpipeindex + 1
                            End If
                        End If
                    Next
                End If

                Me.Rows.Add(NewRowtoadd)
            End If

            Return NewRowtoadd

        End Function

        Private Function PipeStartStructure(ByVal myPipe As Autodesk.AECC.Interop.Pipe.AeccPipe) As Autodesk.AECC.Interop.Pipe.AeccStructure
            ' Returns the starting structure
            If myPipe Is Nothing Then Return Nothing
            If myPipe.FlowDirection = Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection.aeccPipeFlowDirectionStartToEnd Then
                If Not (myPipe.StartStructure Is Nothing) Then
                    Return myPipe.StartStructure
                Else
                    Return Nothing
                End If
            Else
                If Not (myPipe.EndStructure Is Nothing) Then
                    Return myPipe.EndStructure
                Else
                    Return Nothing
                End If
            End If
        End Function

        Private Function PipeEndStructure(ByVal myPipe As Autodesk.AECC.Interop.Pipe.AeccPipe) As Autodesk.AECC.Interop.Pipe.AeccStructure
            ' Returns the end structure of a pipe
            If myPipe.FlowDirection = Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection.aeccPipeFlowDirectionStartToEnd Then
                If Not (myPipe.EndStructure Is Nothing) Then
                    Return myPipe.EndStructure
                Else
                    Return Nothing
                End If
            Else
                If Not (myPipe.StartStructure Is Nothing) Then
                    Return myPipe.StartStructure
                Else
                    Return Nothing
                End If
            End If
        End Function


        Private Sub SetProjectedValues(ByVal SkipRow As PipeEditTableRow)
            ' This sets the projected values based off the diameter of the projected structure

            Dim TempRow As PipeEditTableRow
            Dim SetNewValues As Boolean

            For Cnt = 0 To Me.Rows.Count - 1
                TempRow = Me.Rows(Cnt)
                If SkipRow Is Nothing Then
                    SetNewValues = True
                ElseIf TempRow.pipeEditPipeName <> SkipRow.pipeEditPipeName Then
                    SetNewValues = True
                Else
                    SetNewValues = False
                End If

                If SetNewValues And Not (TempRow.IspipeEditEndInvertNull Or TempRow.IspipeEditStartInvertNull) Then
                    CalculateInvertsProjected(TempRow)
                End If
            Next
        End Sub

        Private Function CalculateInvertsProjected(ByRef TempRow As PipeEditTableRow) As Double
            ' This updates the projected inverts within the pipe editor

            ' Now on to code to calculate the inverts
            Dim invertdiff As Double
            Dim pipelen As Double
            Dim slope As Double
            Dim tempd As Double
            Dim tempe As Double

            invertdiff = TempRow.pipeEditEndInvert - TempRow.pipeEditStartInvert
            pipelen = TempRow.pipeEditPipeLength
            slope = invertdiff / pipelen

            ' Starting structure
            If Not TempRow.IspipeEditStartStructDiameterNull Then
                tempd = TempRow.pipeEditStartStructDiameter / 2 * slope
                tempe = TempRow.pipeEditStartInvert + tempd
                TempRow.pipeEditStartInvertProjected = tempe
            Else
                TempRow.pipeEditStartInvertProjected = TempRow.pipeEditStartInvert
            End If

            ' Ending structure
            If Not TempRow.IspipeEditEndStructDiameterNull Then
                tempd = TempRow.pipeEditEndStructDiameter / 2 * slope
                tempe = TempRow.pipeEditEndInvert - tempd
                TempRow.pipeEditEndInvertProjected = tempe
            Else
                TempRow.pipeEditEndInvertProjected = TempRow.pipeEditEndInvert
            End If

        End Function

        Private Sub SetStructureDrops()
            Dim val2fnew As Double
            Dim val1fold As Double
            Dim tempdrop As Double
            Dim TempRow1 As PipeEditTableRow
            Dim TempRow2 As PipeEditTableRow

            For Cnt = 0 To Me.Rows.Count - 2
                TempRow1 = CType(Me.Rows(Cnt), PipeEditTableRow)
                TempRow2 = CType(Me.Rows(Cnt + 1), PipeEditTableRow)

                If Not TempRow1.IspipeEditEndInvertProjectedNull And Not TempRow2.IspipeEditStartInvertProjectedNull Then
                    If Cnt = Me.Rows.Count - 2 Then
                        TempRow2.pipeEditStartStructDrop = 0
                        TempRow1.pipeEditEndStructDrop = 0
                        TempRow2.pipeEditStartStructDropCenter = 0
                        TempRow1.pipeEditEndStructDropCenter = 0
                    Else
                        val2fnew = TempRow1.pipeEditEndInvertProjected
                        val1fold = TempRow2.pipeEditStartInvertProjected
                        tempdrop = val2fnew - val1fold
                        TempRow2.pipeEditStartStructDrop = tempdrop
                        TempRow1.pipeEditEndStructDrop = tempdrop

                        val2fnew = TempRow1.pipeEditEndInvert
                        val1fold = TempRow2.pipeEditStartInvert
                        tempdrop = val2fnew - val1fold
                        TempRow2.pipeEditStartStructDropCenter = tempdrop
                        TempRow1.pipeEditEndStructDropCenter = tempdrop
                    End If
                End If

            Next

        End Sub

        Public Sub RaiseOrLowerNetwork(ByVal AdjustAmount As Double, ByVal DoStructures As Boolean)

            Dim TempRow As PipeEditTableRow

            For Cnt = 0 To Me.Rows.Count - 1
                TempRow = CType(Me.Rows(Cnt), PipeEditTableRow)
                If Not TempRow.IspipeEditEndInvertNull And Not TempRow.IspipeEditStartInvertNull And TempRow.pipeEditPipeLength > 0 Then
                    AllowProcessRowChangedEvent = False
                    TempRow.pipeEditEndInvert = TempRow.pipeEditEndInvert + AdjustAmount
                    TempRow.pipeEditEndInvertProjected = TempRow.pipeEditEndInvertProjected + AdjustAmount
                    TempRow.pipeEditEndObvert = TempRow.pipeEditEndObvert + AdjustAmount
                    TempRow.pipeEditStartInvert = TempRow.pipeEditStartInvert + AdjustAmount
                    TempRow.pipeEditStartInvertProjected = TempRow.pipeEditStartInvertProjected + AdjustAmount
                    TempRow.pipeEditStartObvert = TempRow.pipeEditStartObvert + AdjustAmount
                    If DoStructures And TempRow.pipeEditStartStructname <> "" Then
                        TempRow.pipeEditStartStructSumpelev = TempRow.pipeEditStartStructSumpelev + AdjustAmount
                    End If
                    If DoStructures And TempRow.pipeEditEndStructName <> "" Then
                        TempRow.pipeEditEndStructSumpElev = TempRow.pipeEditEndStructSumpElev + AdjustAmount
                    End If
                    AllowProcessRowChangedEvent = True
                End If
            Next
        End Sub

        Public Sub SaveData()
            Dim CurrentRow As PipeEditTableRow
            Dim PipeName As String

            For Cnt = 0 To Me.Rows.Count - 1
                CurrentRow = CType(Me.Rows(Cnt), PipeEditTableRow)
                If CurrentRow.RowState = DataRowState.Modified Then
                    ' Saves the pipe data
                    If CurrentRow.pipeEditPipeLength <> -1 Then  ' -1 signifies an end structure and nothing else needs to be changed
                        PipeName = CurrentRow.pipeEditPipeName
                        Dim CurrentPipe As Autodesk.AECC.Interop.Pipe.AeccPipe = CurrentPipeNetwork.Pipes(PipeName)
                        Dim PPF As String = CurrentPipe.PartFamily.Name
                        Dim CPF As String = CurrentRow.pipeEditPipePartFamilyDropDown
                        Dim NPDS As Double = CDbl(CurrentRow.pipeEditPipeDiameterValue)
                        Dim NPWS As Double = CDbl(CurrentRow.pipeEditPipeWidthValue)
                        Dim NPHS As Double = CDbl(CurrentRow.pipeEditPipeHeightValue)
                        Dim NPType As Integer = CInt(CurrentRow.pipeEditPipeShapeType)
                        Dim PDS As Double
                        Dim PWS As Double
                        Dim PHS As Double
                        If Part_PipeSizeUnits = "" Then SetPart_PipeSizeUnits(CurrentPipe.PartFamily)

                        If Part_PipeSizeUnits = "mm" Then
                            NPDS = NPDS * 1000
                            NPWS = NPWS * 1000
                            NPHS = NPHS * 1000
                            PDS = CurrentPipe.InnerDiameterOrWidth * 1000
                            PWS = CurrentPipe.InnerDiameterOrWidth * 1000
                            PHS = CurrentPipe.InnerHeight * 1000
                        End If

                        If Part_PipeSizeUnits = "inch" Then
                            NPDS = NPDS * 12
                            NPWS = NPWS * 12
                            NPHS = NPHS * 12
                            PDS = CurrentPipe.InnerDiameterOrWidth * 12
                            PWS = CurrentPipe.InnerDiameterOrWidth * 12
                            PHS = CurrentPipe.InnerHeight * 12
                        End If

                        If NPDS <> PDS Or NPWS <> PWS Or NPHS <> PHS Or CPF <> PPF Then
                            AdjustPipeSize(CurrentPipe, CurrentRow, CPF, PPF, NPWS, If(NPType = 3, NPHS, NPDS))
                        End If

                        If CurrentPipe.Description <> CurrentRow.pipeEditPipeDescription Then
                            CurrentPipe.Description = CurrentRow.pipeEditPipeDescription
                        End If

                        If CurrentPipe.Material <> CurrentRow.pipeEditMaterial Then
                            CurrentPipe.Material = CurrentRow.pipeEditMaterial
                        End If

                        Dim NewPipeDiaSize As Double
                        If CDbl(CurrentRow.pipeEditPipeShapeType) = 3 Then
                            NewPipeDiaSize = CDbl(CurrentRow.pipeEditPipeHeightValue)
                        Else
                            NewPipeDiaSize = CDbl(CurrentRow.pipeEditPipeDiameterValue)
                        End If

                        AdjustPipeFlow(CurrentPipe, CurrentRow)
                    End If

                    SaveChangesToStartStructure(CurrentRow)
                    SaveChangesToEndStructure(CurrentRow)
                End If
            Next

            ceStructure.PipeNetworkPartVals = Nothing ' Clears the cached part values so structure data resets

            ' Must accept the changes so new data is not treated as old data
            Me.AcceptChanges()
            ' * Update the view in the AutoCAD drawing
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.GetAcadDocument.REGEN(1)

        End Sub

        Private Sub AdjustPipeSize(ByRef Pipe As Autodesk.AECC.Interop.Pipe.AeccPipe, ByRef EditedRow As PipeEditTableRow, ByVal NewPipePartFamily As String, ByVal OldPipePartFamily As String, ByVal NewPipeWidthSize As Double, ByVal NewPipeDiaSize As Double)

            Dim PartFamilyNeedsChange As Boolean
            Dim NewPart As Object
            If NewPipePartFamily = OldPipePartFamily Then
                PartFamilyNeedsChange = False
                NewPart = Pipe.PartFamily.Guid
            Else
                PartFamilyNeedsChange = True
                NewPart = GetPartFamilyGuid(CurrentPipeNetwork, NewPipePartFamily)
            End If

            Dim NewPipeNumeric As Double
            Try
                If PartFamilyNeedsChange Then
                    If CDbl(EditedRow.pipeEditPipeShapeType) = 3 Then
                        Pipe.ResizeByInnerDiaOrWidth(NewPart, NewPipeWidthSize, True)
                    Else
                        Pipe.ResizeByInnerDiaOrWidth(NewPart, NewPipeDiaSize, True)
                    End If
                Else
                    ' This is for resizing the pipe and there is a problem as the function accounts for '''.
                    If Pipe.SweptShape = Autodesk.AECC.Interop.Pipe.AeccSweptShape.eShapeBox Then
                        AeccPipeExtensions.ResizeByInnerDiaOrWidthViaSwapPart(Pipe, NewPipeWidthSize, True, NewPipeDiaSize)
                    Else
                        AeccPipeExtensions.ResizeByInnerDiaOrWidthViaSwapPart(Pipe, NewPipeDiaSize, True, 0)
                    End If
                End If

                If Part_PipeSizeUnits = "mm" Then
                    NewPipeNumeric = Pipe.InnerDiameterOrWidth * 1000
                End If

                If Part_PipeSizeUnits = "inch" Then
                    NewPipeNumeric = Pipe.InnerDiameterOrWidth * 12
                End If

                If Pipe.SweptShape = Autodesk.AECC.Interop.Pipe.AeccSweptShape.eShapeBox Then
                    If NewPipeNumeric <> NewPipeWidthSize Then
                        NumberOfErrors += 1
                        ReDim Preserve ListOfErrors(NumberOfErrors)
                        ListOfErrors(NumberOfErrors) = "Warning - Pipe:" + Pipe.Name + " not changed. Check for existance of Part Family."
                    End If
                Else
                    If NewPipeNumeric <> NewPipeDiaSize And Pipe.InnerHeight <> NewPipeDiaSize Then
                        NumberOfErrors += 1
                        ReDim Preserve ListOfErrors(NumberOfErrors)
                        ListOfErrors(NumberOfErrors) = "Warning - Pipe:" + Pipe.Name + " not changed. Check for existance of Part Family."
                    End If
                End If

            Catch ex As Exception
                MsgBox("Autocad Civil3d is unable to update size on Pipe: " + Pipe.Name)
            End Try


            ' *******************************************
            ' * Set the skip size
            ' * We do this after the resize because AutoCAD
            ' * may either round or truncate the depth and
            ' * we don't want the table to override what it did.
            If Pipe.SweptShape = Autodesk.AECC.Interop.Pipe.AeccSweptShape.eShapeBox Then
                EditedRow.pipeEditPipeHeightValue = CStr(Pipe.InnerHeight)
                EditedRow.pipeEditPipeWidthValue = CStr(Pipe.InnerDiameterOrWidth)
                EditedRow.pipeEditPipeDiameterValue = CStr(Pipe.InnerDiameterOrWidth)
                EditedRow.pipeEditPipeDiameterDropDown = AeccPipeExtensions.GetPipeDiamterValueForPipeEdit(Pipe)
            Else
                EditedRow.pipeEditPipeDiameterValue = CStr(Pipe.InnerDiameterOrWidth)
                EditedRow.pipeEditPipeWidthValue = CStr(Pipe.InnerDiameterOrWidth)
                EditedRow.pipeEditPipeHeightValue = CStr(Pipe.InnerHeight)
                EditedRow.pipeEditPipeDiameterDropDown = AeccPipeExtensions.GetPipeDiamterValueForPipeEdit(Pipe)
            End If



        End Sub

        Private Sub AdjustPipeFlow(ByRef Pipe As Autodesk.AECC.Interop.Pipe.AeccPipe, ByRef EditedRow As PipeEditTableRow)

            ' The subroutine makes sure that the invert elevation in the table matches that of the pipe invert.
            ' When the pipe is resized inopportune rounding occurs where the pipe invert might change by 0.0001
            ' So this subroutine reset's the pipe to the values in the table

            Dim HalfSize As Double = CDbl(EditedRow.pipeEditPipeDiameterValue) / 2
            If EditedRow.pipeEditPipeShapeType = 3 Then HalfSize = CDbl(EditedRow.pipeEditPipeHeightValue) / 2
            If Pipe.FlowDirection = Autodesk.AECC.Interop.Pipe.AeccPipeFlowDirection.aeccPipeFlowDirectionStartToEnd Then
                ' The pipe should go from the higher invert to the lower invert
                If Math.Abs(Pipe.EndPoint.Z - (EditedRow.pipeEditEndInvert + HalfSize)) > 0.001 Then
                    Pipe.EndPoint.Z = EditedRow.pipeEditEndInvert + HalfSize
                End If
                If Math.Abs(Pipe.StartPoint.Z - (EditedRow.pipeEditStartInvert + HalfSize)) > 0.001 Then
                    Pipe.StartPoint.Z = EditedRow.pipeEditStartInvert + HalfSize
                End If
            Else
                ' The pipe should go from the higher invert to the lower invert
                If Math.Abs(Pipe.EndPoint.Z - (EditedRow.pipeEditStartInvert + HalfSize)) > 0.001 Then
                    Pipe.EndPoint.Z = EditedRow.pipeEditStartInvert + HalfSize
                End If
                If Math.Abs(Pipe.StartPoint.Z - (EditedRow.pipeEditEndInvert + HalfSize)) > 0.001 Then
                    Pipe.StartPoint.Z = EditedRow.pipeEditEndInvert + HalfSize
                End If
            End If

        End Sub

    End Class

End Class
