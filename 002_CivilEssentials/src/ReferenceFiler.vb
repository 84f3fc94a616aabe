Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' A filer that an object writes itself out to, keeping the ids it refers to by kind of reference.
''' </summary>
Public Class ReferenceFiler
    Inherits DwgFiler

    Public HardPointerIds As New ObjectIdCollection
    Public SoftPointerIds As New ObjectIdCollection
    Public HardOwnershipIds As New ObjectIdCollection
    Public SoftOwnershipIds As New ObjectIdCollection

    Public Overrides Sub WriteHardPointerId(value As ObjectId)
        HardPointerIds.Add(value)
    End Sub
End Class
