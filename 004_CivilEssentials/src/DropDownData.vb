Imports System.Data

''' <summary>
''' Typed data set of the drop-down lists: one table, DropDownString, of code / display value pairs
''' with the pipe shape code of each entry.
''' </summary>
<System.ComponentModel.DesignerCategory("code")>
Public Class DropDownData
    Inherits DataSet

    Private ReadOnly tableDropDownString As DropDownStringDataTable

    Public Sub New()
        DataSetName = "DropDownData"
        tableDropDownString = New DropDownStringDataTable()
        Tables.Add(tableDropDownString)
    End Sub

    Public ReadOnly Property DropDownString As DropDownStringDataTable
        Get
            Return tableDropDownString
        End Get
    End Property

    Public Class DropDownStringDataTable
        Inherits DataTable

        Public Sub New()
            MyBase.New("DropDownString")
            Columns.Add("DataCode", GetType(String))
            Columns.Add("DisplayValue", GetType(String))
            Columns.Add("PipeShapeCodeType", GetType(Integer))
        End Sub

        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New DropDownStringRow(builder)
        End Function

        Protected Overrides Function GetRowType() As Type
            Return GetType(DropDownStringRow)
        End Function
    End Class

    Public Class DropDownStringRow
        Inherits DataRow

        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property DataCode As String
            Get
                Return CStr(Me("DataCode"))
            End Get
            Set(value As String)
                Me("DataCode") = value
            End Set
        End Property

        Public Property DisplayValue As String
            Get
                Return CStr(Me("DisplayValue"))
            End Get
            Set(value As String)
                Me("DisplayValue") = value
            End Set
        End Property

        Public Property PipeShapeCodeType As Integer
            Get
                Return CInt(Me("PipeShapeCodeType"))
            End Get
            Set(value As Integer)
                Me("PipeShapeCodeType") = value
            End Set
        End Property
    End Class

End Class
