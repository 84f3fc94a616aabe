' Builds an AutoLISP-style nested list of one COGO point's user-defined property values, for
' return to LISP callers. The point is opened read-only, which like any ObjectId.GetObject call
' needs an open transaction. Every UDP classification of the active Civil document is walked, and
' each property of the five recognised kinds appends a (name value) sublist inside one outer list.
' Exceptions are caught at the property, classification and read levels, so a failing entry is
' skipped and the rest of the list is still built.
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.Civil

Imports Civil3DTestingConsole

Public Class SurveyUDPClass

    Public Shared Function ProcessCogoPointsForUDP(ByVal cogoPointObjId As ObjectId) As ResultBuffer

        Dim curDoc As Autodesk.Civil.ApplicationServices.CivilDocument
        curDoc = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
        ' TryCast gives Nothing for a non-COGO-point id; each GetUDPValue call then throws and is
        ' swallowed, so the result is just the empty outer list.
        Dim cPoint As CogoPoint = TryCast(cogoPointObjId.GetObject(OpenMode.ForRead), CogoPoint)
        Dim ResultBufferUDP As ResultBuffer = Nothing
        ' Opens the outer list that the final ListEnd closes; every sublist is added between these
        ' two markers.
        ResultBufferUDP = New ResultBuffer(New TypedValue() _
                                                   {New TypedValue(LispDataType.ListBegin)})

        Dim ClassifList As Autodesk.Civil.DatabaseServices.UDPClassificationCollection = curDoc.PointUDPClassifications

        ' Output order follows the classification collection and then each classification's UDP
        ' collection.
        For Each Classif As Autodesk.Civil.DatabaseServices.UDPClassification In ClassifList
            Try
                For Each iTmpUDP As Autodesk.Civil.DatabaseServices.UDP In Classif.UDPs
                    Try
                        ' The dispatch matches the runtime class name as text, so a UDP whose
                        ' class has any other name matches no Case and is silently left out.
                        Dim strUDPType As String = iTmpUDP.GetType.Name
                        Select Case strUDPType
                            Case "UDPBoolean"
                                Try
                                    Dim tmpBoolUDP As Autodesk.Civil.DatabaseServices.UDPBoolean = iTmpUDP
                                    ' The value is read before anything is added, so a failing
                                    ' read leaves no half-open sublist in the buffer.
                                    Dim bolCurUDPValue As Boolean = cPoint.GetUDPValue(tmpBoolUDP)

                                    ResultBufferUDP.Add(New TypedValue(LispDataType.ListBegin))
                                    ' The name comes from the base UDP type and becomes the first
                                    ' element of the pair.
                                    ResultBufferUDP.Add(New TypedValue(LispDataType.Text, CType(tmpBoolUDP, Global.Autodesk.Civil.DatabaseServices.UDP).Name))
                                    ' Booleans are sent as the text "True" or "False", not as LISP
                                    ' T or nil.
                                    ResultBufferUDP.Add(New TypedValue(LispDataType.Text, bolCurUDPValue.ToString))
                                    ResultBufferUDP.Add(New TypedValue(LispDataType.ListEnd))
                                Catch ex As Exception

                                End Try
                                Exit Select
                            Case "UDPString"
                                Try
                                    Dim tmpStringUDP As Autodesk.Civil.DatabaseServices.UDPString = iTmpUDP
                                    ' String values go out unchanged as text.
                                    Dim strCurUDPValue As String = cPoint.GetUDPValue(tmpStringUDP)
                                    ResultBufferUDP.Add(New TypedValue(LispDataType.ListBegin))
                                    ResultBufferUDP.Add(New TypedValue(LispDataType.Text, CType(tmpStringUDP, Global.Autodesk.Civil.DatabaseServices.UDP).Name))
                                    ResultBufferUDP.Add(New TypedValue(LispDataType.Text, strCurUDPValue))
                                    ResultBufferUDP.Add(New TypedValue(LispDataType.ListEnd))
                                Catch ex As Exception

                                End Try
                                Exit Select
                            Case "UDPInteger"
                                Try
                                    Dim tmpIntegerUDP As Autodesk.Civil.DatabaseServices.UDPInteger = iTmpUDP
                                    Dim iCurUDPValue As Integer = cPoint.GetUDPValue(tmpIntegerUDP)
                                    ResultBufferUDP.Add(New TypedValue(LispDataType.ListBegin))
                                    ResultBufferUDP.Add(New TypedValue(LispDataType.Text, CType(tmpIntegerUDP, Global.Autodesk.Civil.DatabaseServices.UDP).Name))
                                    ResultBufferUDP.Add(New TypedValue(5010, iCurUDPValue))
                                    ResultBufferUDP.Add(New TypedValue(LispDataType.ListEnd))
                                Catch ex As Exception

                                End Try
                                Exit Select
                            Case "UDPDouble"
                                Try
                                    Dim tmpDoubleUDP As Autodesk.Civil.DatabaseServices.UDPDouble = iTmpUDP
                                    Dim dblCurUDPValue As Double = cPoint.GetUDPValue(tmpDoubleUDP)
                                    ResultBufferUDP.Add(New TypedValue(LispDataType.ListBegin))
                                    ResultBufferUDP.Add(New TypedValue(LispDataType.Text, CType(tmpDoubleUDP, Global.Autodesk.Civil.DatabaseServices.UDP).Name))
                                    ' Doubles go out as LISP reals, so the caller receives a
                                    ' number rather than text.
                                    ResultBufferUDP.Add(New TypedValue(LispDataType.Double, dblCurUDPValue))
                                    ResultBufferUDP.Add(New TypedValue(LispDataType.ListEnd))
                                Catch ex As Exception

                                End Try
                                Exit Select
                            Case "UDPEnumeration"
                                Try
                                    Dim tmpEnumUDP As Autodesk.Civil.DatabaseServices.UDPEnumeration = iTmpUDP
                                    ' An enumeration's value is read as a string and sent as text.
                                    Dim strCurUDPValue As String = cPoint.GetUDPValue(tmpEnumUDP)
                                    ResultBufferUDP.Add(New TypedValue(LispDataType.ListBegin))
                                    ResultBufferUDP.Add(New TypedValue(LispDataType.Text, CType(tmpEnumUDP, Global.Autodesk.Civil.DatabaseServices.UDP).Name))
                                    ResultBufferUDP.Add(New TypedValue(LispDataType.Text, strCurUDPValue))
                                    ResultBufferUDP.Add(New TypedValue(LispDataType.ListEnd))
                                Catch ex As Exception

                                End Try
                                Exit Select
                        End Select
                    Catch ex As Exception

                    End Try
                Next
            Catch ex As Exception

            End Try
        Next
        ' For example, a point with a string property Owner set to Smith and a double Depth of 2.5
        ' returns (("Owner" "Smith") ("Depth" 2.5)).
        ResultBufferUDP.Add(New TypedValue(LispDataType.ListEnd))
        Return ResultBufferUDP
    End Function

End Class
