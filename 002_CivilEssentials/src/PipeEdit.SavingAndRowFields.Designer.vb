Option Strict Off
Option Explicit On

Partial Public Class PipeEdit
    Inherits Global.System.Data.DataSet
    
    Partial Public Class PipeEditTableDataTable
        Inherits Global.System.Data.TypedTableBase(Of PipeEditTableRow)
        
        Public Part_PipeSizeUnits As String
        
        Private Sub SaveChangesToStartStructure(ByRef EditedRow As PipeEditTableRow)
            Dim StructName As String
            Dim StructToEdit As Autodesk.AECC.Interop.Pipe.AeccStructure

            'Check and/or update the starting structure
            If EditedRow.IspipeEditStartStructnameNull = False Then
                StructName = EditedRow.pipeEditStartStructname

                Try
                    StructToEdit = CurrentPipeNetwork.Structures.Item(StructName)
                Catch
                    StructToEdit = Nothing
                End Try
            End If

            'If we haven't created a structure pointer to change yet, then
            'just continue
            If Not StructToEdit Is Nothing Then

                If Not StructToEdit.SumpDepth = EditedRow.pipeEditStartStructSump Then
                    'Since we have a change, then just set it in m/s
                    Try
                        ceStructure.Update_SumpDepth(StructToEdit, EditedRow.pipeEditStartStructSump)
                        EditedRow.pipeEditStartStructSumpelev = StructToEdit.SumpElevation
                    Catch
                        DebugProc.ddebug(1, "SaveChangesToStartStructure: Error Setting Sump Elevation")
                        NumberOfErrors += 1
                        ReDim Preserve ListOfErrors(NumberOfErrors)
                        ListOfErrors(NumberOfErrors) = "Warning - Structure:" & StructToEdit.Name & " sump depth not changed."
                    End Try
                Else
                    'No Change from the value in the database.  So
                    'refresh the sump depth and update the table
                    Try
                        ceStructure.Refresh_Sump(StructToEdit)
                        EditedRow.pipeEditStartStructSumpelev = StructToEdit.SumpElevation
                    Catch
                        DebugProc.ddebug(1, "SaveChangesToStartStructure: Error Setting Sump Elevation")
                    End Try

                End If

                ceStructure.Update_Diameter(StructToEdit, EditedRow.pipeEditStartStructDiameter)
                ceStructure.Update_SumpElev(StructToEdit, EditedRow.pipeEditStartStructSumpelev)
                If Not StructToEdit.RimElevation = EditedRow.pipeEditStartStructRim Then
                    ceStructure.Update_RimElevation(StructToEdit, EditedRow.pipeEditStartStructRim)
                End If
            End If
        End Sub
        Private Sub SaveChangesToEndStructure(ByRef EditedRow As PipeEditTableRow)
            Dim StructName As String = ""
            Dim StructToEdit As Autodesk.AECC.Interop.Pipe.AeccStructure

            'Check and/or update the ending structure
            If EditedRow.IspipeEditEndStructNameNull = False Then
                StructName = EditedRow.pipeEditEndStructName

                Try
                    StructToEdit = CurrentPipeNetwork.Structures.Item(StructName)
                Catch
                    StructToEdit = Nothing
                End Try
            End If

            'If we haven't selected a structure yet, then
            'just continue
            If Not StructToEdit Is Nothing Then
                If Not StructToEdit.SumpDepth = EditedRow.pipeEditEndStructSump Then
                    'Since we have a change, then just set it in m/s
                    'Update the structure object and update the sump elevation in the table
                    Try
                        ceStructure.Update_SumpDepth(StructToEdit, EditedRow.pipeEditEndStructSump)
                        EditedRow.pipeEditEndStructSumpElev = StructToEdit.SumpElevation
                    Catch
                        DebugProc.ddebug(1, "SaveChangesToEndStructure: Error Setting Sump Elevation")
                        NumberOfErrors += 1
                        ReDim Preserve ListOfErrors(NumberOfErrors)
                        ListOfErrors(NumberOfErrors) = "Warning - Structure:" & StructToEdit.Name & " sump depth not changed."
                    End Try
                Else
                    'No Change from the value in the database.  So
                    'refresh the sump depth and update the table
                    Try
                        ceStructure.Refresh_Sump(StructToEdit)
                        EditedRow.pipeEditEndStructSumpElev = StructToEdit.SumpElevation
                    Catch
                        DebugProc.ddebug(1, "SaveChangesToEndStructure: Error Setting Sump Elevation")
                    End Try

                End If

                ceStructure.Update_Diameter(StructToEdit, EditedRow.pipeEditEndStructDiameter)
                ceStructure.Update_SumpElev(StructToEdit, EditedRow.pipeEditEndStructSumpElev)
                If Not StructToEdit.RimElevation = EditedRow.pipeEditEndStructRim Then
                    ceStructure.Update_RimElevation(StructToEdit, EditedRow.pipeEditEndStructRim)
                End If
            End If

        End Sub

        Public Function GetPartFamilyGuid(ByVal MyNetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork, ByVal PartFamilyName As String) As String
            Dim pSupport As Autodesk.AECC.Interop.Pipe.AeccPartList = MyNetwork.ReferencePartList 'Collects data for reference parts
            Dim iPartFamilyListCount As Integer = pSupport.Count
            Dim iCount As Integer
            Dim PartGuid As String

            'Looks for the part family with the given name
            For iCount = 0 To iPartFamilyListCount - 1
                If pSupport.Item(iCount).Name = PartFamilyName Then
                    PartGuid = pSupport.Item(iCount).Guid
                    Exit For
                End If
            Next

            Return PartGuid

        End Function

        Private Sub SetPart_PipeSizeUnits(ByVal MyPartFamily As Autodesk.AECC.Interop.Pipe.AeccPartFamily)
            Dim NumFilters As Integer
            Dim pSizeFilters As Autodesk.AECC.Interop.Pipe.AeccPartSizeFilters
            Dim MySizeFilter As Autodesk.AECC.Interop.Pipe.AeccPartSizeFilter 'Used to store Data

            pSizeFilters = MyPartFamily.SizeFilters
            NumFilters = pSizeFilters.Count
            If NumFilters > 0 Then
                MySizeFilter = pSizeFilters.Item(0)
                Try
                    Part_PipeSizeUnits = MySizeFilter.PartDataRecord.FindByContext(SizeFilterValueContextType.aeccSizeFilterValueContextPipeOrStructureDiameter).Units
                Catch
                    Part_PipeSizeUnits = MySizeFilter.PartDataRecord.FindByContext(SizeFilterValueContextType.aeccSizeFilterValueContextRectangularHeight).Units
                End Try
            End If
        End Sub

        Public Function GetPrecisionStyle(ByVal precision As Integer) As System.Windows.Forms.DataGridViewCellStyle
            Dim NewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Dim formatString As String

            Select Case precision
                Case 0
                    formatString = "0"
                Case 1
                    formatString = "0.0"
                Case 2
                    formatString = "0.00"
                Case 3
                    formatString = "0.000"
                Case 4
                    formatString = "0.0000"
                Case 5
                    formatString = "0.00000"
                Case 6
                    formatString = "0.000000"
                Case Else
                    formatString = "0.000"
            End Select

            NewCellStyle.Format = formatString
            Return NewCellStyle

        End Function

        Public Sub FillPipeEditTableRowForNoNulls(ByRef pipeToUse As PipeEditTableRow)

            pipeToUse.pipeEditAlignmentName = ""
            pipeToUse.pipeEditEndInvert = 0.0
            pipeToUse.pipeEditEndInvertProjected = 0.0
            pipeToUse.pipeEditEndObvert = 0.0
            pipeToUse.pipeEditEndStructAngle = 0.0
            pipeToUse.pipeEditEndStructDiameter = 0.0
            pipeToUse.pipeEditEndStructDrop = 0.0
            pipeToUse.pipeEditEndStructDropCenter = 0.0
            pipeToUse.pipeEditEndStructName = ""
            pipeToUse.pipeEditEndStructRadius = 0.0
            pipeToUse.pipeEditEndStructRim = 0.0
            pipeToUse.pipeEditEndStructSump = 0.0
            pipeToUse.pipeEditEndStructSumpElev = 0.0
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
            pipeToUse.pipeEditPipeLength = 0.0
            pipeToUse.pipeEditPipeName = ""
            pipeToUse.pipeEditPipePartFamilyDropDown = ""
            pipeToUse.pipeEditPipeRunName = ""
            pipeToUse.pipeEditPipeShapeType = ""
            pipeToUse.pipeEditStartStructRadius = 0.0
            pipeToUse.pipeEditPipeThickness = 0.0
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
            pipeToUse.pipeEditSlope = 0.0
            pipeToUse.pipeEditSortOrder = 0.0
            pipeToUse.pipeEditStartInvert = 0.0
            pipeToUse.pipeEditStartInvertProjected = 0.0
            pipeToUse.pipeEditStartObvert = 0.0
            pipeToUse.pipeEditStartStructAngle = 0.0
            pipeToUse.pipeEditStartStructDiameter = 0.0
            pipeToUse.pipeEditStartStructDrop = 0.0
            pipeToUse.pipeEditStartStructDropCenter = 0.0
            pipeToUse.pipeEditStartStructname = ""
            pipeToUse.pipeEditStartStructRim = 0.0
            pipeToUse.pipeEditStartStructSump = 0.0
            pipeToUse.pipeEditStartStructSumpelev = 0.0


        End Sub


    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class PipeEditTableRow
        Inherits Global.System.Data.DataRow
        
        Private tablePipeEditTable As PipeEditTableDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tablePipeEditTable = CType(Me.Table,PipeEditTableDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property pipeEditNetworkName() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditNetworkNameColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditNetworkName' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditNetworkNameColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property pipeEditStartStructname() As String
            Get
                If Me.IspipeEditStartStructnameNull Then
                    Return Nothing
                Else
                    Return CType(Me(Me.tablePipeEditTable.pipeEditStartStructnameColumn),String)
                End If
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditStartStructnameColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property pipeEditStartStructRim() As Double
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditStartStructRimColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditStartStructRim' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditStartStructRimColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property pipeEditStartStructSump() As Double
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditStartStructSumpColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditStartStructSump' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditStartStructSumpColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property pipeEditStartStructSumpelev() As Double
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditStartStructSumpelevColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditStartStructSumpelev' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditStartStructSumpelevColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property pipeEditStartStructDiameter() As Double
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditStartStructDiameterColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditStartStructDiameter' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditStartStructDiameterColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property pipeEditStartStructDrop() As Double
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditStartStructDropColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditStartStructDrop' in table 'PipeEditTable' is DBNull.",e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditStartStructDropColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property pipeEditStartStructDropCenter() As Double
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditStartStructDropCenterColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditStartStructDropCenter' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditStartStructDropCenterColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property pipeEditStartStructAngle() As Double
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditStartStructAngleColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditStartStructAngle' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditStartStructAngleColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property pipeEditEndStructName() As String
            Get
                If Me.IspipeEditEndStructNameNull Then
                    Return Nothing
                Else
                    Return CType(Me(Me.tablePipeEditTable.pipeEditEndStructNameColumn),String)
                End If
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditEndStructNameColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property pipeEditEndStructRim() As Double
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditEndStructRimColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditEndStructRim' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditEndStructRimColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property pipeEditEndStructSump() As Double
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditEndStructSumpColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditEndStructSump' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditEndStructSumpColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property pipeEditEndStructSumpElev() As Double
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditEndStructSumpElevColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditEndStructSumpElev' in table 'PipeEditTable' is DBNu"& _ 
                            "ll.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditEndStructSumpElevColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property pipeEditEndStructDiameter() As Double
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditEndStructDiameterColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditEndStructDiameter' in table 'PipeEditTable' is DBNul"& _ 
                            "l.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditEndStructDiameterColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property pipeEditEndStructDrop() As Double
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditEndStructDropColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditEndStructDrop' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditEndStructDropColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property pipeEditEndStructDropCenter() As Double
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditEndStructDropCenterColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditEndStructDropCenter' in table 'PipeEditTable' is DBN"& _ 
                            "ull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditEndStructDropCenterColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property pipeEditEndStructAngle() As Double
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditEndStructAngleColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditEndStructAngle' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditEndStructAngleColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property pipeEditAlignmentName() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditAlignmentNameColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditAlignmentName' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditAlignmentNameColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property pipeEditPipeName() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPipeNameColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPipeName' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditPipeNameColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property pipeEditPipeDescription() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPipeDescriptionColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPipeDescription' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditPipeDescriptionColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property pipeEditPipeLength() As Double
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPipeLengthColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPipeLength' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditPipeLengthColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property pipeEditPipeDiameterValue() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPipeDiameterValueColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPipeDiameterValue' in table 'PipeEditTable' is DBNu"& _ 
                            "ll.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditPipeDiameterValueColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property pipeEditPipePartFamilyDropDown() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPipePartFamilyDropDownColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPipePartFamilyDropDown' in table 'PipeEditTable' is "& _ 
                            "DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditPipePartFamilyDropDownColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property pipeEditPipeThickness() As Double
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPipeThicknessColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPipeThickness' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditPipeThicknessColumn) = value
            End Set
        End Property
        
    End Class
    
End Class
