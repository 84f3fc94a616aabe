Option Explicit On

Imports Autodesk.AutoCAD
Imports System.Math
Imports System.Text
Imports System.Windows.Forms


''' <summary>
''' Key filters for text boxes, plus small geometry and string helpers.
''' </summary>
Module modGLOBAL

    ''' <summary>
    ''' Call from a KeyPress handler. Backspace and the digits 0 to 9 pass and return their
    ''' character code. Any other key is marked handled, so it is dropped, and 0 is returned.
    ''' </summary>
    Friend Function NumericOnly(ByVal sender As Object, ByVal e As KeyPressEventArgs) As Integer
        Select Case Asc(e.KeyChar)
            Case 8 'Allow BackSpace
                Return Asc(e.KeyChar)
            Case Is < Asc("0") 'Disable Other Alpha & Keys lower in ASCII table
                e.Handled = True
                sender = Nothing
                e = Nothing
            Case Is > Asc("9") 'Disable Other Alpha & Keys higher in ASCII table
                e.Handled = True
                sender = Nothing
                e = Nothing
            Case Else 'Allow 0-9
                Return Asc(e.KeyChar)
        End Select
    End Function

    ''' <summary>
    ''' Like NumericOnly but also lets one period through. The sender must expose Text, which is
    ''' read late bound to find an existing period.
    ''' </summary>
    Friend Function DecimalOnly(ByVal sender As Object, ByVal e As KeyPressEventArgs) As Integer
        Select Case Asc(e.KeyChar)
            Case 8 'Allow BackSpace
                Return Asc(e.KeyChar)
            Case 46 'Allow Decimal
                If InStr(1, sender.Text, ".") = 0 Then
                    Return Asc(e.KeyChar)
                Else
                    e.Handled = True
                    sender = Nothing
                    e = Nothing
                End If
            Case Is < Asc("0") 'Disable Other Alpha & Keys lower in ASCII table
                e.Handled = True
                sender = Nothing
                e = Nothing
            Case Is > Asc("9") 'Disable Other Alpha & Keys higher in ASCII table
                e.Handled = True
                sender = Nothing
                e = Nothing
            Case Else 'Allow 0-9
                Return Asc(e.KeyChar)
        End Select
    End Function

    ''' <summary>
    ''' Like DecimalOnly but also lets one minus sign through. Only its presence in the current text
    ''' is checked.
    ''' </summary>
    Friend Function DecimalWithNeg(ByVal sender As Object, ByVal e As KeyPressEventArgs) As Integer
        Select Case Asc(e.KeyChar)
            Case 8 'Allow BackSpace
                Return Asc(e.KeyChar)
            Case 45 'Allow negative sign
                If InStr(1, sender.Text, "-") = 0 Then
                    Return Asc(e.KeyChar)
                Else
                    e.Handled = True
                    sender = Nothing
                    e = Nothing
                End If
            Case 46 'Allow Decimal
                If InStr(1, sender.Text, ".") = 0 Then
                    Return Asc(e.KeyChar)
                Else
                    e.Handled = True
                    sender = Nothing
                    e = Nothing
                End If
            Case Is < Asc("0") 'Disable Other Alpha & Keys lower in ASCII table
                e.Handled = True
                sender = Nothing
                e = Nothing
            Case Is > Asc("9") 'Disable Other Alpha & Keys higher in ASCII table
                e.Handled = True
                sender = Nothing
                e = Nothing
            Case Else 'Allow 0-9
                Return Asc(e.KeyChar)
        End Select
    End Function
    'This function calculates a Polar
    Public Function PolarPoint(ByVal basepoint As Geometry.Point3d, ByVal angle As Double, _
                               ByVal distance As Double) As Geometry.Point3d

        'returns a point in 3D space
        Dim location As New Geometry.Point3d( _
            basepoint.X + distance * Cos(angle), _
            basepoint.Y + distance * Sin(angle), basepoint.Z)
        ' The angle is in radians from the X axis. Z is taken from basepoint unchanged.
        Return location

    End Function

    Public Function AngleBetweenPoints(ByVal point1 As Geometry.Point3d, ByVal point2 As Geometry.Point3d) As _
        Double
        ' Z is ignored, and the angle runs counterclockwise from the X axis.
        Return (New Geometry.Vector2d(point2.X - point1.X, point2.Y - point1.Y)).Angle
    End Function

    'This function is used to decipher the version number out of CIViil3D version.
    Public Function GetVersionNumberFromString(ByVal TheString As String) As String
        ' Returns the leading run of digits and periods. For example, "12.5x" gives "12.5". A
        ' string with no other characters is returned whole, and a non-numeric first character
        ' gives "".
        Dim Count As Integer
        Dim position As Integer = -1

        For Count = 0 To TheString.Length - 1
            If Not IsNumeric(TheString.Chars(Count)) And TheString.Chars(Count) <> "." Then
                position = Count
                Exit For
            End If
        Next Count
        If position = -1 Then position = TheString.Length
        Return TheString.Substring(0, position)

    End Function

End Module
