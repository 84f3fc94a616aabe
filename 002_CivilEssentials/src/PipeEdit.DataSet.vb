' The pieces of the PipeEdit typed DataSet that no part holds: the DataSet's own members, the table's column
' fields, constructor and first column properties, and the row-change event class with its handler delegate.
Partial Public Class PipeEdit

    ''' <summary>
    ''' The DataSet's one table. The constructor creates it, and the PipeEditTable property returns
    ''' this same instance, so the field and the Tables collection share one object.
    ''' </summary>
    Private tablePipeEditTable As PipeEditTableDataTable

    ''' <summary>
    ''' Builds the DataSet with its single table already in place, so PipeEditTable returns a ready
    ''' table as soon as construction finishes.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' BeginInit and EndInit bracket the setup, so the DataSet treats the name and the table
        ' addition as one initialization step rather than as separate live changes.
        Me.BeginInit()
        ' DataSetName is the name the DataSet gives itself. It is separate from the table's own
        ' name, which the table constructor sets.
        Me.DataSetName = "PipeEdit"
        ' Creating the table runs its constructor, which names it and builds its columns, so the
        ' table is complete before it joins the DataSet.
        Me.tablePipeEditTable = New PipeEditTableDataTable()
        ' Adding the table to MyBase.Tables makes this DataSet its owner. A DataTable can belong
        ' to only one DataSet, so this instance cannot also be added to another.
        MyBase.Tables.Add(Me.tablePipeEditTable)
        Me.EndInit()
    End Sub

    ''' <summary>
    ''' Returns the stored field instead of looking the table up by name in Tables, so every call
    ''' gives the instance created in the constructor.
    ''' </summary>
    Public ReadOnly Property PipeEditTable() As PipeEditTableDataTable
        Get
            Return Me.tablePipeEditTable
        End Get
    End Property

    ''' <summary>
    ''' Signature for handlers of PipeEditTable row changes: the sender plus a
    ''' PipeEditTableRowChangeEvent that holds the typed row and the action.
    ''' </summary>
    Public Delegate Sub PipeEditTableRowChangeEventHandler(ByVal sender As Object, ByVal e As PipeEditTableRowChangeEvent)

    ''' <summary>
    ''' Event data for a row change. The row and the action are set once in the constructor and
    ''' exposed only through read-only properties, so a handler cannot replace them.
    ''' </summary>
    Public Class PipeEditTableRowChangeEvent
        Inherits Global.System.EventArgs

        Private eventRow As PipeEditTableRow
        Private eventAction As Global.System.Data.DataRowAction

        ''' <summary>
        ''' Takes the row as a PipeEditTableRow, so a handler that reads Row gets typed members
        ''' without casting from DataRow.
        ''' </summary>
        Public Sub New(ByVal row As PipeEditTableRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        ''' <summary>
        ''' Returns the same row object that was passed in, so writes made through it change the row
        ''' in the table.
        ''' </summary>
        Public ReadOnly Property Row() As PipeEditTableRow
            Get
                Return Me.eventRow
            End Get
        End Property

        ''' <summary>
        ''' The DataRowAction says what happened to the row, for example Add, Change or Delete, so
        ''' one handler can branch on the kind of change.
        ''' </summary>
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    Partial Public Class PipeEditTableDataTable

        ''' <summary>
        ''' Public settable string carried by each table instance. Nothing here assigns it, so it
        ''' reads Nothing until a caller sets it.
        ''' </summary>
        Public Settings_Sump As String

        ''' <summary>
        ''' Calls CEUtil.ElevationPrecisionPipe on every read instead of storing the result, so the
        ''' table always reports what that call returns at that moment and keeps no stale copy.
        ''' </summary>
        Public ReadOnly Property ElevationPrecision() As Integer
            Get
                Return CEUtil.ElevationPrecisionPipe()
            End Get
        End Property

        ''' <summary>
        ''' One DataColumn field per row value. The Column properties return these fields unchanged,
        ''' and the row's typed properties and IsNull checks pass those properties to the row
        ''' indexer, so every field must be assigned before rows are read.
        ''' </summary>
        Private columnpipeEditNetworkName As Global.System.Data.DataColumn
        ''' <summary>
        ''' VB identifiers ignore case, so the lower-case n in Structname here, and the lower-case e
        ''' in Sumpelev below, does not change how code refers to these fields or their properties.
        ''' </summary>
        Private columnpipeEditStartStructname As Global.System.Data.DataColumn
        Private columnpipeEditStartStructRim As Global.System.Data.DataColumn
        Private columnpipeEditStartStructSump As Global.System.Data.DataColumn
        Private columnpipeEditStartStructSumpelev As Global.System.Data.DataColumn
        Private columnpipeEditStartStructDiameter As Global.System.Data.DataColumn
        Private columnpipeEditStartStructDrop As Global.System.Data.DataColumn
        Private columnpipeEditStartStructDropCenter As Global.System.Data.DataColumn
        Private columnpipeEditStartStructAngle As Global.System.Data.DataColumn
        ''' <summary>
        ''' The End fields repeat the Start fields above in the same order: name, rim, sump, sump
        ''' elevation, diameter, drop, drop center and angle. A value added to one side has a
        ''' matching slot to add on the other.
        ''' </summary>
        Private columnpipeEditEndStructName As Global.System.Data.DataColumn
        Private columnpipeEditEndStructRim As Global.System.Data.DataColumn
        Private columnpipeEditEndStructSump As Global.System.Data.DataColumn
        Private columnpipeEditEndStructSumpElev As Global.System.Data.DataColumn
        Private columnpipeEditEndStructDiameter As Global.System.Data.DataColumn
        Private columnpipeEditEndStructDrop As Global.System.Data.DataColumn
        Private columnpipeEditEndStructDropCenter As Global.System.Data.DataColumn
        Private columnpipeEditEndStructAngle As Global.System.Data.DataColumn
        Private columnpipeEditAlignmentName As Global.System.Data.DataColumn
        Private columnpipeEditPipeName As Global.System.Data.DataColumn
        Private columnpipeEditPipeDescription As Global.System.Data.DataColumn
        Private columnpipeEditPipeLength As Global.System.Data.DataColumn
        Private columnpipeEditPipeDiameterValue As Global.System.Data.DataColumn
        Private columnpipeEditPipePartFamilyDropDown As Global.System.Data.DataColumn
        Private columnpipeEditPipeThickness As Global.System.Data.DataColumn
        Private columnpipeEditStartInvert As Global.System.Data.DataColumn
        Private columnpipeEditEndInvert As Global.System.Data.DataColumn
        Private columnpipeEditSlope As Global.System.Data.DataColumn
        Private columnpipeEditMaterial As Global.System.Data.DataColumn
        Private columnpipeEditStartObvert As Global.System.Data.DataColumn
        Private columnpipeEditEndObvert As Global.System.Data.DataColumn
        Private columnpipeEditPipeRunName As Global.System.Data.DataColumn
        ''' <summary>
        ''' The NextPipe and PrevPipe fields are numbered slots, each running from 1 to 11, but they
        ''' are not declared in one run: next 1 to 3, previous 1 to 4, then previous 5 to 11, next 5
        ''' to 11 and finally NextPipe4.
        ''' </summary>
        Private columnpipeEditNextPipe1 As Global.System.Data.DataColumn
        Private columnpipeEditNextPipe2 As Global.System.Data.DataColumn
        Private columnpipeEditNextPipe3 As Global.System.Data.DataColumn
        Private columnpipeEditPrevPipe1 As Global.System.Data.DataColumn
        Private columnpipeEditPrevPipe2 As Global.System.Data.DataColumn
        Private columnpipeEditPrevPipe3 As Global.System.Data.DataColumn
        Private columnpipeEditPrevPipe4 As Global.System.Data.DataColumn
        Private columnpipeEditSortOrder As Global.System.Data.DataColumn
        ''' <summary>
        ''' The two Projected invert columns sit beside StartInvert and EndInvert as a second pair
        ''' of invert values in each row.
        ''' </summary>
        Private columnpipeEditStartInvertProjected As Global.System.Data.DataColumn
        Private columnpipeEditEndInvertProjected As Global.System.Data.DataColumn
        Private columnpipeEditPrevPipe5 As Global.System.Data.DataColumn
        Private columnpipeEditPrevPipe6 As Global.System.Data.DataColumn
        Private columnpipeEditPrevPipe7 As Global.System.Data.DataColumn
        Private columnpipeEditPrevPipe8 As Global.System.Data.DataColumn
        Private columnpipeEditPrevPipe9 As Global.System.Data.DataColumn
        Private columnpipeEditPrevPipe10 As Global.System.Data.DataColumn
        Private columnpipeEditPrevPipe11 As Global.System.Data.DataColumn
        Private columnpipeEditNextPipe5 As Global.System.Data.DataColumn
        Private columnpipeEditNextPipe6 As Global.System.Data.DataColumn
        Private columnpipeEditNextPipe7 As Global.System.Data.DataColumn
        Private columnpipeEditNextPipe8 As Global.System.Data.DataColumn
        Private columnpipeEditNextPipe9 As Global.System.Data.DataColumn
        Private columnpipeEditNextPipe10 As Global.System.Data.DataColumn
        Private columnpipeEditNextPipe11 As Global.System.Data.DataColumn
        ''' <summary>
        ''' NextPipe4 comes last among the slots, after NextPipe11. Lookups go through the named
        ''' field and its property, so this declaration order does not affect how code reaches the
        ''' column.
        ''' </summary>
        Private columnpipeEditNextPipe4 As Global.System.Data.DataColumn
        ''' <summary>
        ''' These drop-down, height, width and shape-type columns sit beside PipeDiameterValue and
        ''' PipePartFamilyDropDown as further size and shape values in each row.
        ''' </summary>
        Private columnpipeEditPipeDiameterDropDown As Global.System.Data.DataColumn
        Private columnpipeEditPipeHeightValue As Global.System.Data.DataColumn
        Private columnpipeEditPipeWidthValue As Global.System.Data.DataColumn
        Private columnpipeEditPipeShapeType As Global.System.Data.DataColumn
        ''' <summary>
        ''' These four columns are the ones whose typed Double properties appear in the row class,
        ''' each with the read-cast-rethrow getter.
        ''' </summary>
        Private columnpipeEditStartStructRadius As Global.System.Data.DataColumn
        Private columnpipeEditEndStructRadius As Global.System.Data.DataColumn
        Private columnpipeEditStartStructMaxInvertDiff As Global.System.Data.DataColumn
        Private columnpipeEditStartStructMaxInvertDiffCenter As Global.System.Data.DataColumn

        ''' <summary>
        ''' Names the table before InitClass runs. This is the name PipeEditTable that the row
        ''' getters' error messages quote.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.TableName = "PipeEditTable"
            ' InitClass runs between BeginInit and EndInit, so the column setup it performs is
            ' applied as one initialization step.
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Each Column property returns its field unchanged, so it gives Nothing if read before the
        ''' field is assigned. Rows use these objects both to index cells and to test for DBNull.
        ''' </summary>
        Public ReadOnly Property pipeEditNetworkNameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditNetworkName
            End Get
        End Property

        Public ReadOnly Property pipeEditStartStructnameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditStartStructname
            End Get
        End Property

        Public ReadOnly Property pipeEditStartStructRimColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditStartStructRim
            End Get
        End Property

        Public ReadOnly Property pipeEditStartStructSumpColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditStartStructSump
            End Get
        End Property

        Public ReadOnly Property pipeEditStartStructSumpelevColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditStartStructSumpelev
            End Get
        End Property

        Public ReadOnly Property pipeEditStartStructDiameterColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditStartStructDiameter
            End Get
        End Property

        Public ReadOnly Property pipeEditStartStructDropColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditStartStructDrop
            End Get
        End Property

        Public ReadOnly Property pipeEditStartStructDropCenterColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditStartStructDropCenter
            End Get
        End Property

        Public ReadOnly Property pipeEditStartStructAngleColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditStartStructAngle
            End Get
        End Property

        ''' <summary>
        ''' The End accessors follow the same order as the Start accessors above, one per matching
        ''' field.
        ''' </summary>
        Public ReadOnly Property pipeEditEndStructNameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditEndStructName
            End Get
        End Property

        Public ReadOnly Property pipeEditEndStructRimColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditEndStructRim
            End Get
        End Property

        Public ReadOnly Property pipeEditEndStructSumpColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditEndStructSump
            End Get
        End Property

        Public ReadOnly Property pipeEditEndStructSumpElevColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditEndStructSumpElev
            End Get
        End Property

        Public ReadOnly Property pipeEditEndStructDiameterColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditEndStructDiameter
            End Get
        End Property

        Public ReadOnly Property pipeEditEndStructDropColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditEndStructDrop
            End Get
        End Property

        Public ReadOnly Property pipeEditEndStructDropCenterColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditEndStructDropCenter
            End Get
        End Property

        Public ReadOnly Property pipeEditEndStructAngleColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditEndStructAngle
            End Get
        End Property

        Public ReadOnly Property pipeEditAlignmentNameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditAlignmentName
            End Get
        End Property

        Public ReadOnly Property pipeEditPipeNameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditPipeName
            End Get
        End Property

        Public ReadOnly Property pipeEditPipeDescriptionColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditPipeDescription
            End Get
        End Property

        ''' <summary>
        ''' Like every Column property, this returns the DataColumn object and not a cell value.
        ''' Values are read through a row's indexer or its typed properties.
        ''' </summary>
        Public ReadOnly Property pipeEditPipeLengthColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditPipeLength
            End Get
        End Property

        Public ReadOnly Property pipeEditPipeDiameterValueColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditPipeDiameterValue
            End Get
        End Property

        Public ReadOnly Property pipeEditPipePartFamilyDropDownColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditPipePartFamilyDropDown
            End Get
        End Property

        Public ReadOnly Property pipeEditPipeThicknessColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditPipeThickness
            End Get
        End Property

        Public ReadOnly Property pipeEditStartInvertColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditStartInvert
            End Get
        End Property

        Public ReadOnly Property pipeEditEndInvertColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditEndInvert
            End Get
        End Property

        Public ReadOnly Property pipeEditSlopeColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditSlope
            End Get
        End Property

        Public ReadOnly Property pipeEditMaterialColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditMaterial
            End Get
        End Property

        Public ReadOnly Property pipeEditStartObvertColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditStartObvert
            End Get
        End Property

        Public ReadOnly Property pipeEditEndObvertColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditEndObvert
            End Get
        End Property

        Public ReadOnly Property pipeEditPipeRunNameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditPipeRunName
            End Get
        End Property

        ''' <summary>
        ''' The row's IspipeEditNextPipe and IspipeEditPrevPipe checks call one such accessor for
        ''' each of the eleven next and eleven previous slots.
        ''' </summary>
        Public ReadOnly Property pipeEditNextPipe1Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnpipeEditNextPipe1
            End Get
        End Property
    End Class

    Partial Public Class PipeEditTableRow

        ''' <summary>
        ''' Reads the cell through the row indexer and casts it to Double. If the cell is DBNull,
        ''' CType throws InvalidCastException, and the getter rethrows it as a StrongTypingException
        ''' that names the column and keeps the original as its inner exception.
        ''' </summary>
        Public Property pipeEditStartStructRadius() As Double
            Get
                Try
                    ' For example, a cell holding 1.25 returns 1.25, but a DBNull cell throws.
                    ' Callers should test IspipeEditStartStructRadiusNull before reading.
                    Return CType(Me(Me.tablePipeEditTable.pipeEditStartStructRadiusColumn), Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditStartStructRadius' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stores any Double, including zero or a negative value, without a range check.
                ' Because the property type is Double, this setter cannot put DBNull into the
                ' cell.
                Me(Me.tablePipeEditTable.pipeEditStartStructRadiusColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Same read, cast and rethrow pattern as the start radius, applied to the end radius
        ''' column.
        ''' </summary>
        Public Property pipeEditEndStructRadius() As Double
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditEndStructRadiusColumn), Double)
                Catch e As Global.System.InvalidCastException
                    ' The catch wraps any InvalidCastException in this same DBNull message, so the
                    ' message also appears if the cell holds a value CType cannot turn into a
                    ' Double.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditEndStructRadius' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditEndStructRadiusColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Same pattern again, for the start structure's max invert difference column. A DBNull
        ''' cell throws StrongTypingException rather than returning zero.
        ''' </summary>
        Public Property pipeEditStartStructMaxInvertDiff() As Double
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditStartStructMaxInvertDiffColumn), Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditStartStructMaxInvertDiff' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePipeEditTable.pipeEditStartStructMaxInvertDiffColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The Center variant pairs with the max invert difference above and is read and written
        ''' the same way, through its own column.
        ''' </summary>
        Public Property pipeEditStartStructMaxInvertDiffCenter() As Double
            Get
                Try
                    Return CType(Me(Me.tablePipeEditTable.pipeEditStartStructMaxInvertDiffCenterColumn), Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'pipeEditStartStructMaxInvertDiffCenter' in table 'PipeEditTable' is DBNull.", e)
                End Try
            End Get
            Set
                ' As with the other Double setters, assigning here replaces the cell's current
                ' value with no check against the other columns of the row.
                Me(Me.tablePipeEditTable.pipeEditStartStructMaxInvertDiffCenterColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Each Is...Null check calls DataRow.IsNull on its column, which is True when the cell
        ''' holds DBNull. The checks never throw for a null cell, so they are the way to test a cell
        ''' before reading it through a typed getter.
        ''' </summary>
        Public Function IspipeEditNetworkNameNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditNetworkNameColumn)
        End Function

        Public Function IspipeEditStartStructnameNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditStartStructnameColumn)
        End Function

        Public Function IspipeEditStartStructRimNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditStartStructRimColumn)
        End Function

        Public Function IspipeEditStartStructSumpNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditStartStructSumpColumn)
        End Function

        Public Function IspipeEditStartStructSumpelevNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditStartStructSumpelevColumn)
        End Function

        Public Function IspipeEditStartStructDiameterNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditStartStructDiameterColumn)
        End Function

        Public Function IspipeEditStartStructDropNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditStartStructDropColumn)
        End Function

        Public Function IspipeEditStartStructDropCenterNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditStartStructDropCenterColumn)
        End Function

        Public Function IspipeEditStartStructAngleNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditStartStructAngleColumn)
        End Function

        ''' <summary>
        ''' The End checks mirror the Start checks above, one per end-structure column, in the same
        ''' order as the fields.
        ''' </summary>
        Public Function IspipeEditEndStructNameNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditEndStructNameColumn)
        End Function

        Public Function IspipeEditEndStructRimNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditEndStructRimColumn)
        End Function

        Public Function IspipeEditEndStructSumpNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditEndStructSumpColumn)
        End Function

        Public Function IspipeEditEndStructSumpElevNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditEndStructSumpElevColumn)
        End Function

        Public Function IspipeEditEndStructDiameterNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditEndStructDiameterColumn)
        End Function

        Public Function IspipeEditEndStructDropNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditEndStructDropColumn)
        End Function

        Public Function IspipeEditEndStructDropCenterNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditEndStructDropCenterColumn)
        End Function

        Public Function IspipeEditEndStructAngleNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditEndStructAngleColumn)
        End Function

        Public Function IspipeEditAlignmentNameNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditAlignmentNameColumn)
        End Function

        ''' <summary>
        ''' Checks like this exist for every column, including the many that have no typed property
        ''' here, so a caller can test any cell for DBNull the same way.
        ''' </summary>
        Public Function IspipeEditPipeNameNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditPipeNameColumn)
        End Function

        Public Function IspipeEditPipeDescriptionNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditPipeDescriptionColumn)
        End Function

        Public Function IspipeEditPipeLengthNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditPipeLengthColumn)
        End Function

        Public Function IspipeEditPipeDiameterValueNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditPipeDiameterValueColumn)
        End Function

        Public Function IspipeEditPipePartFamilyDropDownNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditPipePartFamilyDropDownColumn)
        End Function

        Public Function IspipeEditPipeThicknessNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditPipeThicknessColumn)
        End Function

        ''' <summary>
        ''' Start and end invert cells are tested separately, so a row can report one of them as
        ''' null and the other as set.
        ''' </summary>
        Public Function IspipeEditStartInvertNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditStartInvertColumn)
        End Function

        Public Function IspipeEditEndInvertNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditEndInvertColumn)
        End Function

        Public Function IspipeEditSlopeNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditSlopeColumn)
        End Function

        Public Function IspipeEditMaterialNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditMaterialColumn)
        End Function

        Public Function IspipeEditStartObvertNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditStartObvertColumn)
        End Function

        Public Function IspipeEditEndObvertNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditEndObvertColumn)
        End Function

        Public Function IspipeEditPipeRunNameNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditPipeRunNameColumn)
        End Function

        ''' <summary>
        ''' The slot checks follow the field declaration order rather than numeric order, so
        ''' NextPipe2 and NextPipe3 come here and NextPipe4 comes last.
        ''' </summary>
        Public Function IspipeEditNextPipe1Null() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditNextPipe1Column)
        End Function

        Public Function IspipeEditNextPipe2Null() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditNextPipe2Column)
        End Function

        Public Function IspipeEditNextPipe3Null() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditNextPipe3Column)
        End Function

        ''' <summary>
        ''' Each previous-pipe slot is tested on its own. A row with only PrevPipe1 filled reports
        ''' True for PrevPipe2 through PrevPipe11.
        ''' </summary>
        Public Function IspipeEditPrevPipe1Null() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditPrevPipe1Column)
        End Function

        Public Function IspipeEditPrevPipe2Null() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditPrevPipe2Column)
        End Function

        Public Function IspipeEditPrevPipe3Null() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditPrevPipe3Column)
        End Function

        Public Function IspipeEditPrevPipe4Null() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditPrevPipe4Column)
        End Function

        ''' <summary>
        ''' SortOrder has its own null test. A row whose SortOrder cell was never set reports True
        ''' here.
        ''' </summary>
        Public Function IspipeEditSortOrderNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditSortOrderColumn)
        End Function

        ''' <summary>
        ''' The projected invert checks sit apart from StartInvert and EndInvert, so both pairs need
        ''' testing when either could be empty.
        ''' </summary>
        Public Function IspipeEditStartInvertProjectedNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditStartInvertProjectedColumn)
        End Function

        Public Function IspipeEditEndInvertProjectedNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditEndInvertProjectedColumn)
        End Function

        ''' <summary>
        ''' Previous slots 5 to 11 continue the numbering begun by the PrevPipe1 to PrevPipe4 checks
        ''' above.
        ''' </summary>
        Public Function IspipeEditPrevPipe5Null() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditPrevPipe5Column)
        End Function

        Public Function IspipeEditPrevPipe6Null() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditPrevPipe6Column)
        End Function

        Public Function IspipeEditPrevPipe7Null() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditPrevPipe7Column)
        End Function

        Public Function IspipeEditPrevPipe8Null() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditPrevPipe8Column)
        End Function

        Public Function IspipeEditPrevPipe9Null() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditPrevPipe9Column)
        End Function

        Public Function IspipeEditPrevPipe10Null() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditPrevPipe10Column)
        End Function

        Public Function IspipeEditPrevPipe11Null() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditPrevPipe11Column)
        End Function

        ''' <summary>
        ''' Next slots 5 to 11 appear here, and NextPipe4 follows after NextPipe11, matching the
        ''' field order.
        ''' </summary>
        Public Function IspipeEditNextPipe5Null() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditNextPipe5Column)
        End Function

        Public Function IspipeEditNextPipe6Null() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditNextPipe6Column)
        End Function

        Public Function IspipeEditNextPipe7Null() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditNextPipe7Column)
        End Function

        Public Function IspipeEditNextPipe8Null() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditNextPipe8Column)
        End Function

        Public Function IspipeEditNextPipe9Null() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditNextPipe9Column)
        End Function

        Public Function IspipeEditNextPipe10Null() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditNextPipe10Column)
        End Function

        Public Function IspipeEditNextPipe11Null() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditNextPipe11Column)
        End Function

        ''' <summary>
        ''' Even though NextPipe4 comes last, it tests its own column through
        ''' pipeEditNextPipe4Column like the other slots.
        ''' </summary>
        Public Function IspipeEditNextPipe4Null() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditNextPipe4Column)
        End Function

        ''' <summary>
        ''' The drop-down, height, width and shape-type checks follow the order of their fields.
        ''' Each tests only its own cell.
        ''' </summary>
        Public Function IspipeEditPipeDiameterDropDownNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditPipeDiameterDropDownColumn)
        End Function

        Public Function IspipeEditPipeHeightValueNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditPipeHeightValueColumn)
        End Function

        Public Function IspipeEditPipeWidthValueNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditPipeWidthValueColumn)
        End Function

        Public Function IspipeEditPipeShapeTypeNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditPipeShapeTypeColumn)
        End Function

        ''' <summary>
        ''' This is the null test to call before reading the pipeEditStartStructRadius property,
        ''' which throws on a DBNull cell instead of returning a value.
        ''' </summary>
        Public Function IspipeEditStartStructRadiusNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditStartStructRadiusColumn)
        End Function

        Public Function IspipeEditEndStructRadiusNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditEndStructRadiusColumn)
        End Function

        ''' <summary>
        ''' The same precondition applies to pipeEditStartStructMaxInvertDiff: test this first,
        ''' because the getter throws StrongTypingException on DBNull.
        ''' </summary>
        Public Function IspipeEditStartStructMaxInvertDiffNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditStartStructMaxInvertDiffColumn)
        End Function

        ''' <summary>
        ''' The last check pairs with the pipeEditStartStructMaxInvertDiffCenter property. A True
        ''' result means reading that property would throw.
        ''' </summary>
        Public Function IspipeEditStartStructMaxInvertDiffCenterNull() As Boolean
            Return Me.IsNull(Me.tablePipeEditTable.pipeEditStartStructMaxInvertDiffCenterColumn)
        End Function
    End Class

End Class
