Imports Autodesk.AutoCAD.DatabaseServices

Module StringExtensions

    'Extension Method for a casting a string to a double
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToDouble(aString As String) As Double
        Dim outDouble As New Double
        outDouble = Double.NaN
        ' When parsing fails, TryParse writes 0 into outDouble, so unparsable or Nothing input
        ' returns 0.
        If Double.TryParse(aString, outDouble) Then
        End If
        Return outDouble
    End Function

    'Extension Method for a casting a string to a boolean
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToBool(aString As String) As Boolean
        Dim outBool As Boolean
        ' Only "True" or "False" text, in any case, parses; anything else returns False.
        If Boolean.TryParse(aString, outBool) Then
        End If
        Return outBool
    End Function

    'Extension Method for a casting a string to an integer
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToInteger(aString As String) As Integer
        Dim outInt As Integer
        ' Non-numeric or out-of-range text returns 0.
        If Integer.TryParse(aString, outInt) Then
        End If
        Return outInt
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function ToObjectId(handle As String) As ObjectId
        Dim result As ObjectId
        Try
            Dim db As Database = HostApplicationServices.WorkingDatabase
            ' The handle text is read as hexadecimal, so "1A3" becomes 419; non-hex text throws
            ' and the result falls to ObjectId.Null.
            Dim valueL As Long = Convert.ToInt64(handle, 16)
            Dim dbHandle As New Handle(valueL)
            ' The lookup is in the working database only and does not create an entry for an
            ' unknown handle; any failure yields ObjectId.Null.
            result = db.GetObjectId(False, dbHandle, 0)
        Catch ex As Exception

            result = ObjectId.Null
        End Try
        Return result
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Function CleanInputForCivil3DName(strIn As String) As String
        Try
            ' For example "A/B;C" becomes "ABC"; Nothing input throws inside Replace and is
            ' returned as Nothing.
            Return strIn.Replace("/", "").Replace("\", "").Replace(Chr(34), "").Replace(";", "").Replace("?", "").Replace("'", "").Replace(",", "").Replace("*", "").Replace("=", "")
        Catch
            Return strIn
        End Try
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Function RemoveNonNumbers(strIn As String) As String
        Try
            ' Keeps digits and periods only, so "-2.00%" becomes "2.00"; Nothing input returns
            ' String.Empty.
            Return System.Text.RegularExpressions.Regex.Replace(strIn, "[^.0-9]", "")
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Function ToPipeGrade(strIn As String) As Double
        Try
            Dim d As Double
            Dim negate As Integer = 1
            ' Parentheses or a minus sign mark a negative grade, e.g. "(2.00%)" and "-2.00%" give
            ' -0.02.
            If (strIn.Contains("(") And strIn.Contains(")")) Or strIn.Contains("-") Then
                negate = -1
            End If
            If strIn.Contains("%") Then
                d = StringExtensions.ToDouble(StringExtensions.RemoveNonNumbers(strIn)) / 100
            Else
                d = StringExtensions.ToDouble(StringExtensions.RemoveNonNumbers(strIn)) / 100 '100% = 1
            End If
            Return d * negate
        Catch ex As Exception
            Return 0
        End Try
    End Function
End Module
