Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.Gis.Map
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Gis.Map.Utilities

Public Class DefaultFieldObjectDataTable
    Public Sub New()
    End Sub

    Private _TableName As String
    Public Property TableName() As String
        Get
            Return _TableName
        End Get
        Set(ByVal value As String)
            _TableName = value
        End Set
    End Property

    Private _Fields As New List(Of String)
    Public Property Fields() As List(Of String)
        Get
            Return _Fields
        End Get
        Set(ByVal value As List(Of String))
            _Fields = value
        End Set
    End Property


End Class
Public Class FieldMappingToOBD
    Public Sub New()
    End Sub

    Public Sub New(ByRef passedValues As List(Of TypedValue))
        If passedValues(1).Value Is Nothing Then
            DefaultObjectDataTableName = ""
        Else
            DefaultObjectDataTableName = passedValues(1).Value.ToString()
        End If
        Dim listEndReached As Boolean = False
        MappingsList = New List(Of FieldObjectDataMapping)
        DefaultObjectDataTable = New DefaultFieldObjectDataTable
        For i = 3 To ((passedValues.Count) - 3)
            If Not listEndReached Then
                Dim mapping As New FieldObjectDataMapping
                If passedValues(i + 1).Value Is Nothing Then
                    mapping.FieldName = ""
                Else
                    mapping.FieldName = passedValues(i + 1).Value.ToString
                End If
                If passedValues(i + 2).Value Is Nothing Then
                    mapping.DataTableFieldName = ""
                Else
                    mapping.DataTableFieldName = passedValues(i + 2).Value.ToString
                End If
                MappingsList.Add(mapping)
                listEndReached = (passedValues(i + 5).TypeCode = LispDataType.ListBegin)
                If listEndReached Then
                    i += 5
                Else
                    i += 3
                End If
            Else
                If passedValues(i).Value IsNot Nothing Then
                    DefaultObjectDataTable.Fields.Add(passedValues(i).Value.ToString)
                End If
            End If
        Next
        ObjectDataInDrawing = GetObjectDataTablesInDrawing()

        If ObjectDataInDrawing.Count = 0 Then
            Throw New ArgumentException(("No Object Data Tables in Drawing"))
        End If
    End Sub
    Private Function GetObjectDataTablesInDrawing() As Dictionary(Of String, List(Of String))
        Dim results As New Dictionary(Of String, List(Of String))
        Dim api As Autodesk.Gis.Map.ObjectData.Tables = HostMapApplicationServices.Application.ActiveProject.ODTables
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim strCol As System.Collections.Specialized.StringCollection = api.GetTableNames()
        Dim drawingSet As Autodesk.Gis.Map.Project.AttachedDrawings = HostMapApplicationServices.Application.ActiveProject.DrawingSet.AllAttachedDrawings
        Dim indx As Integer = HostMapApplicationServices.Application.ActiveProject.DrawingSet.DirectDrawingsCount
        Dim sEnumerator As System.Collections.Specialized.StringEnumerator = strCol.GetEnumerator()
        While sEnumerator.MoveNext()
            Dim thisTable As ObjectData.Table = api(sEnumerator.Current)
            Dim continueLooping As Boolean = True
            For i = 0 To (indx - 1)
                Dim ad As Autodesk.Gis.Map.Project.AttachedDrawing = drawingSet(i)
                Dim othertables As System.Collections.Specialized.StringCollection = ad.GetTableList(Autodesk.Gis.Map.Constants.TableType.AllTables)
                If othertables.Contains(sEnumerator.Current) Then
                    continueLooping = False
                    Exit For
                End If
            Next
            If continueLooping Then
                Dim fieldNames As New List(Of String)
                fieldNames.Add("")
                Dim indx2 As Integer = thisTable.FieldDefinitions.Count - 1
                For i = 0 To indx2
                    fieldNames.Add(thisTable.FieldDefinitions(i).Name)
                Next
                results.Add(sEnumerator.Current, fieldNames)
            End If

        End While
        Return results
    End Function
    Public Function GetMappingValue(fieldMappingName As String) As String
        For Each mapping As FieldObjectDataMapping In _MappingsList
            If mapping.FieldName = fieldMappingName Then Return mapping.DataTableFieldName
        Next
        Return ""
    End Function
    Private _DefaultObjectDataTable As DefaultFieldObjectDataTable
    Public Property DefaultObjectDataTable() As DefaultFieldObjectDataTable
        Get
            Return _DefaultObjectDataTable
        End Get
        Set(ByVal value As DefaultFieldObjectDataTable)
            _DefaultObjectDataTable = value
        End Set
    End Property
    Private _DefaultObjectDataTableName As String
    Public Property DefaultObjectDataTableName() As String
        Get
            Return _DefaultObjectDataTableName
        End Get
        Set(ByVal value As String)
            _DefaultObjectDataTableName = value
        End Set
    End Property
    Private _MappingsList As New List(Of FieldObjectDataMapping)
    Public Property MappingsList() As List(Of FieldObjectDataMapping)
        Get
            Return _MappingsList
        End Get
        Set(ByVal value As List(Of FieldObjectDataMapping))
            _MappingsList = value
        End Set
    End Property

    Private _ObjectDataInDrawing As Dictionary(Of String, List(Of String))
    Public Property ObjectDataInDrawing() As Dictionary(Of String, List(Of String))
        Get
            Return _ObjectDataInDrawing
        End Get
        Set(ByVal value As Dictionary(Of String, List(Of String)))
            _ObjectDataInDrawing = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return DefaultObjectDataTableName
    End Function

End Class
Public Class FieldObjectDataMapping
    Public Sub New()
    End Sub

    Private _FieldName As String = ""
    Public Property FieldName() As String
        Get
            Return _FieldName
        End Get
        Set(ByVal value As String)
            _FieldName = value
        End Set
    End Property

    Private _DataTableFieldName As String = ""
    Public Property DataTableFieldName() As String
        Get
            Return _DataTableFieldName
        End Get
        Set(ByVal value As String)
            _DataTableFieldName = value
        End Set
    End Property
End Class
