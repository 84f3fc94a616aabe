' Reads and builds AutoLISP-style lists stored in AutoCAD ResultBuffers, where typed values with
' code 5016 open a list and 5017 close it. The Add...ToResult routines append a named entry,
' usually four values: opener, 5005 text name, typed value, closer; repeated calls build an
' association list. GetGroup finds such an entry again by its name, ignoring case. ListLength, Nth
' and GetGroup all skip everything before the first 5016 and track nesting with a level counter,
' so entries are only found when the whole buffer is wrapped in an outer list.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Public Class ceResultBuffer
    'Returns the length of a ResultBuffer or 0 if there is no list.  This code assumes that sublists are complete (i.e. they end in 5017);
    Public Shared Function ListLength(ByVal rb As ResultBuffer) As Integer
        Dim RbUBound As Integer
        Dim RbCounter As Integer
        Dim ListLl As Object = 0
        Dim ListLevel As Integer
        Dim ThisTV As TypedValue
        Dim SubRb As ResultBuffer = Nothing
        RbUBound = rb.AsArray.GetUpperBound(0)
        If RbUBound = 0 Then
            If rb.AsArray(0).TypeCode = 5002 Then
                Return 2
            End If
            If rb.AsArray(0).TypeCode = 5009 Then
                Return 3
            End If
        End If
        If RbUBound < 3 Then
            Return 0
        Else
            RbCounter = 0
            ' Finds the first list opener; if there is none the counter ends past the scan range
            ' and 0 is returned.
            Do While RbCounter < RbUBound And rb.AsArray(RbCounter).TypeCode <> 5016
                RbCounter += 1
            Loop
            RbCounter += 1
            ListLevel = 0
            ' Stops before the last index, which is taken to be the outer list's closer.
            Do While RbCounter < RbUBound
                ThisTV = rb.AsArray(RbCounter)
                If ListLevel = 0 Then
                    ListLl += 1
                End If
                If ThisTV.TypeCode = 5017 Then
                    ListLevel -= 1
                ElseIf ThisTV.TypeCode = 5016 Then
                    ListLevel += 1
                End If
                RbCounter += 1
            Loop
            Return CInt(ListLl)
        End If
    End Function

    ''' <summary>
    ''' Returns the zero-based top-level element as a new buffer, or Nothing when it does not exist;
    ''' a nested-list element comes back with its own 5016 and 5017, because its opener is added
    ''' after the count rises and its closer after the level drops back to 0.
    ''' </summary>
    Public Shared Function Nth(ByVal rb As ResultBuffer, ByVal ElementNumber As Integer) As ResultBuffer
        If rb Is Nothing Then
            Return Nothing
        End If
        Dim RbUBound As Integer
        Dim RbCounter As Integer
        Dim ListLl As Object = -1
        Dim ListLevel As Integer
        Dim ThisTV As TypedValue
        Dim SubRb As New ResultBuffer
        ' Excludes the outer closer from the scan; a single-value buffer gives -1.
        RbUBound = rb.AsArray.GetUpperBound(0) - 1
        ' A lone point is split into its coordinates, each returned as a 5001 real; other indexes
        ' fall through and return Nothing.
        If RbUBound = -1 Then 'This is a point or something else that has no list
            If rb.AsArray(0).TypeCode = 5002 Then
                Dim CurrPt As Point2d = CType(rb.AsArray(0).Value, Point2d)
                If ElementNumber = 0 Then
                    SubRb.Add(New TypedValue(5001, CurrPt.X))
                    Return SubRb
                ElseIf ElementNumber = 1 Then
                    SubRb.Add(New TypedValue(5001, CurrPt.Y))
                    Return SubRb
                End If
            End If
            If rb.AsArray(0).TypeCode = 5009 Then
                Dim CurrPt As Point3d = CType(rb.AsArray(0).Value, Point3d)
                If ElementNumber = 0 Then
                    SubRb.Add(New TypedValue(5001, CurrPt.X))
                    Return SubRb
                ElseIf ElementNumber = 1 Then
                    SubRb.Add(New TypedValue(5001, CurrPt.Y))
                    Return SubRb
                ElseIf ElementNumber = 2 Then
                    SubRb.Add(New TypedValue(5001, CurrPt.Z))
                    Return SubRb
                End If
            End If
        End If
        ' Fewer than four values return Nothing.
        If RbUBound < 2 Then
            Return Nothing
        Else
            RbCounter = 0
            Do While RbCounter < RbUBound And rb.AsArray(RbCounter).TypeCode <> 5016
                RbCounter += 1
            Loop
            RbCounter += 1
            ListLevel = 0
            ' Example: 5016, 5005 "A", 5001 1.0, 5017 with ElementNumber 1 scans indexes 1 and 2,
            ' the count reaches 1 at index 2 and that 1.0 is returned.
            Do While RbCounter <= RbUBound
                ThisTV = rb.AsArray(RbCounter)
                If ListLevel = 0 Then
                    ListLl += 1
                End If
                If ThisTV.TypeCode = 5017 Then
                    ListLevel -= 1
                End If
                If ThisTV.TypeCode = 5016 Then
                    ListLevel += 1
                End If
                If ListLl = ElementNumber Then
                    SubRb.Add(ThisTV)
                End If
                RbCounter += 1
            Loop
            ' An index past the last element leaves the count below it, giving Nothing; a negative
            ' index gives an empty buffer.
            If ListLl >= ElementNumber Then
                Return SubRb
            Else
                Return Nothing
            End If

        End If
    End Function

    ''' <summary>
    ''' Looks through top-level sublists for one whose first item is 5005 text equal to GroupName
    ''' ignoring case, and returns the items after that name up to its closer, or Nothing. Example:
    ''' for the pair 5016, "Width", 5001 2.5, 5017 it returns a buffer holding only 2.5. The first
    ''' match wins.
    ''' </summary>
    Public Shared Function GetGroup(ByVal rb As ResultBuffer, ByVal GroupName As String) As ResultBuffer
        If rb Is Nothing Then
            Return Nothing
        End If
        Dim RbUBound As Integer
        Dim RbCounter As Integer
        Dim ThisTV As TypedValue
        Dim ThisRb As ResultBuffer = Nothing
        Dim ListLevel As Integer
        RbUBound = rb.AsArray.GetUpperBound(0) - 1
        ' Fewer than six values cannot hold an outer list around one name and value, so Nothing is
        ' returned.
        If RbUBound < 4 Then
            Return Nothing
        Else
            RbCounter = 0
            Do While RbCounter < RbUBound And rb.AsArray(RbCounter).TypeCode <> 5016
                RbCounter += 1
            Loop
            RbCounter += 1
            ListLevel = 0
            Do While RbCounter <= RbUBound
                ThisTV = rb.AsArray(RbCounter)
                ' A 5018 dotted-pair end closes a level just like a list end.
                If ThisTV.TypeCode = 5017 Or ThisTV.TypeCode = 5018 Then
                    ListLevel -= 1
                End If
                If ThisTV.TypeCode = 5016 Then
                    ListLevel += 1
                    ' Only the item right after an opener at level 1 is tested as a name, so
                    ' matching text in a value or in deeper lists is ignored.
                    If ListLevel = 1 Then
                        RbCounter += 1
                        If RbCounter < RbUBound Then
                            ThisTV = rb.AsArray(RbCounter)
                            If ThisTV.TypeCode = 5005 Then
                                If ThisTV.Value.ToString.ToUpper = GroupName.ToUpper Then
                                    ThisRb = New ResultBuffer
                                    RbCounter += 1
                                    ' Copies items while still inside the matched sublist; the
                                    ' closer that drops the level to 0 is not copied, but nested
                                    ' lists keep their markers.
                                    Do While RbCounter <= RbUBound And ListLevel >= 1
                                        ThisTV = rb.AsArray(RbCounter)
                                        If ThisTV.TypeCode = 5017 Or ThisTV.TypeCode = 5018 Then
                                            ListLevel -= 1
                                        ElseIf ThisTV.TypeCode = 5016 Then
                                            ListLevel += 1
                                        End If
                                        If ListLevel >= 1 Then
                                            ThisRb.Add(ThisTV)
                                        End If
                                        RbCounter += 1
                                    Loop
                                    ' Forces the outer loop to end after the first match.
                                    RbCounter = RbUBound + 1
                                End If
                            End If
                        End If
                    End If
                End If
                RbCounter += 1
            Loop
            Return ThisRb
        End If
    End Function

    ''' <summary>
    ''' Writes true as a 5021 T atom and false as a 5019 nil atom, matching LISP truth values.
    ''' </summary>
    Public Shared Sub AddBooleanToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, ByVal FieldValue As Boolean)
        MyBuff.Add(New TypedValue(5016, -1))
        MyBuff.Add(New TypedValue(5005, FieldName))
        If FieldValue = True Then
            MyBuff.Add(New TypedValue(5021, FieldValue))
        Else
            MyBuff.Add(New TypedValue(5019, ""))
        End If
        MyBuff.Add(New TypedValue(5017, -1))
    End Sub

    ''' <summary>
    ''' Dispatches on the runtime type; any other type, such as Single, Long or Point3d, adds
    ''' nothing.
    ''' </summary>
    Public Shared Sub AddObjectToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, ByVal FieldValue As Object)
        If TypeOf FieldValue Is Decimal Then
            AddDecimalToResult(MyBuff, FieldName, CDec(FieldValue))
        ElseIf TypeOf FieldValue Is Integer Then
            AddIntegerToResult(MyBuff, FieldName, CInt(FieldValue))
        ElseIf TypeOf FieldValue Is String Then
            AddStringToResult(MyBuff, FieldName, CStr(FieldValue))
        ElseIf TypeOf FieldValue Is Double Then
            AddDoubleToResult(MyBuff, FieldName, CDbl(FieldValue))
        ElseIf TypeOf FieldValue Is Boolean Then
            AddBooleanToResult(MyBuff, FieldName, CBool(FieldValue))
        ElseIf TypeOf FieldValue Is ObjectId Then
            AddObjectIdToResult(MyBuff, FieldName, CType(FieldValue, ObjectId))
        End If
    End Sub

    ''' <summary>
    ''' Stores the point as one 5009 value, so GetGroup returns it as a single item.
    ''' </summary>
    Public Shared Sub Add3dPointToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, ByVal FieldValue As Point3d)
        MyBuff.Add(New TypedValue(5016, -1))
        MyBuff.Add(New TypedValue(5005, FieldName))
        MyBuff.Add(New TypedValue(5009, FieldValue))
        MyBuff.Add(New TypedValue(5017, -1))
    End Sub

    Public Shared Sub AddDoubleToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, ByVal FieldValue As Double)
        MyBuff.Add(New TypedValue(5016, -1))
        MyBuff.Add(New TypedValue(5005, FieldName))
        MyBuff.Add(New TypedValue(5001, FieldValue))
        MyBuff.Add(New TypedValue(5017, -1))
    End Sub

    ''' <summary>
    ''' Goes through Double, so decimal digits beyond Double precision are lost.
    ''' </summary>
    Public Shared Sub AddDecimalToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, ByVal FieldValue As Decimal)
        AddDoubleToResult(MyBuff, FieldName, CDbl(FieldValue))
    End Sub

    Public Shared Sub AddStringToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, ByVal FieldValue As String)
        MyBuff.Add(New TypedValue(5016, -1))
        MyBuff.Add(New TypedValue(5005, FieldName))
        ' The value is also 5005 text; GetGroup distinguishes name from value only by position
        ' after the opener.
        MyBuff.Add(New TypedValue(5005, FieldValue))
        MyBuff.Add(New TypedValue(5017, -1))
    End Sub

    ''' <summary>
    ''' 5010 stores a 32-bit integer.
    ''' </summary>
    Public Shared Sub AddIntegerToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, ByVal FieldValue As Integer)
        MyBuff.Add(New TypedValue(5016, -1))
        MyBuff.Add(New TypedValue(5005, FieldName))
        MyBuff.Add(New TypedValue(5010, FieldValue))
        MyBuff.Add(New TypedValue(5017, -1))
    End Sub

    Public Shared Sub AddObjectIdToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, ByVal FieldValue As ObjectId)
        MyBuff.Add(New TypedValue(5016, -1))
        MyBuff.Add(New TypedValue(5005, FieldName))
        MyBuff.Add(New TypedValue(5006, FieldValue))
        MyBuff.Add(New TypedValue(5017, -1))
    End Sub

    ''' <summary>
    ''' Nests a copy of FieldValue's items inside a second list, so GetGroup returns them still
    ''' wrapped in 5016 and 5017, and Nth with index 1 on the pair returns that inner list.
    ''' </summary>
    Public Shared Sub AddResultBufferToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, ByVal FieldValue As ResultBuffer)
        MyBuff.Add(New TypedValue(5016, -1))
        MyBuff.Add(New TypedValue(5005, FieldName))
        MyBuff.Add(New TypedValue(5016, -1))
        Dim rbc As Integer
        For rbc = 0 To UBound(FieldValue.AsArray)
            MyBuff.Add(New TypedValue(FieldValue.AsArray(rbc).TypeCode, FieldValue.AsArray(rbc).Value))
        Next
        MyBuff.Add(New TypedValue(5017, -1))
        MyBuff.Add(New TypedValue(5017, -1))
    End Sub

    ''' <summary>
    ''' Splices FieldValue's items into MyBuff without any name or wrapping; Nothing adds nothing.
    ''' </summary>
    Public Shared Sub AddResultBufferToResult(ByRef MyBuff As ResultBuffer, ByVal FieldValue As ResultBuffer)
        If FieldValue Is Nothing Then
            Exit Sub
        End If
        Dim rbc As Integer
        For rbc = 0 To UBound(FieldValue.AsArray)
            MyBuff.Add(New TypedValue(FieldValue.AsArray(rbc).TypeCode, FieldValue.AsArray(rbc).Value))
        Next
    End Sub


    ''' <summary>
    ''' Writes the name and an inner list of 5005 strings; Nothing entries are skipped, so the list
    ''' can be shorter than the array, and an empty array gives an empty inner list.
    ''' </summary>
    Public Shared Sub AddStringArrayToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, ByRef strArray As Array)

        MyBuff.Add(New TypedValue(5016, -1))
        MyBuff.Add(New TypedValue(5005, FieldName))
        MyBuff.Add(New TypedValue(5016, -1))
        For i As Integer = 0 To strArray.Length - 1
            If strArray(i) IsNot Nothing Then
                MyBuff.Add(New TypedValue(5005, strArray(i)))
            End If
        Next
        MyBuff.Add(New TypedValue(5017, -1))
        MyBuff.Add(New TypedValue(5017, -1))

    End Sub

End Class
