' Shows a dialog that lists the corridors of the active roadway document and the feature line code
' names on each corridor's main baselines. It then packs the points of the chosen feature lines
' into a ResultBuffer shaped as nested LISP lists. Load fills the corridor combo and the feature
' line list, and changing the combo refreshes the list through CorridorIsSelected. OK and Cancel
' only hide the form and set ExitCondition, so the caller can still read the controls afterwards
' through GetCorridorFeatureLinePoints. SetSelectMode switches the list between single and
' multiple selection.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Public Class frmSelectCorridorFeatureLine

    ''' <summary>
    ''' Set in Load and read by CorridorIsSelected and GetCorridorFeatureLinePoints, so both depend
    ''' on Load having run first.
    ''' </summary>
    Dim MyDoc As Autodesk.AECC.Interop.UiRoadway.AeccRoadwayDocument
    ''' <summary>
    ''' Holds "CANCEL" after Load and becomes "OK" only when the OK button is clicked, which lets
    ''' the caller tell the two exits apart after the form hides.
    ''' </summary>
    Public ExitCondition As String

    Private Sub frmSelectCorridorFeatureLine_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim rb As New ResultBuffer

        MyDoc = ceApp.RoadCOMApp.ActiveDocument

        Dim MyCorridor, SelectedCorridor As Autodesk.AECC.Interop.Roadway.AeccCorridor
        SelectedCorridor = Nothing
        Dim CurrentCorridor As String

        cboCorridor.Items.Clear()
        CurrentCorridor = ""
        ' The first corridor enumerated becomes the combo text. If the document has no corridors,
        ' CurrentCorridor stays empty and the list is left blank.
        For Each MyCorridor In MyDoc.Corridors
            cboCorridor.Items.Add(MyCorridor.Name)
            If CurrentCorridor = "" Then
                CurrentCorridor = MyCorridor.Name
                cboCorridor.Text = CurrentCorridor
            End If
        Next
        ' Fills the feature line list for the default corridor directly rather than relying on the
        ' combo's index event.
        If CurrentCorridor <> "" Then CorridorIsSelected(CurrentCorridor)
        ExitCondition = "CANCEL"
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Hide()
    End Sub

    Private Sub cboCorridor_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCorridor.SelectedIndexChanged
        CorridorIsSelected(cboCorridor.Text)
    End Sub
    ''' <summary>
    ''' Rebuilds lstFeatureline with one code name per feature line collection found on every
    ''' baseline of the named corridor. An empty or unmatched name leaves the list cleared.
    ''' </summary>
    Private Sub CorridorIsSelected(CorridorName As String)
        Dim MyCorridor, SelectedCorridor As Autodesk.AECC.Interop.Roadway.AeccCorridor
        SelectedCorridor = Nothing
        Dim MyCorridorBaseline As Autodesk.AECC.Interop.Roadway.AeccBaseline
        Dim i, k As Integer

        lstFeatureline.Items.Clear()
        If CorridorName = "" Then Exit Sub

        For Each MyCorridor In MyDoc.Corridors
            ' The match ignores case, and when several corridors match, the last one enumerated
            ' wins.
            If MyCorridor.Name.ToUpper = CorridorName.ToUpper Then SelectedCorridor = MyCorridor
        Next

        If Not SelectedCorridor Is Nothing Then

            With SelectedCorridor.Baselines
                For i = 0 To (.Count - 1)
                    MyCorridorBaseline = .Item(i)
                    With MyCorridorBaseline.MainBaselineFeatureLines
                        With .FeatureLinesCol
                            For k = 0 To .Count - 1
                                ' Only element 0 of each collection is read; the j loop runs
                                ' exactly once, so later feature lines in the same collection are
                                ' not listed.
                                With .Item(k)
                                    Dim j As Integer
                                    For j = 0 To 0
                                        Dim MyCorridorFeatureLine As Autodesk.AECC.Interop.Roadway.AeccFeatureLine
                                        MyCorridorFeatureLine = .Item(0)
                                        lstFeatureline.Items.Add(MyCorridorFeatureLine.CodeName)
                                    Next
                                End With
                            Next
                        End With
                    End With
                Next
            End With
        End If
    End Sub

    ''' <summary>
    ''' Builds ((corridor codename ((station x y z) ...)) ...) for the selected code names. For
    ''' example, one selected name with two points gives (("C1" "ETW" ((0.0 x y z) (10.0 x y z)))).
    ''' The buffer is empty when nothing is selected, the combo is blank, or no corridor matches.
    ''' </summary>
    Public Function GetCorridorFeatureLinePoints() As ResultBuffer
        Dim rb As ResultBuffer
        Dim MyCorridor, SelectedCorridor As Autodesk.AECC.Interop.Roadway.AeccCorridor
        SelectedCorridor = Nothing
        Dim MyCorridorBaseline As Autodesk.AECC.Interop.Roadway.AeccBaseline
        Dim i, k As Integer
        Dim DesiredCorridor As String
        Dim DesiredFeatureline As String

        rb = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        DesiredCorridor = cboCorridor.Text

        ' An empty buffer with no list markers tells the caller there was nothing to report.
        If lstFeatureline.SelectedItems.Count < 1 Then Return rb
        If DesiredCorridor = "" Then Return rb

        For Each MyCorridor In MyDoc.Corridors
            If MyCorridor.Name.ToUpper = DesiredCorridor.ToUpper Then SelectedCorridor = MyCorridor
        Next

        If Not SelectedCorridor Is Nothing Then
            ' Opens the outer list that wraps one entry per matching feature line.
            rb.Add(New TypedValue(LispDataType.ListBegin, -1))
            With SelectedCorridor.Baselines
                For i = 0 To (.Count - 1)
                    MyCorridorBaseline = .Item(i)
                    With MyCorridorBaseline.MainBaselineFeatureLines
                        With .FeatureLinesCol
                            ' Every baseline is checked against every selected name, so a code
                            ' name present on two baselines yields two entries.
                            For j As Integer = 0 To (lstFeatureline.SelectedItems.Count - 1)
                                DesiredFeatureline = lstFeatureline.SelectedItems(j).ToString()
                                For k = 0 To .Count - 1
                                    With .Item(k)
                                        Dim n, m As Integer
                                        For n = 0 To 0
                                            Dim MyCorridorFeatureLine As Autodesk.AECC.Interop.Roadway.AeccFeatureLine
                                            MyCorridorFeatureLine = .Item(0)
                                            ' This comparison is exact and case-sensitive, unlike
                                            ' the corridor name match.
                                            If MyCorridorFeatureLine.CodeName = DesiredFeatureline Then
                                                Dim MyCorridorFeatureLinePoints As Autodesk.AECC.Interop.Roadway.AeccFeatureLinePoints
                                                rb.Add(New TypedValue(LispDataType.ListBegin, -1)) '* For each corridor selected
                                                rb.Add(New TypedValue(LispDataType.Text, SelectedCorridor.Name))  '* Corridor Name
                                                rb.Add(New TypedValue(LispDataType.Text, MyCorridorFeatureLine.CodeName))  '* Feature line codename
                                                MyCorridorFeatureLinePoints = MyCorridorFeatureLine.FeatureLinePoints
                                                With MyCorridorFeatureLinePoints
                                                    rb.Add(New TypedValue(LispDataType.ListBegin, -1))  '* Begin point list
                                                    Dim MyCorridorFeaturelinePoint As Autodesk.AECC.Interop.Roadway.AeccFeatureLinePoint
                                                    Dim x() As Double
                                                    For m = 0 To (.Count - 1)
                                                        MyCorridorFeaturelinePoint = .Item(m)
                                                        ' XYZ is read as a three-element array, where
                                                        ' indexes 0, 1 and 2 are x, y and z.
                                                        x = MyCorridorFeaturelinePoint.XYZ
                                                        rb.Add(New TypedValue(LispDataType.ListBegin, -1)) '* New Point
                                                        rb.Add(New TypedValue(LispDataType.Double, MyCorridorFeaturelinePoint.Station))
                                                        rb.Add(New TypedValue(LispDataType.Double, x(0)))
                                                        rb.Add(New TypedValue(LispDataType.Double, x(1)))
                                                        rb.Add(New TypedValue(LispDataType.Double, x(2)))
                                                        rb.Add(New TypedValue(LispDataType.ListEnd, -1))  '* New Point
                                                    Next
                                                    ' These two ListEnd markers close the point list and
                                                    ' then the per-feature-line entry opened above,
                                                    ' keeping the nesting balanced.
                                                    rb.Add(New TypedValue(LispDataType.ListEnd, -1))  '* Point List
                                                    rb.Add(New TypedValue(LispDataType.ListEnd, -1))  '* Corridor
                                                End With
                                            End If
                                        Next
                                    End With
                                Next
                            Next
                        End With
                    End With
                Next
            End With
            rb.Add(New TypedValue(LispDataType.ListEnd, -1))  '* End List of Corridors
        End If
        Return rb
    End Function

    ''' <summary>
    ''' Hiding instead of closing keeps the combo and list selections readable by
    ''' GetCorridorFeatureLinePoints.
    ''' </summary>
    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ExitCondition = "OK"
        Me.Hide()
    End Sub

    ''' <summary>
    ''' "MULTI" in any case allows toggling several list items; any other value limits the list to
    ''' one selection.
    ''' </summary>
    Public Sub SetSelectMode(NewMode As String)
        If NewMode.ToUpper = "MULTI" Then
            lstFeatureline.SelectionMode = SelectionMode.MultiSimple
        Else
            lstFeatureline.SelectionMode = SelectionMode.One
        End If
    End Sub
End Class
