Option Strict Off
Option Explicit On

Partial Public Class PipeEdit
    Inherits Global.System.Data.DataSet
    
    Partial Public Class PipeEditTableRow
        Inherits Global.System.Data.DataRow
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditStartInvert() As Double
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditStartInvertColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditStartInvert' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditStartInvertColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditEndInvert() As Double
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditEndInvertColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditEndInvert' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditEndInvertColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditSlope() As Double
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditSlopeColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditSlope' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditSlopeColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditMaterial() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditMaterialColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditMaterial' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditMaterialColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditStartObvert() As Double
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditStartObvertColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditStartObvert' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditStartObvertColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditEndObvert() As Double
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditEndObvertColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditEndObvert' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditEndObvertColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditPipeRunName() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPipeRunNameColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPipeRunName' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditPipeRunNameColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditNextPipe1() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditNextPipe1Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditNextPipe1' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditNextPipe1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditNextPipe2() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditNextPipe2Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditNextPipe2' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditNextPipe2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditNextPipe3() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditNextPipe3Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditNextPipe3' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditNextPipe3Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditPrevPipe1() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPrevPipe1Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPrevPipe1' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditPrevPipe1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditPrevPipe2() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPrevPipe2Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPrevPipe2' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditPrevPipe2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditPrevPipe3() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPrevPipe3Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPrevPipe3' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditPrevPipe3Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditPrevPipe4() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPrevPipe4Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPrevPipe4' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditPrevPipe4Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditSortOrder() As Double
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditSortOrderColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditSortOrder' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditSortOrderColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditStartInvertProjected() As Double
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditStartInvertProjectedColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditStartInvertProjected' in table 'PipeEditTable' is DB"& _ 
                            "Null.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditStartInvertProjectedColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditEndInvertProjected() As Double
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditEndInvertProjectedColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditEndInvertProjected' in table 'PipeEditTable' is DBNul"& _ 
                            "l.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditEndInvertProjectedColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditPrevPipe5() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPrevPipe5Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPrevPipe5' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditPrevPipe5Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditPrevPipe6() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPrevPipe6Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPrevPipe6' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditPrevPipe6Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditPrevPipe7() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPrevPipe7Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPrevPipe7' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditPrevPipe7Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditPrevPipe8() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPrevPipe8Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPrevPipe8' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditPrevPipe8Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditPrevPipe9() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPrevPipe9Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPrevPipe9' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditPrevPipe9Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditPrevPipe10() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPrevPipe10Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPrevPipe10' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditPrevPipe10Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditPrevPipe11() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPrevPipe11Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPrevPipe11' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditPrevPipe11Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditNextPipe5() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditNextPipe5Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditNextPipe5' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditNextPipe5Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditNextPipe6() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditNextPipe6Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditNextPipe6' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditNextPipe6Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditNextPipe7() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditNextPipe7Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditNextPipe7' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditNextPipe7Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditNextPipe8() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditNextPipe8Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditNextPipe8' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditNextPipe8Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditNextPipe9() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditNextPipe9Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditNextPipe9' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditNextPipe9Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditNextPipe10() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditNextPipe10Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditNextPipe10' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditNextPipe10Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditNextPipe11() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditNextPipe11Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditNextPipe11' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditNextPipe11Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditNextPipe4() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditNextPipe4Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditNextPipe4' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditNextPipe4Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditPipeDiameterDropDown() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPipeDiameterDropDownColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPipeDiameterDropDown' in table 'PipeEditTable' is DBNu"& _ 
                            "ll.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditPipeDiameterDropDownColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditPipeHeightValue() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPipeHeightValueColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPipeHeightValue' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditPipeHeightValueColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditPipeWidthValue() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPipeWidthValueColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPipeWidthValue' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditPipeWidthValueColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property pipeEditPipeShapeType() As String
            Get
                Try 
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPipeShapeTypeColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPipeShapeType' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditPipeShapeTypeColumn) = value
            End Set
        End Property
        
    End Class
    
End Class
