' Gathers the user-defined property values of one COGO point into a result buffer, for the five
' property kinds it recognises. It opens the point, walks each classification of the active Civil
' document and each property inside it, picks a branch by the property's runtime type name, reads
' the point's value and appends a group of name and value. The whole buffer is bracketed by a 5016
' entry at the start and a 5017 entry at the end, and every group uses the same pair. Errors at
' each level are swallowed, so a property that fails to read is simply left out.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices

Imports Autodesk.Civil.ApplicationServices

Public Class SurveyUDPClass

    ''' <summary>
    ''' The caller must have a transaction open, since ObjectId.GetObject reads through the top
    ''' transaction. If the id is not a CogoPoint, cp is Nothing, every value read throws and is
    ''' skipped, and the result is just the opening 5016 and closing 5017.
    ''' </summary>
    Public Shared Function ProcessCogoPointsForUDP(cogoPointObjId As ObjectId) As ResultBuffer
        Dim civlDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim cp As CogoPoint = TryCast(cogoPointObjId.GetObject(OpenMode.ForRead), CogoPoint)

        Dim resBuf As ResultBuffer = Nothing
        ' The buffer starts with a single 5016 entry, matched by the 5017 added after both loops.
        Dim typedValues As TypedValue() = New TypedValue(0) {}
        typedValues(0) = New TypedValue(5016)
        resBuf = New ResultBuffer(typedValues)

        For Each ucl As UDPClassification In civlDoc.PointUDPClassifications 'this is all of the user defined property categories
            Try
                ' Loop through the collection of properties within each category
                For Each udpItem As UDP In ucl.UDPs
                    Try
                        ' Matching on the exact class name means only these five names are
                        ' handled; any other property type falls through the Select and adds
                        ' nothing.
                        Dim strUDPName As String = udpItem.GetType().Name
                        Select Case strUDPName
                            Case "UDPBoolean"
                                Try
                                    Dim udpDp As UDPBoolean = CType(udpItem, UDPBoolean)
                                    ' The value is read before anything is appended, so a failed
                                    ' read leaves no half-written group in the buffer.
                                    Dim udpValue As Boolean = cp.GetUDPValue(udpDp)
                                    resBuf.Add(New TypedValue(5016))
                                    resBuf.Add(New TypedValue(5005, CType(udpDp, UDP).Name))
                                    ' Booleans go out as text through ToString, giving "True" or
                                    ' "False" rather than a numeric code.
                                    resBuf.Add(New TypedValue(5005, udpValue.ToString))
                                    resBuf.Add(New TypedValue(5017))
                                Catch ex As Exception
                                End Try
                            Case "UDPString"
                                Try
                                    Dim udpStr As UDPString = CType(udpItem, UDPString)
                                    Dim udpValue As String = cp.GetUDPValue(udpStr)

                                    resBuf.Add(New TypedValue(5016))
                                    resBuf.Add(New TypedValue(5005, CType(udpStr, UDP).Name))
                                    resBuf.Add(New TypedValue(5005, udpValue))
                                    resBuf.Add(New TypedValue(5017))
                                Catch ex As Exception
                                End Try
                            Case "UDPInteger"
                                Try
                                    Dim udpInt As UDPInteger = CType(udpItem, UDPInteger)
                                    Dim udpValue As Integer = cp.GetUDPValue(udpInt)
                                    resBuf.Add(New TypedValue(5016))
                                    resBuf.Add(New TypedValue(5005, CType(udpInt, UDP).Name))
                                    ' Integers keep a numeric code 5010 instead of being turned
                                    ' into text.
                                    resBuf.Add(New TypedValue(5010, udpValue))
                                    resBuf.Add(New TypedValue(5017))
                                Catch ex As Exception
                                End Try
                            Case "UDPDouble"
                                Try
                                    Dim udpDbl As UDPDouble = CType(udpItem, UDPDouble)
                                    Dim udpValue As Double = cp.GetUDPValue(udpDbl)

                                    resBuf.Add(New TypedValue(5016))
                                    resBuf.Add(New TypedValue(5005, CType(udpDbl, UDP).Name))
                                    ' Doubles are sent with code 5001 so the number is passed as a
                                    ' number.
                                    resBuf.Add(New TypedValue(5001, udpValue))
                                    resBuf.Add(New TypedValue(5017))
                                Catch ex As Exception
                                End Try
                            Case "UDPEnumeration"
                                Try
                                    Dim udpEnum As UDPEnumeration = CType(udpItem, UDPEnumeration)
                                    ' An enumeration value is read as its string and sent as text
                                    ' like the string case.
                                    Dim udpValue As String = cp.GetUDPValue(udpEnum)

                                    resBuf.Add(New TypedValue(5016))
                                    resBuf.Add(New TypedValue(5005, CType(udpEnum, UDP).Name))
                                    resBuf.Add(New TypedValue(5005, udpValue))
                                    resBuf.Add(New TypedValue(5017))
                                Catch ex As Exception
                                End Try
                        End Select
                    Catch ex As Exception
                    End Try
                Next udpItem
            Catch ex As Exception
            End Try
        Next ucl
        ' Closes the outer 5016 opened when the buffer was created.
        resBuf.Add(New TypedValue(5017))

        Return resBuf

    End Function

End Class
