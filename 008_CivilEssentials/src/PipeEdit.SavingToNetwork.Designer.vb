Option Strict Off
Option Explicit On

Imports Autodesk.AutoCAD.ApplicationServices

Partial Public Class PipeEdit
    Inherits Global.System.Data.DataSet

    Partial Public Class PipeEditTableDataTable
        Inherits Global.System.Data.TypedTableBase(Of PipeEditTableRow)

        Public Part_PipeSizeUnits As String

        Public Sub SaveData()

            Dim i As Integer
            Dim CurrentRowData As PipeEditTableRow
            Dim CurrentPipe As Autodesk.AECC.Interop.Pipe.AeccPipe
            Dim CurrentPipeName As String
            Dim MyNewPipeDiameter As Double
            Dim MyNewPipeWidth As Double
            Dim MyNewPipeHeight As Double
            Dim MyNewPipeShape As Integer
            Dim OldPipeDia As Double
            Dim OldPipeWidth As Double
            Dim OldPipeHeight As Double
            Dim NewPartFamily As String
            Dim OldPartFamily As String

            For i = 0 To Me.Rows.Count - 1
                CurrentRowData = Me.Rows(i)
                If CurrentRowData.RowState = DataRowState.Modified Then
                    If (CurrentRowData.pipeEditPipeLength <> -1) Then

                        CurrentPipeName = CurrentRowData.pipeEditPipeName
                        CurrentPipe = CurrentPipeNetwork.Pipes.Item(CurrentPipeName)
                        OldPartFamily = CurrentPipe.PartFamily.Name
                        NewPartFamily = CurrentRowData.pipeEditPipePartFamilyDropDown
                        MyNewPipeDiameter = CurrentRowData.pipeEditPipeDiameterValue
                        MyNewPipeWidth = CurrentRowData.pipeEditPipeWidthValue
                        MyNewPipeHeight = CurrentRowData.pipeEditPipeHeightValue

                        MyNewPipeShape = CurrentRowData.pipeEditPipeShapeType
                        If Part_PipeSizeUnits = "" Then SetPart_PipeSizeUnits(CurrentPipe.PartFamily)
                        If Part_PipeSizeUnits = "mm" Then
                            MyNewPipeDiameter = MyNewPipeDiameter * 1000
                            MyNewPipeWidth = MyNewPipeWidth * 1000
                            MyNewPipeHeight = MyNewPipeHeight * 1000
                            OldPipeDia = CurrentPipe.InnerDiameterOrWidth * 1000
                            OldPipeWidth = CurrentPipe.InnerDiameterOrWidth * 1000
                            OldPipeHeight = CurrentPipe.InnerHeight * 1000
                        End If
                        If Part_PipeSizeUnits = "inch" Then
                            MyNewPipeDiameter = MyNewPipeDiameter * 12
                            MyNewPipeWidth = MyNewPipeWidth * 12
                            MyNewPipeHeight = MyNewPipeHeight * 12
                            OldPipeDia = CurrentPipe.InnerDiameterOrWidth * 12
                            OldPipeWidth = CurrentPipe.InnerDiameterOrWidth * 12
                            OldPipeHeight = CurrentPipe.InnerHeight * 12
                        End If
                        If (MyNewPipeDiameter <> OldPipeDia) Or (MyNewPipeWidth <> OldPipeWidth) Or (MyNewPipeHeight <> OldPipeHeight) Or (NewPartFamily <> OldPartFamily) Then
                            AdjustPipeSize(CurrentPipe, CurrentRowData, NewPartFamily, OldPartFamily, MyNewPipeWidth, If(MyNewPipeShape = 3, MyNewPipeHeight, MyNewPipeDiameter))
                        End If

                        If CurrentPipe.Description <> CurrentRowData.pipeEditPipeDescription Then
                            CurrentPipe.Description = CurrentRowData.pipeEditPipeDescription
                        End If

                        If CurrentPipe.Material <> CurrentRowData.pipeEditMaterial Then
                            CurrentPipe.Material = CurrentRowData.pipeEditMaterial
                        End If

                        AdjustPipeFlow(CurrentPipe, CurrentRowData)
                    End If

                    SaveChangesToStartStructure(CurrentRowData)

                    SaveChangesToEndStructure(CurrentRowData)
                End If
            Next

            ceStructure.PipeNetworkPartVals = Nothing
            Me.AcceptChanges()

            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.GetAcadDocument.REGEN(1)
        End Sub

        Private Sub AdjustPipeSize(ByRef Pipe As Autodesk.AECC.Interop.Pipe.AeccPipe, ByRef EditedRow As PipeEditTableRow, ByVal NewPipePartFamily As String, ByVal OldPipePartFamily As String, ByVal NewPipeWidthSize As Double, ByVal NewPipeDiaSize As Double)
            Dim PartFamilyGuid As Object
            Dim NewPart As Boolean
            If NewPipePartFamily = OldPipePartFamily Then
                PartFamilyGuid = Pipe.PartFamily.Guid
                NewPart = False
            Else
                PartFamilyGuid = GetPartFamilyGuid(CurrentPipeNetwork, NewPipePartFamily)
                NewPart = True
            End If

            Dim NewPipeSize As Double
            Dim NewPipeWidth As Double
            Dim NewPipeHeight As Double
            Try
                If NewPart = True Then
                    If (EditedRow.pipeEditPipeShapeType = 3) Then
                        Pipe.ResizeByInnerDiaOrWidth(PartFamilyGuid, NewPipeWidthSize, True)
                    Else
                        Pipe.ResizeByInnerDiaOrWidth(PartFamilyGuid, NewPipeDiaSize, True)
                    End If
                Else
                    If (Pipe.SweptShape = 3) Then
                        Pipe.ResizeByInnerDiaOrWidthViaSwapPart(NewPipeWidthSize, True, NewPipeDiaSize)
                    Else
                        Pipe.ResizeByInnerDiaOrWidthViaSwapPart(NewPipeDiaSize, True, 0)
                    End If
                End If

                If Part_PipeSizeUnits = "mm" Then
                    NewPipeSize = Pipe.InnerDiameterOrWidth * 1000
                    NewPipeWidth = Pipe.InnerDiameterOrWidth
                    NewPipeHeight = Pipe.InnerHeight
                End If
                If Part_PipeSizeUnits = "inch" Then
                    NewPipeSize = Pipe.InnerDiameterOrWidth * 12
                    NewPipeWidth = Pipe.InnerDiameterOrWidth
                    NewPipeHeight = Pipe.InnerHeight
                End If

                If Pipe.SweptShape = 3 Then 'N.B. This is for BOX Pipes
                    If (NewPipeSize <> NewPipeWidthSize) Then
                        NumberOfErrors += 1
                        ReDim Preserve ListOfErrors(NumberOfErrors)
                        ListOfErrors(NumberOfErrors) = "Warning - Pipe:" & Pipe.Name & " not changed. Check for existance of Part Family."
                    End If
                Else
                    If (NewPipeSize <> NewPipeDiaSize) And (Pipe.InnerHeight <> NewPipeDiaSize) Then
                        NumberOfErrors += 1
                        ReDim Preserve ListOfErrors(NumberOfErrors)
                        ListOfErrors(NumberOfErrors) = "Warning - Pipe:" & Pipe.Name & " not changed. Check for existance of Part Family."
                    End If
                End If
            Catch ex As Exception
                MsgBox("Autocad Civil3d is unable to update size on Pipe: " & Pipe.Name)

            End Try
            If Pipe.SweptShape = 3 Then 'N.B. This is for BOX Pipes
                EditedRow.pipeEditPipeHeightValue = Pipe.InnerHeight
                EditedRow.pipeEditPipeWidthValue = Pipe.InnerDiameterOrWidth
                EditedRow.pipeEditPipeDiameterValue = Pipe.InnerDiameterOrWidth
                EditedRow.pipeEditPipeDiameterDropDown = GetPipeDiamterValueForPipeEdit(Pipe)
            Else
                EditedRow.pipeEditPipeDiameterValue = Pipe.InnerDiameterOrWidth
                EditedRow.pipeEditPipeWidthValue = Pipe.InnerDiameterOrWidth
                EditedRow.pipeEditPipeHeightValue = Pipe.InnerHeight
                EditedRow.pipeEditPipeDiameterDropDown = GetPipeDiamterValueForPipeEdit(Pipe)
            End If
        End Sub

        Private Sub AdjustPipeFlow(ByRef Pipe As Autodesk.AECC.Interop.Pipe.AeccPipe, ByRef EditedRow As PipeEditTableRow)
            'Readjust the z coordinate of the end point of the pipe 
            'after the pipe(s) is/are cut by the structures- for pressure network this is true only after the pipe dia is changed
            Dim HalfSize As Double = EditedRow.pipeEditPipeDiameterValue / 2
            If EditedRow.pipeEditPipeShapeType = 3 Then HalfSize = EditedRow.pipeEditPipeHeightValue / 2
            If (Pipe.FlowDirection = 1) Then
                If Math.Abs(Pipe.EndPoint.Z - (EditedRow.pipeEditEndInvert + HalfSize)) > 0.001 Then
                    Pipe.EndPoint.Z = EditedRow.pipeEditEndInvert + HalfSize
                End If
                If Math.Abs(Pipe.StartPoint.Z - (EditedRow.pipeEditStartInvert + HalfSize)) > 0.001 Then
                    Pipe.StartPoint.Z = EditedRow.pipeEditStartInvert + HalfSize
                End If
            Else
                If Math.Abs(Pipe.EndPoint.Z - (EditedRow.pipeEditStartInvert + HalfSize)) > 0.001 Then
                    Pipe.EndPoint.Z = EditedRow.pipeEditStartInvert + HalfSize
                End If
                If Math.Abs(Pipe.StartPoint.Z - (EditedRow.pipeEditEndInvert + HalfSize)) > 0.001 Then
                    Pipe.StartPoint.Z = EditedRow.pipeEditEndInvert + HalfSize
                End If
            End If
        End Sub

        Private Sub SaveChangesToStartStructure(ByRef EditedRow As PipeEditTableRow)
            Dim StartStructureName As String
            Dim StartStruct As Autodesk.AECC.Interop.Pipe.AeccStructure
            If EditedRow.IspipeEditStartStructnameNull = False Then
                StartStructureName = EditedRow.pipeEditStartStructname
                Try
                    StartStruct = CurrentPipeNetwork.Structures.Item(StartStructureName)
                Catch
                    StartStruct = Nothing
                End Try
            End If

            If StartStruct IsNot Nothing Then
                If StartStruct.SumpDepth <> EditedRow.pipeEditStartStructSump Then
                    Try
                        ceStructure.Update_SumpDepth(StartStruct, EditedRow.pipeEditStartStructSump)
                        EditedRow.pipeEditStartStructSumpelev = StartStruct.SumpElevation
                    Catch ex As Exception
                        DebugProc.ddebug(1, "SaveChangesToStartStructure: Error Setting Sump Elevation")
                        NumberOfErrors += 1
                        ReDim Preserve ListOfErrors(NumberOfErrors)
                        ListOfErrors(NumberOfErrors) = "Warning - Structure:" & StartStruct.Name & " sump depth not changed."
                    End Try
                Else
                    Try
                        ceStructure.Refresh_Sump(StartStruct)
                        EditedRow.pipeEditStartStructSumpelev = StartStruct.SumpElevation
                    Catch ex As Exception
                        DebugProc.ddebug(1, "SaveChangesToStartStructure: Error Setting Sump Elevation")
                    End Try
                End If

                ceStructure.Update_Diameter(StartStruct, EditedRow.pipeEditStartStructDiameter)
                ceStructure.Update_SumpElev(StartStruct, EditedRow.pipeEditStartStructSumpelev)

                If StartStruct.RimElevation <> EditedRow.pipeEditStartStructRim Then
                    ceStructure.Update_RimElevation(StartStruct, EditedRow.pipeEditStartStructRim)
                End If
            End If
        End Sub
        Private Sub SaveChangesToEndStructure(ByRef EditedRow As PipeEditTableRow)
            Dim EndStructureName As String
            Dim EndStruct As Autodesk.AECC.Interop.Pipe.AeccStructure
            EndStructureName = ""
            If EditedRow.IspipeEditEndStructNameNull = False Then
                EndStructureName = EditedRow.pipeEditEndStructName
                Try
                    EndStruct = CurrentPipeNetwork.Structures.Item(EndStructureName)
                Catch
                    EndStruct = Nothing
                End Try
            End If
            If EndStruct IsNot Nothing Then
                If EndStruct.SumpDepth <> EditedRow.pipeEditEndStructSump Then
                    Try
                        ceStructure.Update_SumpDepth(EndStruct, EditedRow.pipeEditEndStructSump)
                        EditedRow.pipeEditEndStructSumpElev = EndStruct.SumpElevation
                    Catch ex As Exception
                        DebugProc.ddebug(1, "SaveChangesToEndStructure: Error Setting Sump Elevation")
                        NumberOfErrors += 1
                        ReDim Preserve ListOfErrors(NumberOfErrors)
                        ListOfErrors(NumberOfErrors) = "Warning - Structure:" & EndStruct.Name & " sump depth not changed."
                    End Try
                Else
                    Try
                        ceStructure.Refresh_Sump(EndStruct)
                        EditedRow.pipeEditEndStructSumpElev = EndStruct.SumpElevation
                    Catch ex As Exception
                        DebugProc.ddebug(1, "SaveChangesToEndStructure: Error Setting Sump Elevation")
                    End Try

                End If

                ceStructure.Update_Diameter(EndStruct, EditedRow.pipeEditEndStructDiameter)
                ceStructure.Update_SumpElev(EndStruct, EditedRow.pipeEditEndStructSumpElev)

                If EndStruct.RimElevation <> EditedRow.pipeEditEndStructRim Then
                    ceStructure.Update_RimElevation(EndStruct, EditedRow.pipeEditEndStructRim)
                End If
            End If
        End Sub
        Public Function GetPartFamilyGuid(ByVal MyNetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork, ByVal PartFamilyName As String) As String
            Dim MyReferencePartList As Autodesk.AECC.Interop.Pipe.AeccPartList
            Dim i As Integer
            MyReferencePartList = MyNetwork.ReferencePartList
            For i = 0 To MyReferencePartList.Count - 1
                If MyReferencePartList.Item(i).Name = PartFamilyName Then
                    GetPartFamilyGuid = MyReferencePartList.Item(i).Guid
                    Exit For
                End If
            Next
        End Function

        Private Sub SetPart_PipeSizeUnits(ByVal MyPartFamily As Autodesk.AECC.Interop.Pipe.AeccPartFamily)
            Dim MyFilters As Autodesk.AECC.Interop.Pipe.AeccPartSizeFilters
            Dim MyFilter As Autodesk.AECC.Interop.Pipe.AeccPartSizeFilter

            MyFilters = MyPartFamily.SizeFilters
            If MyFilters.Count > 0 Then
                MyFilter = MyFilters.Item(0)
                Try
                    Part_PipeSizeUnits = MyFilter.PartDataRecord.FindByContext(401).Units
                Catch
                    Part_PipeSizeUnits = MyFilter.PartDataRecord.FindByContext(402).Units
                End Try
            End If
        End Sub
        Public Function GetPrecisionStyle(ByVal precision As Integer) As Windows.Forms.DataGridViewCellStyle
            Dim style As New Windows.Forms.DataGridViewCellStyle
            Select Case precision
                Case 0
                    style.Format = "0"
                Case 1
                    style.Format = "0.0"
                Case 2
                    style.Format = "0.00"
                Case 3
                    style.Format = "0.000"
                Case 4
                    style.Format = "0.0000"
                Case 5
                    style.Format = "0.00000"
                Case 6
                    style.Format = "0.000000"
                Case Else
                    style.Format = "0.000"
            End Select
            Return style
        End Function
        Public Sub FillPipeEditTableRowForNoNulls(ByRef pipeToUse As PipeEdit.PipeEditTableRow)
            pipeToUse.pipeEditAlignmentName = ""
            pipeToUse.pipeEditEndInvert = 0
            pipeToUse.pipeEditEndInvertProjected = 0
            pipeToUse.pipeEditEndObvert = 0
            pipeToUse.pipeEditEndStructAngle = 0
            pipeToUse.pipeEditEndStructDiameter = 0
            pipeToUse.pipeEditEndStructDrop = 0
            pipeToUse.pipeEditEndStructDropCenter = 0
            pipeToUse.pipeEditEndStructName = ""
            pipeToUse.pipeEditEndStructRadius = 0
            pipeToUse.pipeEditEndStructRim = 0
            pipeToUse.pipeEditEndStructSump = 0
            pipeToUse.pipeEditEndStructSumpElev = 0
            pipeToUse.pipeEditMaterial = ""
            pipeToUse.pipeEditNetworkName = ""
            pipeToUse.pipeEditNextPipe1 = ""
            pipeToUse.pipeEditNextPipe2 = ""
            pipeToUse.pipeEditNextPipe3 = ""
            pipeToUse.pipeEditNextPipe4 = ""
            pipeToUse.pipeEditNextPipe5 = ""
            pipeToUse.pipeEditNextPipe6 = ""
            pipeToUse.pipeEditNextPipe7 = ""
            pipeToUse.pipeEditNextPipe8 = ""
            pipeToUse.pipeEditNextPipe9 = ""
            pipeToUse.pipeEditNextPipe10 = ""
            pipeToUse.pipeEditNextPipe11 = ""
            pipeToUse.pipeEditPipeDescription = ""
            pipeToUse.pipeEditPipeDiameterDropDown = ""
            pipeToUse.pipeEditPipeDiameterValue = ""
            pipeToUse.pipeEditPipeHeightValue = ""
            pipeToUse.pipeEditPipeLength = 0
            pipeToUse.pipeEditPipeName = ""
            pipeToUse.pipeEditPipePartFamilyDropDown = ""
            pipeToUse.pipeEditPipeRunName = ""
            pipeToUse.pipeEditPipeShapeType = ""
            pipeToUse.pipeEditStartStructRadius = 0
            pipeToUse.pipeEditPipeThickness = 0
            pipeToUse.pipeEditPipeWidthValue = ""
            pipeToUse.pipeEditPrevPipe1 = ""
            pipeToUse.pipeEditPrevPipe2 = ""
            pipeToUse.pipeEditPrevPipe3 = ""
            pipeToUse.pipeEditPrevPipe4 = ""
            pipeToUse.pipeEditPrevPipe5 = ""
            pipeToUse.pipeEditPrevPipe6 = ""
            pipeToUse.pipeEditPrevPipe7 = ""
            pipeToUse.pipeEditPrevPipe8 = ""
            pipeToUse.pipeEditPrevPipe9 = ""
            pipeToUse.pipeEditPrevPipe10 = ""
            pipeToUse.pipeEditPrevPipe11 = ""

            pipeToUse.pipeEditSlope = 0
            pipeToUse.pipeEditSortOrder = 0
            pipeToUse.pipeEditStartInvert = 0
            pipeToUse.pipeEditStartInvertProjected = 0
            pipeToUse.pipeEditStartObvert = 0
            pipeToUse.pipeEditStartStructAngle = 0
            pipeToUse.pipeEditStartStructDiameter = 0
            pipeToUse.pipeEditStartStructDrop = 0
            pipeToUse.pipeEditStartStructDropCenter = 0
            pipeToUse.pipeEditStartStructname = ""
            pipeToUse.pipeEditStartStructRim = 0
            pipeToUse.pipeEditStartStructSump = 0
            pipeToUse.pipeEditStartStructSumpelev = 0
        End Sub
    End Class
    Partial Public Class PipeEditTableRow
        Inherits Global.System.Data.DataRow

        Private tablePipeEditTable As PipeEditTableDataTable

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tablePipeEditTable = CType(Me.Table, PipeEditTableDataTable)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Property pipeEditNetworkName() As String
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditNetworkNameColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditNetworkName' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditNetworkNameColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Property pipeEditStartStructname() As String
            Get
                If Me.IspipeEditStartStructnameNull Then
                    Return Nothing
                Else
                    Return CType(Me(Me.tablePipeEditTable.pipeEditStartStructnameColumn), String)
                End If
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditStartStructnameColumn) = value
            End Set
        End Property


        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Property pipeEditStartStructRim() As Double
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditStartStructRimColumn), Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditStartStructRim' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditStartStructRimColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Property pipeEditStartStructSump() As Double
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditStartStructSumpColumn), Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditStartStructSump' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditStartStructSumpColumn) = value
            End Set
        End Property

    End Class

End Class
