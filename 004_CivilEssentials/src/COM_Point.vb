Option Compare Text
Imports CivilEssentials.Util


Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AutoCAD.Geometry


Partial Public Class cePoint
    Implements IComparable


    ''' <summary>
    ''' This is shared by all instances. Its default of 0 is StationASC.
    ''' </summary>
    Private Shared _SortOrder As SortOrderType

    ''' <summary>
    ''' Because this is shared, the group warning box appears at most once across all calls in a
    ''' loaded session.
    ''' </summary>
    Private Shared WarningMessageDisplayed As Boolean

    Public Enum SortOrderType
        StationASC = 0
        StationDESC = 1
    End Enum
    ''' <summary>
    ''' The name is captured once, so a later rename of the point is not reflected.
    ''' </summary>
    Public Sub New(ByVal myPoint As AeccPoint)
        _COMPoint = myPoint
        _Name = _COMPoint.Name
    End Sub
    Public Sub New(ByVal myPointNo As Integer)
        Try
            Dim myPoints As AeccPoints = ceApp.AeccCOMApp.ActiveDocument.Points
            ' The point is looked up by number. Only AutoCAD runtime exceptions are logged before
            ' being rethrown.
            _COMPoint = myPoints.Find(myPointNo)
            _Name = _COMPoint.Name
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            DebugProc.ddebug(1, "cePoint")
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' StationOffset writes the station and offset back through its ByRef arguments. Until this
    ''' runs, station, offset, elevation and description stay unset.
    ''' </summary>
    Public Sub loc_sta_os(ByVal myAlignment As AeccAlignment)
        myAlignment.StationOffset(_COMPoint.Easting, _COMPoint.Northing, _station, _offset)
        _pt = New Point3d(_COMPoint.Easting, _COMPoint.Northing, _COMPoint.Elevation)
        _elevation = _COMPoint.Elevation
        _description = _COMPoint.FullDescription
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return _Name
        End Get

    End Property
    Private _Name As String
    Public ReadOnly Property COMPoint() As AeccPoint
        Get
            Return _COMPoint
        End Get
    End Property
    Private _COMPoint As AeccPoint
    Public ReadOnly Property station() As Double
        Get
            Return _station
        End Get
    End Property
    Private _station As Double
    Public ReadOnly Property offset() As Double
        Get
            Return _offset
        End Get
    End Property
    Private _offset As Double
    Public ReadOnly Property elevation() As Double
        Get
            Return _elevation
        End Get
    End Property
    Private _elevation As Double
    Public ReadOnly Property description() As String
        Get
            Return _description
        End Get
    End Property
    Private _description As String
    Private _pt As Point3d

    Public Shared Property SortOrder() As SortOrderType
        Get
            Return _SortOrder
        End Get
        Set(ByVal value As SortOrderType)
            _SortOrder = value
        End Set
    End Property


    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo

        ' Sorting reads the shared SortOrder, so one setting governs every sort of cePoint. The
        ' station is 0 until loc_sta_os has run.
        Select Case _SortOrder
            Case SortOrderType.StationDESC
                'return the reverse of the regular sort
                Return DirectCast(obj, cePoint).station.CompareTo(Me._station)
            Case SortOrderType.StationASC
                Dim otherStation As Double
                otherStation = DirectCast(obj, cePoint).station
                Return Me._station.CompareTo(otherStation)
            Case Else
                ' This is reached only for a value outside the enum, such as one cast from an
                ' integer.
                Throw New ArgumentException("cePoint.CompareTo._SortOrder")
        End Select
    End Function

    ''' <summary>
    ''' An empty group name falls back to "Civil Tools". The call passes "CivilEssentials" as an
    ''' extra argument to the overload that does the work.
    ''' </summary>
    Public Shared Function Add_by_X_Y(ByVal x As Double, ByVal y As Double, ByVal pointGroupName As String,
                                      ByVal PointLabelStyleName As String,
                                      ByVal Elevation As Double, ByVal Description As String) As Long
        If pointGroupName.Length = 0 Then pointGroupName = "Civil Tools"
        Return Add_by_X_Y(x, y, pointGroupName, PointLabelStyleName, "CivilEssentials", Elevation, Description)
    End Function

    ' What follows is one way to handle the creation of a list of point numbers that can be used in an AeccPointGroup's QueryBuilder.IncludeNumbers property. http://forums.augi.com/showthread.php?155035-Adding-point-number-to-point-range-in-query-builder


    Public Shared Function AddPointNumberToRange(ByVal ListofExistingRanges As String, ByVal NewPointNumber As Long) As String
        ' taking as input a well-formed string such as "1-3, 5, 6-9" where each number between commas is a discrete value
        ' and integers with dashes between them represent a range that includes all consecutive numbers
        ' parse the string into an array of value. Each item in the array is also a string.
        Dim ListValues() As String = Split(ListofExistingRanges, ",")
        ' The new list of values that will be returned. I don't know how many there will be yet, so just redim when, and if, you add a value.
        ' this procedure can never result in fewer values than the original, so there's no real worry about an overflow despite the constant dismissiveness VB6 had for lists that exceeded the size limit of Integer.
        Dim NewListValues() As String
        ' counter to determine the length of the redimensioned array of NewListValues
        Dim n As Long = 0 'auto-initializes to zero
        ' workers
        Dim Icurrentvalue As Long
        Dim Iincrementalvalue As Long
        ' another worker
        Dim thissplitvalues() As String
        Dim IcurrentValue2 As Long
        Dim IincrementalValue2 As Long
        ' a flag used to exit an expensive loop early when you know you've completed the task
        Dim FoundSpot As Boolean = False
        Dim FoundDash As Boolean
        ' for each existing item in the array
        ' the following loop whittles down the new number by absorbing it into any old range that it is consecutive to.
        ' How will each range be different from each possible new number?
        ' 1. a well formed new number contains only characters from 0 to 9 with no spaces between them. A range contains a dash and should not be considered a new number to be added, but will be revised in place if warranted. A well-formed new number will never already be present in the list. It always needs to be added somehow.
        For i As Integer = 0 To UBound(ListValues)
            ' FoundDash is reset for each entry, so only an entry changed in this pass can trigger
            ' a merge.
            FoundDash = False
            ' start searching the list, but skip the search once you've found a match
            If Not FoundSpot Then
                ' set the current value to the current item in the array
                Dim v As String = ListValues(i)
                ' remove leading and trailing spaces if present
                v = Trim(v)
                ' test for a well-formed point number. If true, it is well-formed. If false, it is a range or has spaces in it or is something weird that really shouldn't be passed to this procedure.
                If IsNumeric(v) Then
                    Icurrentvalue = CLng(v)
                    Iincrementalvalue = CLng(v)
                    ' A number already listed leaves the list unchanged. FoundSpot only stops
                    ' further searching.
                    If NewPointNumber = CLng(v) Then
                        FoundSpot = True
                    ElseIf Icurrentvalue = NewPointNumber - 1 Then
                        ' replace the single value (last number) with a range
                        ListValues(i) = Icurrentvalue & "-" & NewPointNumber
                        FoundDash = True
                        FoundSpot = True
                    ElseIf Icurrentvalue = NewPointNumber + 1 Then
                        ' replace the single value (first number) with a range
                        Icurrentvalue = NewPointNumber
                        ListValues(i) = NewPointNumber & "-" & Iincrementalvalue
                        FoundDash = True
                        FoundSpot = True
                    End If
                End If

                ' test to replace the minimum value in the list with a smaller number
                If v.Contains(">") Then
                    ' Substring(1) drops the operator character, so the entry must be the operator
                    ' followed directly by a number.
                    Icurrentvalue = CLng(v.Substring(1))
                    ' A number above a lower-limit entry is already covered by it, so nothing is
                    ' added.
                    If NewPointNumber > Icurrentvalue Then
                        FoundSpot = True
                        ' we know the value is simply a lower limit
                        ' the new point is by definition even larger, and we have nothing to replace.
                        ' This is the spot.
                    End If
                End If
                ' test to replace the maximum value in the list with a larger number
                If v.Contains("<") Then
                    Icurrentvalue = CLng(v.Substring(1))
                    ' A number below an upper-limit entry is already covered by it, so nothing is
                    ' added.
                    If NewPointNumber < Icurrentvalue Then
                        FoundSpot = True
                        ' we know the value is simply just a max
                        ' the new point is by definition even smaller, and we have nothing to replace.
                        ' This is the spot.
                    End If
                End If
                ' We have not yet handled the possibility of a range being present.
                If v.Contains("-") Then
                    ' split it into parts between the dash
                    thissplitvalues = Split(ListValues(i), "-")
                    ' The entry is read as "low-high", with element 0 as the low end and element 1
                    ' as the high end.
                    Icurrentvalue = CLng(thissplitvalues(0))
                    Iincrementalvalue = CLng(thissplitvalues(1))
                    If NewPointNumber >= Icurrentvalue And NewPointNumber <= Iincrementalvalue Then
                        FoundSpot = True
                        ' no need to make any modifications. The number is already here.
                    End If
                    ' Extending the low end does not set FoundDash, so no merge with the following
                    ' entry is tried.
                    If NewPointNumber = Icurrentvalue - 1 Then
                        Icurrentvalue = NewPointNumber
                        ListValues(i) = Icurrentvalue & "-" & Iincrementalvalue
                        FoundSpot = True
                    End If
                    If NewPointNumber = Iincrementalvalue + 1 Then
                        Iincrementalvalue = NewPointNumber
                        ListValues(i) = Icurrentvalue & "-" & Iincrementalvalue
                        FoundSpot = True
                        FoundDash = True
                    End If
                End If
                ' Icurrentvalue holds the lower end of the entry just parsed. A number below it
                ' that nothing absorbed is placed before that entry. Example: "5-7,10" plus 2
                ' gives "2,5-7,10". This relies on the entries being in ascending order.
                If Not FoundSpot And NewPointNumber < Icurrentvalue Then
                    ' we know it is outside a range after the first value, and it is smaller. The range has been examined already and none will overlap. It is lowest value and needs to be its own discrete number.
                    ' as long as we never change the order of the values, nothing after this point will cause problems.
                    ReDim Preserve NewListValues(n)
                    ' This is the spot.
                    NewListValues(n) = NewPointNumber
                    n += 1
                    FoundSpot = True
                End If
                ' A merge is tried only with the entry directly after the changed one, and only
                ' when its upper end grew. The bound on i keeps the i + 1 index inside the array.
                If FoundDash AndAlso i < UBound(ListValues) AndAlso Not ListValues(i + 1).Contains(">") AndAlso Not ListValues(i + 1).Contains("<") Then

                    Dim splitvalues2() As String = Split(ListValues(i + 1), "-")
                    If UBound(splitvalues2) = 0 Then
                        IcurrentValue2 = CLng(splitvalues2(0))
                        IincrementalValue2 = CLng(splitvalues2(0))
                    Else
                        IcurrentValue2 = CLng(splitvalues2(0))
                        IincrementalValue2 = CLng(splitvalues2(1))
                    End If
                    ' The merge happens when the next entry starts no more than one past the new
                    ' upper end, so touching ranges join into one.
                    If IcurrentValue2 <= Iincrementalvalue + 1 Then
                        ListValues(i) = Icurrentvalue & "-" & IincrementalValue2
                        i = i + 1
                        ListValues(i) = Icurrentvalue & "-" & IincrementalValue2
                    End If

                End If
            End If
            ' after the FoundSpot if statement, then ...
            ' whatever it was originally or the value has now been modified, but the value simply gets readded to the non-redimmed original array
            ReDim Preserve NewListValues(n)
            NewListValues(n) = ListValues(i)
            n += 1
        Next
        'catch the situation where the new value is greater than any existing values. It needs to be tacked on at the end of the list.
        If Not FoundSpot = True Then
            'Nothing found. Nothing that could be absorbed. We must tack it on to the end, because we know it is larger than any other point number. Yes, I know it is weird to do these two actions by expanding an array twice, but I am assuming that it will not be a common situation. The odds are slim that a user will just add a big number that's not in a range and also larger than any other number.
            ReDim Preserve NewListValues(n)
            ' Entries are joined with "," and no spaces, so any spaces in the input remain only on
            ' untouched entries.
            NewListValues(n) = CStr(NewPointNumber)
            n += 1
            FoundSpot = True
        End If
        ' once the rewrite of the list array is complete, join the parts with commas and send it back.
        Return Join(NewListValues, ",")

    End Function

    Public Shared Function Add_Multiple_by_X_Y(ByVal pointGroupName As String, ByVal pointLabelStyleName As String, ByVal ThePoints() As Point3d) As Long
        If pointGroupName.Length = 0 Then pointGroupName = "Civil Tools"

        'set the style to something generic when point number style is selected
        If pointLabelStyleName.ToUpper = "PTNO" Then pointLabelStyleName = "PTNO"
        ' Option Compare Text makes = case-insensitive. These two lines rewrite any spelling to
        ' upper case before the name is tested and assigned below.
        If pointLabelStyleName.ToUpper = "PTNOR" Then pointLabelStyleName = "PTNOR"

        Dim myDocument As AeccDocument = ceApp.AeccCOMApp.ActiveDocument

        'set the point label style.
        If pointLabelStyleName.Length = 0 Then
            Dim myPL As AeccPointLabelStyle
            myPL = myDocument.PointLabelStyles.Item(0)
        Else
            ' I think this is a bug. The style names PTNO and PTNOR do not show up in the collection. But both styles exist in the COM Style manager. Putting PTNO or PTNOR in the Set command gives an invalid label style error.
            If pointLabelStyleName = "PTNO" Or pointLabelStyleName = "PTNOR" Then
                ' These two names go to ceLabelStyle instead of the Item(name) lookup used for
                ' other names.
                ceLabelStyle.IsPointLabelStylePtNoExisted(pointLabelStyleName)
            Else
                ' need to ensure that the requested style actually exists. If it does not, add it with default properties AND alert the user with a print to the command line status.
                Try
                    Dim myPL As AeccPointLabelStyle
                    ' A failing lookup of any kind is taken to mean the style is missing, and a
                    ' default style is created.
                    myPL = myDocument.PointLabelStyles.Item(pointLabelStyleName)
                Catch ex As Exception
                    myDocument.PointLabelStyles.Add(pointLabelStyleName)
                    Print_To_Command_Line(String.Format("Point label style {0} not found so created with default value.", pointLabelStyleName))
                End Try
            End If
        End If
        'set the point style
        Dim myPointStyleName As String
        myPointStyleName = "CivilEssentials"
        Dim myPointStyle As AeccPointStyle

        If myPointStyleName.Length = 0 Then
            Dim myP As AeccPointStyle
            myP = myDocument.PointStyles.Item(0)
            myPointStyle = myP
        Else
            Dim PtStyleNo As Integer
            Dim myp As AeccPointStyle
            Try

                ' Names are compared case-insensitively, and if several match, the last one wins.
                ' Only AutoCAD runtime exceptions are swallowed here.
                For PtStyleNo = 0 To myDocument.PointStyles.Count - 1
                    myp = myDocument.PointStyles.Item(PtStyleNo)
                    If myp.Name.ToUpper = myPointStyleName.ToUpper Then
                        myPointStyle = myp

                    End If

                Next    '  PtStyleNo
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            End Try
            ' A style is created only when no name matched, and it gets a custom marker.
            If myPointStyle Is Nothing Then
                myPointStyle = myDocument.PointStyles.Add(myPointStyleName)
                myPointStyle.MarkerType = AeccMarkerDisplayType.aeccUseCustomMarker
            End If
        End If

        Dim myPointGroups As AeccPointGroups
        myPointGroups = myDocument.PointGroups
        Dim myPointGroup As AeccPointGroup

        ' Under Option Compare Text the group name matches regardless of case.
        myPointGroup = cePointGroup.IsExisted(pointGroupName)
        ' Uses the existing cePointGroup.IsExisted function. That should make it a shortcut to updating this sort of code elsewhere.
        If myPointGroup Is Nothing And pointGroupName <> "" Then
            Try
                myPointGroup = myPointGroups.Add(pointGroupName)
            Catch
                ' Thanks to the shared flag, the warning shows at most once per session. The
                ' points are still created, only outside the group.
                If Not WarningMessageDisplayed Then MsgBox("There was a problem adding the newly created point(s) to the " & pointGroupName & " point group. The points will not be included in that point group")
                WarningMessageDisplayed = True
            End Try

        End If

        Dim myPoints As AeccPoints = myDocument.Points
        Dim myPoint As AeccPoint
        Dim includeNumbersQuery As String
        If Not myPointGroup Is Nothing Then
            ' The existing IncludeNumbers are read so new numbers merge into the group's current
            ' list rather than replace it.
            includeNumbersQuery = myPointGroup.QueryBuilder.IncludeNumbers
        End If

        ' Z stays 0 here. The elevation is set on the point after Add.
        Dim NewPoint(2) As Double '(x,y,z)
        Dim iP As Integer
        For iP = 0 To UBound(ThePoints)
            NewPoint(0) = ThePoints(iP).X
            NewPoint(1) = ThePoints(iP).Y

            myPoint = myPoints.Add(NewPoint)
            If pointLabelStyleName <> "" Then
                myPoint.LabelStyle = pointLabelStyleName
            End If
            myPoint.Elevation = ThePoints(iP).Z
            ' In this overload every point gets an empty raw description.
            myPoint.RawDescription = ""
            If myPointStyleName <> "" Then
                myPoint.Style = myPointStyleName
            End If
            ' An empty list is seeded with the bare number, because the range routine expects at
            ' least one entry.
            If String.IsNullOrEmpty(includeNumbersQuery) Then
                includeNumbersQuery = myPoint.Number.ToString
            Else
                ' if not the first point added, then add to the list and expand any previous ranges
                includeNumbersQuery = AddPointNumberToRange(includeNumbersQuery, myPoint.Number)
            End If
        Next  'for the number of points
        If Not myPointGroup Is Nothing Then
            ' replaced the slow way of doing this which was to append a comma and add to the list of numbers in a string, ran into the timeout problem described here: http://forums.augi.com/showthread.php?155035-Adding-point-number-to-point-range-in-query-builder
            myPointGroup.QueryBuilder.IncludeNumbers = includeNumbersQuery
        End If

        myDocument = Nothing

        ' don't need this stuff if you use the cePoint Group collections after the elements are added
        myPointGroups = Nothing


        ' This returns the number of the last point added, so ThePoints needs at least one
        ' element.
        Return myPoint.Number

    End Function


    ''' <summary>
    ''' Here pointStyleName is applied as the label style, and no point style is set. Description
    ''' needs an entry for every index of ThePoints.
    ''' </summary>
    Public Shared Function Add_Multiple_by_X_Y(ByVal pointGroupName As String, ByVal pointStyleName As String, ByVal ThePoints() As Point3d, ByVal Description() As String) As Long
        If pointGroupName.Length = 0 Then pointGroupName = "Civil Tools"

        'set the style to something generic when point number style is selected
        If pointStyleName.ToUpper = "PTNO" Then pointStyleName = "PTNO"
        If pointStyleName.ToUpper = "PTNOR" Then pointStyleName = "PTNOR"

        Dim myDocument As AeccDocument = ceApp.AeccCOMApp.ActiveDocument

        'set the point label style.
        If pointStyleName.Length = 0 Then
            Dim myPL As AeccPointLabelStyle
            myPL = myDocument.PointLabelStyles.Item(0)
        Else
            ' I think this is a bug. The style names PTNO and PTNOR do not show up in the collection. But both styles exist in the COM Style manager. Putting PTNO or PTNOR in the Set command gives an invalid label style error.
            If pointStyleName = "PTNO" Or pointStyleName = "PTNOR" Then
                ceLabelStyle.IsPointLabelStylePtNoExisted(pointStyleName)
            Else
                ' need to ensure that the requested style actually exists. If it does not, add it with default properties AND alert the user with a print to the command line status.
                Try
                    Dim myPL As AeccPointLabelStyle
                    myPL = myDocument.PointLabelStyles.Item(pointStyleName)
                Catch ex As Exception
                    myDocument.PointLabelStyles.Add(pointStyleName)
                    Print_To_Command_Line(String.Format("Point label style {0} not found so created with default value.", pointStyleName))
                End Try
            End If
        End If

        Dim myPointGroups As AeccPointGroups
        myPointGroups = myDocument.PointGroups
        Dim myPointGroup As AeccPointGroup

        myPointGroup = cePointGroup.IsExisted(pointGroupName)
        ' Uses the existing cePointGroup.IsExisted function. That should make it a shortcut to updating this sort of code elsewhere.
        If myPointGroup Is Nothing And pointGroupName <> "" Then
            Try
                myPointGroup = myPointGroups.Add(pointGroupName)
            Catch
                If Not WarningMessageDisplayed Then MsgBox("There was a problem adding the newly created point(s) to the " & pointGroupName & " point group. The points will not be included in that point group")
                WarningMessageDisplayed = True
            End Try

        End If

        Dim myPoints As AeccPoints = myDocument.Points
        Dim myPoint As AeccPoint
        Dim includeNumbersQuery As String
        If Not myPointGroup Is Nothing Then
            includeNumbersQuery = myPointGroup.QueryBuilder.IncludeNumbers
        End If

        Dim NewPoint(2) As Double '(x,y,z)
        Dim iP As Integer
        For iP = 0 To UBound(ThePoints)
            NewPoint(0) = ThePoints(iP).X
            NewPoint(1) = ThePoints(iP).Y
            myPoint = myPoints.Add(NewPoint)
            If pointStyleName <> "" Then
                myPoint.LabelStyle = pointStyleName
            End If
            myPoint.Elevation = ThePoints(iP).Z
            myPoint.RawDescription = Description(iP)
            If String.IsNullOrEmpty(includeNumbersQuery) Then
                includeNumbersQuery = CStr(myPoint.Number)
            Else
                includeNumbersQuery = AddPointNumberToRange(includeNumbersQuery, myPoint.Number)

            End If
        Next  'for the number of points
        If Not myPointGroup Is Nothing Then
            myPointGroup.QueryBuilder.IncludeNumbers = includeNumbersQuery
        End If

        myDocument = Nothing
        myPointGroups = Nothing

        Return myPoint.Number

    End Function

    ''' <summary>
    ''' Every point gets the same raw description.
    ''' </summary>
    Public Shared Function Add_Multiple_by_X_Y(ByVal pointGroupName As String, ByVal pointStyleName As String, ByVal Description As String, ByVal ThePoints() As Point3d) As Long
        If pointGroupName.Length = 0 Then pointGroupName = "Civil Tools"

        'set the style to something generic when point number style is selected
        If pointStyleName.ToUpper = "PTNO" Then pointStyleName = "PTNO"
        If pointStyleName.ToUpper = "PTNOR" Then pointStyleName = "PTNOR"

        Dim myDocument As AeccDocument = ceApp.AeccCOMApp.ActiveDocument

        'set the point label style.
        If pointStyleName.Length = 0 Then
            Dim myPL As AeccPointLabelStyle
            myPL = myDocument.PointLabelStyles.Item(0)
        Else
            ' I think this is a bug. The style names PTNO and PTNOR do not show up in the collection. But both styles exist in the COM Style manager. Putting PTNO or PTNOR in the Set command gives an invalid label style error.
            If pointStyleName = "PTNO" Or pointStyleName = "PTNOR" Then
                ceLabelStyle.IsPointLabelStylePtNoExisted(pointStyleName)
            Else
                ' need to ensure that the requested style actually exists. If it does not, add it with default properties AND alert the user with a print to the command line status.
                Try
                    Dim myPL As AeccPointLabelStyle
                    myPL = myDocument.PointLabelStyles.Item(pointStyleName)
                Catch ex As Exception
                    myDocument.PointLabelStyles.Add(pointStyleName)
                    Print_To_Command_Line(String.Format("Point label style {0} not found so created with default value.", pointStyleName))
                End Try
            End If
        End If

        Dim myPointGroups As AeccPointGroups
        myPointGroups = myDocument.PointGroups
        Dim myPointGroup As AeccPointGroup

        myPointGroup = cePointGroup.IsExisted(pointGroupName)
        ' Uses the existing cePointGroup.IsExisted function. That should make it a shortcut to updating this sort of code elsewhere.
        If myPointGroup Is Nothing And pointGroupName <> "" Then
            Try
                myPointGroup = myPointGroups.Add(pointGroupName)
            Catch
                If Not WarningMessageDisplayed Then MsgBox("There was a problem adding the newly created point(s) to the " & pointGroupName & " point group. The points will not be included in that point group")
                WarningMessageDisplayed = True
            End Try

        End If

        Dim myPoints As AeccPoints = myDocument.Points
        Dim myPoint As AeccPoint
        Dim includeNumbersQuery As String
        If Not myPointGroup Is Nothing Then
            includeNumbersQuery = myPointGroup.QueryBuilder.IncludeNumbers
        End If

        Dim NewPoint(2) As Double '(x,y,z)
        Dim iP As Integer
        For iP = 0 To UBound(ThePoints)
            NewPoint(0) = ThePoints(iP).X
            NewPoint(1) = ThePoints(iP).Y
            myPoint = myPoints.Add(NewPoint)
            If pointStyleName <> "" Then
                myPoint.LabelStyle = pointStyleName
            End If
            myPoint.Elevation = ThePoints(iP).Z
            myPoint.RawDescription = Description
            If String.IsNullOrEmpty(includeNumbersQuery) Then
                includeNumbersQuery = CStr(myPoint.Number)
            Else
                includeNumbersQuery = AddPointNumberToRange(includeNumbersQuery, myPoint.Number)

            End If
        Next  'for the number of points
        If Not myPointGroup Is Nothing Then
            myPointGroup.QueryBuilder.IncludeNumbers = includeNumbersQuery
        End If

        myDocument = Nothing
        myPointGroups = Nothing

        Return myPoint.Number
    End Function


End Class

Public Class cePointGroup

    Public Sub New(ByVal myPointGroup As AeccPointGroup)
        _COMPointGroup = myPointGroup
        _Name = _COMPointGroup.Name
    End Sub

    ' test that the point group exists and if it does, return the point group object, otherwise, return nothing
    Public Shared Function IsExisted(ByVal comPointGroupName As String) As AeccPointGroup
        Dim civDoc As AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        Dim myPointGroups As AeccPointGroups = civDoc.PointGroups
        ' An empty collection returns Nothing without iterating.
        If myPointGroups.Count = 0 Then Return Nothing
        For Each myPointGroup As AeccPointGroup In myPointGroups
            ' The comparison is case-insensitive under Option Compare Text, and the first match is
            ' returned.
            If myPointGroup.Name = comPointGroupName Then
                Return myPointGroup
            End If
        Next
        myPointGroups = Nothing
        Return Nothing
    End Function
    Public ReadOnly Property Name() As String
        Get
            Return _Name
        End Get
    End Property
    Private _Name As String
    Public ReadOnly Property COMPointGroup() As AeccPointGroup
        Get
            Return _COMPointGroup
        End Get
    End Property
    Private _COMPointGroup As AeccPointGroup
    Public ReadOnly Property COMPointCollection() As ArrayList
        Get
            If _COMPointGroup Is Nothing Then
                Throw New ArgumentException("cePointGroup.COMPointCollection._COMPointGroup")
            End If
            Dim PointIndexes As Integer()
            ' The group hands back point numbers. Each one is resolved by a separate lookup in the
            ' cePoint constructor.
            PointIndexes = _COMPointGroup.Points
            ' An empty group raises an exception instead of returning an empty list, so callers
            ' must handle that case.
            If PointIndexes.Length = 0 Then
                Throw New Autodesk.AutoCAD.Runtime.Exception(Autodesk.AutoCAD.Runtime.ErrorStatus.InvalidInput, "cePointGroup.COMPointCollection.Points empty")
            End If

            Dim coll As New ArrayList
            Dim myPoint As cePoint
            For Each PointIndex As Integer In PointIndexes
                myPoint = New cePoint(PointIndex)
                coll.Add(myPoint)
            Next
            Return coll

        End Get
    End Property
End Class

Public Class ceProfile
    Public Sub New(ByVal myProfile As AeccProfile)
        _COMProfile = myProfile
        _Name = _COMProfile.Name
    End Sub
    Public ReadOnly Property Name() As String
        Get
            Return _Name
        End Get
    End Property
    Private _Name As String
    Public ReadOnly Property COMProfile() As AeccProfile
        Get
            Return _COMProfile
        End Get
    End Property
    Private _COMProfile As AeccProfile
End Class
Public Class ceProfileStyle
    Public Sub New(ByVal myProfileStyle As AeccProfileStyle)
        _COMProfileStyle = myProfileStyle
    End Sub
    Public ReadOnly Property Name() As String
        Get
            ' The name is read from the COM style on every call rather than cached at construction
            ' like the other wrappers.
            Return _COMProfileStyle.Name
        End Get
    End Property
    Private _COMProfileStyle As AeccProfileStyle
    ''' <summary>
    ''' This returns one wrapper per profile style, in the collection's enumeration order. An empty
    ''' collection gives an empty list.
    ''' </summary>
    Public Shared Function Get_All_ProfileStyle() As ArrayList

        Dim ColcePrfStyle As New ArrayList
        Dim myLandDatabase As AeccDatabase = ceApp.AeccCOMApp.ActiveDocument.Database

        For Each myProfileStyle As AeccProfileStyle In myLandDatabase.LandProfileStyles
            Dim myceProfileStyle As New ceProfileStyle(myProfileStyle)
            ColcePrfStyle.Add(myceProfileStyle)
        Next

        Return ColcePrfStyle
    End Function
End Class
