Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.ApplicationServices

Module solleRen_FilterAndData


    ''' <summary>
    ''' 'Takes 2 associations of the same kind and return 1 clean association only containing the data that is in scope
    ''' </summary>
    Function solleRen_MultiAssoc(q_TypedValueOriginalLs As List(Of TypedValue), q_Pattern As String) As List(Of TypedValue)

        ' The input must hold at least one element. Nothing is copied unless element 0 is a
        ' ListBegin with value -1; otherwise an empty list is returned.
        Dim q_TypedValueLs As New List(Of TypedValue)
        Dim q_JumpLine As Boolean = False

        ' This is the depth counter: each ListBegin(-1) adds one and each ListEnd(-1) subtracts
        ' one. The outer list is depth 1 and each association sublist is depth 2.
        Dim q_Open As Integer
        Dim q_Open_1 As Boolean = False

        'Verify we enter the foreach only once
        If q_TypedValueOriginalLs(0).TypeCode = LispDataType.ListBegin AndAlso _
        q_TypedValueOriginalLs(0).Value = -1 Then
            ''-> Only than enter
            q_Open = 0
        For Each q_value2 In q_TypedValueOriginalLs

            'CountOpen
            If Not q_value2.Value Is Nothing _
            Then
                ' Only integer values are compared with -1, so string values never go through a
                ' numeric comparison.
                If q_value2.Value.GetType.FullName = "System.Int32" _
                Or q_value2.Value.GetType.FullName = "System.Int64" Then
                    If q_value2.Value = -1 And q_value2.TypeCode = LispDataType.ListBegin Then

                        q_Open = q_Open + 1

                    End If
                End If
            End If

            'CountClose
            If Not q_value2.Value Is Nothing _
            Then
                If q_value2.Value.GetType.FullName = "System.Int32" _
                Or q_value2.Value.GetType.FullName = "System.Int64" Then
                    If q_value2.Value = -1 And q_value2.TypeCode = LispDataType.ListEnd Then

                        q_Open = q_Open - 1

                    End If
                End If
            End If

            'Verify if the value correspond to what we are looking for
            If Not q_value2.Value Is Nothing _
            Then
                ' Only values of the pattern's type are compared, and only inside a sublist at
                ' depth 2.
                If q_value2.Value.GetType.Name = q_Pattern.GetType.Name Then
                    If q_value2.Value = q_Pattern And q_Open = 2 Then

                        q_TypedValueLs.Add(New TypedValue(LispDataType.ListBegin, -1))
                        q_JumpLine = True

                    End If
                End If
            End If

            'To close when we go down to only 1 open
            If q_JumpLine = True And q_Open = 1 Then

                ' Depth 1 means the matched sublist just closed. A ListEnd is written here and
                ' copying stops, so the original ListEnd is not copied twice.
                q_TypedValueLs.Add(New TypedValue(LispDataType.ListEnd, -1))
                q_JumpLine = False

            End If

            'To take out the lines
            If q_JumpLine = True Then
                ' The outer ListBegin is written once, before the first copied value, and it is
                ' closed after the loop only if a match was found. For example, (("APP" 1 2)
                ' ("OTHER" 3)) with "APP" gives (("APP" 1 2)). Values in a sublist before the
                ' matching string are dropped.
                If Not q_Open_1 = True Then
                    q_TypedValueLs.Add(New TypedValue(LispDataType.ListBegin, -1))
                    q_Open_1 = True
                End If
                q_TypedValueLs.Add(q_value2)
            End If

        Next

        End If
        If q_Open_1 = True Then
            q_TypedValueLs.Add(New TypedValue(LispDataType.ListEnd, -1))
        End If

        Return q_TypedValueLs

    End Function

    ''' <summary>
    ''' 'Takes 2 associations of the same kind and return 1 clean association only containing the data that is in scope
    ''' </summary>
    Function solleRen_MultiAssoc(q_TypedValueOriginalLs() As TypedValue, q_Pattern As String) As List(Of TypedValue)

        Dim q_Out As List(Of TypedValue)
        q_Out = solleRen_MultiAssoc(solleRen_TypedValueArray2Ls(q_TypedValueOriginalLs), q_Pattern)
        Return q_Out

    End Function

    ''' <summary>
    ''' Returns a clean array list containing only the data inside the association application name
    ''' </summary>
    Function solleRen_CleanAssoc(q_TypedValueLsOper As List(Of TypedValue), q_Pattern As String) As ArrayList

        'Return Value
        Dim q_Arr As New ArrayList

        'Variables
        Dim q_Open As Integer
        Dim q_Open_1 As Boolean = False
        ' Only the first sublist that matches q_Pattern is read; later matches are ignored.
        Dim q_Open_2 As Boolean = True

        'Verify we enter the foreach only once
        If q_TypedValueLsOper(0).TypeCode = LispDataType.ListBegin AndAlso _
        q_TypedValueLsOper(0).Value = -1 Then
            ''-> Only than enter
            q_Open = 0
        For Each q_value2 In q_TypedValueLsOper

            'CountOpen
            If Not q_value2.Value Is Nothing _
            Then
                If q_value2.Value.GetType.FullName = "System.Int32" _
                Or q_value2.Value.GetType.FullName = "System.Int64" Then
                    If q_value2.Value = -1 And q_value2.TypeCode = LispDataType.ListBegin Then

                        q_Open = q_Open + 1

                    End If
                End If
            End If

            'CountClose
            If Not q_value2.Value Is Nothing _
            Then
                If q_value2.Value.GetType.FullName = "System.Int32" _
                Or q_value2.Value.GetType.FullName = "System.Int64" Then
                    If q_value2.Value = -1 And q_value2.TypeCode = LispDataType.ListEnd Then

                        q_Open = q_Open - 1

                    End If
                End If
            End If

            'If we find somrthing else than -1 with an open=1 then we do not add the next lines
            If q_Open_1 = True And q_Open = 1 Then
                q_Open_1 = False
            End If

            ''Fill the Arraylist
            Dim q_Pattern3 As String
            ' Adding comes before the match test, so the application name itself is not in the
            ' result. Nested list markers inside the sublist are added as -1 values. For example,
            ' (("APP" 5 "x") ("APP" 7)) gives {5, "x"}.
            If q_Open_1 = True Then
                q_Arr.Add(q_value2.Value)
            End If

            'Verify if the value correspond to what we are looking for
            q_Pattern3 = q_Pattern.GetType.Name
            If Not q_value2.Value Is Nothing _
            Then
                If q_value2.Value.GetType.Name = q_Pattern3 Then
                    If q_value2.Value = q_Pattern And q_Open = 2 And q_Open_2 = True Then

                        q_Open_1 = True
                        q_Open_2 = False

                    End If
                End If
            End If

        Next

        End If

        'Exit function
        Return q_Arr

    End Function

    ''' <summary>
    ''' Returns a clean array list containing only the data inside the association application name
    ''' </summary>
    Function solleRen_CleanAssoc(q_TypedValueLsOper() As TypedValue, q_Pattern As String) As ArrayList

        'Return Value
        Dim q_Out As ArrayList
        q_Out = solleRen_CleanAssoc(solleRen_TypedValueArray2Ls(q_TypedValueLsOper), q_Pattern)
        Return q_Out

    End Function

    ''' <summary>
    ''' Conversion function
    ''' </summary>
    Function solleRen_TypedValueArray2Ls(q_TypedValueLsOper() As TypedValue) As List(Of TypedValue)

        Dim q_Out As New List(Of TypedValue)
        For Each q_Num As TypedValue In q_TypedValueLsOper
            q_Out.Add(q_Num)
        Next
        Return q_Out

    End Function

    ''' <summary>
    ''' Test in an easy way to use typed value for boolean
    ''' </summary>
    Function solleRen_DxfBool(q_2Check As Boolean) As Integer

        ' This returns a LispDataType code, not 1 or 0: T_atom for True and Nil for False.
        If q_2Check = True Then
            Return LispDataType.T_atom
        Else
            Return LispDataType.Nil
        End If

    End Function

    ''' <summary>
    ''' Takes an arraylist and nested lists and return a cleaner association based on the q_Pattern application name
    ''' </summary>
    Function solleRen_AssocArrayList(q_ArrIn As ArrayList, q_Pattern As Object) As ArrayList

        Dim q_ArrOut As New ArrayList
        For Each q_Value In q_ArrIn
            ' Elements that are not ArrayLists are dropped.
            If q_Value.GetType.Name = "ArrayList" Then
                Dim q_ArrayList2 As ArrayList = q_Value
                ' Each nested ArrayList must hold at least one element. The type check limits the
                ' = comparison to values of the same type.
                If q_ArrayList2(0).GetType.Name = q_Pattern.GetType.Name Then
                    If q_ArrayList2(0) = q_Pattern Then
                        ' The matching inner ArrayList is added by reference, not copied.
                        q_ArrOut.Add(q_ArrayList2)
                    End If
                End If
            End If
        Next
        Return q_ArrOut

    End Function

End Module
