' Builds a mapping between fields and object data columns from a flat list of typed values, then
' checks it against the object data tables in the active drawing. The constructor reads the
' default table name from the second entry. It then walks the rest of the list, turning entries
' into FieldObjectDataMapping records until a TypeCode 5016 entry switches it to collecting
' default-table field names. Next it fills ObjectDataInDrawing and throws if that is empty, so a
' built instance always has at least one table to offer. GetMappingValue later looks up a mapped
' column by field name, compared without regard to case because of Option Compare Text.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices

Public Class FieldMappingToOBD
    Public Property DefaultObjectDataTable As DefaultFieldObjectDataTable
    Public Property DefaultObjectDataTableName As String
    Public Property MappingsList As New List(Of FieldObjectDataMapping)
    Public Property ObjectDataInDrawing As Dictionary(Of String, List(Of String))

    Public Sub New()

    End Sub

    Public Sub New(ByRef passedValues As List(Of TypedValue))

        If passedValues(1).Value Is Nothing Then
            DefaultObjectDataTableName = ""
        Else
            DefaultObjectDataTableName = passedValues(1).Value.ToString
        End If

        Dim isDefaultTable As Boolean = False

        ' Both collections are replaced here, so any list created by the property initializer is
        ' discarded.
        MappingsList = New List(Of FieldObjectDataMapping)
        DefaultObjectDataTable = New DefaultFieldObjectDataTable
        ' The upper bound is fixed when the loop starts. Index is also moved inside the body, so
        ' each pass advances by that in-body step plus the loop's own 1.
        For index As Integer = 3 To passedValues.Count - 3

            If Not isDefaultTable Then
                'Add the field to the grid
                Dim thisMapping As New FieldObjectDataMapping
                ' Worked example: at index 3 the field name comes from entry 4 and the column name
                ' from entry 5. A Nothing value becomes an empty string.
                If passedValues(index + 1).Value Is Nothing Then
                    thisMapping.FieldName = ""
                Else
                    thisMapping.FieldName = passedValues(index + 1).Value.ToString
                End If

                If passedValues(index + 2).Value Is Nothing Then
                    thisMapping.DataTableFieldName = ""
                Else
                    thisMapping.DataTableFieldName = passedValues(index + 2).Value.ToString
                End If
                MappingsList.Add(thisMapping)

                'Increment the counter
                isDefaultTable = passedValues(index + 5).TypeCode = 5016
                If isDefaultTable Then
                    index = index + 5
                Else
                    index = index + 3
                End If

            Else
                ' Once the switch is made, each remaining entry up to the bound is read as one
                ' default-table field name per pass, and Nothing values are skipped.
                If passedValues(index).Value IsNot Nothing Then
                    DefaultObjectDataTable.Fields.Add(passedValues(index).Value.ToString)
                End If
            End If

        Next

        ObjectDataInDrawing = GetObjectDataTablesInDrawing()

        ' Callers must be ready for ArgumentException when the drawing has no eligible object data
        ' tables.
        If ObjectDataInDrawing.Count = 0 Then
            Throw New ArgumentException("No Object Data Tables in Drawing")
        End If

    End Sub

    ''' <summary>
    ''' Returns a table name → field names dictionary. It keeps only tables that do not appear in
    ''' any directly attached drawing.
    ''' </summary>
    Private Function GetObjectDataTablesInDrawing() As Dictionary(Of String, List(Of String))

        Dim returnDict As New Dictionary(Of String, List(Of String))

        'Inspired from GetObjectDataTablesCommandClass in Intellicad Developer Undocumented Examples. 
        Dim mTables As Autodesk.Gis.Map.ObjectData.Tables = Autodesk.Gis.Map.HostMapApplicationServices.Application _
                                                                .ActiveProject.ODTables
        Dim mDrawing As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
        Dim mStrCol As System.Collections.Specialized.StringCollection = mTables.GetTableNames

        'Code from AECC_SfHelper.vb in Intellicad Developer Undocumented Examples

        ' Get the list of attached drawings
        Dim attDwgs As Autodesk.Gis.Map.Project.AttachedDrawings = Autodesk.Gis.Map.HostMapApplicationServices _
                                                                        .Application.ActiveProject.DrawingSet.AllAttachedDrawings
        Dim directDwgCount As Integer = Autodesk.Gis.Map.HostMapApplicationServices.Application _
                                            .ActiveProject.DrawingSet.DirectDrawingsCount

        ' Enlist all unique tables in the current drawing
        For Each tableName As String In mStrCol
            Dim table As Autodesk.Gis.Map.ObjectData.Table = mTables(tableName)
            Dim uniqueTable As Boolean = True
            ' check whether this table is attached to any parent drawing
            For attCtr = 0 To directDwgCount - 1
                If attDwgs(attCtr).GetTableList(Autodesk.Gis.Map.Constants.TableType.ObjectDataTable).Contains(tableName) Then
                    uniqueTable = False
                    Exit For
                End If
            Next
            If uniqueTable Then
                'Create a dictionary that stores the list of fields that are in the current Object Data Table. 
                '   This dictionary will get returned to fill the dropdown list. 
                Dim fieldsList As New List(Of String)
                ' A leading empty entry gives a blank choice ahead of the real field names.
                fieldsList.Add("")
                For index As Integer = 0 To table.FieldDefinitions.Count - 1
                    fieldsList.Add(table.FieldDefinitions(index).Name)
                Next

                returnDict.Add(tableName, fieldsList)
            End If
        Next

        Return returnDict
    End Function

    ''' <summary>
    ''' Returns the column of the first mapping whose FieldName matches case-insensitively, or an
    ''' empty string when none matches.
    ''' </summary>
    Public Function GetMappingValue(fieldMappingName As String) As String
        For Each mapping In _MappingsList
            If mapping.FieldName = fieldMappingName Then
                Return mapping.DataTableFieldName
            End If
        Next
        Return ""
    End Function
    Public Overrides Function ToString() As String
        ' Uses the default table name as the object's text.
        Return DefaultObjectDataTableName
    End Function
End Class
