' Lets the user pick a corridor of the active roadway document and writes a text report on its
' feature lines. MyDoc is set in the Load handler, and every other handler reads corridors through
' it, so it must load first. Picking a corridor, on load or from the combo box, fills the list
' with that corridor's feature line code names. OK walks the chosen corridor's baselines, then
' each baseline's feature line collections, their feature lines and their points, and builds the
' report as it goes.
Imports Autodesk
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors

Public Class frmCorridorReport

    ''' <summary>
    ''' Shared by all handlers and set only in the Load handler.
    ''' </summary>
    Private MyDoc As AECC.Interop.UiRoadway.AeccRoadwayDocument

    Private Sub frmCorridorReport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        MyDoc = ceApp.RoadCOMApp.ActiveDocument

        For Each crd As AECC.Interop.Roadway.AeccCorridor In MyDoc.Corridors
            cboCorridor.Items.Add(crd.Name)
        Next
        ' Setting SelectedIndex from -1 to 0 raises SelectedIndexChanged, so CorridorSelected runs
        ' here twice. With no corridors, nothing is selected and the feature line list stays
        ' empty.
        If cboCorridor.Items.Count > 0 Then
            cboCorridor.SelectedIndex = 0
            CorridorSelected()
        End If
    End Sub

    Private Sub cboCorridor_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCorridor.SelectedIndexChanged
        CorridorSelected()
    End Sub

    Private Sub CorridorSelected()

        Dim crd As AECC.Interop.Roadway.AeccCorridor
        Dim cr As AECC.Interop.Roadway.AeccCorridor = Nothing

        ' The loop never exits early, so if two corridors share a name the last one wins. If no
        ' name matches, cr stays Nothing.
        For Each crd In MyDoc.Corridors
            If crd.Name = cboCorridor.Text Then
                cr = crd
            End If
        Next

        ' Clearing first stops the repeated load-time calls from listing every code name twice.
        lstFeatureLine.Items.Clear()
        If cr IsNot Nothing Then
            Dim fcli As AECC.Interop.Roadway.AeccFeatureLineCodeInfo
            For Each fcli In cr.FeatureLineCodeInfos
                lstFeatureLine.Items.Add(fcli.CodeName)
            Next
        End If
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click

        Dim crd As AECC.Interop.Roadway.AeccCorridor
        Dim cr As AECC.Interop.Roadway.AeccCorridor = Nothing

        ' This is the same name lookup as CorridorSelected. If no corridor matches, nothing is
        ' written and txtProgress keeps its earlier text.
        For Each crd In MyDoc.Corridors
            If crd.Name = cboCorridor.Text Then
                cr = crd
            End If
        Next

        ' Each report line starts with a line break. For example, baseline 0 running from station
        ' 0 to 1000 adds two line breaks and then "Baseline #0  Station 0 to 1000".
        Dim str As String = ""

        If cr IsNot Nothing Then
            Dim iBl As Integer

            Dim Baselines As AECC.Interop.Roadway.AeccBaselines = cr.Baselines
            ' The collections are walked by zero-based index, so a count of 0 skips the loop body.
            For iBl = 0 To Baselines.Count - 1
                Dim bl As AECC.Interop.Roadway.AeccBaseline = Baselines.Item(iBl)

                str &= vbNewLine & vbNewLine & "Baseline #" & iBl.ToString & "  Station " & bl.StartStation.ToString & " to " & bl.EndStation.ToString
                Dim MainBaselineFeatureLines As AECC.Interop.Roadway.AeccBaselineFeatureLines = bl.MainBaselineFeatureLines
                str &= vbNewLine & "    Obtained MainBaseLineFeatureLines"
                Dim FeatureLinesCol As AECC.Interop.Roadway.AeccFeatureLinesCol = MainBaselineFeatureLines.FeatureLinesCol
                str &= vbNewLine & "    Obtained FeatureLinesCollections"
                str &= vbNewLine & "    There are " & FeatureLinesCol.Count.ToString & "collection(s) of feature lines"
                Dim iFLC As Integer
                For iFLC = 0 To FeatureLinesCol.Count - 1
                    Dim FeatureLines As AECC.Interop.Roadway.AeccFeatureLines = FeatureLinesCol.Item(iFLC)
                    str &= vbNewLine & "      FeatureLine Collection #" & iFLC.ToString & " , Codename:" & FeatureLines.FeatureLineCodeInfo.CodeName
                    str &= vbNewLine & "      Has " & FeatureLines.Count.ToString & " feature lines in this collection"
                    Dim iFL As Integer
                    For iFL = 0 To FeatureLines.Count - 1
                        Dim FeatureLine As AECC.Interop.Roadway.AeccFeatureLine = FeatureLines.Item(iFL)
                        str &= vbNewLine & "        Got FeatureLine #" & iFL.ToString & " , Codename: " & FeatureLine.CodeName
                        Dim FeatureLinePoints As AECC.Interop.Roadway.AeccFeatureLinePoints = FeatureLine.FeatureLinePoints
                        str &= vbNewLine & "        Got Points Collection of the Feature line - " & FeatureLinePoints.Count.ToString & " points on the feature line"
                        Dim iFLP As Integer
                        For iFLP = 0 To FeatureLinePoints.Count - 1
                            Dim FeatureLinePoint As AECC.Interop.Roadway.AeccFeatureLinePoint = FeatureLinePoints.Item(iFLP)
                            Dim pt As Double() = FeatureLinePoint.XYZ
                        Next
                    Next
                Next
            Next
            ' The text box is set only once, after the whole walk finishes, so an exception
            ' partway through leaves it unchanged.
            txtProgress.Text = str
        End If


    End Sub

    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click

    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' Hide keeps the form instance and the corridor it loaded, so it can be shown again.
        Me.Hide()
    End Sub
End Class
