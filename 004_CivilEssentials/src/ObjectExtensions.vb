' Follows a dotted property path on any object by reflection and returns the last value it
' reaches.
#Region "Imports"
Imports System.Reflection

#End Region 'Imports
Module ObjectExtensions

    ''' <summary>
    ''' Recursively get nested properties
    ''' </summary>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetPropValue(obj As Object, ByVal name As String) As Object
        ' For "A.B" it reads obj.A and then B on that result. A Nothing partway along or a
        ' property that does not exist returns Nothing instead of throwing.
        For Each part In name.Split("."c)
            If obj Is Nothing Then
                Return Nothing
            End If

            Dim objType As Type = obj.[GetType]()
            Dim info As PropertyInfo = objType.GetProperty(part)
            If info Is Nothing Then
                Return Nothing
            End If

            obj = info.GetValue(obj, Nothing)
        Next
        Return obj
    End Function

End Module
