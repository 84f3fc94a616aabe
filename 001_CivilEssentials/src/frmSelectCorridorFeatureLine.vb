' Lists the corridors of the active Civil 3D roadway document, fills a list with feature line code
' names from the chosen corridor, and returns the points of the selected code names as a nested
' Lisp result buffer. Load fills the corridor combo and lists the first corridor's lines; changing
' the combo refills the list through CorridorIsSelected. The caller sets the selection mode, shows
' the form, then reads ExitCondition and calls GetCorridorFeatureLinePoints, which finds the
' corridor again from the combo text. Both buttons hide the form rather than close it, so its
' controls can still be read afterwards.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports System.Windows
Imports System.Windows.Forms
Imports Autodesk.AECC.Interop.Roadway
Imports Autodesk.AECC.Interop.UiRoadway
Public Class frmSelectCorridorFeatureLine

    Private MyDoc As AeccRoadwayDocument
    ''' <summary>
    ''' Holds "OK" only after the OK button; Load sets it to "CANCEL", so Cancel or closing the
    ''' window leaves that value.
    ''' </summary>
    Public ExitCondition As String

    Private Sub frmSelectCorridorFeatureLine_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim TV As New ResultBuffer
        Dim Corridor As AeccCorridor
        Dim CorridorToSelect As String
        MyDoc = ceApp.RoadCOMApp.ActiveDocument

        cboCorridor.Items.Clear()
        CorridorToSelect = ""
        For Each Corridor In MyDoc.Corridors
            cboCorridor.Items.Add(Corridor.Name)
            ' Only the first corridor enumerated becomes the combo text, so the dialog opens
            ' already showing that corridor's feature lines.
            If CorridorToSelect = "" Then
                CorridorToSelect = Corridor.Name
                cboCorridor.Text = CorridorToSelect
            End If
        Next

        If CorridorToSelect <> "" Then
            CorridorIsSelected(CorridorToSelect)
        End If
        ' Set after the lists are filled, so the default outcome is a cancel until OK is pressed.
        ExitCondition = "CANCEL"
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Hide()
    End Sub

    Private Sub cboCorridor_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCorridor.SelectedIndexChanged

        CorridorIsSelected(cboCorridor.Text)

    End Sub

    ''' <summary>
    ''' Clears the list first, so an empty or unknown name leaves it empty. Names are compared
    ''' case-insensitively and the loop does not stop at a match, so the last matching corridor
    ''' wins.
    ''' </summary>
    Private Sub CorridorIsSelected(CorridorName As String)
        Dim Corridor As AeccCorridor
        Dim CorridorSelected As AeccCorridor

        lstFeatureline.Items.Clear()
        CorridorSelected = Nothing

        If CorridorName = "" Then Exit Sub
        For Each Corridor In MyDoc.Corridors
            If Corridor.Name.ToUpper = CorridorName.ToUpper Then
                CorridorSelected = Corridor
            End If
        Next

        If CorridorSelected Is Nothing Then Exit Sub

        Dim Baselines = CorridorSelected.Baselines
        Dim FeaturelinesCol As AeccFeatureLinesCol
        ' Adds one entry per feature line group per baseline, so a code name found in two
        ' baselines appears twice in the list.
        For iBaseline As Int32 = 0 To Baselines.Count - 1
            FeaturelinesCol = Baselines.Item(iBaseline).MainBaselineFeatureLines.FeatureLinesCol
            Dim FeaturelinesC As AeccFeatureLines
            For iFeaturelinesC As Int32 = 0 To FeaturelinesCol.Count - 1
                FeaturelinesC = FeaturelinesCol.Item(iFeaturelinesC)
                ' The inner loop runs exactly once and reads only item 0 of each group.
                For iFeaturelines As Int32 = 0 To 0
                    Dim Featureline As AeccFeatureLine
                    Featureline = FeaturelinesC.Item(0)
                    lstFeatureline.Items.Add(Featureline.CodeName)
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns an empty buffer when nothing is selected, the combo is empty or no corridor matches.
    ''' Otherwise it builds ((corridor code ((station x y z) ...)) ...); for example, one code with
    ''' two points gives (("C1" "ETW" ((0.0 x y z) (10.0 x y z)))).
    ''' </summary>
    Public Function GetCorridorFeatureLinePoints() As ResultBuffer
        Dim TV As New ResultBuffer
        Dim Corridor As AeccCorridor
        Dim selectedCorridor As AeccCorridor
        Dim CorridorName As String
        Dim CurrentFeatureLineCodeName As String

        selectedCorridor = Nothing
        CorridorName = cboCorridor.Text
        If lstFeatureline.SelectedItems.Count < 1 Then Return TV
        If CorridorName = "" Then Return TV

        For Each Corridor In MyDoc.Corridors
            If Corridor.Name.ToUpper = CorridorName.ToUpper Then
                selectedCorridor = Corridor
            End If
        Next

        If selectedCorridor Is Nothing Then Return TV


        TV.Add(New TypedValue(LispDataType.ListBegin, -1))

        Dim Baselines = selectedCorridor.Baselines
        Dim FeaturelinesCol As AeccFeatureLinesCol
        For iBaseline As Int32 = 0 To Baselines.Count - 1
            FeaturelinesCol = Baselines.Item(iBaseline).MainBaselineFeatureLines.FeatureLinesCol
            Dim FeaturelinesC As AeccFeatureLines
            ' Baselines form the outer loop and selected codes the inner one, so entries are
            ' grouped by baseline. A code selected twice, such as a duplicated list entry, adds
            ' its matches twice.
            For iFeaturelines As Int32 = 0 To lstFeatureline.SelectedItems.Count - 1
                CurrentFeatureLineCodeName = lstFeatureline.SelectedItems(iFeaturelines).ToString

                For iFeaturelinesC As Int32 = 0 To FeaturelinesCol.Count - 1
                    FeaturelinesC = FeaturelinesCol.Item(iFeaturelinesC)
                    For iFeatureline As Int32 = 0 To 0
                        Dim Featureline As AeccFeatureLine
                        Featureline = FeaturelinesC.Item(0)
                        ' Matching here is case-sensitive, unlike the corridor lookup; the list
                        ' text comes from the same CodeName values, so they agree.
                        If Featureline.CodeName = CurrentFeatureLineCodeName Then
                            TV.Add(New TypedValue(LispDataType.ListBegin, -1))
                            TV.Add(New TypedValue(LispDataType.Text, selectedCorridor.Name))
                            TV.Add(New TypedValue(LispDataType.Text, Featureline.CodeName))
                            Dim FeaturelinePoints As AeccFeatureLinePoints
                            FeaturelinePoints = Featureline.FeatureLinePoints
                            TV.Add(New TypedValue(LispDataType.ListBegin, -1))
                            Dim FeaturelinePoint As AeccFeatureLinePoint
                            For iPoint As Int32 = 0 To FeaturelinePoints.Count - 1
                                FeaturelinePoint = FeaturelinePoints.Item(iPoint)
                                Dim Xyz() As Double = FeaturelinePoint.XYZ
                                TV.Add(New TypedValue(LispDataType.ListBegin, -1))
                                ' Each point list holds the station first, then X, Y and Z from
                                ' the XYZ array.
                                TV.Add(New TypedValue(LispDataType.Double, FeaturelinePoint.Station))
                                TV.Add(New TypedValue(LispDataType.Double, Xyz(0)))
                                TV.Add(New TypedValue(LispDataType.Double, Xyz(1)))
                                TV.Add(New TypedValue(LispDataType.Double, Xyz(2)))
                                TV.Add(New TypedValue(LispDataType.ListEnd, -1))
                            Next
                            TV.Add(New TypedValue(LispDataType.ListEnd, -1))
                            TV.Add(New TypedValue(LispDataType.ListEnd, -1))
                        End If
                    Next
                Next
            Next
        Next

        ' Closes the outer list opened before the loops; the buffer's begin and end markers stay
        ' balanced.
        TV.Add(New TypedValue(LispDataType.ListEnd, -1))

        Return TV

    End Function


    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ExitCondition = "OK"
        Me.Hide()

    End Sub

    Public Sub SetSelectMode(NewMode As String)
        ' "MULTI" in any case gives MultiSimple, where each click toggles an item; any other text
        ' allows one item. Passing Nothing throws on ToUpper.
        If NewMode.ToUpper = "MULTI" Then
            lstFeatureline.SelectionMode = SelectionMode.MultiSimple
        Else
            lstFeatureline.SelectionMode = SelectionMode.One
        End If
    End Sub
End Class
