Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.Base
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Class cePoint
    Implements IComparable

    ''' <summary>
    ''' Wraps a Civil 3D COM point. Name is captured when the object is built, while station,
    ''' offset, elevation and description stay at their defaults until loc_sta_os runs.
    ''' </summary>
    Private _Name As String
    Private _COMPoint As Autodesk.AECC.Interop.Land.AeccPoint
    Private _station As Double
    Private _offset As Double
    Private _elevation As Double
    Private _description As String
    Private _pt As Autodesk.AutoCAD.Geometry.Point3d

    Public ReadOnly Property Name() As String
        Get
            Return (_Name)
        End Get
    End Property
    Public ReadOnly Property COMPoint() As Autodesk.AECC.Interop.Land.AeccPoint
        Get
            Return (_COMPoint)
        End Get
    End Property
    Public ReadOnly Property station As Double
        Get
            Return _station
        End Get

    End Property
    Public ReadOnly Property offset As Double
        Get
            Return _offset
        End Get
    End Property
    Public ReadOnly Property elevation As Double
        Get
            Return _elevation
        End Get
    End Property
    Public ReadOnly Property description As String
        Get
            Return _description
        End Get
    End Property


    ''' <summary>
    ''' The point name is read once here, so a later rename of the COM point is not reflected in
    ''' Name.
    ''' </summary>
    Public Sub New(ByVal myPoint As Autodesk.AECC.Interop.Land.AeccPoint)
        _COMPoint = myPoint
        _Name = _COMPoint.Name
    End Sub
    ''' <summary>
    ''' Looks the point up by number in the active document's point collection.
    ''' </summary>
    Public Sub New(ByVal myPointNo As Integer)
        Try
            Dim doc = CType(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AECC.Interop.UiLand.AeccDocument)
            Dim LandPoints As Autodesk.AECC.Interop.Land.AeccPoints = doc.Points()
            ' get com point 
            _COMPoint = LandPoints.Find(myPointNo)
            _Name = _COMPoint.Name
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Only Autodesk.AutoCAD.Runtime.Exception is caught and logged here; other
            ' exception types propagate without the log entry.
            DebugProc.ddebug(1, "cePoint")
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Fills station and offset from the alignment, which writes into _station and _offset
    ''' through its by-reference arguments. Sorting by station gives meaningful results only
    ''' after this has run for every point in the list.
    ''' </summary>
    Public Sub loc_sta_os(ByVal myAlignment As Autodesk.AECC.Interop.Land.AeccAlignment)
        ' return COM point's station and offset related to an alignment
        myAlignment.StationOffset(_COMPoint.Easting, _COMPoint.Northing, _station, _offset)
        _pt = New Autodesk.AutoCAD.Geometry.Point3d(_COMPoint.Easting, _COMPoint.Northing, _COMPoint.Elevation)
        ' Elevation and description are copies taken at this call, not live values.
        _elevation = _COMPoint.Elevation
        _description = _COMPoint.FullDescription
    End Sub


    ''' <summary>
    ''' Shared, so one setting applies to every cePoint sort in the session. The enum default is
    ''' StationASC.
    ''' </summary>
    Public Shared Property SortOrder As SortOrderType

    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        ' objcet is cepoint to be compared
        ' things to sort is "this" object in the list
        Dim CompareFromText As String
        CompareFromText = ""
        ' _SortOrder is the backing field of the auto-implemented SortOrder property.
        Select Case _SortOrder
            Case SortOrderType.StationASC
                ' DirectCast throws InvalidCastException when obj is not a cePoint, so lists
                ' being sorted must hold only cePoint objects.
                Dim otherstation As Double = (DirectCast(obj, cePoint)).station
                Return Me._station.CompareTo(otherstation)
            Case SortOrderType.StationDESC
                ' The operands are swapped relative to the ascending case, which reverses the
                ' order.
                Return DirectCast(obj, cePoint).station.CompareTo(Me._station)
            Case Else
                ' Reached only when SortOrder holds a value outside the enum.
                Throw New ArgumentException("cePoint.CompareTo._SortOrder")
        End Select

    End Function
    Public Enum SortOrderType
        StationASC
        StationDESC
    End Enum
    ''' <summary>
    ''' Shared across all overloads, so the point group warning is shown at most once per
    ''' session. Later failures stay silent.
    ''' </summary>
    Shared WarningMessageDisplayed As Boolean

    ''' <summary>
    ''' An empty group name becomes "Civil Tools", and the point style is always
    ''' "CivilEssentials". All other work is passed to the longer overload.
    ''' </summary>
    Public Shared Function Add_by_X_Y(ByVal x As Double, ByVal y As Double, ByVal pointGroupName As String, ByVal PointLabelStyleName As String, ByVal Elevation As Double, ByVal Description As String) As Long
        ' added to a point group based on a name
        ' if point group does not exist, a new point group will be created
        ' point group name cannot be "", if it does then "Civil Tools" will be used
        ' point style cannot be PTNO or PTNOR. It must be an actually label style object in this document.
        ' If the label style does not exist, a new one will be created using the styleName.
        Dim pointStyleName As String
        If pointGroupName.Length = 0 Then
            pointGroupName = "Civil Tools"
        End If
        pointStyleName = "CivilEssentials"
        Add_by_X_Y = Add_by_X_Y(x, y, pointGroupName, PointLabelStyleName, pointStyleName, Elevation, Description)
    End Function
    ''' <summary>
    ''' Adds one point number to a comma-separated include list and returns the new list. A
    ''' number already covered leaves the list unchanged, and a number next to an item widens
    ''' that item. For example, "1-5,10" with 6 gives "1-6,10".
    ''' </summary>
    Public Shared Function AddPointNumberToRange(ByVal ListofExistingRanges As String, ByVal NewPointNumber As Long) As String
        ' Returns a string of ranges that includes the input newpointnumber. If the point number
        ' already exists in the list of ranges, nothing changes (the new point exists)
        Dim myArray() As String
        Dim MyArrayofConvertedRanges() As String
        Dim MyRangeTokens() As String
        ' range related
        Dim rangeBegin As Long
        Dim rangeEnd As Long
        Dim itemNo As Long = 0
        Dim itemBegin As Long
        Dim itemEnd As Long
        Dim BreakCode As Boolean = False
        ' Items may be a single number "n", a range "a-b", or the open bounds ">n" and "<n".
        myArray = Split(ListofExistingRanges, ",")
        Dim BreakFromOtherCycle As Boolean
        Dim i As Integer
        For i = 0 To UBound(myArray)
            BreakFromOtherCycle = False
            ' Once BreakCode is set, the number has been placed, and every remaining item is
            ' copied through unchanged.
            If BreakCode = False Then
                Dim item As String = myArray(i)
                item = Trim(item)
                If IsNumeric(item) Then
                    itemBegin = CLng(item)
                    itemEnd = CLng(item)

                    If NewPointNumber = CLng(item) Then
                        BreakCode = True
                    Else
                        ' A single number next to the new one becomes a range. For example,
                        ' "5" with 6 gives "5-6", and "5" with 4 gives "4-5".
                        If itemBegin = NewPointNumber - 1 Then
                            myArray(i) = itemBegin & "-" & NewPointNumber
                            BreakFromOtherCycle = True
                            BreakCode = True
                        ElseIf itemBegin = NewPointNumber + 1 Then
                            itemBegin = NewPointNumber
                            myArray(i) = NewPointNumber & "-" & itemEnd
                            BreakFromOtherCycle = True
                            BreakCode = True
                        End If
                    End If
                End If
                ' ">n" already covers every larger number, so nothing is added.
                If item.Contains(">") Then
                    itemBegin = CLng(item.Substring(1))
                    If NewPointNumber > itemBegin Then
                        BreakCode = True
                    End If

                End If
                If item.Contains("<") Then
                    itemBegin = CLng(item.Substring(1))
                    If NewPointNumber < itemBegin Then
                        BreakCode = True
                    End If

                End If
                If item.Contains("-") Then
                    MyRangeTokens = Split(myArray(i), "-")
                    itemBegin = CLng(MyRangeTokens(0))
                    itemEnd = CLng(MyRangeTokens(1))
                    ' The number already falls inside this range, so the list stays as it is.
                    If NewPointNumber >= itemBegin And NewPointNumber <= itemEnd Then
                        BreakCode = True
                    End If
                    ' expand that range
                    If NewPointNumber = itemBegin - 1 Then
                        itemBegin = NewPointNumber
                        myArray(i) = itemBegin & "-" & itemEnd
                        BreakCode = True
                    End If
                    ' Extending the end may close the gap to the next item, so the merge check
                    ' below is flagged.
                    If NewPointNumber = itemEnd + 1 Then
                        itemEnd = NewPointNumber
                        myArray(i) = itemBegin & "-" & itemEnd
                        BreakCode = True
                        BreakFromOtherCycle = True
                    End If
                End If
                ' rearrange
                If BreakCode = False And NewPointNumber < itemBegin Then
                    ReDim Preserve MyArrayofConvertedRanges(itemNo)
                    MyArrayofConvertedRanges(itemNo) = NewPointNumber
                    itemNo = itemNo + 1
                    BreakCode = True
                End If
                ' Joins the widened item with the next item when they now touch. For example,
                ' "1-5,7" with 6 first gives "1-6", then becomes "1-7". i is advanced so the
                ' next item is consumed and not emitted a second time.
                If BreakFromOtherCycle Then
                    If i < UBound(myArray) AndAlso Not myArray(i + 1).Contains(">") AndAlso Not myArray(i + 1).Contains("<") Then
                        Dim mySubElements() As String = Split(myArray(i + 1), "-")
                        If UBound(mySubElements) = 0 Then
                            rangeBegin = CLng(mySubElements(0))
                            rangeEnd = CLng(mySubElements(0))
                        Else
                            rangeBegin = CLng(mySubElements(0))
                            rangeEnd = CLng(mySubElements(1))
                        End If
                        If rangeBegin <= itemEnd + 1 Then
                            myArray(i) = itemBegin & "-" & rangeEnd
                            i = i + 1
                            myArray(i) = itemBegin & "-" & rangeEnd
                        End If
                    End If
                End If
            End If
            ' Each item, rewritten or not, is kept in its original order.
            ReDim Preserve MyArrayofConvertedRanges(itemNo)
            MyArrayofConvertedRanges(itemNo) = myArray(i)
            itemNo = itemNo + 1
        Next
        ' Runs when no item covered or touched the number. A number above every item is
        ' appended at the end, so "1-5" with 9 gives "1-5,9".
        If BreakCode = False Then
            ReDim Preserve MyArrayofConvertedRanges(itemNo)
            MyArrayofConvertedRanges(itemNo) = NewPointNumber
            itemNo = itemNo + 1
            BreakCode = True
        End If


        Dim myString As String
        myString = Join(MyArrayofConvertedRanges, ",")
        AddPointNumberToRange = myString
    End Function

    ''' <summary>
    ''' Adds one point per Point3d, using Z as elevation and an empty description, with one
    ''' shared label style. The new numbers are added to the named point group, which is created
    ''' if it does not exist. Returns the number of the last point added.
    ''' </summary>
    Public Shared Function Add_Multiple_by_X_Y(ByVal pointGroupName As String,
                                               ByVal pointLabelStyleName As String,
                                               ByVal ThePoints() As Autodesk.AutoCAD.Geometry.Point3d
                                               ) As Long
        ' created using civil 3D different point styles ( name of point styles are imported from civil 3D point group
        ' point group name cannot be "", if it does then "Civil Tools" will be used
        ' point style cannot be PTNO or PTNOR. It must be an actually label style object in this document.
        ' If the label style does not exist, a new one will be created using the styleName.
        ' Description is set to no description

        If pointGroupName.Length = 0 Then
            pointGroupName = "Civil Tools"
        End If
        ' Normalises the case so that "ptno" or "Ptnor" match the exact comparisons below.
        If pointLabelStyleName.ToUpper = "PTNO" Then
            pointLabelStyleName = "PTNO"
        End If
        If pointLabelStyleName.ToUpper = "PTNOR" Then
            pointLabelStyleName = "PTNOR"
        End If
        Dim docCOM = CType(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AECC.Interop.UiLand.AeccDocument)
        Dim pStyle As Autodesk.AECC.Interop.Land.AeccLabelStyle
        Dim pointStyleName As String
        pStyle = Nothing

        ' With no name, the points keep the default label style, because the assignment in the
        ' loop is skipped.
        If pointLabelStyleName.Length = 0 Then
            pStyle = docCOM.PointLabelStyles(0)
        Else
            If pointLabelStyleName = "PTNO" Or pointLabelStyleName = "PTNOR" Then
                ' PTNO and PTNOR are handled by ceLabelStyle instead of the name lookup below.
                Call ceLabelStyle.IsPointLabelStylePtNoExisted(pointLabelStyleName)
            Else
                ' Looking up a missing name throws, and the catch then creates the style with
                ' default settings.
                Try
                    ' assume point style alread exist
                    pStyle = docCOM.PointLabelStyles(pointLabelStyleName)
                Catch ex As System.Exception
                    ' point style does not exist
                    pStyle = docCOM.PointLabelStyles.Add(pointLabelStyleName)
                    ' pass new name to style
                    Call Util.Print_To_Command_Line(String.Format("Point label style {0} not found so created with default value.", pointLabelStyleName))
                End Try
            End If
        End If
        ' The point style name is fixed, so the caller cannot choose it.
        pointStyleName = "CivilEssentials" ' use cesting point Style

        Dim ptStyle As Autodesk.AECC.Interop.Land.AeccPointStyle = Nothing
        Dim ptStyleCheck As Autodesk.AECC.Interop.Land.AeccPointStyle
        If pointStyleName.Length = 0 Then
            ptStyle = docCOM.PointStyles(0)
        Else
            Try
                ' Names are compared case-insensitively, and if several match, the last one
                ' wins.
                For ptno As Integer = 0 To docCOM.PointStyles.Count - 1
                    ptStyleCheck = docCOM.PointStyles(ptno)
                    If ptStyleCheck.Name.ToUpper = pointStyleName.ToUpper Then
                        ptStyle = ptStyleCheck
                    End If
                Next

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            End Try
            ' No match was found, so the style is created with a custom marker.
            If ptStyle Is Nothing Then

                ptStyle = docCOM.PointStyles.Add(pointStyleName)
                ptStyle.MarkerType = Autodesk.AECC.Interop.Land.AeccMarkerDisplayType.aeccUseCustomMarker
            End If
        End If

        Dim PointGroups As Autodesk.AECC.Interop.Land.AeccPointGroups
        PointGroups = docCOM.PointGroups
        Dim comPointGroup As Autodesk.AECC.Interop.Land.AeccPointGroup
        comPointGroup = cePointGroup.IsExisted(pointGroupName)
        'Point Group doesn't exist create it
        If (comPointGroup Is Nothing And pointGroupName <> "") Then
            Try
                comPointGroup = PointGroups.Add(pointGroupName)
            Catch

                ' If the group cannot be created, the points are still added but left out of
                ' any group.
                If (Not WarningMessageDisplayed) Then
                    MsgBox("There was a problem adding the newly created point(s) to the " & pointGroupName & " point group. The points will not be included in that point group")
                End If
                WarningMessageDisplayed = True

            End Try
        End If

        Dim ptTable As Autodesk.AECC.Interop.Land.AeccPoints
        Dim pt As Autodesk.AECC.Interop.Land.AeccPoint = Nothing
        ptTable = docCOM.Points
        Dim NewInclude As String = Nothing ' string for include new point numbers

        Dim ToAddpt(2) As Double

        Dim j As Integer
        If Not comPointGroup Is Nothing Then
            ' The include list is read once, grown in memory for each new point, and written
            ' back once after the loop.
            NewInclude = comPointGroup.QueryBuilder.IncludeNumbers
        End If
        For j = 0 To UBound(ThePoints)
            ToAddpt(0) = ThePoints(j).X
            ToAddpt(1) = ThePoints(j).Y
            ' Only X and Y are passed when the point is created, and elevation is set just
            ' after.
            pt = ptTable.Add(ToAddpt)
            If pointLabelStyleName <> "" Then
                ' user want a specific style for the point all points returned by this routine 
                ' will have the same style. Need to create multiple calls of this routine if your
                ' group created needs to have different styles
                pt.LabelStyle = pointLabelStyleName
            End If
            pt.Elevation = ThePoints(j).Z
            ' Points from this overload always get an empty raw description.
            pt.RawDescription = ""

            If pointStyleName <> "" Then
                pt.Style = pointStyleName
            End If

            ' For an empty list, the first number becomes the whole list.
            If String.IsNullOrEmpty(NewInclude) Then
                NewInclude = pt.Number.ToString
            Else
                NewInclude = AddPointNumberToRange(NewInclude, pt.Number)
            End If
        Next
        If Not comPointGroup Is Nothing Then
            ' A single write replaces the group's include numbers with the merged list.
            comPointGroup.QueryBuilder.IncludeNumbers = NewInclude
        End If

        docCOM = Nothing
        PointGroups = Nothing
        ' The number of the last point added. Earlier numbers are returned only through the
        ' group's list.
        Add_Multiple_by_X_Y = pt.Number
    End Function
    ''' <summary>
    ''' The same as the overload above, but each point gets its own description. pointStyleName
    ''' is used only as a label style name, and no point style is assigned to the new points.
    ''' </summary>
    Public Shared Function Add_Multiple_by_X_Y(ByVal pointGroupName As String,
                                               ByVal pointStyleName As String,
                                               ByVal ThePoints() As Autodesk.AutoCAD.Geometry.Point3d,
                                               ByVal Description() As String
                                               ) As Long
        ' created using civil 3D different point styles ( name of point styles are imported from civil 3D point group
        ' point group name cannot be "", if it does then "Civil Tools" will be used
        ' point style cannot be PTNO or PTNOR. It must be an actually Point style object in this document.
        ' If the point style does not exist, a new one will be created using the styleName.

        If pointGroupName.Length = 0 Then
            pointGroupName = "Civil Tools"
        End If
        If pointStyleName.ToUpper = "PTNO" Then
            pointStyleName = "PTNO"
        End If
        If pointStyleName.ToUpper = "PTNOR" Then
            pointStyleName = "PTNOR"
        End If
        Dim docCOM = CType(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AECC.Interop.UiLand.AeccDocument)
        Dim pStyle As Autodesk.AECC.Interop.Land.AeccLabelStyle
        pStyle = Nothing

        If pointStyleName.Length = 0 Then
            pStyle = docCOM.PointLabelStyles(0)
        Else
            If pointStyleName = "PTNO" Or pointStyleName = "PTNOR" Then
                Call ceLabelStyle.IsPointLabelStylePtNoExisted(pointStyleName)

            Else
                Try
                    ' assume point style alread exist
                    pStyle = docCOM.PointLabelStyles(pointStyleName)

                Catch ex As System.Exception
                    ' point style does not exist
                    pStyle = docCOM.PointLabelStyles.Add(pointStyleName)
                    ' pass new name to style
                    Call Util.Print_To_Command_Line(String.Format("Point label style {0} not found so created with default value.", pointStyleName))
                End Try
            End If
        End If

        Dim PointGroups As Autodesk.AECC.Interop.Land.AeccPointGroups
        PointGroups = docCOM.PointGroups
        Dim comPointGroup As Autodesk.AECC.Interop.Land.AeccPointGroup
        comPointGroup = cePointGroup.IsExisted(pointGroupName)
        'Point Group doesn't exist create it
        If (comPointGroup Is Nothing And pointGroupName <> "") Then
            Try
                comPointGroup = PointGroups.Add(pointGroupName)
            Catch

                If (Not WarningMessageDisplayed) Then
                    MsgBox("There was a problem adding the newly created point(s) to the " & pointGroupName & " point group. The points will not be included in that point group")
                End If
                WarningMessageDisplayed = True

            End Try
        End If


        Dim ptTable As Autodesk.AECC.Interop.Land.AeccPoints
        Dim pt As Autodesk.AECC.Interop.Land.AeccPoint = Nothing
        ptTable = docCOM.Points
        Dim NewInclude As String = Nothing ' string for include new point numbers

        Dim ToAddpt(2) As Double

        Dim j As Integer
        If Not comPointGroup Is Nothing Then
            NewInclude = comPointGroup.QueryBuilder.IncludeNumbers
        End If
        For j = 0 To UBound(ThePoints)
            ToAddpt(0) = ThePoints(j).X
            ToAddpt(1) = ThePoints(j).Y
            pt = ptTable.Add(ToAddpt)
            If pointStyleName <> "" Then
                pt.LabelStyle = pointStyleName
            End If
            pt.Elevation = ThePoints(j).Z
            ' Description must have an entry at every index of ThePoints, or this line throws.
            pt.RawDescription = Description(j)
            If String.IsNullOrEmpty(NewInclude) Then
                NewInclude = pt.Number.ToString
            Else
                NewInclude = cePoint.AddPointNumberToRange(NewInclude, pt.Number)
            End If
        Next
        If Not comPointGroup Is Nothing Then
            comPointGroup.QueryBuilder.IncludeNumbers = NewInclude
        End If
        docCOM = Nothing
        PointGroups = Nothing
        Add_Multiple_by_X_Y = pt.Number
    End Function
    ''' <summary>
    ''' The same as the overload above, but one description is applied to every point.
    ''' </summary>
    Public Shared Function Add_Multiple_by_X_Y(ByVal pointGroupName As String,
                                               ByVal pointStyleName As String,
                                               ByVal Description As String,
                                               ByVal ThePoints() As Autodesk.AutoCAD.Geometry.Point3d
                                               ) As Long
        ' created using civil 3D different point styles ( name of point styles are imported from civil 3D point group
        ' point group name cannot be "", if it does then "Civil Tools" will be used
        ' point style cannot be PTNO or PTNOR. It must be an actually Point style object in this document.
        ' If the point style does not exist, a new one will be created using the styleName.

        If pointGroupName.Length = 0 Then
            pointGroupName = "Civil Tools"
        End If
        If pointStyleName.ToUpper = "PTNO" Then
            pointStyleName = "PTNO"
        End If
        If pointStyleName.ToUpper = "PTNOR" Then
            pointStyleName = "PTNOR"
        End If
        Dim docCOM = CType(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AECC.Interop.UiLand.AeccDocument)
        Dim pStyle As Autodesk.AECC.Interop.Land.AeccLabelStyle
        pStyle = Nothing

        If pointStyleName.Length = 0 Then
            pStyle = docCOM.PointLabelStyles(0)
        Else
            If pointStyleName = "PTNO" Or pointStyleName = "PTNOR" Then
                Call ceLabelStyle.IsPointLabelStylePtNoExisted(pointStyleName)

            Else
                Try
                    ' assume point style alread exist
                    pStyle = docCOM.PointLabelStyles(pointStyleName)

                Catch ex As System.Exception
                    ' point style does not exist
                    pStyle = docCOM.PointLabelStyles.Add(pointStyleName)
                    ' pass new name to style
                    Call Util.Print_To_Command_Line(String.Format("Point label style {0} not found so created with default value.", pointStyleName))
                End Try
            End If
        End If

        Dim PointGroups As Autodesk.AECC.Interop.Land.AeccPointGroups
        PointGroups = docCOM.PointGroups
        Dim comPointGroup As Autodesk.AECC.Interop.Land.AeccPointGroup
        comPointGroup = cePointGroup.IsExisted(pointGroupName)
        'Point Group doesn't exist create it
        If (comPointGroup Is Nothing And pointGroupName <> "") Then
            Try
                comPointGroup = PointGroups.Add(pointGroupName)
            Catch

                If (Not WarningMessageDisplayed) Then
                    MsgBox("There was a problem adding the newly created point(s) to the " & pointGroupName & " point group. The points will not be included in that point group")
                End If
                WarningMessageDisplayed = True

            End Try
        End If


        Dim ptTable As Autodesk.AECC.Interop.Land.AeccPoints
        Dim pt As Autodesk.AECC.Interop.Land.AeccPoint = Nothing
        ptTable = docCOM.Points
        Dim NewInclude As String = Nothing ' string for include new point numbers

        Dim ToAddpt(2) As Double

        Dim j As Integer
        If Not comPointGroup Is Nothing Then
            NewInclude = comPointGroup.QueryBuilder.IncludeNumbers
        End If
        For j = 0 To UBound(ThePoints)
            ToAddpt(0) = ThePoints(j).X
            ToAddpt(1) = ThePoints(j).Y
            pt = ptTable.Add(ToAddpt)
            If pointStyleName <> "" Then
                pt.LabelStyle = pointStyleName
            End If
            pt.Elevation = ThePoints(j).Z
            pt.RawDescription = Description

            If String.IsNullOrEmpty(NewInclude) Then
                NewInclude = pt.Number.ToString
            Else
                NewInclude = cePoint.AddPointNumberToRange(NewInclude, pt.Number)
            End If
        Next
        If Not comPointGroup Is Nothing Then
            comPointGroup.QueryBuilder.IncludeNumbers = NewInclude
        End If
        docCOM = Nothing
        PointGroups = Nothing
        Add_Multiple_by_X_Y = pt.Number


    End Function

End Class
