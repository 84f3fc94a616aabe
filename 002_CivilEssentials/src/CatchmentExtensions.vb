Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices

Module CatchmentExtensions

    ''' <summary>
    '''     Given a set Catchment and a property that has been assigned, is there an Override Value for it?
    '''     E.g. Given Catchment X Does a property called "Imp" even have an override value? If so, return an override value.
    ''' </summary>
    ''' <param name="catchmnt">The Catchment in question.</param>
    ''' <param name="propertyString">A propertyString on the catchment must match what is here.</param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetTextOverrideValue(catchmnt As Catchment, propertyString As String) As String
        ' Reads the first text component of the catchment's first label. A marker plus
        ' propertyString is set as that component's override, and the label is exploded. The text
        ' containing the marker is returned with the marker removed, after the original override
        ' is put back. Any exception gives "". The label is opened ForWrite, so the caller must
        ' have a transaction active.
        Try
            Dim labelOfInterest As Autodesk.AutoCAD.DatabaseServices.ObjectId = catchmnt.GetAvailableCatchmentLabelIds.Item(0)
            Dim tempCatchmentLabel As CatchmentLabel = labelOfInterest.GetObject(OpenMode.ForWrite)
            Dim TempOverrideText = "BLAHBLAHBLAH"
            Dim oldLabelTextOverrideOfInterestVal As String = tempCatchmentLabel.GetTextComponentOverride(tempCatchmentLabel.GetTextComponentIds()(0))
            tempCatchmentLabel.SetTextComponentOverride(tempCatchmentLabel.GetTextComponentIds()(0), TempOverrideText & propertyString)
            Dim explodedParts As List(Of DBObject) = Nothing
            Try
                explodedParts = FullExplode(tempCatchmentLabel)
                For Each ent In explodedParts
                    If TypeOf ent Is Autodesk.AutoCAD.DatabaseServices.DBText Then
                        Dim gNode = DirectCast(ent, Autodesk.AutoCAD.DatabaseServices.DBText)
                        If gNode.TextString.Contains(TempOverrideText) Then
                            Return gNode.TextString.Replace(TempOverrideText, "").Trim
                        End If
                    End If
                Next
            Finally
                tempCatchmentLabel.SetTextComponentOverride(tempCatchmentLabel.GetTextComponentIds()(0), oldLabelTextOverrideOfInterestVal)
                If explodedParts IsNot Nothing Then
                    For Each part In explodedParts
                        part.Dispose()
                    Next
                End If
            End Try
        Catch ex As Exception

        End Try

        Return ""

    End Function

    ''' <summary>
    ''' Explodes nested block references and MText again until only other entities remain. The
    ''' resulting objects are not added to any database.
    ''' </summary>
    Private Function FullExplode(ByRef ent As Autodesk.AutoCAD.DatabaseServices.Entity) As List(Of DBObject)
        Dim OrdinaryExplode As List(Of DBObject) = New List(Of DBObject)
        Dim ObjCol As DBObjectCollection = New DBObjectCollection
        ent.Explode(ObjCol)
        For Each dxent As Autodesk.AutoCAD.DatabaseServices.Entity In ObjCol

            If TypeOf dxent Is BlockReference Or TypeOf dxent Is MText Then
                OrdinaryExplode.AddRange(FullExplode(dxent))
                dxent.Dispose()
            Else
                OrdinaryExplode.Add(dxent)
            End If
        Next
        Return OrdinaryExplode
    End Function

End Module
