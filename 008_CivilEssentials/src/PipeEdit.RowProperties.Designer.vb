Partial Public Class PipeEdit
    Inherits Global.System.Data.DataSet

    Partial Public Class PipeEditTableRow
        Inherits Global.System.Data.DataRow

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditStartStructSumpelev() As Double
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditStartStructSumpelevColumn), Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditStartStructSumpelev' in table 'PipeEditTable' is DBNu" & _
                            "ll.", e)
                End Try
            End Get
            Set(value As Double)
                Me(Me.tablePipeEditTable.pipeEditStartStructSumpelevColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditStartStructDiameter() As Double
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditStartStructDiameterColumn), Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditStartStructDiameter' in table 'PipeEditTable' is DBNu" & _
                            "ll.", e)
                End Try
            End Get
            Set(value As Double)
                Me(Me.tablePipeEditTable.pipeEditStartStructDiameterColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditStartStructDrop() As Double
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditStartStructDropColumn), Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditStartStructDrop' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set(value As Double)
                Me(Me.tablePipeEditTable.pipeEditStartStructDropColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditStartStructDropCenter() As Double
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditStartStructDropCenterColumn), Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditStartStructDropCenter' in table 'PipeEditTable' is DBNu" & _
                            "ll.", e)
                End Try
            End Get
            Set(value As Double)
                Me(Me.tablePipeEditTable.pipeEditStartStructDropCenterColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditStartStructAngle() As Double
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditStartStructAngleColumn), Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditStartStructAngle' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set(value As Double)
                Me(Me.tablePipeEditTable.pipeEditStartStructAngleColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditEndStructName() As String
            Get
                If Me.IspipeEditEndStructNameNull Then
                    Return Nothing
                Else
                    Return CType(Me(Me.tablePipeEditTable.pipeEditEndStructNameColumn), String)
                End If
            End Get
            Set(value As String)
                Me(Me.tablePipeEditTable.pipeEditEndStructNameColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditEndStructRim() As Double
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditEndStructRimColumn), Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditEndStructRim' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set(value As Double)
                Me(Me.tablePipeEditTable.pipeEditEndStructRimColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditEndStructSump() As Double
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditEndStructSumpColumn), Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditEndStructSump' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set(value As Double)
                Me(Me.tablePipeEditTable.pipeEditEndStructSumpColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditEndStructSumpElev() As Double
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditEndStructSumpElevColumn), Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditEndStructSumpElev' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set(value As Double)
                Me(Me.tablePipeEditTable.pipeEditEndStructSumpElevColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditEndStructDiameter() As Double
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditEndStructDiameterColumn), Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditEndStructDiameter' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set(value As Double)
                Me(Me.tablePipeEditTable.pipeEditEndStructDiameterColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditEndStructDrop() As Double
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditEndStructDropColumn), Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditEndStructDrop' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set(value As Double)
                Me(Me.tablePipeEditTable.pipeEditEndStructDropColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditEndStructDropCenter() As Double
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditEndStructDropCenterColumn), Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditEndStructDropCenter' in table 'PipeEditTable' is DBNull" & _
                            ".", e)
                End Try
            End Get
            Set(value As Double)
                Me(Me.tablePipeEditTable.pipeEditEndStructDropCenterColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditEndStructAngle() As Double
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditEndStructAngleColumn), Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditEndStructAngle' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set(value As Double)
                Me(Me.tablePipeEditTable.pipeEditEndStructAngleColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditAlignmentName() As String
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditAlignmentNameColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditAlignmentName' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablePipeEditTable.pipeEditAlignmentNameColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditPipeName() As String
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPipeNameColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPipeName' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablePipeEditTable.pipeEditPipeNameColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditPipeDescription() As String
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPipeDescriptionColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPipeDescription' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablePipeEditTable.pipeEditPipeDescriptionColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditPipeLength() As Double
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPipeLengthColumn), Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPipeLength' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set(value As Double)
                Me(Me.tablePipeEditTable.pipeEditPipeLengthColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditPipeDiameterValue() As String
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPipeDiameterValueColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPipeDiameterValue' in table 'PipeEditTable' is DBNull." & _
                            "", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablePipeEditTable.pipeEditPipeDiameterValueColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditPipePartFamilyDropDown() As String
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPipePartFamilyDropDownColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPipePartFamilyDropDown' in table 'PipeEditTable' is DBNu" & _
                            "ll.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablePipeEditTable.pipeEditPipePartFamilyDropDownColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditPipeThickness() As Double
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPipeThicknessColumn), Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPipeThickness' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set(value As Double)
                Me(Me.tablePipeEditTable.pipeEditPipeThicknessColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditStartInvert() As Double
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditStartInvertColumn), Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditStartInvert' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set(value As Double)
                Me(Me.tablePipeEditTable.pipeEditStartInvertColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditEndInvert() As Double
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditEndInvertColumn), Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditEndInvert' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set(value As Double)
                Me(Me.tablePipeEditTable.pipeEditEndInvertColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditSlope() As Double
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditSlopeColumn), Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditSlope' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set(value As Double)
                Me(Me.tablePipeEditTable.pipeEditSlopeColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditMaterial() As String
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditMaterialColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditMaterial' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablePipeEditTable.pipeEditMaterialColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditStartObvert() As Double
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditStartObvertColumn), Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditStartObvert' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set(value As Double)
                Me(Me.tablePipeEditTable.pipeEditStartObvertColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditEndObvert() As Double
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditEndObvertColumn), Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditEndObvert' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set(value As Double)
                Me(Me.tablePipeEditTable.pipeEditEndObvertColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditPipeRunName() As String
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPipeRunNameColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPipeRunName' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablePipeEditTable.pipeEditPipeRunNameColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditNextPipe1() As String
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditNextPipe1Column), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditNextPipe1' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablePipeEditTable.pipeEditNextPipe1Column) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditNextPipe2() As String
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditNextPipe2Column), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditNextPipe2' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablePipeEditTable.pipeEditNextPipe2Column) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditNextPipe3() As String
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditNextPipe3Column), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditNextPipe3' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablePipeEditTable.pipeEditNextPipe3Column) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditPrevPipe1() As String
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPrevPipe1Column), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPrevPipe1' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablePipeEditTable.pipeEditPrevPipe1Column) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditPrevPipe2() As String
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPrevPipe2Column), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPrevPipe2' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablePipeEditTable.pipeEditPrevPipe2Column) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditPrevPipe3() As String
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPrevPipe3Column), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPrevPipe3' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablePipeEditTable.pipeEditPrevPipe3Column) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditPrevPipe4() As String
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditPrevPipe4Column), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditPrevPipe4' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tablePipeEditTable.pipeEditPrevPipe4Column) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditSortOrder() As Double
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditSortOrderColumn), Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditSortOrder' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set(value As Double)
                Me(Me.tablePipeEditTable.pipeEditSortOrderColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Property pipeEditStartInvertProjected() As Double
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditStartInvertProjectedColumn), Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditStartInvertProjected' in table 'PipeEditTable' is DBNu" & _
                            "ll.", e)
                End Try
            End Get
            Set(value As Double)
                Me(Me.tablePipeEditTable.pipeEditStartInvertProjectedColumn) = value
            End Set
        End Property

    End Class

End Class
