' Draws a text message beside the cursor while a point monitor is active. StartMonitor sets the
' shared flag, turns forced pick on and subscribes to the active editor's PointMonitor;
' StopMonitor reverses each of these. On every cursor update the handler builds a temporary MText
' from the shared Message, sizes it from the current view size and draws it as transient geometry.
' StopMonitor must run against the same active document, because the handler is attached to that
' document's editor.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices

Public Class Tooltip
    ''' <summary>
    ''' Shared, so whatever text is set here is shown on the next cursor update without restarting
    ''' the monitor.
    ''' </summary>
    Public Shared Message As String = ""
    Public Shared IsTooltipStarted As Boolean = False

    Public Shared Sub StartMonitor()
        IsTooltipStarted = True

        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = acDoc.Editor
        ed.TurnForcedPickOn()
        AddHandler ed.PointMonitor, New PointMonitorEventHandler(AddressOf ed_PointMonitor)
    End Sub

    Public Shared Sub StopMonitor()
        IsTooltipStarted = False

        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = acDoc.Editor

        ed.TurnForcedPickOff()

        RemoveHandler ed.PointMonitor, AddressOf ed_PointMonitor

    End Sub

    Private Shared Sub ed_PointMonitor(sender As Object, e As PointMonitorEventArgs)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim iVSize As Double = CDbl(Application.GetSystemVariable("viewsize"))
        Dim civDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim tileSize As Double
        ' Text height is one fiftieth of the view size, scaled by 0.9 in metric drawings and by 3
        ' otherwise; for example an imperial view size of 500 gives a height of 30.
        If civDoc.IsMetricDrawing() Then
            tileSize = 0.9 * iVSize / 50
        Else
            tileSize = 3 * iVSize / 50
        End If

        Dim txt As MText = New MText()
        txt.Contents = Message

        ' The text sits half a height right of and below the cursor, so with a height of 30 its
        ' top-left corner is 15 units right and 15 units down.
        txt.Location = New Point3d(e.Context.ComputedPoint.X + tileSize / 2, e.Context.ComputedPoint.Y - tileSize / 2, 0)
        txt.Attachment = AttachmentPoint.TopLeft
        txt.TextHeight = tileSize

        e.Context.DrawContext.Geometry.Draw(txt)
        ' The MText was never added to the database and is only drawn for this update, so it is
        ' disposed right away.
        txt.Dispose()
    End Sub
End Class
