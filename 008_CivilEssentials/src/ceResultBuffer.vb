Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class ceResultBuffer
    ''' <summary>
    ''' Counts the root-level entries of the first list in the buffer; a named group counts as one
    ''' entry.
    ''' </summary>
    Public Shared Function ListLength(rb As ResultBuffer) As Integer
        'this returns the length of a RESBUF AD list used in 
        'and AD entity's extended data. Each group (including
        'sub lists), regardless of content counts as 1 element
        'in the returned results. If rb is nothing, 0 is returned
        'if it is not a list, it is 0; if it is a point, it is 2 or 3
        'members.
        If rb Is Nothing Then Return 0
        Dim ret As Integer
        Dim MyCount As Integer
        Dim i As Integer
        Dim myDepth As Integer
        MyCount = 0
        'handle point
        'uhg... this is a little dangerous but it appears that ncounting on 2 arrays
        'may be an rb.ListLength of -1, so we need to have it return 2 or three since
        'all lists in AutoCAD have at least 2 (the code and the list length)
        i = rb.AsArray.GetUpperBound(0)
        ' A buffer holding only one point counts its coordinates, 2 or 3, so a point can be read
        ' like a list with Nth.
        If i = 0 Then
            If rb.AsArray(0).TypeCode = Autodesk.AutoCAD.Runtime.LispDataType.Point2d Then
                Return 2
            Else
                'else should be 3d
                If rb.AsArray(0).TypeCode = Autodesk.AutoCAD.Runtime.LispDataType.Point3d Then
                    Return 3
                End If
            End If
        End If
        ' Anything else with fewer than four values, including a lone non-point value, counts 0.
        If i < 3 Then Return 0
        i = 0
        'look for first open
        Do While i < rb.AsArray.GetUpperBound(0) And rb.AsArray(i).TypeCode <> Autodesk.AutoCAD.Runtime.LispDataType.ListBegin
            i += 1
        Loop
        i += 1
        myDepth = 0
        ' The last value is never examined; it is taken to be the closing ListEnd of the outer
        ' list. Example: (("A" 1) ("B" 2)) is LB LB "A" 1 LE LB "B" 2 LE LE, and counting starts
        ' after the first LB and gives 2.
        Do While i < rb.AsArray.GetUpperBound(0)
            Dim TV As TypedValue = rb.AsArray(i)
            ' The count is taken before the depth changes, so a nested ListBegin counts once and
            ' its closing ListEnd, seen at depth 1, does not.
            If myDepth = 0 Then
                'everything over depth 0 is ignored
                'take count at depth 0 regardless of what it is
                MyCount += 1
            End If
            If TV.TypeCode = Autodesk.AutoCAD.Runtime.LispDataType.ListEnd Then
                myDepth -= 1
            ElseIf TV.TypeCode = Autodesk.AutoCAD.Runtime.LispDataType.ListBegin Then
                myDepth += 1
            End If
            i += 1
        Loop
        ret = (MyCount)
        Return (ret)
    End Function
    ''' <summary>
    ''' Returns entry ElementNumber of the root list whole; for a group that is its ListBegin,
    ''' contents and ListEnd.
    ''' </summary>
    Public Shared Function Nth(rb As ResultBuffer, ElementNumber As Integer) As ResultBuffer
        'This one is c compatible where indexing starts at 0, not 1.
        If rb Is Nothing Then Return Nothing
        Dim j As Integer = -1
        Dim i As Integer
        Dim pos As Integer
        Dim LeaveAlone As Integer
        Dim myArray As Autodesk.AutoCAD.DatabaseServices.TypedValue
        Dim RetRes As New ResultBuffer
        'handle point
        i = rb.AsArray.GetUpperBound(0) - 1
        ' i is -1 only for a single-value buffer. A point gives its X, Y or Z as a one-value
        ' buffer under code 5001, the same code as LispDataType.Double; any other index falls
        ' through and returns Nothing.
        If i = -1 Then
            If rb.AsArray(0).TypeCode = Autodesk.AutoCAD.Runtime.LispDataType.Point2d Then
                Dim pt As Point2d = rb.AsArray(0).Value
                If ElementNumber = 0 Then
                    RetRes.Add(New TypedValue(5001, pt.X))
                    Return RetRes
                ElseIf ElementNumber = 1 Then
                    RetRes.Add(New TypedValue(5001, pt.Y))
                    Return RetRes
                End If
            End If
            If rb.AsArray(0).TypeCode = Autodesk.AutoCAD.Runtime.LispDataType.Point3d Then
                Dim pt As Point3d = rb.AsArray(0).Value
                If ElementNumber = 0 Then
                    RetRes.Add(New TypedValue(5001, pt.X))
                    Return RetRes
                ElseIf ElementNumber = 1 Then
                    RetRes.Add(New TypedValue(5001, pt.Y))
                    Return RetRes
                ElseIf ElementNumber = 2 Then
                    RetRes.Add(New TypedValue(5001, pt.Z))
                    Return RetRes
                End If
            End If
        End If
        ' Fewer than four values cannot hold a group, so Nothing.
        If i < 2 Then Return Nothing

        'this is not a real list. Elements that are sub lists (array within array)
        'are ignored here (group codes 1005 and 1006. I will try to add those as I run into them)
        pos = 0
        'look for first open
        Do While pos < i And rb.AsArray(pos).TypeCode <> Autodesk.AutoCAD.Runtime.LispDataType.ListBegin
            pos += 1
        Loop
        pos += 1
        LeaveAlone = 0
        Do While pos <= i
            myArray = rb.AsArray(pos)
            If LeaveAlone = 0 Then
                'count only the entries at the root level
                j += 1
            End If
            If myArray.TypeCode = Autodesk.AutoCAD.Runtime.LispDataType.ListEnd Then
                LeaveAlone -= 1
            End If
            If myArray.TypeCode = Autodesk.AutoCAD.Runtime.LispDataType.ListBegin Then
                LeaveAlone += 1
            End If
            ' j stays at the wanted index while inside that entry, so every value of a nested
            ' group, its closing ListEnd included, is added.
            If j = ElementNumber Then
                'only want the element to be returned and it will be in TypedValue
                RetRes.Add(myArray)
            End If
            pos += 1
        Loop
        ' An index past the last entry gives Nothing; a negative index gives an empty buffer.
        If j >= ElementNumber Then Return RetRes
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the contents of the first root-level group whose name matches GroupName, ignoring
    ''' case, without the group's own brackets or name. A double group yields one Double value.
    ''' Nothing if no group matches.
    ''' </summary>
    Public Shared Function GetGroup(rb As ResultBuffer, GroupName As String) As ResultBuffer
        'this is not a real list. Elements that are sub lists (array within array)
        'are ignored here (group codes 1005 and 1006. I will try to add those as I run into them)
        If rb Is Nothing Then Return Nothing
        Dim i As Integer
        Dim pos As Integer
        Dim j As Integer

        Dim myArray As Autodesk.AutoCAD.DatabaseServices.TypedValue
        Dim RetRes As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = Nothing
        'handle point
        i = rb.AsArray.GetUpperBound(0) - 1
        ' Fewer than six values cannot hold the outer list with a named group.
        If i < 4 Then Return Nothing
        pos = 0
        'look for first open
        Do While pos < i And rb.AsArray(pos).TypeCode <> Autodesk.AutoCAD.Runtime.LispDataType.ListBegin
            pos += 1
        Loop
        pos += 1
        j = 0
        Do While pos <= i
            myArray = rb.AsArray(pos)
            ' 5017 ends a list and 5018 ends a dotted pair; both lower the depth.
            If myArray.TypeCode = 5017 Or myArray.TypeCode = 5018 Then j -= 1
            If myArray.TypeCode = Autodesk.AutoCAD.Runtime.LispDataType.ListBegin Then
                j += 1
                ' j is 1 only directly inside the outer list, whose opening ListBegin was skipped
                ' above.
                If j = 1 Then
                    'we are on a root level list
                    pos += 1
                    If pos < i Then
                        myArray = rb.AsArray(pos)
                        If myArray.TypeCode = Autodesk.AutoCAD.Runtime.LispDataType.Text AndAlso myArray.Value.ToString.ToUpper = GroupName.ToUpper Then
                            RetRes = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
                            pos += 1
                            'start Adding
                            Do While pos <= i And j >= 1
                                myArray = rb.AsArray(pos)
                                If myArray.TypeCode = 5017 Or myArray.TypeCode = 5018 Then
                                    j -= 1
                                ElseIf myArray.TypeCode = Autodesk.AutoCAD.Runtime.LispDataType.ListBegin Then
                                    j += 1
                                End If
                                ' The group's own closing value drops j to 0 and is left out,
                                ' which also ends the loop.
                                If j >= 1 Then RetRes.Add(myArray)
                                pos += 1
                            Loop
                            'kill outer loop
                            pos = i + 1
                        End If
                    End If
                End If
            End If
            pos += 1
        Loop
        Return RetRes
    End Function

    ''' <summary>
    ''' Every named group is written as ListBegin, name, value, ListEnd, the layout GetGroup reads;
    ''' -1 is only a value for the bracket codes.
    ''' </summary>
    Public Shared Sub AddBooleanToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, ByVal FieldValue As Boolean)
        MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin, -1))
        MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, FieldName))
        If FieldValue Then
            ' True is stored as a T atom and false as Nil, so GetGroup returns one of these codes,
            ' not a Boolean.
            MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.T_atom, FieldValue))
        Else
            MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Nil, ""))
        End If
        MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd, -1))
    End Sub
    Public Shared Sub AddObjectToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, ByVal FieldValue As Object)
        'This sub will try to add a standard object type 
        'to a resulbuffer lisplist
        'as a group
        If TypeOf FieldValue Is Decimal Then
            AddDecimalToResult(MyBuff, FieldName, FieldValue)
        ElseIf TypeOf FieldValue Is Integer Then
            AddIntegerToResult(MyBuff, FieldName, FieldValue)
        ElseIf TypeOf FieldValue Is String Then
            AddStringToResult(MyBuff, FieldName, FieldValue)
        ElseIf TypeOf FieldValue Is Double Then
            AddDoubleToResult(MyBuff, FieldName, FieldValue)
        ElseIf TypeOf FieldValue Is Boolean Then
            AddBooleanToResult(MyBuff, FieldName, FieldValue)
        ElseIf TypeOf FieldValue Is ObjectId Then
            AddObjectIdToResult(MyBuff, FieldName, FieldValue)
        End If
    End Sub

    Public Shared Sub Add3dPointToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, ByVal FieldValue As Point3d)
        MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin, -1))
        MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, FieldName))
        MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Point3d, FieldValue))
        MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd, -1))
    End Sub

    Public Shared Sub AddDoubleToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, ByVal FieldValue As Double)
        MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin, -1))
        MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, FieldName))
        MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Double, FieldValue))
        MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd, -1))
    End Sub
    Public Shared Sub AddDecimalToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, ByVal FieldValue As Decimal)
        ' Decimal shares the Double code, so a reader cannot tell it from a Double group.
        AddDoubleToResult(MyBuff, FieldName, CDbl(FieldValue))
    End Sub

    Public Shared Sub AddStringToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, ByVal FieldValue As String)
        MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin, -1))
        MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, FieldName))
        MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, FieldValue))
        MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd, -1))
    End Sub

    Public Shared Sub AddIntegerToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, ByVal FieldValue As Integer)
        MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin, -1))
        MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, FieldName))
        MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Int32, FieldValue))
        MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd, -1))
    End Sub

    Public Shared Sub AddObjectIdToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, ByVal FieldValue As ObjectId)
        MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin, -1))
        MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, FieldName))
        MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ObjectId, FieldValue))
        MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd, -1))
    End Sub
    Public Shared Sub AddResultBufferToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, ByVal FieldValue As ResultBuffer)
        'This is adding a sublist to the result buffer
        MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin, -1))
        MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, FieldName))
        ' The extra brackets keep the whole buffer as one value after the name, so GetGroup
        ' returns it with its ListBegin and ListEnd. FieldValue must not be Nothing here.
        MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin, -1))
        For a = 0 To UBound(FieldValue.AsArray)
            MyBuff.Add(New TypedValue(FieldValue.AsArray(a).TypeCode, FieldValue.AsArray(a).Value))
        Next
        MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd, -1))
        MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd, -1))
    End Sub

    ''' <summary>
    ''' No brackets or name are added; the values join the current list as they are. Nothing adds
    ''' nothing.
    ''' </summary>
    Public Shared Sub AddResultBufferToResult(ByRef MyBuff As ResultBuffer, ByVal FieldValue As ResultBuffer)
        'This one just adds the whole resbuf given as a list to the one it is being passed into
        If FieldValue IsNot Nothing Then
            For a = 0 To UBound(FieldValue.AsArray)
                MyBuff.Add(New TypedValue(FieldValue.AsArray(a).TypeCode, FieldValue.AsArray(a).Value))
            Next
        End If
    End Sub

    Public Shared Sub AddStringArrayToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, ByRef strArray As Array)
        'This is for adding arrays, not sublists
        MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin, -1))
        MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, FieldName))
        MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin, -1))
        For z = 0 To strArray.Length - 1
            ' Nothing entries are skipped, so later strings move up a position; an empty array
            ' gives an empty sublist.
            If strArray(z) IsNot Nothing Then
                MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, strArray(z)))
            End If
        Next
        MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd, -1))
        MyBuff.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd, -1))
    End Sub
End Class
