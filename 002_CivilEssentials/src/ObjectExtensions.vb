''' <summary>
''' Reads a nested property by dot-separated path through reflection, returning Nothing as soon as a
''' step is Nothing or names no public property.
''' </summary>
Module ObjectExtensions

    <System.Runtime.CompilerServices.Extension>
    Public Function GetPropValue(ByVal obj As Object,
                                 ByVal name As String) As Object
        For Each part As String In name.Split("."c)
            If obj Is Nothing Then Return Nothing
            Dim type = obj.GetType()
            Dim info = type.GetProperty(part)
            If info Is Nothing Then Return Nothing
            obj = info.GetValue(obj, Nothing)
        Next
        Return obj
    End Function
End Module
