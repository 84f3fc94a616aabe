Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles

Module ProfileViewExtensions

    <System.Runtime.CompilerServices.Extension>
    Function GetPointAtStationElevation(profView As ProfileView, station As Double, elevation As Double) As Autodesk.AutoCAD.Geometry.Point3d

        Dim x As Double
        Dim y As Double
        ' FindXYAtStationAndElevation fills x and y through its ByRef arguments. Z is fixed at 0
        ' because the result is a point on the flat profile view graph.
        profView.FindXYAtStationAndElevation(station, elevation, x, y)
        Dim elevationPt As New Point3d(x, y, 0)
        Return elevationPt

    End Function
    ''' <summary>
    ''' Retrieves a ProfileViewBandItem from the ProfileView's Bands. The PV must be known to have a pipe network in a band. This method will search the bands until it finds the pipe network ObjectId.
    ''' </summary>
    ''' <param name="profView"></param>
    ''' <param name="networkId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension>
    Function GetPipeNetworkBand(profView As ProfileView, networkId As ObjectId) As ProfileViewBandItem
        ' Only the bottom band set is searched, so a network shown only in a top band returns
        ' Nothing.
        Dim bands As ProfileViewBandItemCollection = profView.Bands.GetBottomBandItems
        For Each band In bands
            If band.BandType = BandSetItemType.PipeNetworkProfile Then
                If band.DataSourceId = networkId Then
                    Return band
                End If
            End If
        Next
        ' Returns Nothing when no bottom pipe network band uses this network as its data source,
        ' so callers must check.
        Return Nothing
    End Function

    ''' <summary>
    ''' Sets the override of a pipe in a ProfileView
    ''' </summary>
    ''' <param name="profView"></param>
    ''' <param name="styleObjId"></param>
    ''' <param name="pipeName"></param>
    ''' <param name="shouldOverride"></param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub SetPipeOverride(ByVal profView As Autodesk.Civil.DatabaseServices.ProfileView, ByVal styleObjId As ObjectId, ByVal pipeName As String, ByVal shouldOverride As Boolean)

        Try
            ' Only the first override whose ProfileName exactly equals pipeName is changed. If
            ' nothing matches, nothing changes and nothing is reported.
            For Each ov In profView.GraphOverrides
                If ov.ProfileName = pipeName Then
                    ov.OverrideStyleId = styleObjId
                    ov.UseOverrideStyle = shouldOverride
                    Exit For
                End If
            Next

        Catch ex As Exception
            ' Failures are written to the active document's command line rather than raised.
            Dim documentManager As DocumentCollection = Application.DocumentManager
            Dim editor As Editor = documentManager.MdiActiveDocument.Editor
            editor.WriteMessage(Environment.NewLine & "Error: " & ex.Message)
        End Try

    End Sub

End Module
