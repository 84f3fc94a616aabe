' Holds a connected run of pressure pipes as filled by SortPipes: pipes in run order, the fitting
' ids at both ends, and a fresh GUID name.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.DatabaseServices

Public Class PressurePipeRun

    Public Property Name As Guid

    Public Property Length2d As Double

    Public Property StartFittingObjId As ObjectId

    Public Property EndFittingObjId As ObjectId

    Public Property Pipes As List(Of PressurePipeRunPipe)

    Public Sub New()
        Pipes = New List(Of PressurePipeRunPipe)
        Name = Guid.NewGuid
    End Sub

End Class

Public Class PressurePipeRunPipe

        Property PressPipe As Autodesk.Civil.DatabaseServices.PressurePipe

        ''' <summary>
        ''' True when the run passes through the pipe from StartPoint to EndPoint.
        ''' </summary>
        Property IsStartToEnd As Boolean


    End Class
