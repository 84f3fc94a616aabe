' Holds a flat set of String and Double values for one pipe, its start and end structures and the
' names of neighbouring pipes, and moves them to and from a PipeEditTableRow by reflection. Values
' are matched only by property name: the row overload of GetCopy reads row values into a new
' instance, CopyToPipeEditTableRow writes this object's values back into a row, and the other
' GetCopy clones an instance.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Aec.Arch
Imports Autodesk.Aec.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.Aec.PropertyData.DatabaseServices
Imports Autodesk.Aec.PropertyData
Imports Microsoft.Office.Interop
Imports System.Reflection
Imports CivilEssentials.PipeEdit

Public Class PipeEditTableStructureRowInfo

    ''' <summary>
    ''' Each name must match a PipeEditTableRow property exactly, including case, because
    ''' GetProperty looks it up by name. A renamed property is skipped silently by GetCopy and
    ''' reported by CopyToPipeEditTableRow.
    ''' </summary>
    Public Property pipeEditNetworkName As String
    Public Property pipeEditStartStructname As String
    Public Property pipeEditStartStructRim As Double
    Public Property pipeEditStartStructSump As Double
    Public Property pipeEditStartStructSumpelev As Double
    Public Property pipeEditStartStructDiameter As Double
    Public Property pipeEditStartStructMaxInvertDiff As Double
    Public Property pipeEditStartStructMaxInvertDiffCenter As Double
    Public Property pipeEditStartStructDrop As Double
    Public Property pipeEditStartStructDropCenter As Double
    Public Property pipeEditStartStructAngle As Double

    Public Property pipeEditEndStructName As String
    Public Property pipeEditEndStructRim As Double
    Public Property pipeEditEndStructSump As Double
    Public Property pipeEditEndStructSumpElev As Double
    Public Property pipeEditEndStructDiameter As Double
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
    Public Property pipeEditPipeStartStructRadius As Double
    Public Property pipeEditEndStructRadius As Double

    ''' <summary>
    ''' Builds a new instance from a row. A writable row property is copied only when
    ''' CheckHasMethodAndHasNullValue returns False, so a row property without an Is...Null method
    ''' is never copied. Any exception is caught and that property keeps its default, including the
    ''' one raised when no property here has the same name.
    ''' </summary>
    Public Shared Function GetCopy(Of SourceType As {Class, New})(ByVal Source As PipeEditTableRow) As PipeEditTableStructureRowInfo

        Dim returnData As PipeEditTableStructureRowInfo = New PipeEditTableStructureRowInfo

        Dim properties As System.Reflection.PropertyInfo() = Source.GetType.GetProperties

        For Each sourceProp As PropertyInfo In properties
            If sourceProp.CanWrite Then
                Try
                    ' For pipeEditSlope this looks for a method named IspipeEditSlopeNull on the
                    ' row, and copying goes ahead only if that method exists and returns False.
                    If CheckHasMethodAndHasNullValue(sourceProp, Source) = False Then
                        Dim targetProp As PropertyInfo = returnData.GetType.GetProperty(sourceProp.Name)
                        Dim val As Object = sourceProp.GetValue(Source, Nothing)
                        targetProp.SetValue(returnData, val, Nothing)
                    End If
                Catch ex As Exception
                    ' The message stays in a local, so the caller gets no sign that a property
                    ' failed; the loop moves on to the next one.
                    Dim msg As String = ex.Message
                End Try

            End If
        Next

        Return returnData
    End Function

    ''' <summary>
    ''' Returns True, which the caller treats as skip, both when the row type has no public method
    ''' named Is&lt;Name&gt;Null and when that method reports a null value. It returns False only
    ''' when the method exists and returns False.
    ''' </summary>
    Private Shared Function CheckHasMethodAndHasNullValue(ByRef sourceProp As System.Reflection.PropertyInfo, ByRef Source As PipeEditTableRow) As Boolean
        Dim nullCheckMethod As Object = Source.GetType.GetMethod("Is" & sourceProp.Name & "Null")
        If nullCheckMethod Is Nothing Then
            'There is no nullcheck for the val, So return True
            Return True
        End If

        ' nullCheckMethod is typed Object, so Invoke is bound late and its result is converted to
        ' Boolean; the method is called with no arguments.
        Dim hasNullValuex As Boolean = nullCheckMethod.Invoke(Source, Nothing)
        Return hasNullValuex

    End Function

    ''' <summary>
    ''' Clones an instance by copying every writable public property onto a new object. Every
    ''' property is a String or a Double, so the copy shares no mutable state with Source. Unlike
    ''' the row overload, this one catches nothing, so any exception raised while copying reaches
    ''' the caller.
    ''' </summary>
    Public Shared Function GetCopy(Of SourceType As {Class, New})(ByVal Source As PipeEditTableStructureRowInfo) As PipeEditTableStructureRowInfo

        Dim returnData As PipeEditTableStructureRowInfo = New PipeEditTableStructureRowInfo
        Dim properties As System.Reflection.PropertyInfo() = Source.GetType.GetProperties

        For Each sourceProp As PropertyInfo In properties
            If sourceProp.CanWrite Then
                sourceProp.SetValue(returnData, sourceProp.GetValue(Source, Nothing), Nothing)
            End If
        Next

        Return returnData
    End Function

    ''' <summary>
    ''' Writes each property of this object into the same-named property of dataTblRow. Each
    ''' property is handled on its own, so the order returned by GetProperties does not matter. The
    ''' row reference itself is never replaced; only its properties are set.
    ''' </summary>
    Public Sub CopyToPipeEditTableRow(ByRef dataTblRow As PipeEditTableRow)
        Dim properties As Reflection.PropertyInfo() = Me.GetType.GetProperties

        For Each sourceProp As PropertyInfo In properties
            Try
                Dim targetProp As PropertyInfo = dataTblRow.GetType.GetProperty(sourceProp.Name)
                Dim val As Object = sourceProp.GetValue(Me, Nothing)
                ' When the row has no property of that name, the name goes to ddebug instead of
                ' raising an error, and the loop continues.
                If Not targetProp Is Nothing Then
                    targetProp.SetValue(dataTblRow, val, Nothing)
                Else
                    ddebug(1, "CopyToPipeEditTableRow: Property Not Found" & sourceProp.Name)

                End If
            Catch ex As Exception
                ' An exception thrown by the setter is logged with its message, and the remaining
                ' properties are still written.
                ddebug(1, "CopyToPipeEditTableRow: Setting " & sourceProp.Name & " failed: " & ex.Message)

            End Try
        Next

    End Sub
End Class
