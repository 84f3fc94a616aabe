Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports System.Windows

''' <summary>
''' Builds and reads nested Lisp lists held in a ResultBuffer. Each named field is written as
''' ListBegin, a Text name, the value and ListEnd. The readers walk the flat entries and track
''' nesting depth by counting ListBegin and ListEnd.
''' </summary>
Public Class ceResultBuffer

    ''' <summary>
    ''' Returns the number of elements in a ResultBuffer by examining the list 
    ''' in the ResultBuffer.  Also gets the number of elements in a non-list 
    ''' ResultBuffer, the types of which are listed at the AutoCAD help for 
    ''' the '.Rbnext' function in AutoLISP
    ''' </summary>
    ''' <param name="rb"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ListLength(ByVal rb As ResultBuffer) As Integer
        Dim Cnt As Object = 0
        Dim UB As Integer = rb.AsArray().GetUpperBound(0)

        'Test for non-list buffer
        If UB = 0 Then
            ' A single-entry buffer holding a point is treated as a list of its coordinates,
            ' giving 2 for a Point2d and 3 for a Point3d. Any other single entry falls through to
            ' the check below and gives 0.
            If rb.AsArray()(0).TypeCode = LispDataType.Point2d Then
                Return 2
            ElseIf rb.AsArray()(0).TypeCode = LispDataType.Point3d Then
                Return 3
            End If
        End If
        ' Fewer than four entries are treated as holding no list, so the count is 0.
        If UB < 3 Then
            Return 0
        End If

        'Find the beginning of the list
        Dim K As Integer = 0
        ' If there is no ListBegin, K stops at UB and the counting loop below never runs, so 0 is
        ' returned.
        Do Until K >= UB Or rb.AsArray()(K).TypeCode = LispDataType.ListBegin
            K += 1
        Loop

        K += 1
        Dim nLevel As Integer = 0
        ' K < UB leaves out the last entry, which is taken to be the ListEnd closing the outer
        ' list.
        Do While K < UB
            Dim ThisPoint As TypedValue = rb.AsArray()(K)

            'Increment the element counter if the current depth level is 0 because
            'any code not inside a list is a complete entity
            If nLevel = 0 Then
                ' Counting happens before the depth change below, so a nested list counts once at
                ' its ListBegin and nothing inside it adds to the count. Example: ListBegin, "A",
                ' ListBegin, 1, 2, ListEnd, ListEnd gives 2.
                Cnt += 1
            End If

            If ThisPoint.TypeCode = LispDataType.ListEnd Then
                nLevel -= 1
            ElseIf ThisPoint.TypeCode = LispDataType.ListBegin Then
                nLevel += 1
            End If
            K += 1
        Loop

        Return Cnt
    End Function

    ''' <summary>
    ''' Gets the nth elements from the ResultBuffer list
    ''' </summary>
    ''' <param name="rb"></param>
    ''' <param name="ElementNumber">The element number of the element within the list depth of the container list.
    ''' This list always starts counting at 0.  This function returns the coordinates as a 2d or 3d point with 
    ''' 1 or 2 elements depending on the type of element.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Nth(ByVal rb As ResultBuffer, ByVal ElementNumber As Integer) As ResultBuffer
        If rb Is Nothing Then Return Nothing
        ' Cnt starts at -1 so that the first top-level element is numbered 0.
        Dim Cnt As Object = -1
        Dim ResultArray As New ResultBuffer

        'Find the beginning of the list
        Dim UB As Integer = rb.AsArray().GetUpperBound(0) - 1

        'Test for non-list buffer
        If UB = -1 Then
            ' For a single-entry point buffer, element 0, 1 (and 2 for a Point3d) returns the X, Y
            ' or Z coordinate as a one-entry Double buffer. Any other ElementNumber falls through
            ' and returns Nothing, because UB is below 2.
            If rb.AsArray()(0).TypeCode = LispDataType.Point2d Then
                Dim P2d As Point2d = CType(rb.AsArray()(0).Value, Point2d)
                If ElementNumber = 0 Then
                    ResultArray.Add(New TypedValue(LispDataType.Double, CType(P2d.X, Double)))
                    Return ResultArray
                ElseIf ElementNumber = 1 Then
                    ResultArray.Add(New TypedValue(LispDataType.Double, CType(P2d.Y, Double)))
                    Return ResultArray
                End If
            ElseIf rb.AsArray()(0).TypeCode = LispDataType.Point3d Then
                Dim P3d As Point3d = CType(rb.AsArray()(0).Value, Point3d)
                If ElementNumber = 0 Then
                    ResultArray.Add(New TypedValue(LispDataType.Double, CType(P3d.X, Double)))
                    Return ResultArray
                ElseIf ElementNumber = 1 Then
                    ResultArray.Add(New TypedValue(LispDataType.Double, CType(P3d.Y, Double)))
                    Return ResultArray
                ElseIf ElementNumber = 2 Then
                    ResultArray.Add(New TypedValue(LispDataType.Double, CType(P3d.Z, Double)))
                    Return ResultArray
                End If
            End If
        End If
        ' UB here is the index before the closing ListEnd, so buffers of three or fewer entries
        ' return Nothing.
        If UB < 2 Then Return Nothing
        Dim K As Integer = 0
        Do Until K >= UB Or rb.AsArray()(K).TypeCode = LispDataType.ListBegin
            K += 1
        Loop

        K += 1
        Dim nLevel As Integer = 0
        ' K <= UB stops one short of the last entry, which is the outer ListEnd.
        Do While K <= UB
            Dim ThisPoint As TypedValue = rb.AsArray()(K)

            'Increment the element counter if the current depth level is 0 because
            'any code not inside a list is a complete entity
            If nLevel = 0 Then
                Cnt += 1
            End If
            If ThisPoint.TypeCode = LispDataType.ListEnd Then
                nLevel -= 1
            End If
            If ThisPoint.TypeCode = LispDataType.ListBegin Then
                nLevel += 1
            End If

            ' The depth is updated before this test, so every entry is copied while Cnt equals
            ' ElementNumber. A nested element therefore comes back whole, with its own ListBegin
            ' and ListEnd.
            If Cnt = ElementNumber Then
                ResultArray.Add(ThisPoint)
            End If

            K += 1
        Loop

        ' Cnt ends at the number of top-level elements minus one, so an ElementNumber at or past
        ' the count returns Nothing. Example: three elements leave Cnt at 2, and ElementNumber 3
        ' returns Nothing.
        If Cnt >= ElementNumber Then
            Return ResultArray
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns an item from a group by searching for the group name
    ''' </summary>
    ''' <param name="GroupName">The name of the item to find</param>
    ''' <param name="rb">The incoming resultbuffer to search within</param>
    ''' <returns>A ResultBuffer item (which may be a collection) of the group 
    ''' that matched the 'GroupName'</returns>
    ''' <remarks>The items are named by the first element in the group.  For example, if 
    ''' the group name is not known, but you want a point group, you could search for 
    ''' 'Points' as the item name.</remarks>
    Public Shared Function GetGroup(ByVal rb As ResultBuffer, ByVal GroupName As String) As ResultBuffer
        If rb Is Nothing Then Return Nothing
        Dim ResultArray As ResultBuffer = Nothing

        'Find the beginning of the list
        Dim UB As Integer = rb.AsArray().GetUpperBound(0) - 1
        ' Buffers of five or fewer entries return Nothing.
        If UB < 4 Then Return Nothing
        Dim K As Integer = 0
        Do Until K >= UB Or rb.AsArray()(K).TypeCode = LispDataType.ListBegin
            K += 1
        Loop

        K += 1
        Dim nLevel As Integer = 0
        Do While K <= UB
            Dim ThisPoint As TypedValue = rb.AsArray()(K)

            ' A DottedPair marker closes a level the same way ListEnd does.
            If ThisPoint.TypeCode = LispDataType.ListEnd Or ThisPoint.TypeCode = LispDataType.DottedPair Then
                nLevel -= 1
            End If
            If ThisPoint.TypeCode = LispDataType.ListBegin Then
                nLevel += 1

                ' Only lists directly inside the outer list are candidate groups. Names inside
                ' deeper lists are not searched.
                If nLevel = 1 Then
                    K += 1
                    If K < UB Then
                        ThisPoint = rb.AsArray()(K)
                        ' A group is named by its first entry, which must be Text. The match
                        ' ignores case, and the first matching group is returned.
                        If ThisPoint.TypeCode = LispDataType.Text Then

                            'There is a string list - check if first element
                            If ThisPoint.Value.ToString().ToUpper() = GroupName.ToUpper Then
                                'When we get the correct key
                                'create the result buffer, and start filling it up
                                ResultArray = New ResultBuffer()
                                ' Copying starts after the name, so the name itself is not in the
                                ' result.
                                K += 1
                                While K <= UB And nLevel >= 1
                                    ThisPoint = rb.AsArray()(K)
                                    If ThisPoint.TypeCode = LispDataType.ListEnd Or ThisPoint.TypeCode = LispDataType.DottedPair Then
                                        nLevel -= 1
                                    ElseIf ThisPoint.TypeCode = LispDataType.ListBegin Then
                                        nLevel += 1
                                    End If

                                    ' The ListEnd that brings the depth back to 0 closes the group
                                    ' and is not copied. Example: ("Points" (1 2)) returns
                                    ' ListBegin, 1, 2, ListEnd, and ("Flag" T) returns only T.
                                    If nLevel >= 1 Then
                                        ResultArray.Add(ThisPoint)
                                    End If
                                    K += 1
                                End While

                                Return ResultArray
                            End If
                        End If
                    End If
                End If
            End If

            K += 1
        Loop

        ' Reached only when no top-level group has a matching name.
        Return Nothing
    End Function

    ''' <summary>
    ''' Adds the boolean value to the result in the format of ({FIELDNAME} FIELDVALUE)
    ''' </summary>
    ''' <param name="MyBuff">The source buffer to add the name/value pair to</param>
    ''' <param name="FieldName">the name of the field to add to the list.  This will 
    ''' be written as ({FieldName} FieldValue) in the list.</param>
    ''' <param name="FieldValue"></param>
    ''' <remarks></remarks>
    Public Shared Sub AddBooleanToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, _
                                      ByVal FieldValue As Boolean)
        ' Written as (FieldName T) when true and (FieldName nil) when false, so Lisp code reads a
        ' real boolean.
        MyBuff.Add(New TypedValue(LispDataType.ListBegin, -1))
        MyBuff.Add(New TypedValue(LispDataType.Text, FieldName))
        If FieldValue Then
            MyBuff.Add(New TypedValue(LispDataType.T_atom, FieldValue))
        Else
            MyBuff.Add(New TypedValue(LispDataType.Nil, ""))
        End If
        MyBuff.Add(New TypedValue(LispDataType.ListEnd, -1))
    End Sub

    ''' <summary>
    ''' Adds the object value to the result finding the best variant type
    ''' </summary>
    ''' <param name="MyBuff">The source buffer to add the name/value pair to</param>
    ''' <param name="FieldName">the name of the field to add to the list.  This will 
    ''' be written as ({FieldName} FieldValue) in the list.</param>
    ''' <param name="FieldValue"></param>
    ''' <remarks></remarks>
    Public Shared Sub AddObjectToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, _
                                      ByVal FieldValue As Object)
        ' A value of any other type, including Nothing, adds nothing to the buffer.
        If TypeOf FieldValue Is Decimal Then
            AddDecimalToResult(MyBuff, FieldName, CType(FieldValue, Decimal))
        ElseIf TypeOf FieldValue Is Integer Then
            AddIntegerToResult(MyBuff, FieldName, CType(FieldValue, Integer))
        ElseIf TypeOf FieldValue Is String Then
            AddStringToResult(MyBuff, FieldName, CType(FieldValue, String))
        ElseIf TypeOf FieldValue Is Double Then
            AddDoubleToResult(MyBuff, FieldName, CType(FieldValue, Double))
        ElseIf TypeOf FieldValue Is Boolean Then
            AddBooleanToResult(MyBuff, FieldName, CType(FieldValue, Boolean))
        ElseIf TypeOf FieldValue Is ObjectId Then
            AddObjectIdToResult(MyBuff, FieldName, CType(FieldValue, ObjectId))
        End If
    End Sub


    ''' <summary>
    ''' Adds the value of a Point3d to the result buffer
    ''' </summary>
    ''' <param name="MyBuff">The source buffer to add the name/value pair to</param>
    ''' <param name="FieldName">the name of the field to add to the list.  This will 
    ''' be written as ({FieldName} FieldValue) in the list.</param>
    ''' <param name="FieldValue">The value to add the field</param>
    ''' <remarks></remarks>
    Public Shared Sub Add3dPointToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, _
                                      ByVal FieldValue As Point3d)
        MyBuff.Add(New TypedValue(LispDataType.ListBegin, -1))
        MyBuff.Add(New TypedValue(LispDataType.Text, FieldName))

        MyBuff.Add(New TypedValue(LispDataType.Point3d, FieldValue))
        MyBuff.Add(New TypedValue(LispDataType.ListEnd, -1))

    End Sub

    ''' <summary>
    ''' Adds the value of a Double to the result buffer
    ''' </summary>
    ''' <param name="MyBuff">The source buffer to add the name/value pair to</param>
    ''' <param name="FieldName">the name of the field to add to the list.  This will 
    ''' be written as ({FieldName} FieldValue) in the list.</param>
    ''' <param name="FieldValue">The value to add the field</param>
    ''' <remarks></remarks>
    Public Shared Sub AddDoubleToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, _
                                      ByVal FieldValue As Double)
        MyBuff.Add(New TypedValue(LispDataType.ListBegin, -1))
        MyBuff.Add(New TypedValue(LispDataType.Text, FieldName))

        MyBuff.Add(New TypedValue(LispDataType.Double, FieldValue))
        MyBuff.Add(New TypedValue(LispDataType.ListEnd, -1))

    End Sub

    ''' <summary>
    ''' Adds the value of a Decimal to the result buffer
    ''' </summary>
    ''' <param name="MyBuff">The source buffer to add the name/value pair to</param>
    ''' <param name="FieldName">the name of the field to add to the list.  This will 
    ''' be written as ({FieldName} FieldValue) in the list.</param>
    ''' <param name="FieldValue">The value to add the field</param>
    ''' <remarks></remarks>
    Public Shared Sub AddDecimalToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, _
                                      ByVal FieldValue As Decimal)
        AddDoubleToResult(MyBuff, FieldName, CDbl(FieldValue))
    End Sub

    ''' <summary>
    ''' Adds the value of a String to the result buffer
    ''' </summary>
    ''' <param name="MyBuff">The source buffer to add the name/value pair to</param>
    ''' <param name="FieldName">the name of the field to add to the list.  This will 
    ''' be written as ({FieldName} FieldValue) in the list.</param>
    ''' <param name="FieldValue">The value to add the field</param>
    ''' <remarks></remarks>
    Public Shared Sub AddStringToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, _
                                      ByVal FieldValue As String)
        MyBuff.Add(New TypedValue(LispDataType.ListBegin, -1))
        MyBuff.Add(New TypedValue(LispDataType.Text, FieldName))

        MyBuff.Add(New TypedValue(LispDataType.Text, FieldValue))
        MyBuff.Add(New TypedValue(LispDataType.ListEnd, -1))

    End Sub

    ''' <summary>
    ''' Adds the value of a Integer to the result buffer
    ''' </summary>
    ''' <param name="MyBuff">The source buffer to add the name/value pair to</param>
    ''' <param name="FieldName">the name of the field to add to the list.  This will 
    ''' be written as ({FieldName} FieldValue) in the list.</param>
    ''' <param name="FieldValue">The value to add the field</param>
    ''' <remarks></remarks>
    Public Shared Sub AddIntegerToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, _
                                      ByVal FieldValue As Integer)
        MyBuff.Add(New TypedValue(LispDataType.ListBegin, -1))
        MyBuff.Add(New TypedValue(LispDataType.Text, FieldName))

        MyBuff.Add(New TypedValue(LispDataType.Int32, FieldValue))
        MyBuff.Add(New TypedValue(LispDataType.ListEnd, -1))

    End Sub

    ''' <summary>
    ''' Adds the value of an ObjectID to the result buffer
    ''' </summary>
    ''' <param name="MyBuff">The source buffer to add the name/value pair to</param>
    ''' <param name="FieldName">the name of the field to add to the list.  This will 
    ''' be written as ({FieldName} FieldValue) in the list.</param>
    ''' <param name="FieldValue">The value to add the field</param>
    ''' <remarks></remarks>
    Public Shared Sub AddObjectIdToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, _
                                      ByVal FieldValue As ObjectId)
        MyBuff.Add(New TypedValue(LispDataType.ListBegin, -1))
        MyBuff.Add(New TypedValue(LispDataType.Text, FieldName))

        MyBuff.Add(New TypedValue(LispDataType.ObjectId, FieldValue))
        MyBuff.Add(New TypedValue(LispDataType.ListEnd, -1))

    End Sub

    ''' <summary>
    ''' Adds the an embedded result buffer to the result buffer thereby creating a group
    ''' </summary>
    ''' <param name="MyBuff">The source buffer to add the name/value pair to</param>
    ''' <param name="FieldName">the name of the field to add to the list.  This will 
    ''' be written as ({FieldName} FieldValue) in the list.</param>
    ''' <param name="FieldValue">The value to add the field</param>
    ''' <remarks></remarks>
    Public Shared Sub AddResultBufferToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, _
                                      ByVal FieldValue As ResultBuffer)
        MyBuff.Add(New TypedValue(LispDataType.ListBegin, -1))
        MyBuff.Add(New TypedValue(LispDataType.Text, FieldName))

        ' The copied entries sit in their own nested list, giving (FieldName (entries...)). The
        ' two ListEnds close the inner list and then the outer one.
        MyBuff.Add(New TypedValue(LispDataType.ListBegin, -1))
        For I As Integer = 0 To UBound(FieldValue.AsArray())
            ' Each entry is rebuilt as a new TypedValue with the same type code and value.
            MyBuff.Add(New TypedValue(CInt(FieldValue.AsArray()(I).TypeCode), FieldValue.AsArray()(I).Value))
        Next
        MyBuff.Add(New TypedValue(LispDataType.ListEnd, -1))
        MyBuff.Add(New TypedValue(LispDataType.ListEnd, -1))

    End Sub

    ''' <summary>
    ''' Adds the an embedded result buffer without a group name to the result buffer thereby creating a group
    ''' </summary>
    ''' <param name="MyBuff">The source buffer to add the name/value pair to</param>
    ''' <param name="FieldValue">The value to add the field</param>
    ''' <remarks></remarks>
    Public Shared Sub AddResultBufferToResult(ByRef MyBuff As ResultBuffer, ByVal FieldValue As ResultBuffer)
        ' Unlike the named overload, entries are appended flat with no enclosing list or name, and
        ' Nothing adds nothing.
        If FieldValue IsNot Nothing Then
            For I As Integer = 0 To UBound(FieldValue.AsArray())
                MyBuff.Add(New TypedValue(CInt(FieldValue.AsArray()(I).TypeCode), FieldValue.AsArray()(I).Value))
            Next
        End If

    End Sub
    ''' <summary>
    ''' Adds the value of a String array to the result buffer
    ''' </summary>
    ''' <param name="MyBuff">The source buffer to add the name/value pair to</param>
    ''' <param name="FieldName">the name of the field to add to the list.  This will 
    ''' be written as ({FieldName} FieldValue) in the list.</param>
    ''' <param name="strArray">The value to add the field</param>
    ''' <remarks></remarks>
    Public Shared Sub AddStringArrayToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, _
                                      ByRef strArray As Array)
        MyBuff.Add(New TypedValue(LispDataType.ListBegin, -1))
        MyBuff.Add(New TypedValue(LispDataType.Text, FieldName))
        MyBuff.Add(New TypedValue(LispDataType.ListBegin, -1))
        For I As Integer = 0 To strArray.Length - 1
            ' Nothing elements are skipped, so the inner list can be shorter than the array. An
            ' empty array gives (FieldName ()).
            If strArray(I) IsNot Nothing Then MyBuff.Add(New TypedValue(LispDataType.Text, strArray(I)))
        Next
        MyBuff.Add(New TypedValue(LispDataType.ListEnd, -1))
        MyBuff.Add(New TypedValue(LispDataType.ListEnd, -1))

    End Sub

End Class
