' Draws the shared Message text as a transient MText label beside the cursor in the active
' drawing. StartMonitor sets the flag, forces picking and attaches the PointMonitor handler, and
' StopMonitor undoes each step. Both act on whichever document is active when called, so they must
' run against the same document. Message can change at any time, and the next cursor event draws
' the new text.
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Geometry

Public Class Tooltip
    Public Shared Message As String = ""
    Public Shared IsTooltipStarted As Boolean = False

    Public Shared Sub StartMonitor()
        IsTooltipStarted = True

        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        ed.TurnForcedPickOn()
        ' Add PointMonitor event handler
        AddHandler ed.PointMonitor, AddressOf ed_PointMonitor
    End Sub
    Public Shared Sub StopMonitor()
        IsTooltipStarted = False

        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        ed.TurnForcedPickOff()
        ' Remove PointMonitor event handler
        RemoveHandler ed.PointMonitor, AddressOf ed_PointMonitor

    End Sub
    Private Shared Sub ed_PointMonitor(ByVal sender As Object, ByVal e As PointMonitorEventArgs)
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        ' Height scales with the current view size, so the label keeps a steady on-screen size at
        ' any zoom; for example, viewsize 100 in an imperial drawing gives 3*100/50 = 6 units.
        Dim viewsize As Double = GetSystemVariable("viewsize")

        Dim TextHt As Double
        If Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument.IsMetricDrawing Then
            TextHt = (0.9 * viewsize) / 50
        Else
            TextHt = (3 * viewsize) / 50
        End If

        Dim mtext As New MText()


        mtext.Contents = Tooltip.Message
        ' The label is shifted right and down by half its height so it sits beside the cursor
        ' rather than covering it.
        mtext.Location = New Point3d(e.Context.ComputedPoint.X + TextHt / 2, e.Context.ComputedPoint.Y - TextHt / 2, 0)
        mtext.Attachment = AttachmentPoint.TopLeft
        mtext.TextHeight = TextHt

        ' The text is drawn into the monitor's transient context and disposed, so nothing is added
        ' to the drawing database.
        e.Context.DrawContext.Geometry.Draw(mtext)
        mtext.Dispose()

    End Sub


End Class
