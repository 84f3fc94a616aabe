Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices

Module CatchmentExtensions

    ''' <summary>
    ''' An exploded catchment area is usually left with a label containing some very useful information about the
    ''' catchment. Strangely enough, Catchments provided by Civil don't contain context for UDPs. Therefore, one method
    ''' of finding the value of UDPs is by using the exploded UDP properties. This method does that.
    ''' NOTE: some really sketchy behavior around the label that you can't fully comprehend since you can only explode it.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetTextOverrideValue(ByVal catchmnt As Catchment, ByVal propertyString As String) As String
        ' The label's first text component is briefly overridden with a marker plus the property
        ' text, then exploded to read the resolved value.
        Try
            ' Uses the first available label; a catchment without labels throws here and the
            ' method returns "".
            Dim catL As CatchmentLabel = CType(catchmnt.GetAvailableCatchmentLabelIds()(0).GetObject(OpenMode.ForWrite), CatchmentLabel)
            Dim uniqueValue As String = "BLAHBLAHBLAH"
            Dim old As String = catL.GetTextComponentOverride(catL.GetTextComponentIds()(0))
            catL.SetTextComponentOverride(catL.GetTextComponentIds()(0), uniqueValue & propertyString)

            Dim parts As New List(Of DBObject)
            Try
                parts.AddRange(FullExplode(CType(catL, Autodesk.AutoCAD.DatabaseServices.Entity)))
                For Each subent As Autodesk.AutoCAD.DatabaseServices.Entity In parts
                    If TypeOf subent Is DBText Then
                        Dim subenttext As DBText = CType(subent, DBText)
                        ' The marker picks out the text from the overridden component among all the
                        ' exploded text.
                        If subenttext.TextString.Contains(uniqueValue) = True Then
                            ' For example, "BLAHBLAHBLAH 2.35 ac" becomes "2.35 ac".
                            Return subenttext.TextString.Replace(uniqueValue, "").Trim
                        End If
                    End If
                Next
            Finally
                ' The original override is restored, and the exploded pieces are freed.
                catL.SetTextComponentOverride(catL.GetTextComponentIds()(0), old)
                For Each part In parts
                    part.Dispose()
                Next
            End Try
        Catch ex As Exception
            'Don't really care about errors
        End Try

        Return ""
    End Function

    ''' <summary>
    ''' Block references and MText are exploded again until only other entities remain; none of the
    ''' pieces are added to the database.
    ''' </summary>
    Private Function FullExplode(ByRef ent As Autodesk.AutoCAD.DatabaseServices.Entity) As List(Of DBObject)
        Dim toRet As New List(Of DBObject)
        Dim dbCol As New Autodesk.AutoCAD.DatabaseServices.DBObjectCollection
        ent.Explode(dbCol)

        For Each subent As Autodesk.AutoCAD.DatabaseServices.Entity In dbCol
            If TypeOf subent Is BlockReference Or TypeOf subent Is MText Then
                toRet.AddRange(FullExplode(subent))
                subent.Dispose()
            Else
                toRet.Add(subent)
            End If
        Next

        Return toRet
    End Function

End Module
