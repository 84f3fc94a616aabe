Option Compare Text

Partial Class PipeEdit
    Inherits Global.System.Data.DataSet
    
    Partial Public Class PipeEditTableDataTable
        Inherits Global.System.Data.TypedTableBase(Of PipeEditTableRow)
        
        Private Sub SaveChangesToStartStructure(ByRef EditedRow As PipeEditTableRow)
            'Set properties of the Start Structure connected to the current row (see pipeEditStartStructname)
            Dim currentStructure As Autodesk.AECC.Interop.Pipe.AeccStructure
            If EditedRow.IspipeEditStartStructnameNull = False Then
                Dim RowStructureName As String = EditedRow.pipeEditStartStructname
                Try
                    currentStructure = CurrentPipeNetwork.Structures.Item(RowStructureName)
                Catch ex As Exception
                    currentStructure = Nothing
                End Try
            End If

            If Not currentStructure Is Nothing Then
                'SUMP
                'If the sump value in the row has changed, te first update the structure to see that value on the drawing
                'then get the revised sump elevation to check if it is within the allowed range for the pipe (elevations are read only in the table)
                If currentStructure.SumpDepth <> EditedRow.pipeEditStartStructSump Then
                    Try
                        Call ceStructure.Update_SumpDepth(currentStructure, EditedRow.pipeEditStartStructSump)
                        EditedRow.pipeEditStartStructSumpelev = currentStructure.SumpElevation
                    Catch
                        Call DebugProc.ddebug(1, "SaveChangesToStartStructure: Error Setting Sump Elevation")
                        NumberOfErrors += 1
                        ReDim Preserve ListOfErrors(NumberOfErrors)
                        ListOfErrors(NumberOfErrors) = "Warning - Structure:" & currentStructure.Name & " sump depth not changed."
                    End Try
                Else
                    'if the sump has not changed, refresh the current sump from any input on the drawing or default values
                    Try
                        Call ceStructure.Refresh_Sump(currentStructure)
                        EditedRow.pipeEditStartStructSumpelev = currentStructure.SumpElevation
                    Catch
                        Call DebugProc.ddebug(1, "SaveChangesToStartStructure: Error Setting Sump Elevation")
                    End Try
                End If
                'DIAMETER and sump elevation are written to the structure
                Call ceStructure.Update_Diameter(currentStructure, EditedRow.pipeEditStartStructDiameter)
                Call ceStructure.Update_SumpElev(currentStructure, EditedRow.pipeEditStartStructSumpelev)
                '-----update the rim elevation if it was changed in the table
                If currentStructure.RimElevation <> EditedRow.pipeEditStartStructRim Then
                    Call ceStructure.Update_RimElevation(currentStructure, EditedRow.pipeEditStartStructRim)
                End If
            End If

        End Sub
        Private Sub SaveChangesToEndStructure(ByRef EditedRow As PipeEditTableRow)
            'Set properties of the End Structure connected to the current row (see pipeEditEndStructName)
            Dim currentStructure As Autodesk.AECC.Interop.Pipe.AeccStructure
            Dim RowStructureName As String = ""

            If EditedRow.IspipeEditEndStructNameNull = False Then
                RowStructureName = EditedRow.pipeEditEndStructName
                Try
                    currentStructure = CurrentPipeNetwork.Structures.Item(RowStructureName)
                Catch ex As Exception
                    currentStructure = Nothing

                End Try
            End If

            If Not currentStructure Is Nothing Then
                'SUMP
                'If the sump value in the row has changed, te first update the structure to see that value on the drawing
                'then get the revised sump elevation to check if it is within the allowed range for the pipe (elevations are read only in the table)
                If currentStructure.SumpDepth <> EditedRow.pipeEditEndStructSump Then
                    Try
                        Call ceStructure.Update_SumpDepth(currentStructure, EditedRow.pipeEditEndStructSump)
                        EditedRow.pipeEditEndStructSumpElev = currentStructure.SumpElevation
                    Catch
                        Call DebugProc.ddebug(1, "SaveChangesToEndStructure: Error Setting Sump Elevation")
                        NumberOfErrors += 1
                        ReDim Preserve ListOfErrors(NumberOfErrors)
                        ListOfErrors(NumberOfErrors) = "Warning - Structure:" & currentStructure.Name & " sump depth not changed."
                    End Try
                Else
                    'if the sump has not changed, refresh the current sump from any input on the drawing or default values
                    Try
                        Call ceStructure.Refresh_Sump(currentStructure)
                        EditedRow.pipeEditEndStructSumpElev = currentStructure.SumpElevation
                    Catch
                        Call DebugProc.ddebug(1, "SaveChangesToEndStructure: Error Setting Sump Elevation")
                    End Try
                End If
                Call ceStructure.Update_Diameter(currentStructure, EditedRow.pipeEditEndStructDiameter)
                Call ceStructure.Update_SumpElev(currentStructure, EditedRow.pipeEditEndStructSumpElev)
                If currentStructure.RimElevation <> EditedRow.pipeEditEndStructRim Then
                    Call ceStructure.Update_RimElevation(currentStructure, EditedRow.pipeEditEndStructRim)
                End If

            End If
        End Sub

        Public Function GetPartFamilyGuid(ByVal MyNetwork As Autodesk.AECC.Interop.Pipe.AeccPipeNetwork, ByVal PartFamilyName As String) As String
            'iterate through the drawing PARTS to find the PartFamily that matched a particular name (eg "Circular: Gravity")
            'and return the GUID if the part if found.

            GetPartFamilyGuid = Nothing 'so that I can tell if a match has been found

            Dim myPartList As Autodesk.AECC.Interop.Pipe.AeccPartList = MyNetwork.ReferencePartList

            For i As Integer = 0 To myPartList.Count - 1
                If myPartList.Item(i).Name = PartFamilyName Then
                    'found a match with a PartFamily name, so return the Guid of the PartFamily
                    GetPartFamilyGuid = myPartList.Item(i).Guid
                    Exit For 'once a match has been found there is no point searched any longer
                End If
            Next

        End Function

        Private Sub SetPart_PipeSizeUnits(ByVal MyPartFamily As Autodesk.AECC.Interop.Pipe.AeccPartFamily)
            'finds the units used for pipe sizes in a given pipe Part Family (in the drawing Parts)

            Dim pfSizeFilters As Autodesk.AECC.Interop.Pipe.AeccPartSizeFilters = MyPartFamily.SizeFilters
            If pfSizeFilters.Count > 0 Then
                'retrieve diameter - always present for circular pipe, although height could be missing for rectangular - set to 0
                Dim pfDiameter As Autodesk.AECC.Interop.Pipe.AeccPartSizeFilter = pfSizeFilters.Item(0)
                Try
                    Part_PipeSizeUnits = pfDiameter.PartDataRecord.FindByContext(401).Units 'Use SIZE2 to check for inside dimension
                Catch
                    Part_PipeSizeUnits = pfDiameter.PartDataRecord.FindByContext(402).Units 'Use SIZE1 to check for outside dimension
                End Try
            End If

        End Sub

        Public Function GetPrecisionStyle(ByVal precision As Integer) As System.Windows.Forms.DataGridViewCellStyle
            'sets up a DataGridView Format using autoCAD unit precision
            Dim myDataGridViewCellStyle1 As New System.Windows.Forms.DataGridViewCellStyle

            Select Case precision
                Case 0
                    myDataGridViewCellStyle1.Format = "0"
                Case 1
                    myDataGridViewCellStyle1.Format = "0.0"
                Case 2
                    myDataGridViewCellStyle1.Format = "0.00"
                Case 3
                    myDataGridViewCellStyle1.Format = "0.000"
                Case 4
                    myDataGridViewCellStyle1.Format = "0.0000"
                Case 5
                    myDataGridViewCellStyle1.Format = "0.00000"
                Case 6
                    myDataGridViewCellStyle1.Format = "0.000000"
                Case Else
                    myDataGridViewCellStyle1.Format = "0.000"
            End Select
            Return myDataGridViewCellStyle1
        End Function

        Public Sub FillPipeEditTableRowForNoNulls(ByRef pipeToUse As PipeEditTableRow)
            'sets a row in the PipeEdit Table for a pipe to be written to the database.
            'Basically any fields that I do not want to be nulled in the database exports are included here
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
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class PipeEditTableRow
        Inherits Global.System.Data.DataRow
        
        Private tablePipeEditTable As PipeEditTableDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tablePipeEditTable = CType(Me.Table,PipeEditTableDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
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
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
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
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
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
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditStartStructSump() As Double
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditStartStructSumpColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditStartStructSump' in table 'PipeEditTable' is DBNu"& _ 
                            "ll.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditStartStructSumpColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditStartStructSumpelev() As Double
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditStartStructSumpelevColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditStartStructSumpelev' in table 'PipeEditTable' is DB"& _ 
                            "Null.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditStartStructSumpelevColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditStartStructDiameter() As Double
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditStartStructDiameterColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditStartStructDiameter' in table 'PipeEditTable' is DB"& _ 
                            "Null.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditStartStructDiameterColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditStartStructDrop() As Double
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditStartStructDropColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditStartStructDrop' in table 'PipeEditTable' is DBNull"& _ 
                            ".", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditStartStructDropColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditStartStructDropCenter() As Double
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditStartStructDropCenterColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditStartStructDropCenter' in table 'PipeEditTable' is D"& _ 
                            "BNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditStartStructDropCenterColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditStartStructAngle() As Double
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditStartStructAngleColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditStartStructAngle' in table 'PipeEditTable' is DBNull"& _ 
                            ".", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditStartStructAngleColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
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
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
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
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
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
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditEndStructSumpElev() As Double
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditEndStructSumpElevColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditEndStructSumpElev' in table 'PipeEditTable' is DBNul"& _ 
                            "l.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditEndStructSumpElevColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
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
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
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
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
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
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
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
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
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
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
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
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditPipeDescription() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPipeDescriptionColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPipeDescription' in table 'PipeEditTable' is DBNull" & _ 
                            ".", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditPipeDescriptionColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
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
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditPipeDiameterValue() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPipeDiameterValueColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPipeDiameterValue' in table 'PipeEditTable' is DBNul"& _ 
                            "l.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditPipeDiameterValueColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditPipePartFamilyDropDown() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPipePartFamilyDropDownColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPipePartFamilyDropDown' in table 'PipeEditTable' is D"& _ 
                            "BNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditPipePartFamilyDropDownColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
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
