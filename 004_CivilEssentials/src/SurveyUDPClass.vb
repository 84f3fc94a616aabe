' Collects the user-defined property values of one COGO point into a LISP-style ResultBuffer. The
' single shared function walks each point UDP classification in the active Civil document, reads
' the point's value for each property of a supported type, and appends it as a two-item sublist of
' name and value. Option Compare Text makes the Select Case on type names ignore letter case.
Option Compare Text

Imports System.Runtime.InteropServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Aec.PropertyData.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry

Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DynamicBlocks
Imports Autodesk.AutoCAD.GraphicsInterface

Public Class SurveyUDPClass
    ''' <summary>
    ''' Returns a list shaped like ((name value) (name value) ...). Booleans, strings and
    ''' enumerations go out as text, integers as Int32 and doubles as Double. When nothing can be
    ''' read, the result is an empty list made of just the opening and closing markers. The call
    ''' needs an open transaction, since ObjectId.GetObject requires one.
    ''' </summary>
    Public Shared Function ProcessCogoPointsForUDP(ByVal cogoPointObjId As ObjectId) As ResultBuffer
        Dim doc As CivilDocument = CivilApplication.ActiveDocument

        ' TryCast gives Nothing when the id is not a CogoPoint. Each GetUDPValue call then throws,
        ' the catch around it drops that property, and the result is an empty list.
        Dim CogoPoint As CogoPoint = TryCast(cogoPointObjId.GetObject(OpenMode.ForRead), CogoPoint)
        Dim atts As ResultBuffer = Nothing
        ' This opens the outer list; its matching ListEnd is added after both loops.
        atts = New ResultBuffer(New TypedValue(LispDataType.ListBegin))

        ' The properties of each classification are appended in turn, with no check for names
        ' already added.
        For Each udpclass As UDPClassification In doc.PointUDPClassifications
            Try
                For Each udp As UDP In udpclass.UDPs

                    Try ''1st line skip try
                        ' Dispatch is on the runtime class name. A UDP of any other type matches
                        ' no case and is left out without error.
                        Select Case udp.[GetType]().Name
                            Case "UDPBoolean"
                                ' The value is read before anything is added, so a failed read
                                ' throws before the ListBegin and never leaves a half-built
                                ' sublist in the buffer.
                                Try 'skips if error
                                    Dim cp_udp_boolean As UDPBoolean = DirectCast(udp, UDPBoolean)
                                    ' Boolean.ToString gives the text True or False, not a LISP T
                                    ' or nil, so the LISP side receives a string.
                                    Dim boolVal As Boolean = CogoPoint.GetUDPValue(cp_udp_boolean)
                                    ' Each value gets its own ListBegin and ListEnd pair, giving a
                                    ' sublist such as ("Flag" "True").
                                    atts.Add(New TypedValue(LispDataType.ListBegin))
                                    atts.Add(New TypedValue(LispDataType.Text, DirectCast(cp_udp_boolean, UDP).Name))
                                    atts.Add(New TypedValue(LispDataType.Text, boolVal.ToString()))
                                    atts.Add(New TypedValue(LispDataType.ListEnd))
                                Catch ex As System.Exception

                                End Try
                            Case "UDPString"
                                Try 'skips if error
                                    Dim cp_udp_string As UDPString = DirectCast(udp, UDPString)
                                    Dim stringVal As String = CogoPoint.GetUDPValue(cp_udp_string)
                                    atts.Add(New TypedValue(LispDataType.ListBegin))
                                    atts.Add(New TypedValue(LispDataType.Text, DirectCast(cp_udp_string, UDP).Name))
                                    atts.Add(New TypedValue(LispDataType.Text, stringVal))
                                    atts.Add(New TypedValue(LispDataType.ListEnd))
                                Catch ex As System.Exception

                                End Try
                            Case "UDPInteger"
                                Try 'skips if error
                                    Dim cp_udp_int As UDPInteger = DirectCast(udp, UDPInteger)
                                    ' Integers keep a numeric type as Int32 rather than being
                                    ' turned to text.
                                    Dim intVal As Integer = CogoPoint.GetUDPValue(cp_udp_int)
                                    atts.Add(New TypedValue(LispDataType.ListBegin))
                                    atts.Add(New TypedValue(LispDataType.Text, DirectCast(cp_udp_int, UDP).Name))
                                    atts.Add(New TypedValue(LispDataType.Int32, intVal))
                                    atts.Add(New TypedValue(LispDataType.ListEnd))
                                Catch ex As System.Exception

                                End Try
                            Case "UDPDouble"
                                Try 'skips if error
                                    Dim cp_udp_dbl As UDPDouble = DirectCast(udp, UDPDouble)
                                    Dim dblVal As Double = CogoPoint.GetUDPValue(cp_udp_dbl)
                                    atts.Add(New TypedValue(LispDataType.ListBegin))
                                    atts.Add(New TypedValue(LispDataType.Text, DirectCast(cp_udp_dbl, UDP).Name))
                                    atts.Add(New TypedValue(LispDataType.Double, dblVal))
                                    atts.Add(New TypedValue(LispDataType.ListEnd))
                                Catch ex As System.Exception

                                End Try
                            Case "UDPEnumeration"
                                Try 'skips if error
                                    Dim cp_udp_Enumeration As UDPEnumeration = DirectCast(udp, UDPEnumeration)
                                    ' An enumeration value is read as a String and sent as text,
                                    ' the same way as a plain string property.
                                    Dim enumVal As String = CogoPoint.GetUDPValue(cp_udp_Enumeration)
                                    atts.Add(New TypedValue(LispDataType.ListBegin))
                                    atts.Add(New TypedValue(LispDataType.Text, DirectCast(cp_udp_Enumeration, UDP).Name))
                                    atts.Add(New TypedValue(LispDataType.Text, enumVal))
                                    atts.Add(New TypedValue(LispDataType.ListEnd))
                                Catch ex As System.Exception

                                End Try
                        End Select
                    Catch ex As System.Exception

                    End Try
                Next
            Catch ex As System.Exception

            End Try
        Next

        ' This closes the outer list opened before the loops, and it runs even when every property
        ' was skipped.
        atts.Add(New TypedValue(LispDataType.ListEnd))

        Return atts

    End Function


End Class
