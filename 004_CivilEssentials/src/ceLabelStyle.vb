' Makes sure a point label style with the given name exists in the active Civil document. A failed
' lookup is the signal to create the style. Two specific names, PTNOR and PTNO, also get their
' text components repositioned after creation. A style that already exists is left untouched.
' Option Compare Text makes the name checks case-insensitive, so "ptno" also matches PTNO.
Option Compare Text

Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports com.garrilio.licensing

Public Class ceLabelStyle
    Public Shared Sub IsPointLabelStylePtNoExisted(pointStyleName As String)
        'Get the open documnet
        Dim theDoc As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        '	Try To find the Label Style or catch the exception and create the new one
        Dim oLabelStyle As AeccLabelStyle

        ' Any exception from the indexed lookup, not only a missing-name error, is taken as "not
        ' found" and leads to Add.
        Try
            oLabelStyle = theDoc.PointLabelStyles(pointStyleName)
        Catch ex As Exception

            oLabelStyle = theDoc.PointLabelStyles.Add(pointStyleName)

            Dim theLabelProperty = oLabelStyle.LabelProperties

            Dim myAdj As Double

            ' The horizontal nudge depends on drawing units: 0.0041 in feet drawings and 0.001 in
            ' every other unit setting.
            If theDoc.Settings.DrawingSettings.UnitZoneSettings.DrawingUnits = AeccDrawingUnitType.aeccDrawingUnitFeet Then
                myAdj = 0.0041 'feet
            Else
                myAdj = 0.001 'm
            End If

            '        Name, text, visibility
            ' Elev   -1.50, V,    T
            ' Desc   MH,    V,    T
            ' No     7,     V,    T

            If pointStyleName = "PTNOR" Then
                ' Relies on the newly added style having at least three text components. Component
                ' 0 goes top right, component 1 is centred and pulled left by myAdj, and component
                ' 2 goes bottom right.
                With oLabelStyle
                    .TextComponents.Item(0).AnchorPoint.Value = AeccAnchorLocationType.aeccAnchorTopRight
                    .TextComponents.Item(0).Attachment.Value = AeccTextAttachmentType.aeccAttachTextBottomRight
                    .TextComponents.Item(1).AnchorPoint.Value = AeccAnchorLocationType.aeccAnchorMiddleCenter
                    .TextComponents.Item(1).Attachment.Value = AeccTextAttachmentType.aeccAttachTextBottomRight
                    ' Negating the offset shifts left, mirroring the rightward shift applied for
                    ' PTNO below.
                    .TextComponents.Item(1).XOffset.Value = myAdj * -1
                    .TextComponents.Item(2).AnchorPoint.Value = AeccAnchorLocationType.aeccAnchorBottomRight
                    .TextComponents.Item(2).Attachment.Value = AeccTextAttachmentType.aeccAttachTextTopRight
                End With
            End If
            ' A separate If rather than ElseIf is harmless because the two names can never both
            ' match.
            If pointStyleName = "PTNO" Then
                oLabelStyle.TextComponents.Item(1).AnchorPoint.Value = AeccAnchorLocationType.aeccAnchorMiddleCenter
                oLabelStyle.TextComponents.Item(1).Attachment.Value = AeccTextAttachmentType.aeccAttachTextBottomLeft
                oLabelStyle.TextComponents.Item(1).XOffset.Value = myAdj
            End If

        End Try

    End Sub

End Class
