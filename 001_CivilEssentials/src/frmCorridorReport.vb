' Lists the corridors of the active roadway document in a combo box and shows the feature line
' code names of the chosen corridor. On OK it writes a text report of that corridor's baselines
' and main feature lines into txtProgress. The document is read once at load into MyDoc. Every
' later handler walks MyDoc's corridors to find the one whose name matches cboCorridor.Text, so
' Load must run first.
Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Roadway
Imports Autodesk.AECC.Interop.UiRoadway

Public Class frmCorridorReport

    ''' <summary>
    ''' Set once in the Load handler and stays Nothing until then.
    ''' </summary>
    Private MyDoc As AeccRoadwayDocument

    Private Sub frmCorridorReport_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        MyDoc = ceApp.RoadCOMApp.ActiveDocument


        For Each MyCorridor As AeccCorridor In MyDoc.Corridors
            cboCorridor.Items.Add(MyCorridor.Name)
        Next

        ' Setting SelectedIndex on an empty combo would throw, so a document with no corridors
        ' leaves both lists empty.
        If cboCorridor.Items.Count > 0 Then
            cboCorridor.SelectedIndex = 0
            ' Setting SelectedIndex also fills the code list through the cboCorridor selection
            ' handler; this direct call fills it as well.
            CorridorSelected()
        End If

    End Sub


    Private Sub cboCorridor_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCorridor.SelectedIndexChanged
        CorridorSelected()
    End Sub

    Private Sub CorridorSelected()

        'Get the selected corridor.
        Dim mycorridor As AeccCorridor = Nothing
        ' Matches by exact name against the combo text. If two corridors share a name the last one
        ' wins, and no match leaves mycorridor Nothing, so the list is only cleared.
        For Each c As AeccCorridor In MyDoc.Corridors
            If c.Name = cboCorridor.Text Then mycorridor = c
        Next

        'Populates the Feature Line/Point Code Listbox with Feature Line Code(s) found in the selected corridor. 
        lstFeatureLine.Items.Clear()

        If mycorridor IsNot Nothing Then
            For Each fl As AeccFeatureLineCodeInfo In mycorridor.FeatureLineCodeInfos
                lstFeatureLine.Items.Add(fl.CodeName)
            Next
        End If

    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click

        Dim myCorridor As AeccCorridor = Nothing
        For Each c As AeccCorridor In MyDoc.Corridors
            If c.Name = cboCorridor.Text Then myCorridor = c
        Next

        Dim Report As String = ""

        If myCorridor IsNot Nothing Then

            ' Indices are zero-based, so a first baseline running from station 0 to 500 reports as
            ' "Baseline #0  Station 0 to 500". Two leading line breaks leave a blank line before
            ' each baseline block.
            For bl As Integer = 0 To myCorridor.Baselines.Count - 1
                Dim myBaseline As AeccBaseline = myCorridor.Baselines.Item(bl)

                Report &= vbNewLine & vbNewLine & "Baseline #" & bl.ToString & "  Station " & myBaseline.StartStation.ToString & " to " & myBaseline.EndStation.ToString

                Dim mainBaselineFeatureLines As AeccBaselineFeatureLines = myBaseline.MainBaselineFeatureLines
                Report &= vbNewLine & "    Obtained MainBaseLineFeatureLines"

                Dim featureLineCols As AeccFeatureLinesCol = mainBaselineFeatureLines.FeatureLinesCol
                Report &= vbNewLine & "    Obtained FeatureLinesCollections"
                Report &= vbNewLine & "    There are " & featureLineCols.Count.ToString & "collection(s) of feature lines"

                ' Each nested level appends its own lines and indents two spaces deeper:
                ' collection per code, then feature line, then its point count.
                For i As Integer = 0 To featureLineCols.Count - 1
                    Dim featureLineCol As AeccFeatureLines = featureLineCols.Item(i)
                    Report &= vbNewLine & "      FeatureLine Collection #" & i.ToString & " , Codename:" & featureLineCol.FeatureLineCodeInfo.CodeName
                    Report &= vbNewLine & "      Has " & featureLineCol.Count.ToString & " feature lines in this collection"

                    For j As Integer = 0 To featureLineCol.Count - 1
                        Dim myFeatureLine As AeccFeatureLine = featureLineCol.Item(j)
                        Report &= vbNewLine & "        Got FeatureLine #" & j.ToString & " , Codename: " & myFeatureLine.CodeName
                        Dim myPoints As AeccFeatureLinePoints = myFeatureLine.FeatureLinePoints
                        Report &= vbNewLine & "        Got Points Collection of the Feature line - " & myPoints.Count.ToString & " points on the feature line"

                        For pts As Integer = 0 To myPoints.Count - 1
                            Dim myXYZ As Double() = myPoints.Item(pts).XYZ
                        Next

                    Next

                Next
            Next

            ' The whole report replaces the box text, and only when a corridor matched; otherwise
            ' txtProgress keeps its earlier text.
            txtProgress.Text = Report

        End If

    End Sub

    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click

    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' Hiding keeps this instance and MyDoc alive, and Load fires only before the first
        ' display, so the corridor list is not refreshed when the form is shown again.
        Me.Hide()
    End Sub

End Class
