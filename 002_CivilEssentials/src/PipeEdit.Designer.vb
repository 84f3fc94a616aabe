Option Strict Off
Option Explicit On

Partial Public Class PipeEdit
    Inherits Global.System.Data.DataSet
    
    Partial Public Class PipeEditTableDataTable
        Inherits Global.System.Data.TypedTableBase(Of PipeEditTableRow)
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property pipeEditNextPipe2Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditNextPipe2
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property pipeEditNextPipe3Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditNextPipe3
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property pipeEditPrevPipe1Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditPrevPipe1
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property pipeEditPrevPipe2Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditPrevPipe2
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property pipeEditPrevPipe3Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditPrevPipe3
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property pipeEditPrevPipe4Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditPrevPipe4
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property pipeEditSortOrderColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditSortOrder
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property pipeEditStartInvertProjectedColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditStartInvertProjected
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property pipeEditEndInvertProjectedColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditEndInvertProjected
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property pipeEditPrevPipe5Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditPrevPipe5
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property pipeEditPrevPipe6Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditPrevPipe6
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property pipeEditPrevPipe7Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditPrevPipe7
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property pipeEditPrevPipe8Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditPrevPipe8
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property pipeEditPrevPipe9Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditPrevPipe9
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property pipeEditPrevPipe10Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditPrevPipe10
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property pipeEditPrevPipe11Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditPrevPipe11
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property pipeEditNextPipe5Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditNextPipe5
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property pipeEditNextPipe6Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditNextPipe6
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property pipeEditNextPipe7Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditNextPipe7
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property pipeEditNextPipe8Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditNextPipe8
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property pipeEditNextPipe9Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditNextPipe9
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property pipeEditNextPipe10Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditNextPipe10
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property pipeEditNextPipe11Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditNextPipe11
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property pipeEditNextPipe4Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditNextPipe4
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property pipeEditPipeDiameterDropDownColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditPipeDiameterDropDown
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property pipeEditPipeHeightValueColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditPipeHeightValue
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property pipeEditPipeWidthValueColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditPipeWidthValue
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property pipeEditPipeShapeTypeColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditPipeShapeType
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property pipeEditStartStructRadiusColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditStartStructRadius
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property pipeEditEndStructRadiusColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditEndStructRadius
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property pipeEditStartStructMaxInvertDiffColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditStartStructMaxInvertDiff
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property pipeEditStartStructMaxInvertDiffCenterColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditStartStructMaxInvertDiffCenter
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Default ReadOnly Property Item(ByVal index As Integer) As PipeEditTableRow
            Get
                Return CType(Me.Rows(index),PipeEditTableRow)
            End Get
        End Property
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event PipeEditTableRowChanging As PipeEditTableRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event PipeEditTableRowChanged As PipeEditTableRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event PipeEditTableRowDeleting As PipeEditTableRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event PipeEditTableRowDeleted As PipeEditTableRowChangeEventHandler
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Sub AddPipeEditTableRow(ByVal row As PipeEditTableRow)
            Me.Rows.Add(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Function AddPipeEditTableRow( _
                    ByVal pipeEditNetworkName As String,  _
                    ByVal pipeEditStartStructname As String,  _
                    ByVal pipeEditStartStructRim As Double,  _
                    ByVal pipeEditStartStructSump As Double,  _
                    ByVal pipeEditStartStructSumpelev As Double,  _
                    ByVal pipeEditStartStructDiameter As Double,  _
                    ByVal pipeEditStartStructDrop As Double,  _
                    ByVal pipeEditStartStructDropCenter As Double,  _
                    ByVal pipeEditStartStructAngle As Double,  _
                    ByVal pipeEditEndStructName As String,  _
                    ByVal pipeEditEndStructRim As Double,  _
                    ByVal pipeEditEndStructSump As Double,  _
                    ByVal pipeEditEndStructSumpElev As Double,  _
                    ByVal pipeEditEndStructDiameter As Double,  _
                    ByVal pipeEditEndStructDrop As Double,  _
                    ByVal pipeEditEndStructDropCenter As Double,  _
                    ByVal pipeEditEndStructAngle As Double,  _
                    ByVal pipeEditAlignmentName As String,  _
                    ByVal pipeEditPipeName As String,  _
                    ByVal pipeEditPipeDescription As String,  _
                    ByVal pipeEditPipeLength As Double,  _
                    ByVal pipeEditPipeDiameterValue As String,  _
                    ByVal pipeEditPipePartFamilyDropDown As String,  _
                    ByVal pipeEditPipeThickness As Double,  _
                    ByVal pipeEditStartInvert As Double,  _
                    ByVal pipeEditEndInvert As Double,  _
                    ByVal pipeEditSlope As Double,  _
                    ByVal pipeEditMaterial As String,  _
                    ByVal pipeEditStartObvert As Double,  _
                    ByVal pipeEditEndObvert As Double,  _
                    ByVal pipeEditPipeRunName As String,  _
                    ByVal pipeEditNextPipe1 As String,  _
                    ByVal pipeEditNextPipe2 As String,  _
                    ByVal pipeEditNextPipe3 As String,  _
                    ByVal pipeEditPrevPipe1 As String,  _
                    ByVal pipeEditPrevPipe2 As String,  _
                    ByVal pipeEditPrevPipe3 As String,  _
                    ByVal pipeEditPrevPipe4 As String,  _
                    ByVal pipeEditSortOrder As Double,  _
                    ByVal pipeEditStartInvertProjected As Double,  _
                    ByVal pipeEditEndInvertProjected As Double,  _
                    ByVal pipeEditPrevPipe5 As String,  _
                    ByVal pipeEditPrevPipe6 As String,  _
                    ByVal pipeEditPrevPipe7 As String,  _
                    ByVal pipeEditPrevPipe8 As String,  _
                    ByVal pipeEditPrevPipe9 As String,  _
                    ByVal pipeEditPrevPipe10 As String,  _
                    ByVal pipeEditPrevPipe11 As String,  _
                    ByVal pipeEditNextPipe5 As String,  _
                    ByVal pipeEditNextPipe6 As String,  _
                    ByVal pipeEditNextPipe7 As String,  _
                    ByVal pipeEditNextPipe8 As String,  _
                    ByVal pipeEditNextPipe9 As String,  _
                    ByVal pipeEditNextPipe10 As String,  _
                    ByVal pipeEditNextPipe11 As String,  _
                    ByVal pipeEditNextPipe4 As String,  _
                    ByVal pipeEditPipeDiameterDropDown As String,  _
                    ByVal pipeEditPipeHeightValue As String,  _
                    ByVal pipeEditPipeWidthValue As String,  _
                    ByVal pipeEditPipeShapeType As String,  _
                    ByVal pipeEditStartStructRadius As Double,  _
                    ByVal pipeEditEndStructRadius As Double,  _
                    ByVal pipeEditStartStructMaxInvertDiff As Double,  _
                    ByVal pipeEditStartStructMaxInvertDiffCenter As Double) As PipeEditTableRow
            Dim rowPipeEditTableRow As PipeEditTableRow = CType(Me.NewRow,PipeEditTableRow)
            Dim columnValuesArray() As Object = New Object() {pipeEditNetworkName, pipeEditStartStructname, pipeEditStartStructRim, pipeEditStartStructSump, pipeEditStartStructSumpelev, pipeEditStartStructDiameter, pipeEditStartStructDrop, pipeEditStartStructDropCenter, pipeEditStartStructAngle, pipeEditEndStructName, pipeEditEndStructRim, pipeEditEndStructSump, pipeEditEndStructSumpElev, pipeEditEndStructDiameter, pipeEditEndStructDrop, pipeEditEndStructDropCenter, pipeEditEndStructAngle, pipeEditAlignmentName, pipeEditPipeName, pipeEditPipeDescription, pipeEditPipeLength, pipeEditPipeDiameterValue, pipeEditPipePartFamilyDropDown, pipeEditPipeThickness, pipeEditStartInvert, pipeEditEndInvert, pipeEditSlope, pipeEditMaterial, pipeEditStartObvert, pipeEditEndObvert, pipeEditPipeRunName, pipeEditNextPipe1, pipeEditNextPipe2, pipeEditNextPipe3, pipeEditPrevPipe1, pipeEditPrevPipe2, pipeEditPrevPipe3, pipeEditPrevPipe4, pipeEditSortOrder, pipeEditStartInvertProjected, pipeEditEndInvertProjected, pipeEditPrevPipe5, pipeEditPrevPipe6, pipeEditPrevPipe7, pipeEditPrevPipe8, pipeEditPrevPipe9, pipeEditPrevPipe10, pipeEditPrevPipe11, pipeEditNextPipe5, pipeEditNextPipe6, pipeEditNextPipe7, pipeEditNextPipe8, pipeEditNextPipe9, pipeEditNextPipe10, pipeEditNextPipe11, pipeEditNextPipe4, pipeEditPipeDiameterDropDown, pipeEditPipeHeightValue, pipeEditPipeWidthValue, pipeEditPipeShapeType, pipeEditStartStructRadius, pipeEditEndStructRadius, pipeEditStartStructMaxInvertDiff, pipeEditStartStructMaxInvertDiffCenter}
            rowPipeEditTableRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowPipeEditTableRow)
            Return rowPipeEditTableRow
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As PipeEditTableDataTable = CType(MyBase.Clone,PipeEditTableDataTable)
            cln.InitVars
            Return cln
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New PipeEditTableDataTable()
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnpipeEditNetworkName = MyBase.Columns("pipeEditNetworkName")
            Me.columnpipeEditStartStructname = MyBase.Columns("pipeEditStartStructname")
            Me.columnpipeEditStartStructRim = MyBase.Columns("pipeEditStartStructRim")
            Me.columnpipeEditStartStructSump = MyBase.Columns("pipeEditStartStructSump")
            Me.columnpipeEditStartStructSumpelev = MyBase.Columns("pipeEditStartStructSumpelev")
            Me.columnpipeEditStartStructDiameter = MyBase.Columns("pipeEditStartStructDiameter")
            Me.columnpipeEditStartStructDrop = MyBase.Columns("pipeEditStartStructDrop")
            Me.columnpipeEditStartStructDropCenter = MyBase.Columns("pipeEditStartStructDropCenter")
            Me.columnpipeEditStartStructAngle = MyBase.Columns("pipeEditStartStructAngle")
            Me.columnpipeEditEndStructName = MyBase.Columns("pipeEditEndStructName")
            Me.columnpipeEditEndStructRim = MyBase.Columns("pipeEditEndStructRim")
            Me.columnpipeEditEndStructSump = MyBase.Columns("pipeEditEndStructSump")
            Me.columnpipeEditEndStructSumpElev = MyBase.Columns("pipeEditEndStructSumpElev")
            Me.columnpipeEditEndStructDiameter = MyBase.Columns("pipeEditEndStructDiameter")
            Me.columnpipeEditEndStructDrop = MyBase.Columns("pipeEditEndStructDrop")
            Me.columnpipeEditEndStructDropCenter = MyBase.Columns("pipeEditEndStructDropCenter")
            Me.columnpipeEditEndStructAngle = MyBase.Columns("pipeEditEndStructAngle")
            Me.columnpipeEditAlignmentName = MyBase.Columns("pipeEditAlignmentName")
            Me.columnpipeEditPipeName = MyBase.Columns("pipeEditPipeName")
            Me.columnpipeEditPipeDescription = MyBase.Columns("pipeEditPipeDescription")
            Me.columnpipeEditPipeLength = MyBase.Columns("pipeEditPipeLength")
            Me.columnpipeEditPipeDiameterValue = MyBase.Columns("pipeEditPipeDiameterValue")
            Me.columnpipeEditPipePartFamilyDropDown = MyBase.Columns("pipeEditPipePartFamilyDropDown")
            Me.columnpipeEditPipeThickness = MyBase.Columns("pipeEditPipeThickness")
            Me.columnpipeEditStartInvert = MyBase.Columns("pipeEditStartInvert")
            Me.columnpipeEditEndInvert = MyBase.Columns("pipeEditEndInvert")
            Me.columnpipeEditSlope = MyBase.Columns("pipeEditSlope")
            Me.columnpipeEditMaterial = MyBase.Columns("pipeEditMaterial")
            Me.columnpipeEditStartObvert = MyBase.Columns("pipeEditStartObvert")
            Me.columnpipeEditEndObvert = MyBase.Columns("pipeEditEndObvert")
            Me.columnpipeEditPipeRunName = MyBase.Columns("pipeEditPipeRunName")
            Me.columnpipeEditNextPipe1 = MyBase.Columns("pipeEditNextPipe1")
            Me.columnpipeEditNextPipe2 = MyBase.Columns("pipeEditNextPipe2")
            Me.columnpipeEditNextPipe3 = MyBase.Columns("pipeEditNextPipe3")
            Me.columnpipeEditPrevPipe1 = MyBase.Columns("pipeEditPrevPipe1")
            Me.columnpipeEditPrevPipe2 = MyBase.Columns("pipeEditPrevPipe2")
            Me.columnpipeEditPrevPipe3 = MyBase.Columns("pipeEditPrevPipe3")
            Me.columnpipeEditPrevPipe4 = MyBase.Columns("pipeEditPrevPipe4")
            Me.columnpipeEditSortOrder = MyBase.Columns("pipeEditSortOrder")
            Me.columnpipeEditStartInvertProjected = MyBase.Columns("pipeEditStartInvertProjected")
            Me.columnpipeEditEndInvertProjected = MyBase.Columns("pipeEditEndInvertProjected")
            Me.columnpipeEditPrevPipe5 = MyBase.Columns("pipeEditPrevPipe5")
            Me.columnpipeEditPrevPipe6 = MyBase.Columns("pipeEditPrevPipe6")
            Me.columnpipeEditPrevPipe7 = MyBase.Columns("pipeEditPrevPipe7")
            Me.columnpipeEditPrevPipe8 = MyBase.Columns("pipeEditPrevPipe8")
            Me.columnpipeEditPrevPipe9 = MyBase.Columns("pipeEditPrevPipe9")
            Me.columnpipeEditPrevPipe10 = MyBase.Columns("pipeEditPrevPipe10")
            Me.columnpipeEditPrevPipe11 = MyBase.Columns("pipeEditPrevPipe11")
            Me.columnpipeEditNextPipe5 = MyBase.Columns("pipeEditNextPipe5")
            Me.columnpipeEditNextPipe6 = MyBase.Columns("pipeEditNextPipe6")
            Me.columnpipeEditNextPipe7 = MyBase.Columns("pipeEditNextPipe7")
            Me.columnpipeEditNextPipe8 = MyBase.Columns("pipeEditNextPipe8")
            Me.columnpipeEditNextPipe9 = MyBase.Columns("pipeEditNextPipe9")
            Me.columnpipeEditNextPipe10 = MyBase.Columns("pipeEditNextPipe10")
            Me.columnpipeEditNextPipe11 = MyBase.Columns("pipeEditNextPipe11")
            Me.columnpipeEditNextPipe4 = MyBase.Columns("pipeEditNextPipe4")
            Me.columnpipeEditPipeDiameterDropDown = MyBase.Columns("pipeEditPipeDiameterDropDown")
            Me.columnpipeEditPipeHeightValue = MyBase.Columns("pipeEditPipeHeightValue")
            Me.columnpipeEditPipeWidthValue = MyBase.Columns("pipeEditPipeWidthValue")
            Me.columnpipeEditPipeShapeType = MyBase.Columns("pipeEditPipeShapeType")
            Me.columnpipeEditStartStructRadius = MyBase.Columns("pipeEditStartStructRadius")
            Me.columnpipeEditEndStructRadius = MyBase.Columns("pipeEditEndStructRadius")
            Me.columnpipeEditStartStructMaxInvertDiff = MyBase.Columns("pipeEditStartStructMaxInvertDiff")
            Me.columnpipeEditStartStructMaxInvertDiffCenter = MyBase.Columns("pipeEditStartStructMaxInvertDiffCenter")
        End Sub
        
    End Class
    
End Class
