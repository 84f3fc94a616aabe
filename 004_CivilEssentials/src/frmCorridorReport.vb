' Lists the corridors of the active roadway document in a combo box and shows the feature line
' code names of the chosen corridor. On OK it builds a text report into txtProgress covering each
' baseline, its feature line collections, their feature lines and their point counts. The document
' is stored in MyDoc at load, and every later handler reads it from there. Each handler finds the
' corridor again by its name, and Option Compare Text makes that name match ignore case.
Option Compare Text
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiRoadway
Imports Autodesk.AECC.Interop.Roadway
Public Class frmCorridorReport
    Dim MyDoc As AeccRoadwayDocument

    Private Sub frmCorridorReport_Load(sender As Object, e As EventArgs) Handles Me.Load
        MyDoc = ceApp.RoadCOMApp.ActiveDocument
        Dim MyAeccCorr As AeccCorridor
        For Each MyAeccCorr In MyDoc.Corridors
            cboCorridor.Items.Add(MyAeccCorr.Name)
        Next
        ' With no corridors nothing is selected, and the feature line list stays empty.
        If cboCorridor.Items.Count > 0 Then
            ' Setting SelectedIndex from -1 to 0 normally raises SelectedIndexChanged, so
            ' CorridorSelected can run twice here; the second run just rebuilds the same list
            ' because it clears the list first.
            cboCorridor.SelectedIndex = 0
            Call CorridorSelected()
        End If
    End Sub

    Private Sub cboCorridor_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCorridor.SelectedIndexChanged
        Call CorridorSelected()
    End Sub

    Private Sub CorridorSelected()
        Dim myAeccCorridor As AeccCorridor
        Dim myCorridor As AeccCorridor = Nothing
        ' The loop does not stop at the first match, so if two corridor names are equal (ignoring
        ' case), the last one in the collection is used.
        For Each myAeccCorridor In MyDoc.Corridors
            If myAeccCorridor.Name = cboCorridor.Text Then myCorridor = myAeccCorridor
        Next
        ' The list is cleared before the null check, so a name with no match leaves an empty list
        ' rather than the previous corridor's codes.
        lstFeatureLine.Items.Clear()
        If myCorridor IsNot Nothing Then
            Dim AeccFeatureLn As AeccFeatureLineCodeInfo
            For Each AeccFeatureLn In myCorridor.FeatureLineCodeInfos
                lstFeatureLine.Items.Add(AeccFeatureLn.CodeName)
            Next
        End If
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        Dim myAeccCorridor As AeccCorridor
        Dim myCorridor As AeccCorridor = Nothing
        For Each myAeccCorridor In MyDoc.Corridors
            If myAeccCorridor.Name = cboCorridor.Text Then myCorridor = myAeccCorridor
        Next
        ' Each baseline adds two line breaks before its heading, so the report text begins with
        ' blank lines.
        Dim strInfo As String = ""
        If myCorridor IsNot Nothing Then
            Dim curAeccBaselines As AeccBaselines = myCorridor.Baselines
            Dim i As Integer
            ' Baselines are numbered from 0, so the first shows as "Baseline #0"; a corridor with
            ' no baselines yields an empty report.
            For i = 0 To curAeccBaselines.Count - 1
                Dim curAeccBaseLine As AeccBaseline = curAeccBaselines.Item(i)
                strInfo = strInfo & vbNewLine & vbNewLine & "Baseline #" & i.ToString() & "  Station " & curAeccBaseLine.StartStation.ToString() & " to " & curAeccBaseLine.EndStation.ToString()
                Dim curFeatureLines As AeccFeatureLinesCol = curAeccBaseLine.MainBaselineFeatureLines.FeatureLinesCol
                strInfo = strInfo & vbNewLine & "    Obtained MainBaseLineFeatureLines"
                strInfo = strInfo & vbNewLine & "    Obtained FeatureLinesCollections"
                strInfo = strInfo & vbNewLine & "    There are " & curFeatureLines.Count.ToString() & "collection(s) of feature lines"
                Dim i2 As Integer
                For i2 = 0 To curFeatureLines.Count - 1
                    Dim curFeatureLine As AeccFeatureLines = curFeatureLines.Item(i2)
                    strInfo = strInfo & vbNewLine & "      FeatureLine Collection #" & i2.ToString() & " , Codename:" & curFeatureLine.FeatureLineCodeInfo.CodeName
                    strInfo = strInfo & vbNewLine & "      Has " & curFeatureLine.Count.ToString() & " feature lines in this collection"
                    Dim i3 As Integer
                    For i3 = 0 To curFeatureLine.Count - 1
                        Dim oneAeccFeatureLine As AeccFeatureLine = curFeatureLine.Item(i3)
                        strInfo = strInfo & vbNewLine & "        Got FeatureLine #" & i3.ToString() & " , Codename: " & oneAeccFeatureLine.CodeName
                        Dim curFeatureLinePoints As AeccFeatureLinePoints = oneAeccFeatureLine.FeatureLinePoints
                        strInfo = strInfo & vbNewLine & "        Got Points Collection of the Feature line - " & curFeatureLinePoints.Count.ToString() & " points on the feature line"
                        Dim i4 As Integer
                        For i4 = 0 To curFeatureLinePoints.Count - 1
                            Dim oneFeatureLinePOint As AeccFeaturePoint = curFeatureLinePoints.Item(i4)
                            Dim vertexArr As Double() = oneFeatureLinePOint.XYZ
                        Next
                    Next
                Next
            Next
            ' This is set only when a corridor matched; otherwise the text box keeps whatever
            ' report it showed before.
            txtProgress.Text = strInfo
        End If

    End Sub

    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click

    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' The form is hidden rather than closed, so the instance, its MyDoc and its lists survive
        ' if it is shown again.
        Me.Hide()
    End Sub

End Class
