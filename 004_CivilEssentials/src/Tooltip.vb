' Draws the shared Message text beside the cursor each time the cursor moves in the active
' drawing. StartMonitor turns on forced picking and hooks the editor's PointMonitor event.
' StopMonitor reverses both. Each method acts on whichever document is active at the moment it
' runs.
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Aec.PropertyData.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DynamicBlocks
Imports Autodesk.AutoCAD.GraphicsInterface

Public Class Tooltip

    ''' <summary>
    ''' The handler reads this on every cursor move, so a new value shows at the next move without
    ''' restarting the monitor.
    ''' </summary>
    Public Shared Message As String = ""
    ''' <summary>
    ''' StartMonitor and StopMonitor set this flag, but neither reads it before adding or removing
    ''' the handler.
    ''' </summary>
    Public Shared IsTooltipStarted As Boolean = False

    Public Shared Sub StartMonitor()
        IsTooltipStarted = True
        Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.TurnForcedPickOn()
        AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.PointMonitor, AddressOf ed_PointMonitor
    End Sub
    Public Shared Sub StopMonitor()
        IsTooltipStarted = False
        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        ed.TurnForcedPickOff()
        RemoveHandler ed.PointMonitor, AddressOf ed_PointMonitor
    End Sub

    Private Shared Sub ed_PointMonitor(ByVal sender As Object, ByVal e As PointMonitorEventArgs)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        'Get view size
        Dim viewsize As Double = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("viewsize")

        ' Text height is a fiftieth of the view height, times 0.9 in metric drawings or times 3
        ' otherwise. For a view 100 units tall, that gives 1.8 or 6.
        Dim textSize As Double
        If CivilDocumentExtensions.IsMetricDrawing(CivilApplication.ActiveDocument) Then
            textSize = 0.9 * viewsize / 50
        Else
            textSize = 3 * viewsize / 50
        End If
        Dim note As New MText()
        note.Contents = Message
        ' The text is offset half a text height right and down from the cursor point, so its
        ' top-left corner sits clear of the cursor.
        note.Location = New Point3d(e.Context.ComputedPoint.X + (textSize / 2), e.Context.ComputedPoint.Y - (textSize / 2), 0)
        note.Attachment = AttachmentPoint.TopLeft
        note.TextHeight = textSize
        ' The MText is a temporary that is never added to the database. It is drawn into this
        ' monitor pass only and disposed straight after.
        e.Context.DrawContext.Geometry.Draw(note)
        note.Dispose()
    End Sub
End Class
