' Makes sure a point label style with the given name exists in the active Civil document, and
' creates it when the lookup fails. Only a newly created style is adjusted. A horizontal offset is
' chosen from the drawing units, then text-component anchors, attachments and offsets are set for
' the two names PTNOR and PTNO. Any other new name keeps what Add gives it, an existing style is
' left untouched, and nothing is returned to the caller.
Imports AcadHelper.DebugProc
Imports AcadHelper.My
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports WW = CivilEssentials.WordHelper

Public Class ceLabelStyle

    Public Shared Sub IsPointLabelStylePtNoExisted(ByVal pointStyleName As String)
        Dim LS As Autodesk.AECC.Interop.Land.AeccLabelStyle
        Dim mdoc As Autodesk.AECC.Interop.UiLand.AeccDocument
        mdoc = ceApp.AeccCOMApp.ActiveDocument()
        Dim newValue As Double
        ' The lookup throws when the style is absent, so the Catch branch is the creation path;
        ' any exception, not only a missing name, leads to an Add attempt.
        Try
            LS = mdoc.PointLabelStyles.Item(pointStyleName)
        Catch ex As Exception
            LS = mdoc.PointLabelStyles.Add(pointStyleName)
            Dim LSs_Props = LS.LabelProperties
            ' newValue is used only as the XOffset of text component 1, and PTNOR negates it, so
            ' in a feet drawing that offset becomes -0.0041.
            If mdoc.Settings.DrawingSettings.UnitZoneSettings.DrawingUnits = Autodesk.AECC.Interop.Land.AeccDrawingUnitType.aeccDrawingUnitFeet Then
                newValue = CDbl(0.0041)
            Else
                newValue = CDbl(0.001)
            End If

            ' PTNOR writes components 0 to 2, so the new style must already hold at least three
            ' text components or this throws out of the Catch block; PTNO below touches only
            ' component 1.
            If pointStyleName = "PTNOR" Then
                LS.TextComponents.Item(0).AnchorPoint.Value = Autodesk.AECC.Interop.Land.AeccAnchorLocationType.aeccAnchorTopRight
                LS.TextComponents.Item(0).Attachment.Value = Autodesk.AECC.Interop.Land.AeccTextAttachmentType.aeccAttachmentBottomRight
                LS.TextComponents.Item(1).AnchorPoint.Value = Autodesk.AECC.Interop.Land.AeccAnchorLocationType.aeccAnchorMiddleCenter
                LS.TextComponents.Item(1).Attachment.Value = Autodesk.AECC.Interop.Land.AeccTextAttachmentType.aeccAttachmentBottomRight
                LS.TextComponents.Item(1).XOffset.Value = newValue * -1.0
                LS.TextComponents.Item(2).AnchorPoint.Value = Autodesk.AECC.Interop.Land.AeccAnchorLocationType.aeccAnchorBottomRight
                LS.TextComponents.Item(2).Attachment.Value = Autodesk.AECC.Interop.Land.AeccTextAttachmentType.aeccAttachmentTopRight
            End If
            If pointStyleName = "PTNO" Then
                LS.TextComponents.Item(1).AnchorPoint.Value = Autodesk.AECC.Interop.Land.AeccAnchorLocationType.aeccAnchorMiddleCenter
                LS.TextComponents.Item(1).Attachment.Value = Autodesk.AECC.Interop.Land.AeccTextAttachmentType.aeccAttachmentBottomLeft
                LS.TextComponents.Item(1).XOffset.Value = newValue
            End If
        End Try
    End Sub

End Class
