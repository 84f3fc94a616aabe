' Lets the user pick one of the active drawing's corridors and one or more of its feature lines,
' and returns those lines' points as a nested Lisp list. Load fills the corridor combo box,
' selects the first corridor and fills the feature-line list; changing the combo refills that
' list. Callers set the list's selection mode with SetSelectMode, show the form, read
' ExitCondition, then call GetCorridorFeatureLinePoints. The form only hides, so its controls
' still hold the user's choices when the points are read. Option Compare Text makes every "="
' string comparison in the file case-insensitive.
Option Compare Text
Imports Autodesk.AuTocad.Interop.Common
Imports Autodesk.Civil.Interop.Common
Imports Autodesk.Civil.Interop.Roadway
Imports Autodesk.Civil.Interop.UiRoadway
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Public Class frmSelectCorridorFeatureLine
    ''' <summary>
    ''' Set in Load and read by CorridorIsSelected and GetCorridorFeatureLinePoints, so both need
    ''' Load to have run first.
    ''' </summary>
    Dim MyDoc As Autodesk.AECC.Interop.UiRoadway.AeccRoadwayDocument

    ''' <summary>
    ''' Holds "CANCEL" after Load and becomes "OK" only through cmdOk; the Cancel button leaves it
    ''' unchanged.
    ''' </summary>
    Public ExitCondition As String
    Private Sub frmSelectCorridorFeatureLine_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim MyList As New ResultBuffer
        MyDoc = ceApp.RoadCOMApp.ActiveDocument
        'Fill the list of corridors
        'First, clear the combobox
        Me.cboCorridor.Items.Clear()
        Dim MyCorridor As Autodesk.AECC.Interop.Roadway.AeccCorridor
        Dim FirstCorridor As String = ""
        For Each MyCorridor In MyDoc.Corridors

            Me.cboCorridor.Items.Add(MyCorridor.Name)
            ' Only the first corridor found becomes the combo's initial text and is passed on to
            ' fill the feature-line list.
            If FirstCorridor = "" Then
                FirstCorridor = MyCorridor.Name
                Me.cboCorridor.Text = FirstCorridor
            End If
        Next

        ' When the drawing has no corridors, the feature-line list is not filled here.
        If FirstCorridor <> "" Then
            Call CorridorIsSelected(FirstCorridor)
        End If
        ExitCondition = "CANCEL"


    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Hiding keeps the form and its selections alive, so a caller sees ExitCondition still at
        ' "CANCEL".
        Me.Hide()

    End Sub

    Private Sub cboCorridor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCorridor.SelectedIndexChanged
        ' Looks the corridor up by its displayed text rather than by the selected index.
        Call CorridorIsSelected(Me.cboCorridor.Text)
    End Sub
    Private Sub CorridorIsSelected(ByVal CorridorName As String)
        'This subroutine is only called when the selected corridor name changes
        Dim MySelectedCorridor As Autodesk.AECC.Interop.Roadway.AeccCorridor
        Dim MyCorridor As Autodesk.AECC.Interop.Roadway.AeccCorridor
        MySelectedCorridor = Nothing
        Dim MyBaselineCounter As Integer
        Dim MyFeatureLineColCounter As Integer
        Dim MyFeaturelinecounter As Integer
        Dim MyBaseline As Autodesk.AECC.Interop.Roadway.AeccBaseline
        Dim MyFeatureLineCol As Autodesk.AECC.Interop.Roadway.AeccFeatureLines
        Dim MyFeatureLine As Autodesk.AECC.Interop.Roadway.AeccFeatureLine
        'clear the list
        Me.lstFeatureline.Items.Clear()
        'Fill the list
        If CorridorName = "" Then

        Else
            ' The loop never stops early, so if two corridors match the name, the last one wins.
            For Each MyCorridor In MyDoc.Corridors
                If MyCorridor.Name.ToUpper = CorridorName.ToUpper Then
                    MySelectedCorridor = MyCorridor
                End If
            Next
            ' When no corridor matches, the list stays empty because it was cleared above.
            If MySelectedCorridor Is Nothing Then
                'oops, that corridor is gone
            Else
                For MyBaselineCounter = 0 To MySelectedCorridor.Baselines.Count - 1 'generally, this will always be zero.
                    MyBaseline = MySelectedCorridor.Baselines.Item(MyBaselineCounter)
                    ' Each feature-line collection adds one entry, its first line's code name. A
                    ' code name found in two collections or two baselines is listed more than
                    ' once.
                    For MyFeatureLineColCounter = 0 To MyBaseline.MainBaselineFeatureLines.FeatureLinesCol.Count - 1
                        MyFeatureLineCol = MyBaseline.MainBaselineFeatureLines.FeatureLinesCol.Item(MyFeatureLineColCounter)
                        For MyFeaturelinecounter = 0 To 0  'there is only one needed
                            MyFeatureLine = MyFeatureLineCol.Item(0)
                            Me.lstFeatureline.Items.Add(MyFeatureLine.CodeName)
                        Next MyFeaturelinecounter

                    Next MyFeatureLineColCounter

                Next


            End If

        End If


    End Sub
    Public Function GetCorridorFeatureLinePoints() As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim MySelectedCorridor As Autodesk.AECC.Interop.Roadway.AeccCorridor
        Dim MyCorridor As Autodesk.AECC.Interop.Roadway.AeccCorridor
        MySelectedCorridor = Nothing
        Dim MyCorridorFeatureLine As String
        Dim MyEndResult As New ResultBuffer
        Dim MyBaselineCounter As Integer
        Dim MyFeatureLineColCounter As Integer
        Dim MyFeaturelinecounter As Integer
        Dim MyBaseline As Autodesk.AECC.Interop.Roadway.AeccBaseline
        Dim MyFeatureLineCol As Autodesk.AECC.Interop.Roadway.AeccFeatureLines
        Dim MyFeatureLine As Autodesk.AECC.Interop.Roadway.AeccFeatureLine
        MyCorridorFeatureLine = Me.cboCorridor.Text
        ' With nothing selected or an empty corridor name, the buffer comes back with no list
        ' markers at all.
        If Me.lstFeatureline.SelectedItems.Count < 1 Then
            Return MyEndResult
        ElseIf MyCorridorFeatureLine = "" Then

            Return MyEndResult
        Else
            For Each MyCorridor In MyDoc.Corridors
                If MyCorridor.Name.ToUpper = MyCorridorFeatureLine.ToUpper Then
                    MySelectedCorridor = MyCorridor
                End If
            Next
            ' A corridor that can no longer be found also gives an empty buffer with no list
            ' markers.
            If MySelectedCorridor Is Nothing Then
                'oops, that corridor is gone
            Else
                ' Opens the outer list. One selected line with two points gives ( ("Corr" "Code"
                ' ((sta x y z) (sta x y z))) ).
                MyEndResult.Add(New TypedValue(LispDataType.ListBegin, -1))
                Dim MyOneSelectedLine As Integer
                For MyBaselineCounter = 0 To MySelectedCorridor.Baselines.Count - 1 'generally, this will always be zero.
                    MyBaseline = MySelectedCorridor.Baselines.Item(MyBaselineCounter)
                    ' Baselines are walked first, then the selected names in selection order, then
                    ' the collections. Every matching collection adds its own entry, so duplicate
                    ' code names give duplicate entries.
                    For MyOneSelectedLine = 0 To Me.lstFeatureline.SelectedItems.Count - 1
                        MyCorridorFeatureLine = Me.lstFeatureline.SelectedItems(MyOneSelectedLine).ToString
                        For MyFeatureLineColCounter = 0 To MyBaseline.MainBaselineFeatureLines.FeatureLinesCol.Count - 1
                            MyFeatureLineCol = MyBaseline.MainBaselineFeatureLines.FeatureLinesCol.Item(MyFeatureLineColCounter)
                            For MyFeaturelinecounter = 0 To 0  'there is only one needed
                                MyFeatureLine = MyFeatureLineCol.Item(0)
                                ' Only the first line of each collection is compared, and Option
                                ' Compare Text makes this match case-insensitive.
                                If MyFeatureLine.CodeName = MyCorridorFeatureLine Then
                                    MyEndResult.Add(New TypedValue(LispDataType.ListBegin, -1))
                                    MyEndResult.Add(New TypedValue(LispDataType.Text, MySelectedCorridor.Name))
                                    'Add the corridor name to the front of the line
                                    'the rest of the string will be added later once we create the alignment.
                                    MyEndResult.Add(New TypedValue(LispDataType.Text, MyFeatureLine.CodeName))
                                    'Get the featurline points, put these into the result buffer
                                    Dim MyFeaturelinePoints As Autodesk.AECC.Interop.Roadway.AeccFeatureLinePoints
                                    Dim MyPointCounter As Integer
                                    Dim MyFeaturelinepoint As Autodesk.AECC.Interop.Roadway.AeccFeatureLinePoint
                                    MyFeaturelinePoints = MyFeatureLine.FeatureLinePoints
                                    ' Opens the list of points that follows the corridor name and
                                    ' code name.
                                    MyEndResult.Add(New TypedValue(LispDataType.ListBegin, -1))

                                    For MyPointCounter = 0 To MyFeaturelinePoints.Count - 1
                                        MyFeaturelinepoint = MyFeaturelinePoints.Item(MyPointCounter)
                                        Dim MyTempArray() As Double
                                        ' The XYZ array is read as x, y, z at indices 0 to 2.
                                        MyTempArray = MyFeaturelinepoint.XYZ

                                        MyEndResult.Add(New TypedValue(LispDataType.ListBegin, -1))
                                        ' Each point is written as (station x y z), with the
                                        ' station first.
                                        MyEndResult.Add(New TypedValue(LispDataType.Double, MyFeaturelinepoint.Station)) 'this will be in autocad units
                                        MyEndResult.Add(New TypedValue(LispDataType.Double, MyTempArray(0)))
                                        MyEndResult.Add(New TypedValue(LispDataType.Double, MyTempArray(1)))
                                        MyEndResult.Add(New TypedValue(LispDataType.Double, MyTempArray(2)))
                                        MyEndResult.Add(New TypedValue(LispDataType.ListEnd, -1))
                                    Next
                                    ' The first ListEnd closes the points list and the second
                                    ' closes this feature line's entry.
                                    MyEndResult.Add(New TypedValue(LispDataType.ListEnd, -1))
                                    MyEndResult.Add(New TypedValue(LispDataType.ListEnd, -1))
                                End If
                            Next MyFeaturelinecounter

                        Next MyFeatureLineColCounter

                    Next MyOneSelectedLine

                Next
                ' Closes the outer list. If nothing matched, the result is an empty Lisp list, a
                ' ListBegin followed straight by a ListEnd.
                MyEndResult.Add(New TypedValue(LispDataType.ListEnd, -1))

            End If

        End If
        Return MyEndResult

    End Function

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ' The only place ExitCondition becomes "OK".
        ExitCondition = "OK"
        Me.Hide()
    End Sub
    Public Sub SetSelectMode(ByVal NewMode As String)
        'If we are in programmatic mode, we want multiselect available so that we can select multiple 
        'corridor lines from one corridor... This is used in creating feature line alignments from multiple points.
        'If we just wand one line, we want single mode.
        'Normally, this is one but we want to be able to handle more than one line
        If NewMode.ToUpper = "MULTI" Then
            ' MultiSimple lets each click toggle an item without modifier keys. Any mode other
            ' than "MULTI", in any letter case, gives single selection.
            Me.lstFeatureline.SelectionMode = SelectionMode.MultiSimple
        Else
            Me.lstFeatureline.SelectionMode = SelectionMode.One
        End If
    End Sub
End Class
