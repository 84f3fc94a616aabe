''' <summary>
''' The typed data set behind the pipe editor's size lists: one table, DropDownString, of codes with
''' the text shown for them and the pipe shape code of the size.
''' </summary>
Public Class DropDownData
    Inherits Global.System.Data.DataSet

    ''' <summary>
    ''' Created once in the constructor and never replaced, so every read of DropDownString returns
    ''' the same table that sits in Tables.
    ''' </summary>
    Private tableDropDownString As DropDownStringDataTable

    Public Sub New()
        MyBase.New()
        ' BeginInit and EndInit bracket the setup so the data set is marked initialized only after
        ' its table is in place.
        Me.BeginInit()
        Me.DataSetName = "DropDownData"
        Me.tableDropDownString = New DropDownStringDataTable()
        MyBase.Tables.Add(Me.tableDropDownString)
        Me.EndInit()
    End Sub

    Public ReadOnly Property DropDownString() As DropDownStringDataTable
        Get
            Return Me.tableDropDownString
        End Get
    End Property

    Public Class DropDownStringDataTable
        Inherits Global.System.Data.TypedTableBase(Of DropDownStringRow)

        Public Sub New()
            MyBase.New()
            Me.TableName = "DropDownString"
            ' A new row holds DBNull in each of these columns until it is set.
            Me.Columns.Add("DataCode", GetType(String))
            Me.Columns.Add("DisplayValue", GetType(String))
            Me.Columns.Add("PipeShapeCodeType", GetType(Integer))
        End Sub

        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New DropDownStringDataTable()
        End Function

        ''' <summary>
        ''' NewRow and the table's other row factories go through this override, so every row of the
        ''' table is a DropDownStringRow and can be cast to it.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New DropDownStringRow(builder)
        End Function

        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(DropDownStringRow)
        End Function
    End Class

    Public Class DropDownStringRow
        Inherits Global.System.Data.DataRow

        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
        End Sub

        Public Property DataCode() As String
            Get
                ' CType throws InvalidCastException when the column holds DBNull, so a row must
                ' have DataCode set before it is read; the same holds for the other two
                ' properties.
                Return CType(Me("DataCode"), String)
            End Get
            Set(value As String)
                Me("DataCode") = value
            End Set
        End Property

        Public Property DisplayValue() As String
            Get
                Return CType(Me("DisplayValue"), String)
            End Get
            Set(value As String)
                Me("DisplayValue") = value
            End Set
        End Property

        Public Property PipeShapeCodeType() As Integer
            Get
                Return CType(Me("PipeShapeCodeType"), Integer)
            End Get
            Set(value As Integer)
                Me("PipeShapeCodeType") = value
            End Set
        End Property
    End Class
End Class
