' Builds new selection-filter lists of TypedValue from existing ones, extracts values from them,
' and filters ArrayLists of records by their first element. Both Assoc routines walk a list that
' must begin with the opening marker (type code 5016, value -1). They track nesting depth by
' counting 5016/-1 as an opening and 5017/-1 as a closing, and act on the depth-two group whose
' string value matches the pattern. Option Compare Text makes every string comparison with = here
' case-insensitive. The array overloads only convert their input to a list and delegate.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Module solleRen_FilterAndData

#Region "Selection Filter creation routines"
    ''' <summary>
    ''' Copies every depth-two group that contains the pattern into a new list. Each match emits an
    ''' opening marker, then the matched entry and the rest of its group, then a closing marker in
    ''' place of the entry that returns depth to one. Entries of the group that come before the
    ''' match are dropped. For example, opening, opening, (w,"R"), (x,"P"), (y,"Q"), closing,
    ''' closing with pattern "P" gives opening, opening, (x,"P"), (y,"Q"), closing, closing.
    ''' </summary>
    Public Function solleRen_MultiAssoc(q_TypedValueOriginalLs As List(Of TypedValue), q_Pattern As String) As List(Of TypedValue)

        Dim ret_TypedValueCleanList As New List(Of TypedValue)

        Dim cnt_Tolerance As Integer

        Dim cnt_ToleranceTest1 As Boolean = False
        Dim cnt_ToleranceTest2 As Boolean = False

        '-4,"<AND"
        If q_TypedValueOriginalLs(0).TypeCode = 5016 AndAlso q_TypedValueOriginalLs(0).Value = -1 Then


            cnt_Tolerance = 0

            ' Only Int32 and Int64 values count toward depth, so markers holding any other numeric
            ' type are ignored.
            For Each item As TypedValue In q_TypedValueOriginalLs
                If item.Value IsNot Nothing Then
                    If item.Value.GetType.FullName = "System.Int32" Or item.Value.GetType.FullName = "System.Int64" Then
                        If item.Value = -1 And item.TypeCode = 5016 Then
                            cnt_Tolerance = cnt_Tolerance + 1
                        End If
                    End If
                End If

                If item.Value IsNot Nothing Then
                    If item.Value.GetType.FullName = "System.Int32" Or item.Value.GetType.FullName = "System.Int64" Then
                        If item.Value = -1 And item.TypeCode = 5017 Then
                            cnt_Tolerance = cnt_Tolerance - 1
                        End If
                    End If
                End If

                If item.Value IsNot Nothing Then
                    ' Only String-valued entries can match, since their runtime type name must
                    ' equal that of the pattern.
                    If item.Value.GetType.Name = q_Pattern.GetType.Name Then 'equalize the types

                        'NOTE THIS TYPE {-4,"<AND"} {-4,"<NOT"}
                        'the pattern      ----------> {8, "@S1@0"} 
                        'this is the match                          ^

                        If item.Value = q_Pattern And cnt_Tolerance = 2 Then
                            'the order is vital because AUTOCAD is messy on selection filters
                            ret_TypedValueCleanList.Add(New TypedValue(5016, -1))

                            cnt_ToleranceTest1 = True
                        End If
                    End If
                End If


                ' This runs before the copy below, so the entry that returns depth to one is
                ' replaced by a fresh closing marker rather than copied.
                If cnt_ToleranceTest1 = True And cnt_Tolerance = 1 Then
                    'the order is vital because AUTOCAD is messy on selection filters
                    ret_TypedValueCleanList.Add(New TypedValue(5017, -1))

                    cnt_ToleranceTest1 = False
                End If

                If cnt_ToleranceTest1 = True Then
                    'the order is vital because AUTOCAD is messy on selection filters
                    If cnt_ToleranceTest2 = False Then
                        ret_TypedValueCleanList.Add(New TypedValue(5016, -1))
                        cnt_ToleranceTest2 = True
                    End If

                    ret_TypedValueCleanList.Add(item)

                End If

            Next


        End If

        ' Closes the outer wrapper. With no match nothing is appended, and the result stays empty.
        If cnt_ToleranceTest2 = True Then
            ret_TypedValueCleanList.Add(New TypedValue(5017, -1))
        End If

        Return ret_TypedValueCleanList
    End Function

    Public Function solleRen_MultiAssoc(q_TypedValueOriginalLs() As TypedValue, q_Pattern As String) As List(Of TypedValue)
        Return solleRen_MultiAssoc(solleRen_TypedValueArray2Ls(q_TypedValueOriginalLs), q_Pattern)
    End Function

    ''' <summary>
    ''' Returns the bare Value of every entry after the first depth-two pattern match, up to but not
    ''' including the entry that returns depth to one. Type codes are discarded and later matches
    ''' are ignored. With opening, opening, (x,"P"), (y,"Q"), closing, closing and pattern "P", the
    ''' result holds only "Q".
    ''' </summary>
    Public Function solleRen_CleanAssoc(q_TypedValueLsOper As List(Of TypedValue), q_Pattern As String) As ArrayList

        Dim ret_TypedValueCleanList As New ArrayList

        Dim cnt_Tolerance As Integer

        Dim cnt_ToleranceTest1 As Boolean = False
        Dim cnt_ToleranceTest2 As Boolean = True

        '-4,"<AND"
        If q_TypedValueLsOper(0).TypeCode = 5016 AndAlso q_TypedValueLsOper(0).Value = -1 Then


            cnt_Tolerance = 0

            For Each item As TypedValue In q_TypedValueLsOper
                If item.Value IsNot Nothing Then
                    If item.Value.GetType.FullName = "System.Int32" Or item.Value.GetType.FullName = "System.Int64" Then
                        If item.Value = -1 And item.TypeCode = 5016 Then
                            cnt_Tolerance = cnt_Tolerance + 1
                        End If
                    End If
                End If

                If item.Value IsNot Nothing Then
                    If item.Value.GetType.FullName = "System.Int32" Or item.Value.GetType.FullName = "System.Int64" Then
                        If item.Value = -1 And item.TypeCode = 5017 Then
                            cnt_Tolerance = cnt_Tolerance - 1
                        End If
                    End If
                End If

                If cnt_ToleranceTest1 = True And cnt_Tolerance = 1 Then
                    cnt_ToleranceTest1 = False
                End If

                ' The add comes after the stop check and before match detection, so neither the
                ' matched entry nor the closing entry is included.
                If cnt_ToleranceTest1 = True Then
                    ret_TypedValueCleanList.Add(item.Value)
                End If


                If item.Value IsNot Nothing Then
                    If item.Value.GetType.Name = q_Pattern.GetType.Name Then 'equalize the types

                        'NOTE THIS TYPE {-4,"<AND"} {-4,"<NOT"}
                        'the pattern      ----------> {8, "@S1@0"} 
                        'this is the match                          ^

                        If item.Value = q_Pattern And cnt_Tolerance = 2 And cnt_ToleranceTest2 = True Then
                            cnt_ToleranceTest1 = True
                            ' Clearing cnt_ToleranceTest2 means only the first match starts a
                            ' copy.
                            cnt_ToleranceTest2 = False
                        End If
                    End If
                End If


            Next


        End If

        Return ret_TypedValueCleanList
    End Function


    Public Function solleRen_CleanAssoc(q_TypedValueLsOper() As TypedValue, q_Pattern As String) As ArrayList
        Return solleRen_CleanAssoc(solleRen_TypedValueArray2Ls(q_TypedValueLsOper), q_Pattern)
    End Function

    ''' <summary>
    ''' Returns a new list holding the array's entries in the same order. CType is an identity
    ''' conversion here.
    ''' </summary>
    Public Function solleRen_TypedValueArray2Ls(q_TypedValueLsOper() As TypedValue) As List(Of TypedValue)
        Dim ret_TypedValueCleanList As New List(Of TypedValue)

        For Each u In q_TypedValueLsOper
            ret_TypedValueCleanList.Add(CType(u, TypedValue))
        Next

        Return ret_TypedValueCleanList

    End Function

    Public Function solleRen_DxfBool(q_2Check As Boolean) As Integer

        If q_2Check Then
            Return 5021
        Else
            Return 5019
        End If

    End Function
#End Region


    ''' <summary>
    ''' Keeps each inner ArrayList whose first element has the same runtime type name as q_Pattern
    ''' and compares equal to it. Entries that are not ArrayLists are skipped, and the inner lists
    ''' are returned by reference. With pattern "LAYER1", {"Layer1", 5} and {"layer1", 7} are kept
    ''' under Option Compare Text, but {3, "x"} is not.
    ''' </summary>
    Public Function solleRen_AssocArrayList(ByVal q_ArrIn As ArrayList, q_Pattern As Object) As ArrayList
        Dim ret_ArrayList As New ArrayList
        For Each li As Object In q_ArrIn
            If li.GetType().Name = "ArrayList" Then
                Dim aqBuff As ArrayList = CType(li, ArrayList)
                ' An empty inner ArrayList makes Item(0) throw. The type-name check keeps the
                ' late-bound = below from comparing values of different types.
                If aqBuff.Item(0).GetType().Name = q_Pattern.GetType().Name Then
                    If aqBuff.Item(0) = q_Pattern Then
                        ret_ArrayList.Add(aqBuff)
                    End If
                End If
            End If

        Next

        Return ret_ArrayList

    End Function

End Module
