Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices

Module StringExtensions

    <System.Runtime.CompilerServices.Extension()>
    Public Function ToDouble(ByVal aString As String) As Double
        ' Outty starts as NaN, but TryParse sets it to 0 on failure, so "abc" gives 0 and not NaN.
        ' ToBool and ToInteger below likewise give False and 0.
        Dim Outty As Double = Double.NaN
        Double.TryParse(aString, Outty)
        Return Outty
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function ToBool(ByVal aString As String) As Boolean
        Dim Outty As Boolean
        Boolean.TryParse(aString, Outty)
        Return Outty
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function ToInteger(ByVal aString As String) As Integer
        Dim Outty As Integer
        Integer.TryParse(aString, Outty)
        Return Outty
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function CleanInputForCivil3DName(ByVal strIn As String) As String
        Try
            Return strIn.Replace("/", "").Replace("\", "").Replace("""", "").Replace(";", "").Replace("?", "").Replace("'", "").Replace(",", "").Replace("*", "").Replace("=", "")
        Catch
            Return strIn
        End Try
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function RemoveNonNumbers(ByVal strIn As String) As String
        Try
            Return Regex.Replace(strIn, "[^.0-9]", "")
        Catch
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Parentheses or a minus sign make a grade negative. The value is divided by 100 whether or
    ''' not "%" is present: "(2.5%)" gives -0.025 and "1.2" gives 0.012.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToPipeGrade(ByVal strIn As String) As Double
        Try
            Dim posNeg As Integer = 1
            ' The sign is read before RemoveNonNumbers runs, because that call strips "-", "(" and
            ' ")".
            If (strIn.Contains("(") And strIn.Contains(")")) Or strIn.Contains("-") Then
                posNeg = -1
            End If

            Dim grade As Double

            If strIn.Contains("%") Then

                grade = (ToDouble(RemoveNonNumbers(strIn)) / 100.0)
            Else
                grade = (ToDouble(RemoveNonNumbers(strIn)) / 100.0)
            End If

            Return grade * posNeg
        Catch
            Return 0
        End Try
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function ToObjectId(ByVal handle As String) As ObjectId
        Try
            Dim db As Database = HostApplicationServices.WorkingDatabase
            ' The handle text is read as hexadecimal, so "1A3" becomes 419. Any parse or lookup
            ' failure returns ObjectId.Null.
            Dim intHandle As Long = Convert.ToInt64(handle, 16)
            Dim hand As New Handle(intHandle)
            ToObjectId = db.GetObjectId(False, hand, 0)
        Catch ex As Exception
            ToObjectId = ObjectId.Null
        End Try
    End Function

End Module
