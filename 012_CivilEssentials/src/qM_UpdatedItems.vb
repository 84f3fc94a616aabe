Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AECC.Interop
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.TransactionManager
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports MgdLand = Autodesk.AECC.Interop.Land
Imports MgdAP = Autodesk.AutoCAD.ApplicationServices

Module qM_UpdatedItems
    Public Class UpdateOffsetFeatureLine
        Public Entity As Land.AeccLandFeatureLine
        Public Sub New(ByVal _FeatureLine As Land.AeccLandFeatureLine)
            Entity = _FeatureLine
        End Sub
        Public Sub New(ByVal _FeatureLine As DBObject)
            Entity = _FeatureLine.AcadObject
        End Sub
        Public ReadOnly Property GetSignificantVertices As SortedList(Of Double, Double)
            Get
                Dim lcList As New SortedList(Of Double, Double)
                Dim lcTotalDistance As Double
                Dim lcCurrentDistance As Double

                lcList.Clear()

                Dim lcData As Double() = CType(Entity, Land.IAeccLandFeatureLine).GetPoints(MgdLand.AeccLandFeatureLinePointType.aeccLandFeatureLinePointPI Or MgdLand.AeccLandFeatureLinePointType.aeccLandFeatureLinePointElevation)
                lcTotalDistance = Entity.Length2D

                'Iterate through the Feature Line's POINTS in groups of 3

                For i As Integer = 0 To lcData.Length - 1 Step 3
                    'Get X and Y values of ith node of the Feature Line
                    Dim lcCurrenX As Double = lcData(i)
                    Dim lcCurrentY As Double = lcData(i + 1)
                    'Get Elevation of ith node of the Feature Line
                    Dim lcAtElev As Double = lcData(i + 2)
                    Dim lcCurrentPoint As Object = New Double() {lcCurrenX, lcCurrentY, lcAtElev}
                    'Calculate the running total of the 2D Distance of this Feature Line.
                    lcCurrentDistance = Entity.Get2dDistanceAtPoint(lcCurrentPoint)
                    ' /lcTotalDistance * 100 = PerD Value
                    Dim lcPerD As Double = lcCurrentDistance / lcTotalDistance * 100

                    ' When two vertices give the same percentage, the first elevation is kept.
                    If Not lcList.ContainsKey(lcPerD) Then

                        lcList.Add(lcPerD, lcAtElev)

                    End If

                Next
                Return lcList

            End Get
        End Property

        Public Sub UpdateStationElevation(ByVal q_PerD As Double, ByVal q_Elev As Double, ByVal q_ToleranceForNewStation As Double)
            Dim lcData As Double() = CType(Entity, Land.IAeccLandFeatureLine).GetPoints(MgdLand.AeccLandFeatureLinePointType.aeccLandFeatureLinePointPI Or MgdLand.AeccLandFeatureLinePointType.aeccLandFeatureLinePointElevation)

            Dim lcTotalDistance As Double = Entity.Length2D

            'This array will be used to hold of all the Feature points found on the passed in Feature line
            'By applying an Array List I do not need to predefine the array.
            Dim lcNodeArray As New ArrayList
            lcNodeArray.Clear()
            'Each node holds: 0 = point {X, Y, Z}, 1 = elevation, 2 = bulge
            'Loop through given Featureline's point in groups of 3
            For n As Integer = 0 To lcData.Length - 1 Step 3
                Dim lcArray As New ArrayList
                lcArray.Add(New Double() {lcData(n), lcData(n + 1), lcData(n + 2)})
                lcArray.Add(lcData(n + 2))
                lcArray.Add(Entity.GetBulgeAtPoint({lcData(n), lcData(n + 1), lcData(n + 2)}))
                lcNodeArray.Add(New ArrayList(lcArray))
            Next

            'Flatten a copy of the points to elevation 0
            Dim lcFlatData As Double() = CType(lcData.Clone, Double())
            For n As Integer = 2 To lcFlatData.Length - 1 Step 3
                lcFlatData(n) = 0
            Next
            ' From here until the restore below, the line sits at elevation 0. All distance
            ' lookups, the inserted point and the bulge change work on this flat copy.
            Entity.SetPointsElevation(lcFlatData)
            Entity.Update()

            'Calculate the Proposed Station Value between the first and last point at the given Q_PerD
            Dim q_Station As Double = lcTotalDistance * q_PerD * 0.01
            'Set the Profile elevations to the two points surrounding the calculated station.
            Dim lcStartIndex As Integer = 0

            'Determine which two nodes contain the Q_Station value.
            'This Loop finds the first node at or beyond the station.
            Dim TMP_lcStartIndex As Integer = 1
            Dim lcTestPoint As Double() = lcNodeArray(TMP_lcStartIndex)(0)
            While Entity.Get2dDistanceAtPoint(lcTestPoint) < q_Station And TMP_lcStartIndex < lcNodeArray.Count - 1
                TMP_lcStartIndex += 1
                lcTestPoint = lcNodeArray(TMP_lcStartIndex)(0)
            End While

            ' LO1 is the last node before the station and LO2 the first node at or beyond it. The
            ' search starts at node 1, so LO1 is never below node 0.
            lcStartIndex = TMP_lcStartIndex - 1

            ': Define Points
            Dim lcLO1 As Double() = CType(lcNodeArray(lcStartIndex)(0), Double())
            ' Index 2 holds the bulge stored at LO1, which is the bulge of the segment from LO1 to
            ' LO2.
            Dim lcLO1_Bulge As Double = CType(lcNodeArray(lcStartIndex)(2), Double)
            Dim lcLO2 As Double() = CType(lcNodeArray(lcStartIndex + 1)(0), Double())

            Dim lcToleranceSt As Double = q_ToleranceForNewStation * 0.01 * lcTotalDistance

            Dim lcLO1_Dist As Double = Math.Abs(Entity.Get2dDistanceAtPoint(lcLO1) - q_Station)

            Dim lcBulgeLeftArc As Double = 0
            Dim lcBulgeRightArc As Double = 0

            Dim lcShowProcess As Boolean = False

            Dim lcTargetData As Double()

            ' The tolerance is a percentage of the total 2D length. For example, 0.5 % of 400
            ' gives 2 units. A vertex closer than that is reused and nothing is inserted.
            If lcLO1_Dist < lcToleranceSt Then
                lcTargetData = lcLO1.Clone
            ElseIf Math.Abs(Entity.Get2dDistanceAtPoint(lcLO2) - q_Station) < lcToleranceSt Then
                lcTargetData = lcLO2.Clone
            Else

                'Splitting the segment to hold the new point.

                Dim lcNode1 As New Point3d(lcLO1(0), lcLO1(1), 0)
                Dim lcNode2 As New Point3d(lcLO2(0), lcLO2(1), 0)

                If lcLO1_Bulge = 0 Then
                    Dim lcQ_Pnt As Point3d
                    ' On a straight segment, the along-line distance from LO1 equals the distance
                    ' along the chord.
                    lcQ_Pnt = solleRen_Polar(lcNode1, solleRen_GetAngle(lcNode1, lcNode2), lcLO1_Dist)
                    ' Z is 0 to match the flattened line. The real elevation is applied after the
                    ' restore.
                    lcTargetData = {lcQ_Pnt.X, lcQ_Pnt.Y, 0}
                    solleRen_CreatePoint(lcTargetData)
                    lcShowProcess = True
                Else
                    ' This is the included angle of the arc that starts at LO1, taken from its
                    ' bulge (bulge = tan(angle / 4)).
                    Dim lcSegmentAngle As Double = Math.Atan(lcLO1_Bulge) * 4
                    ' The swept angle is split in proportion to distance. For example, 30 along a
                    ' 90 long segment with a 1.2 rad included angle gives 0.4 rad to the target.
                    Dim lcParcelArcLength1 As Double = lcLO1_Dist * lcSegmentAngle / Entity.Get2dDistanceBetweenPoints(lcLO1, lcLO2)
                    Dim lcDist1 As Object = solleRen_GetDist2D(lcLO1, lcLO2)

                    ' The first part of the split arc gets its own bulge from the swept angle. It
                    ' is applied to LO1 after insertion.
                    lcBulgeLeftArc = Math.Tan(lcParcelArcLength1 / 4)
                    lcBulgeRightArc = Math.Tan((lcSegmentAngle - lcParcelArcLength1) / 4)

                    Dim lcAng As Double = solleRen_GetAngle(lcNode1, lcNode2)

                    'Calculate the center of the arc
                    Dim lcCenterDist As Object = lcDist1 / 2 / Math.Tan(lcSegmentAngle / 2)
                    Dim lcCenter1 As Point3d
                    lcCenter1 = solleRen_Polar(solleRen_GetMidPoint(lcNode1, lcNode2), lcAng + (Math.PI / 2), CDbl(lcCenterDist))
                    Dim lcAng1 As Double = solleRen_GetAngle(lcCenter1, lcNode1)
                    ' Rotate from LO1 about the centre by the swept angle to land on the target
                    ' along the arc.
                    Dim lcAng11 As Double = lcAng1 + lcParcelArcLength1
                    Dim lcNewPoint As Point3d = solleRen_Polar(lcCenter1, lcAng11, lcCenter1.DistanceTo(lcNode1))

                    lcShowProcess = True

                    lcTargetData = {lcNewPoint.X, lcNewPoint.Y, 0}

                End If

            End If

            If lcShowProcess = True Then
                Entity.InsertFeaturePoint(lcTargetData, MgdLand.AeccLandFeatureLinePointType.aeccLandFeatureLinePointPI)

                If lcBulgeLeftArc <> 0 Then
                    Entity.SetBulgeAtPoint(lcLO1, lcBulgeLeftArc)
                    Entity.SetBulgeAtPoint(lcTargetData, lcBulgeRightArc)
                End If
                Entity.Update()

            End If

            'Restore the original elevations and set the elevation of the target point
            Entity.SetPointsElevation(lcData)
            Entity.SetPointElevation({lcTargetData(0), lcTargetData(1), q_Elev})
        End Sub

    End Class
    Public Class UpdateOffsetProfile
        Public Entity As Land.AeccProfile
        Public Sub New(ByVal _Profile As Land.AeccProfile)
            Entity = _Profile
        End Sub
        Public Sub New(ByVal _Profile As DBObject)
            Entity = _Profile.AcadObject
        End Sub
        Public ReadOnly Property GetSignificantVertices As SortedList(Of Double, Double)
            Get

                Dim lcList As New SortedList(Of Double, Double)
                Dim lcTotalStationCount As Double
                Dim lcTotalStationElev As Double
                Dim lcCurrentStationCount As Double

                'First Find the Total Station Count For this Profile
                lcTotalStationCount = Entity.EndingStation - Entity.StartingStation

                lcList.Clear()


                'Iterate through the Profiles PVIS
                For Each objPVI As Land.AeccProfilePVI In Entity.PVIs
                    lcTotalStationElev = objPVI.Elevation

                    lcCurrentStationCount = objPVI.Station - Entity.StartingStation

                    ' /Entire length of the profile * 100 = PerD Value
                    Dim lcPerD As Double = lcCurrentStationCount / lcTotalStationCount * 100
                    If Not lcList.ContainsKey(lcPerD) Then
                        lcList.Add(lcPerD, lcTotalStationElev)
                    End If

                Next
                Return lcList
            End Get
        End Property
        Public Sub UpdateStationElevation(ByVal q_PerD As Double, ByVal q_Elev As Double, ByVal q_ToleranceForNewStation As Double)

            'Create new PVI at the exact elevation or update existing PVI's elevation

            Dim lcLength As Double = Entity.EndingStation - Entity.StartingStation

            Dim lcStationToleranceDistance As Double = q_ToleranceForNewStation * 0.01 * lcLength

            Dim lcNew_Station_Value As Double = Entity.StartingStation + lcLength * q_PerD * 0.01

            Dim lcNewStation As Double = lcNew_Station_Value

            Dim lcPI_NotExistNewStation As Boolean = True
            ' This stays Nothing when no PVI is within tolerance, and then a new PVI is added
            ' instead.
            Dim lcExistPVI As Autodesk.AECC.Interop.Land.AeccProfilePVI = Nothing

            'Loop through new Profile an check if any Profile PVIs are within the tolerance range.

            For Each objPVI As Land.AeccProfilePVI In Entity.PVIs
                'If the PVI station is within the defined tolerance then, update the PVI elevation value with q_Elev
                If Math.Abs(objPVI.Station - lcNew_Station_Value) <= lcStationToleranceDistance Then
                    lcNewStation = objPVI.Station
                    lcExistPVI = objPVI
                    lcPI_NotExistNewStation = False
                End If
            Next

            'Create New Profile PVI with lcNewStation Value if lcPI_NotExistNewStation = True
            If lcPI_NotExistNewStation Then
                ' The two optional curve arguments are passed as Missing, so the new PVI is added
                ' as a plain tangent point.
                Entity.PVIs.Add(lcNewStation, q_Elev, Autodesk.AECC.Interop.Land.AeccProfilePVICurveType.aeccProfileTangent, System.Reflection.Missing.Value, System.Reflection.Missing.Value)
            Else
                lcExistPVI.Elevation = q_Elev
            End If

            Entity.Update()

        End Sub
    End Class
    Public Class UpdateOffsetLine3dPoly
        Public Entity As Polyline3d
        ''' <summary>
        ''' A Custom Profile Sub Class that eliminates the need to constantly GetObject
        ''' Just a simpler way to do this.  Avoid the extra code that is needed for each Profile.
        ''' </summary>
        ''' <param name="_Profile"></param>

        Public Sub New(ByVal _Profile As Polyline3d)
            Entity = _Profile
        End Sub


        ''' <summary>
        ''' A Custom Profile Subclass that eliminates the need to constantly GetObject
        ''' Just a simpler way to do this.  Avoid the extra code that is needed for each Profile.
        ''' </summary>
        ''' <param name="_Profile"></param>
        Public Sub New(ByVal _Profile As Autodesk.AutoCAD.DatabaseServices.DBObject)
            Entity = CType(_Profile, Polyline3d)

        End Sub
        Public ReadOnly Property GetSignificantVertices As SortedList(Of Double, Double)
            Get
                'The SortedList is being used instead of a collection because I want this collection to be in order.
                Dim lcList As New SortedList(Of Double, Double)
                Dim lcPoints As New List(Of Double)(solleRen_GetPolyline3DPoints(Entity))
                Dim lcTotalDistance As Double
                Dim lcCurrentDistance As Double

                Dim liInd As Integer
                Dim lcCurrX As Double
                Dim lcCurrY As Double
                Dim lcLastElev As Double


                'Find the Total 2d Distance of this Polyline3d

                lcTotalDistance = 0
                ' Stop at Count - 4 so that liInd + 4 still reads the Y of the next vertex.
                For liInd = 0 To lcPoints.Count - 4 Step 3
                    lcTotalDistance += solleRen_GetDist2D({lcPoints.Item(liInd), lcPoints.Item(liInd + 1)}, {lcPoints.Item(liInd + 3), lcPoints.Item(liInd + 4)})
                Next

                lcList.Clear()
                ' The start vertex is keyed at 0. Each later key is the cumulative percentage at
                ' the end of a segment, so the last key is 100.
                lcList.Add(0, lcPoints.Item(2)) 'Add the starting elevation

                'Iterate through the Polyline3D's POINTS in groups of 3

                lcCurrentDistance = 0
                For liInd = 0 To lcPoints.Count - 4 Step 3
                    'Get X and Y values of ith node of the Polyline3d
                    lcCurrX = lcPoints.Item(liInd)
                    lcCurrY = lcPoints.Item(liInd + 1)
                    'Get Elevation of the next node of the Polyline3d
                    lcLastElev = lcPoints.Item(liInd + 5)

                    'Calculate the running total of the 2D Distance of this Polyline3d.
                    lcCurrentDistance += solleRen_GetDist2D({lcCurrX, lcCurrY}, {lcPoints.Item(liInd + 3), lcPoints.Item(liInd + 4)})
                    ' /lcTotalDistance * 100 = PerD Value
                    Dim lcPerD As Double = lcCurrentDistance / lcTotalDistance * 100

                    ' A zero-length segment repeats the previous percentage; the first elevation
                    ' found is kept.
                    If Not lcList.ContainsKey(lcPerD) Then
                        lcList.Add(lcPerD, lcLastElev)
                    End If

                Next

                Return lcList

            End Get
        End Property
        ''' <summary>
        ''' This Subroutine will compare the elevation value obtained from the PerD value over the Survey FeatureLine(Existing FL).  It will then make sure that the
        ''' new proposed FL will have a vertex insertted at that point.
        ''' </summary>
        ''' <param name="q_PerD">From Property Values - Significant Vertax 1 = 1, etc...</param>
        ''' <param name="q_Elev">From Surveyd Entity</param>
        Public Sub UpdateStationElevation(ByVal q_PerD As Double, ByVal q_Elev As Double, ByVal q_ToleranceForNewStation As Double)

            Dim lcFirstVertex As Boolean = True

            Dim lcPoints As New List(Of Double)(solleRen_GetPolyline3DPoints(Entity))
            Dim lcTotalDistance As Double = 0
            Dim liIndex As Integer
            For liIndex = 0 To lcPoints.Count - 4 Step 3
                lcTotalDistance += solleRen_GetDist2D({lcPoints.Item(liIndex), lcPoints.Item(liIndex + 1)}, {lcPoints.Item(liIndex + 3), lcPoints.Item(liIndex + 4)})
            Next

            Dim q_Station As Double = lcTotalDistance * q_PerD * 0.01

            'Tolerance distance within which an existing vertex is moved instead of inserting a new one.
            Dim lcStationToleranceDistance As Double = q_ToleranceForNewStation * 0.01 * lcTotalDistance

            'Vaiable: Object
            Dim firstPoint As PolylineVertex3d = Nothing
            'Variable: Object
            Dim currentPoint As PolylineVertex3d

            'connect to an existing database
            Dim db As Database = DocumentManager.MdiActiveDocument.Database

            'Begin a transaction
            Using Trans As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
                'get the Block Table from the drawing
                Dim acBlkTbl As BlockTable = CType(Trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                'get the model space block
                Dim acBlkTblRec As BlockTableRecord = CType(Trans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                'loop thru the vertices of the Polyline3D
                For Each o As Object In Entity  'Entity - returns all of the points of the Polyline3D
                    Dim id As ObjectId = CType(o, ObjectId)
                    currentPoint = CType(Trans.GetObject(id, OpenMode.ForWrite), PolylineVertex3d)

                    'Need to skip the 1st vertex because we need two to compare
                    If firstPoint IsNot Nothing And lcFirstVertex Then

                        Dim lcPtST() As Double = {firstPoint.Position.X, firstPoint.Position.Y, 0}
                        Dim lcPtED() As Double = {currentPoint.Position.X, currentPoint.Position.Y, 0}

                        If solleRen_GetDist2D(lcPtST, lcPtED) >= q_Station Then ' If length of firstPoint and current point is >= target Station
                            lcFirstVertex = False

                            'assumption - the target elevation will always be between the firstPoint and the currentPoint

                            Dim lcTargetPoint() As Double = solleRen_Polar(lcPtST, solleRen_GetAngle(lcPtST, lcPtED), q_Station)
                            Dim lcTargetPoint1_4EnitityUpdate() As Double = {lcTargetPoint(0), lcTargetPoint(1), q_Elev}

                            'True - from LO1 to Target Point is less than Tolarance Value
                            If solleRen_GetDist2D(lcPtST, lcTargetPoint1_4EnitityUpdate) <= lcStationToleranceDistance Then
                                firstPoint.Position = New Point3d(lcTargetPoint1_4EnitityUpdate(0), lcTargetPoint1_4EnitityUpdate(1), q_Elev)
                            ElseIf solleRen_GetDist2D(lcTargetPoint1_4EnitityUpdate, lcPtED) <= lcStationToleranceDistance Then
                                'True - from the Target Point to LO2 is less than Tolerance Value
                                currentPoint.Position = New Point3d(lcTargetPoint1_4EnitityUpdate(0), lcTargetPoint1_4EnitityUpdate(1), q_Elev)
                            Else
                                ' The polyline must be opened for write through this transaction
                                ' before a vertex can be inserted into it.
                                Dim p3d = CType(Trans.GetObject(Entity.ObjectId, OpenMode.ForWrite), Polyline3d)
                                Dim targetPntAdd = New PolylineVertex3d(New Point3d(lcTargetPoint1_4EnitityUpdate(0), lcTargetPoint1_4EnitityUpdate(1), q_Elev))
                                ' The new vertex goes in after firstPoint, between the two
                                ' vertices of this segment.
                                p3d.InsertVertexAt(firstPoint.ObjectId, targetPntAdd)
                                ' Without this the new vertex is not committed with the
                                ' transaction.
                                Trans.AddNewlyCreatedDBObject(targetPntAdd, True)

                            End If
                        End If
                        q_Station = q_Station - solleRen_GetDist2D(lcPtST, lcPtED)


                    End If
                    ' Keep this vertex as the start of the next segment.
                    firstPoint = currentPoint

                Next

                'closes the transaction
                Trans.Commit()
            End Using

        End Sub
    End Class
End Module
