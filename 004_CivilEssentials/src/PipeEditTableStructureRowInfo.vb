' Holds one row of pipe-edit data (network, start and end structures, pipe geometry and linked
' pipe names) as plain properties, and moves those values to and from PipeEditTableRow by
' reflection. Properties are matched by name, so a property here copies only when the row type has
' one spelled the same. GetCopy reads a row into a new object, CopyToPipeEditTableRow writes an
' object back into a row, and the second GetCopy overload clones an existing object. Option
' Compare Text makes the string = comparisons in this file case-insensitive.
Option Compare Text
Imports CivilEssentials.PipeEdit


Public Class PipeEditTableStructureRowInfo
    ''' <summary>
    ''' Each property name doubles as the lookup key for the reflection copies below, so renaming
    ''' one silently stops that value from copying.
    ''' </summary>
    Public Property pipeEditNetworkName As String
    Public Property pipeEditStartStructname As String
    Public Property pipeEditStartStructRim As Double
    Public Property pipeEditStartStructSump As Double
    Public Property pipeEditStartStructSumpelev As Double 'new
    Public Property pipeEditStartStructDiameter As Double 'new
    Public Property pipeEditStartStructMaxInvertDiff As Double 'new
    Public Property pipeEditStartStructMaxInvertDiffCenter As Double 'new
    Public Property pipeEditStartStructDrop As Double
    Public Property pipeEditStartStructDropCenter As Double
    Public Property pipeEditStartStructAngle As Double
    Public Property pipeEditEndStructName As String
    Public Property pipeEditEndStructRim As Double
    Public Property pipeEditEndStructSump As Double
    Public Property pipeEditEndStructSumpElev As Double 'new
    Public Property pipeEditEndStructDiameter As Double 'new
    Public Property pipeEditEndStructDrop As Double
    Public Property pipeEditEndStructDropCenter As Double
    Public Property pipeEditEndStructAngle As Double

    Public Property pipeEditAlignmentName As String
    Public Property pipeEditPipeName As String
    Public Property pipeEditPipeDescription As String
    Public Property pipeEditPipeLength As Double
    Public Property pipeEditPipeDiameterValue As String
    Public Property pipeEditPipePartFamilyDropDown As String
    Public Property pipeEditPipeThickness As Double
    Public Property pipeEditStartInvert As Double
    Public Property pipeEditEndInvert As Double
    Public Property pipeEditSlope As Double
    Public Property pipeEditMaterial As String
    Public Property pipeEditStartObvert As Double
    Public Property pipeEditEndObvert As Double
    Public Property pipeEditPipeRunName As String
    Public Property pipeEditNextPipe1 As String
    Public Property pipeEditNextPipe2 As String
    Public Property pipeEditNextPipe3 As String
    Public Property pipeEditPrevPipe1 As String
    Public Property pipeEditPrevPipe2 As String
    Public Property pipeEditPrevPipe3 As String
    Public Property pipeEditPrevPipe4 As String
    Public Property pipeEditSortOrder As Double
    Public Property pipeEditStartInvertProjected As Double

    Public Property pipeEditEndInvertProjected As Double
    Public Property pipeEditPrevPipe5 As String
    Public Property pipeEditPrevPipe6 As String
    Public Property pipeEditPrevPipe7 As String
    Public Property pipeEditPrevPipe8 As String
    Public Property pipeEditPrevPipe9 As String
    Public Property pipeEditPrevPipe10 As String
    Public Property pipeEditPrevPipe11 As String
    Public Property pipeEditNextPipe5 As String
    Public Property pipeEditNextPipe6 As String
    Public Property pipeEditNextPipe7 As String
    Public Property pipeEditNextPipe8 As String
    Public Property pipeEditNextPipe9 As String
    Public Property pipeEditNextPipe10 As String
    Public Property pipeEditNextPipe11 As String
    Public Property pipeEditNextPipe4 As String
    Public Property pipeEditPipeDiameterDropDown As String
    Public Property pipeEditPipeHeightValue As String
    Public Property pipeEditPipeWidthValue As String
    Public Property pipeEditPipeShapeType As String

    Public Property pipeEditPipeStartStructRadius As Double 'new 9-11-2021

    Public Property pipeEditEndStructRadius As Double 'new 9-11-2021

    Public Shared Function GetCopy(Of SourceType As {Class, New})(Source As PipeEditTableRow) As PipeEditTableStructureRowInfo
        Dim DestinationType As New PipeEditTableStructureRowInfo
        ' The loop walks the row's properties, not this class's, so only names the row type
        ' exposes are ever considered.
        Dim DestinatonProps() As Reflection.PropertyInfo = Source.GetType.GetProperties
        For Each DestinationProp As Reflection.PropertyInfo In DestinatonProps

            If DestinationProp.CanWrite = True Then

                Try
                    ' A property is copied only when the row exposes an Is<Name>Null method and it
                    ' returns False; e.g. pipeEditSlope copies only if IspipeEditSlopeNull() is
                    ' False, otherwise the new object keeps 0 (or Nothing for strings).
                    If CheckHasMethodAndHasNullValue(DestinationProp, Source) = True Then Continue For
                    ' Returns Nothing when this class has no property of that name; the SetValue
                    ' below then throws and the catch skips it.
                    Dim DestinationPropCopyTo As Reflection.PropertyInfo = DestinationType.GetType.GetProperty(DestinationProp.Name)
                    Dim Val As Object = DestinationProp.GetValue(Source)
                    ' All properties here are String or Double, so the copied object shares no
                    ' mutable state with the row.
                    DestinationPropCopyTo.SetValue(DestinationType, Val)
                Catch ex As Exception
                    ' Any failure, such as a missing property or a type mismatch, is dropped and
                    ' the loop moves on to the next property.
                    Dim error1 As String = ex.Message
                End Try
            End If
        Next
        Return DestinationType
    End Function

    Private Shared Function CheckHasMethodAndHasNullValue(ByRef sourceProp As Reflection.PropertyInfo, ByRef Source As PipeEditTableRow) As Boolean
        ' Builds the name of the row's null-check method, e.g. "IspipeEditSlopeNull" for
        ' pipeEditSlope.
        Dim method As Object = Source.GetType.GetMethod("Is" & sourceProp.Name & "Null")
        If method Is Nothing Then
            ' With no null-check method there is no way to tell a missing value, so True makes the
            ' caller skip the property.
            Return True
        End If
        ' The invoked method's result is returned as Boolean; True means the column holds no
        ' value.
        Return method.Invoke(Source, Nothing)

    End Function
    ''' <summary>
    ''' overload used with pipeedit
    ''' </summary>
    ''' <typeparam name="SourceType"></typeparam>
    ''' <param name="Source"></param>
    ''' <returns></returns>
    Public Shared Function GetCopy(Of SourceType As {Class, New})(Source As PipeEditTableStructureRowInfo) As PipeEditTableStructureRowInfo
        Dim DestinationType As New PipeEditTableStructureRowInfo
        ' Unlike the row overload there is no null check and no Try, so every writable property is
        ' copied and any reflection error reaches the caller.
        Dim DestinatonProps() As Reflection.PropertyInfo = Source.GetType.GetProperties
        For Each DestinationProp As Reflection.PropertyInfo In DestinatonProps

            If DestinationProp.CanWrite = True Then
                If DestinationProp.Name = "pipeEditPipeName" Then

                End If
                Dim Val As Object = DestinationProp.GetValue(Source)
                DestinationProp.SetValue(DestinationType, Val)
            End If
        Next
        Return DestinationType
    End Function

    Public Sub CopyToPipeEditTableRow(ByRef dataTblRow As PipeEditTableRow)
        ' Reads this object's properties and finds a property of the same name on the row for each
        ' one.
        Dim srcProps() As Reflection.PropertyInfo = Me.GetType.GetProperties
        For Each sourceProp As Reflection.PropertyInfo In srcProps
            Try

                Dim destProp As Reflection.PropertyInfo = dataTblRow.GetType.GetProperty(sourceProp.Name)
                If sourceProp.Name = "pipeEditPipeName" Then

                End If
                Dim val As Object = sourceProp.GetValue(Me)
                ' Names with no match on the row are logged rather than treated as errors, so the
                ' remaining properties still copy.
                If destProp IsNot Nothing Then
                    ' Writes into the passed row object itself, so the caller sees the change
                    ' through its own reference.
                    destProp.SetValue(dataTblRow, val)
                Else
                    DebugProc.ddebug(1, "CopyToPipeEditTableRow: Property Not Found" & sourceProp.Name)
                End If
            Catch ex As Exception
                ' A failing set is logged with the property name and the loop continues, leaving
                ' that column as it was.
                DebugProc.ddebug(1, "CopyToPipeEditTableRow: Setting " & sourceProp.Name & " failed: " & ex.Message)

            End Try
        Next
    End Sub
End Class
