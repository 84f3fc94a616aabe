Option Strict Off
Option Explicit On

Partial Public Class PipeEdit
    Inherits Global.System.Data.DataSet
    
    Partial Public Class PipeEditTableDataTable
        Inherits Global.System.Data.TypedTableBase(Of PipeEditTableRow)

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Private Sub InitClass()
            Me.columnpipeEditNetworkName = New Global.System.Data.DataColumn("pipeEditNetworkName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditNetworkName)
            Me.columnpipeEditStartStructname = New Global.System.Data.DataColumn("pipeEditStartStructname", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditStartStructname)
            Me.columnpipeEditStartStructRim = New Global.System.Data.DataColumn("pipeEditStartStructRim", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditStartStructRim)
            Me.columnpipeEditStartStructSump = New Global.System.Data.DataColumn("pipeEditStartStructSump", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditStartStructSump)
            Me.columnpipeEditStartStructSumpelev = New Global.System.Data.DataColumn("pipeEditStartStructSumpelev", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditStartStructSumpelev)
            Me.columnpipeEditStartStructDiameter = New Global.System.Data.DataColumn("pipeEditStartStructDiameter", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditStartStructDiameter)
            Me.columnpipeEditStartStructDrop = New Global.System.Data.DataColumn("pipeEditStartStructDrop", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditStartStructDrop)
            Me.columnpipeEditStartStructDropCenter = New Global.System.Data.DataColumn("pipeEditStartStructDropCenter", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditStartStructDropCenter)
            Me.columnpipeEditStartStructAngle = New Global.System.Data.DataColumn("pipeEditStartStructAngle", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditStartStructAngle)
            Me.columnpipeEditEndStructName = New Global.System.Data.DataColumn("pipeEditEndStructName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditEndStructName)
            Me.columnpipeEditEndStructRim = New Global.System.Data.DataColumn("pipeEditEndStructRim", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditEndStructRim)
            Me.columnpipeEditEndStructSump = New Global.System.Data.DataColumn("pipeEditEndStructSump", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditEndStructSump)
            Me.columnpipeEditEndStructSumpElev = New Global.System.Data.DataColumn("pipeEditEndStructSumpElev", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditEndStructSumpElev)
            Me.columnpipeEditEndStructDiameter = New Global.System.Data.DataColumn("pipeEditEndStructDiameter", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditEndStructDiameter)
            Me.columnpipeEditEndStructDrop = New Global.System.Data.DataColumn("pipeEditEndStructDrop", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditEndStructDrop)
            Me.columnpipeEditEndStructDropCenter = New Global.System.Data.DataColumn("pipeEditEndStructDropCenter", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditEndStructDropCenter)
            Me.columnpipeEditEndStructAngle = New Global.System.Data.DataColumn("pipeEditEndStructAngle", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditEndStructAngle)
            Me.columnpipeEditAlignmentName = New Global.System.Data.DataColumn("pipeEditAlignmentName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditAlignmentName)
            Me.columnpipeEditPipeName = New Global.System.Data.DataColumn("pipeEditPipeName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditPipeName)
            Me.columnpipeEditPipeDescription = New Global.System.Data.DataColumn("pipeEditPipeDescription", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditPipeDescription)
            Me.columnpipeEditPipeLength = New Global.System.Data.DataColumn("pipeEditPipeLength", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditPipeLength)
            Me.columnpipeEditPipeDiameterValue = New Global.System.Data.DataColumn("pipeEditPipeDiameterValue", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditPipeDiameterValue)
            Me.columnpipeEditPipePartFamilyDropDown = New Global.System.Data.DataColumn("pipeEditPipePartFamilyDropDown", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditPipePartFamilyDropDown)
            Me.columnpipeEditPipeThickness = New Global.System.Data.DataColumn("pipeEditPipeThickness", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditPipeThickness)
            Me.columnpipeEditStartInvert = New Global.System.Data.DataColumn("pipeEditStartInvert", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditStartInvert)
            Me.columnpipeEditEndInvert = New Global.System.Data.DataColumn("pipeEditEndInvert", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditEndInvert)
            Me.columnpipeEditSlope = New Global.System.Data.DataColumn("pipeEditSlope", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditSlope)
            Me.columnpipeEditMaterial = New Global.System.Data.DataColumn("pipeEditMaterial", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditMaterial)
            Me.columnpipeEditStartObvert = New Global.System.Data.DataColumn("pipeEditStartObvert", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditStartObvert)
            Me.columnpipeEditEndObvert = New Global.System.Data.DataColumn("pipeEditEndObvert", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditEndObvert)
            Me.columnpipeEditPipeRunName = New Global.System.Data.DataColumn("pipeEditPipeRunName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditPipeRunName)
            Me.columnpipeEditNextPipe1 = New Global.System.Data.DataColumn("pipeEditNextPipe1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditNextPipe1)
            Me.columnpipeEditNextPipe2 = New Global.System.Data.DataColumn("pipeEditNextPipe2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditNextPipe2)
            Me.columnpipeEditNextPipe3 = New Global.System.Data.DataColumn("pipeEditNextPipe3", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditNextPipe3)
            Me.columnpipeEditPrevPipe1 = New Global.System.Data.DataColumn("pipeEditPrevPipe1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditPrevPipe1)
            Me.columnpipeEditPrevPipe2 = New Global.System.Data.DataColumn("pipeEditPrevPipe2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditPrevPipe2)
            Me.columnpipeEditPrevPipe3 = New Global.System.Data.DataColumn("pipeEditPrevPipe3", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditPrevPipe3)
            Me.columnpipeEditPrevPipe4 = New Global.System.Data.DataColumn("pipeEditPrevPipe4", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditPrevPipe4)
            Me.columnpipeEditSortOrder = New Global.System.Data.DataColumn("pipeEditSortOrder", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditSortOrder)
            Me.columnpipeEditStartInvertProjected = New Global.System.Data.DataColumn("pipeEditStartInvertProjected", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditStartInvertProjected)
            Me.columnpipeEditEndInvertProjected = New Global.System.Data.DataColumn("pipeEditEndInvertProjected", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditEndInvertProjected)
            Me.columnpipeEditPrevPipe5 = New Global.System.Data.DataColumn("pipeEditPrevPipe5", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditPrevPipe5)
            Me.columnpipeEditPrevPipe6 = New Global.System.Data.DataColumn("pipeEditPrevPipe6", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditPrevPipe6)
            Me.columnpipeEditPrevPipe7 = New Global.System.Data.DataColumn("pipeEditPrevPipe7", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditPrevPipe7)
            Me.columnpipeEditPrevPipe8 = New Global.System.Data.DataColumn("pipeEditPrevPipe8", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditPrevPipe8)
            Me.columnpipeEditPrevPipe9 = New Global.System.Data.DataColumn("pipeEditPrevPipe9", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditPrevPipe9)
            Me.columnpipeEditPrevPipe10 = New Global.System.Data.DataColumn("pipeEditPrevPipe10", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditPrevPipe10)
            Me.columnpipeEditPrevPipe11 = New Global.System.Data.DataColumn("pipeEditPrevPipe11", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditPrevPipe11)
            Me.columnpipeEditNextPipe5 = New Global.System.Data.DataColumn("pipeEditNextPipe5", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditNextPipe5)
            Me.columnpipeEditNextPipe6 = New Global.System.Data.DataColumn("pipeEditNextPipe6", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditNextPipe6)
            Me.columnpipeEditNextPipe7 = New Global.System.Data.DataColumn("pipeEditNextPipe7", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditNextPipe7)
            Me.columnpipeEditNextPipe8 = New Global.System.Data.DataColumn("pipeEditNextPipe8", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditNextPipe8)
            Me.columnpipeEditNextPipe9 = New Global.System.Data.DataColumn("pipeEditNextPipe9", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditNextPipe9)
            Me.columnpipeEditNextPipe10 = New Global.System.Data.DataColumn("pipeEditNextPipe10", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditNextPipe10)
            Me.columnpipeEditNextPipe11 = New Global.System.Data.DataColumn("pipeEditNextPipe11", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditNextPipe11)
            Me.columnpipeEditNextPipe4 = New Global.System.Data.DataColumn("pipeEditNextPipe4", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditNextPipe4)
            Me.columnpipeEditPipeDiameterDropDown = New Global.System.Data.DataColumn("pipeEditPipeDiameterDropDown", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditPipeDiameterDropDown)
            Me.columnpipeEditPipeHeightValue = New Global.System.Data.DataColumn("pipeEditPipeHeightValue", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditPipeHeightValue)
            Me.columnpipeEditPipeWidthValue = New Global.System.Data.DataColumn("pipeEditPipeWidthValue", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditPipeWidthValue)
            Me.columnpipeEditPipeShapeType = New Global.System.Data.DataColumn("pipeEditPipeShapeType", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditPipeShapeType)
            Me.columnpipeEditStartStructRadius = New Global.System.Data.DataColumn("pipeEditStartStructRadius", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditStartStructRadius)
            Me.columnpipeEditEndStructRadius = New Global.System.Data.DataColumn("pipeEditEndStructRadius", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditEndStructRadius)
            Me.columnpipeEditStartStructMaxInvertDiff = New Global.System.Data.DataColumn("pipeEditStartStructMaxInvertDiff", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditStartStructMaxInvertDiff)
            Me.columnpipeEditStartStructMaxInvertDiffCenter = New Global.System.Data.DataColumn("pipeEditStartStructMaxInvertDiffCenter", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnpipeEditStartStructMaxInvertDiffCenter)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Function NewPipeEditTableRow() As PipeEditTableRow
            Return CType(Me.NewRow, PipeEditTableRow)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New PipeEditTableRow(builder)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(PipeEditTableRow)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.PipeEditTableRowChangedEvent) Is Nothing) Then
                RaiseEvent PipeEditTableRowChanged(Me, New PipeEditTableRowChangeEvent(CType(e.Row, PipeEditTableRow), e.Action))
            End If
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.PipeEditTableRowChangingEvent) Is Nothing) Then
                RaiseEvent PipeEditTableRowChanging(Me, New PipeEditTableRowChangeEvent(CType(e.Row, PipeEditTableRow), e.Action))
            End If
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.PipeEditTableRowDeletedEvent) Is Nothing) Then
                RaiseEvent PipeEditTableRowDeleted(Me, New PipeEditTableRowChangeEvent(CType(e.Row, PipeEditTableRow), e.Action))
            End If
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.PipeEditTableRowDeletingEvent) Is Nothing) Then
                RaiseEvent PipeEditTableRowDeleting(Me, New PipeEditTableRowChangeEvent(CType(e.Row, PipeEditTableRow), e.Action))
            End If
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Sub RemovePipeEditTableRow(ByVal row As PipeEditTableRow)
            Me.Rows.Remove(row)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
            Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType
            Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence
            Dim ds As PipeEdit = New PipeEdit
            Dim any1 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            Dim any2 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute
            attribute2.Name = "tableTypeName"
            attribute2.FixedValue = "PipeEditTableDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
            If xs.Contains(dsSchema.TargetNamespace) Then
                Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream
                Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream
                Try
                    Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                    dsSchema.Write(s1)
                    Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                    Do While schemas.MoveNext
                        schema = CType(schemas.Current, Global.System.Xml.Schema.XmlSchema)
                        s2.SetLength(0)
                        schema.Write(s2)
                        If (s1.Length = s2.Length) Then
                            s1.Position = 0
                            s2.Position = 0

                            Do While ((s1.Position <> s1.Length) _
                                        AndAlso (s1.ReadByte = s2.ReadByte))


                            Loop
                            If (s1.Position = s1.Length) Then
                                Return type
                            End If
                        End If

                    Loop
                Finally
                    If (Not (s1) Is Nothing) Then
                        s1.Close()
                    End If
                    If (Not (s2) Is Nothing) Then
                        s2.Close()
                    End If
                End Try
            End If
            xs.Add(dsSchema)
            Return type
        End Function
    End Class

End Class
