''' <summary>
''' Marks each new instance as a Flowpath through the inherited object-type tag.
''' </summary>
Public Class Flowpath
    Inherits WatershedObject

    Sub New()
        WatershedObjType = WatershedObjectType.Flowpath
    End Sub
End Class
