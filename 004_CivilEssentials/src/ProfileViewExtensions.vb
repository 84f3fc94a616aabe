' Extension methods on a Civil 3D profile view that turn a station and elevation into a drawing
' point, find the bottom band bound to a given pipe network, and switch a style override on a
' named graph entry. Each method works only through the profile view passed in and keeps no state
' between calls.
Option Compare Text

Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Module ProfileViewExtensions

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetPointAtStationElevation(ByVal profView As ProfileView, ByVal station As Double, ByVal elevation As Double) As Autodesk.AutoCAD.Geometry.Point3d
        ' FindXYAtStationAndElevation fills x and y by reference, and the returned point always
        ' has a Z of 0.
        Dim x, y As Double
        profView.FindXYAtStationAndElevation(station, elevation, x, y)
        Return New Point3d(x, y, 0)
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetPipeNetworkBand(ByVal profView As ProfileView, ByVal networkId As ObjectId) As ProfileViewBandItem

        ' Only bottom bands are searched, and the first pipe-network band whose data source is
        ' networkId wins. If no band matches, Nothing is returned.
        For Each item As ProfileViewBandItem In profView.Bands.GetBottomBandItems()
            If item.BandType = BandType.PipeNetwork Then
                If item.DataSourceId = networkId Then
                    Return item
                End If
            End If
        Next

        Return Nothing

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Sub SetPipeOverride(ByVal profView As ProfileView, ByVal styleObjId As ObjectId, ByVal pipeName As String, ByVal shouldOverride As Boolean)
        Try
            For Each profileOverride As ProfileOverride In profView.GraphOverrides
                ' Option Compare Text makes this name match ignore case. Only the first matching
                ' override is changed, and any exception is written to the command line rather
                ' than rethrown.
                If profileOverride.ProfileName = pipeName Then
                    profileOverride.OverrideStyleId = styleObjId
                    profileOverride.UseOverrideStyle = shouldOverride
                    Exit For
                End If
            Next
        Catch ex As Exception
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(System.Environment.NewLine & "Error: " & ex.Message)
        End Try
    End Sub
End Module
