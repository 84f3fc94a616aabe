''' <summary>
''' Wraps Civil 3D COM surface operations: creating a TIN surface with a boundary, building a TIN
''' volume surface from two surfaces, copying or pasting one surface's data into another, reading
''' triangle vertices, and adding contours or breaklines from entity lists passed in a ResultBuffer.
''' Each method reaches the active document through ceApp.AeccCOMApp and resolves surfaces from its
''' Surfaces collection, so every call acts on whichever drawing is active at that moment. Triangle
''' data from OutputTriangles is handled as a flat array of doubles read three at a time as X, Y, Z.
''' The ResultBuffer methods check argument type codes and return Nothing when the leading arguments
''' are missing or mistyped.
''' </summary>
Module SurfaceFunctions
    ''' <summary>
    ''' Reassigned at the start of each name-based method, so it reflects the document that was
    ''' active at the most recent such call.
    ''' </summary>
    Dim m_oAeccDb As Autodesk.AECC.Interop.Land.IAeccDatabase
    Public Structure MyPoint
        Public X As [Double]
        Public Y As [Double]
        Public Z As [Double]
    End Structure

    ''' <summary>
    ''' Creates the TIN surface through the document's Surfaces collection, then adds BoundaryPline
    ''' twice: first as a data-clip boundary named Surface Boundary, then as a standard breakline
    ''' named Surface Breakline.
    ''' </summary>
    Sub AddTinSurface(ByVal BaseLayer As String, ByVal Description As String, ByVal Layer As String, ByVal Name As String, ByVal Style As String, ByVal BoundaryPline As Autodesk.AutoCAD.Interop.Common.AcadEntity)
        m_oAeccDb = ceApp.AeccCOMApp.ActiveDocument.Database
        Dim oTinCreationData As Autodesk.AECC.Interop.Land.AeccTinCreationData
        oTinCreationData = New Autodesk.AECC.Interop.Land.AeccTinCreationData()
        oTinCreationData.BaseLayer = BaseLayer
        oTinCreationData.Name = Name
        oTinCreationData.Description = Description
        oTinCreationData.Layer = Layer
        oTinCreationData.Style = Style
        Dim oTinSurface As Autodesk.AECC.Interop.Land.AeccTinSurface
        oTinSurface = DirectCast(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AECC.Interop.UiLand.IAeccDocument).Surfaces.AddTinSurface(oTinCreationData)
        oTinSurface.Boundaries.Add(BoundaryPline, "Surface Boundary", Autodesk.AECC.Interop.Land.AeccBoundaryType.aeccBoundaryDataClip, True, 1.0)
        ' AddStandardBreakline takes an array of entities, so the single polyline is wrapped in a
        ' one-element array; the bound 0 gives exactly one slot because VB array bounds are
        ' inclusive.
        Dim boundaryBrk(0) As Autodesk.AutoCAD.Interop.Common.AcadEntity
        boundaryBrk(0) = BoundaryPline
        oTinSurface.Breaklines.AddStandardBreakline(boundaryBrk, "Surface Breakline", 1.0)
    End Sub

    ''' <summary>
    ''' Looks up both surfaces by key through Item, not by the case-insensitive scan used elsewhere.
    ''' It builds a TIN volume surface with SurfaceOne as base and SurfaceTwo as comparison, and
    ''' returns the new surface's name.
    ''' </summary>
    Public Function Create3dVolumeSurface(ByVal SurfaceOne As String, ByVal SurfaceTwo As String) As String
        m_oAeccDb = ceApp.AeccCOMApp.ActiveDocument.Database
        Dim oDocument As Autodesk.AECC.Interop.UiLand.IAeccDocument
        oDocument = DirectCast(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AECC.Interop.UiLand.IAeccDocument)
        Dim oSurfaces As Autodesk.AECC.Interop.Land.AeccSurfaces
        oSurfaces = DirectCast(oDocument.Surfaces, Autodesk.AECC.Interop.Land.AeccSurfaces)
        Dim mySurfaceOne As Autodesk.AECC.Interop.Land.AeccSurface
        mySurfaceOne = oSurfaces.Item(SurfaceOne)
        Dim mySurfaceTwo As Autodesk.AECC.Interop.Land.AeccSurface
        mySurfaceTwo = oSurfaces.Item(SurfaceTwo)
        Dim oTinVolume As Autodesk.AECC.Interop.Land.AeccTinVolumeCreationData

        oTinVolume = New Autodesk.AECC.Interop.Land.AeccTinVolumeCreationData()
        oTinVolume.BaseSurface = mySurfaceOne
        oTinVolume.ComparisonSurface = mySurfaceTwo
        ' Layer, name and description are fixed values, so every call requests a surface named
        ' tempvol on layer 0.
        oTinVolume.BaseLayer = "0"
        oTinVolume.Layer = "0"
        oTinVolume.Name = "tempvol"
        ' Uses the name of the first entry in SurfaceStyles, so the drawing needs at least one
        ' surface style for this line to succeed.
        oTinVolume.Style = DirectCast(oDocument.SurfaceStyles.Item(0), Autodesk.AECC.Interop.Land.AeccSurfaceStyle).Name

        oTinVolume.Description = "hello"

        Dim TinVolumeSurface As Autodesk.AECC.Interop.Land.AeccTinVolumeSurface

        TinVolumeSurface = DirectCast(oSurfaces.AddTinVolumeSurface(oTinVolume), Autodesk.AECC.Interop.Land.AeccTinVolumeSurface)

        Return DirectCast(TinVolumeSurface, Autodesk.AECC.Interop.Land.AeccSurface).Name
    End Function
    ''' <summary>
    ''' Copies the distinct triangle vertices of SurfaceOne into SurfaceTwo as surface points and
    ''' returns an empty string. Names are matched case-insensitively by scanning the whole
    ''' collection, and because the loops never exit early, the last matching surface wins.
    ''' </summary>
    Public Function CopyPointsSurfaceToSurface(ByVal SurfaceOne As String, ByVal SurfaceTwo As String) As String
        m_oAeccDb = ceApp.AeccCOMApp.ActiveDocument.Database
        Dim oSurfaces As Autodesk.AECC.Interop.Land.AeccSurfaces
        oSurfaces = DirectCast(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AECC.Interop.UiLand.IAeccDocument).Surfaces
        Dim surfOne As Autodesk.AECC.Interop.Land.AeccSurface
        Dim surfTwo As Autodesk.AECC.Interop.Land.AeccTinSurface
        For x As Integer = 0 To oSurfaces.Count - 1
            If DirectCast(oSurfaces.Item(x), Autodesk.AECC.Interop.Land.AeccSurface).Name.ToLower = SurfaceOne.ToLower Then
                surfOne = oSurfaces.Item(x)
            End If
        Next
        For x As Integer = 0 To oSurfaces.Count - 1
            If DirectCast(oSurfaces.Item(x), Autodesk.AECC.Interop.Land.AeccSurface).Name.ToLower = SurfaceTwo.ToLower Then
                surfTwo = oSurfaces.Item(x)
            End If
        Next

        ' Read as consecutive X, Y, Z triples; for example 9 values give UBound 8 and vertices
        ' starting at indices 0, 3 and 6.
        Dim tris As Double() = surfOne.OutputTriangles
        Dim trisCount As Long = UBound(tris)
        ' Sized for every value in tris, the case where no vertex repeats; lastPoint counts how
        ' many values have been filled so far.
        Dim points(UBound(tris)) As Double

        Dim lastPoint As Long = 0
        For tr As Integer = 0 To UBound(tris) Step 3
            Dim flag As Boolean = False
            ' Scans every kept vertex and compares all three coordinates exactly. When lastPoint
            ' is 0, the range 0 To -3 is empty, so the first vertex is always kept. Work grows
            ' with the square of the vertex count.
            For l As Long = 0 To lastPoint - 3 Step 3
                If points(l) = tris(tr) And points(l + 1) = tris(tr + 1) And points(l + 2) = tris(tr + 2) Then
                    flag = True
                End If
            Next
            If Not flag Then
                points(lastPoint) = tris(tr)
                points(lastPoint + 1) = tris(tr + 1)
                points(lastPoint + 2) = tris(tr + 2)
                lastPoint += 3
            End If
            ' Progress is written only when tris has more than 60000 values. Because tr advances
            ' by 3, its remainder by 5000 is zero only at multiples of 15000, so messages appear
            ' at tr = 0, 15000, 30000 and so on.
            If trisCount > 60000 Then
                Dim temp As Long
                Math.DivRem(tr, 5000, temp)
                If temp = 0 Then
                    Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & "Processing Points from " & SurfaceOne & " to " & SurfaceTwo & vbCr & "Processed " & tr & " of " & trisCount)
                    Autodesk.AutoCAD.ApplicationServices.Core.Application.UpdateScreen()
                End If
            End If
        Next
        ' Trims to the values actually filled, so AddPointMultiple receives only whole unique
        ' triples; for example 4 unique vertices leave lastPoint at 12 and indices 0 to 11.
        ReDim Preserve points(lastPoint - 1)

        surfTwo.AddPointMultiple(points)

        Return ""
    End Function
    ''' <summary>
    ''' Pastes SurfaceTwo into SurfaceOne, so the surface named by the first argument is the one
    ''' changed. Both names are found with the same case-insensitive, last-match-wins scan, and both
    ''' must be TIN surfaces for the casts to succeed. Returns an empty string.
    ''' </summary>
    Public Function PasteSurface(ByVal SurfaceOne As String, ByVal SurfaceTwo As String) As String
        m_oAeccDb = ceApp.AeccCOMApp.ActiveDocument.Database
        Dim oSurfaces As Autodesk.AECC.Interop.Land.AeccSurfaces
        oSurfaces = DirectCast(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AECC.Interop.UiLand.IAeccDocument).Surfaces
        Dim surfOne As Autodesk.AECC.Interop.Land.AeccTinSurface
        Dim surfTwo As Autodesk.AECC.Interop.Land.AeccTinSurface
        For x As Integer = 0 To oSurfaces.Count - 1
            If DirectCast(oSurfaces.Item(x), Autodesk.AECC.Interop.Land.AeccSurface).Name.ToLower = SurfaceOne.ToLower Then
                surfOne = DirectCast(oSurfaces.Item(x), Autodesk.AECC.Interop.Land.AeccTinSurface)
            End If
        Next
        For x As Integer = 0 To oSurfaces.Count - 1
            If DirectCast(oSurfaces.Item(x), Autodesk.AECC.Interop.Land.AeccSurface).Name.ToLower = SurfaceTwo.ToLower Then
                surfTwo = DirectCast(oSurfaces.Item(x), Autodesk.AECC.Interop.Land.AeccTinSurface)
            End If
        Next
        surfOne.PasteSurface(surfTwo)
        Return ""
    End Function
    ''' <summary>
    ''' Returns a surface's triangle vertices as a ResultBuffer. Each X, Y, Z triple is placed
    ''' between a 5016 value and a 5017 value, and each coordinate is typed 5001.
    ''' </summary>
    Public Function GetTriangles(ByVal SurfaceOne As String) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        m_oAeccDb = ceApp.AeccCOMApp.ActiveDocument.Database
        Dim oSurfaces As Autodesk.AECC.Interop.Land.AeccSurfaces
        oSurfaces = DirectCast(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AECC.Interop.UiLand.IAeccDocument).Surfaces
        Dim surfOne As Autodesk.AECC.Interop.Land.AeccTinSurface
        For x As Integer = 0 To oSurfaces.Count - 1
            If DirectCast(oSurfaces.Item(x), Autodesk.AECC.Interop.Land.AeccSurface).Name.ToLower = SurfaceOne.ToLower Then
                surfOne = DirectCast(oSurfaces.Item(x), Autodesk.AECC.Interop.Land.AeccTinSurface)
            End If
        Next
        Dim tris As Double() = DirectCast(surfOne.OutputTriangles, Double())
        Dim startTT As New Autodesk.AutoCAD.DatabaseServices.TypedValue(5016, -1)
        Dim endTT As New Autodesk.AutoCAD.DatabaseServices.TypedValue(5017, -1)
        Dim tb As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer()
        Dim i As Integer = 0
        Dim tris_uBound As Integer = UBound(tris)
        ' Runs only while a full triple fits, so a trailing partial group is dropped; for UBound
        ' 8, groups start at i = 0, 3 and 6, and the test fails at i = 9 because 11 > 8.
        While ((i + 2) <= tris_uBound)
            tb.Add(startTT)
            tb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5001, tris(i)))
            tb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5001, tris(i + 1)))
            tb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(5001, tris(i + 2)))
            tb.Add(endTT)
            i += 3
        End While

        Return tb
    End Function

    ''' <summary>
    ''' Collects the distinct vertices of the surface named OriginalSurfaceName into PointList. It
    ''' uses the same exact-match deduplication as CopyPointsSurfaceToSurface, but with a list and
    ''' SequenceEqual, and finds the surface through Item rather than by scanning.
    ''' </summary>
    Function SurfaceDifference(ByVal OriginalSurfaceName As String, ByVal SecondSurfaceName As String, ByVal TargetSurfaceName As String)
        m_oAeccDb = ceApp.AeccCOMApp.ActiveDocument.Database
        Dim oTRISC As Object
        Dim myTris As Double() = DirectCast(DirectCast(DirectCast(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AECC.Interop.UiLand.IAeccDocument).Surfaces.Item(OriginalSurfaceName), Autodesk.AECC.Interop.Land.AeccTinSurface).OutputTriangles(), Double())
        Dim aPoint(2) As Double
        Dim PointList As New List(Of Double())
        Dim x As Integer = 0
        While (x + 2) < UBound(myTris)
            ' A fresh array is needed on each pass because PointList stores references; reusing
            ' one array would make every entry alias the last vertex read.
            aPoint = New Double(2) {}
            aPoint(0) = myTris(x)
            aPoint(1) = myTris(x + 1)
            aPoint(2) = myTris(x + 2)
            If Not PointList.Any(Function(q) q.SequenceEqual(aPoint)) Then
                PointList.Add(aPoint)
            End If
            x += 3
        End While
        Dim count As Integer = PointList.Count
        count += 3
        Return oTRISC
    End Function

    ''' <summary>
    ''' Adds contours to a TIN surface from a ResultBuffer laid out as: element 0 the surface
    ''' ObjectId (type 5006), element 1 a 5016 value, then entity ObjectIds (5006), then a final
    ''' element that is not read. Fewer than four elements, a missing or mistyped value, or a
    ''' non-TIN surface returns Nothing before the surface changes. A successful run also ends
    ''' without a value, so the result is Nothing either way.
    ''' </summary>
    Public Function AddContour(ByVal Args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer)
        If Args Is Nothing Then
            Return Nothing
        ElseIf UBound(Args.AsArray) < 3 Then
            Return Nothing
        ElseIf Args.AsArray()(1).Value Is Nothing Then
            Return Nothing
        ElseIf Not (Args.AsArray()(1).TypeCode = 5016) Then
            Return Nothing
        ElseIf Args.AsArray()(0).Value Is Nothing Then
            Return Nothing
        ElseIf Not (Args.AsArray()(0).TypeCode = 5006) Then
            Return Nothing
        Else
            ' OldIdPtr gives the ObjectId's raw pointer, which ObjectIdToObject on the COM
            ' document turns into the COM surface object.
            Dim Surface_ID As Long = Args.AsArray()(0).Value.OldIdPtr
            Dim ProfileSurface As Object = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(Surface_ID)
            If TypeOf ProfileSurface Is Autodesk.AECC.Interop.Land.AeccTinSurface Then
                Dim oSurface As Autodesk.AECC.Interop.Land.AeccTinSurface = DirectCast(ProfileSurface, Autodesk.AECC.Interop.Land.AeccTinSurface)
                ' There is one slot per entity element: indices 2 to UBound-1 map to slots 0 to
                ' UBound-3. For example, 6 elements (UBound 5) put the entities at 2, 3 and 4 into
                ' slots 0, 1 and 2.
                Dim objectArray(UBound(Args.AsArray()) - 3) As Autodesk.AutoCAD.Interop.Common.AcadObject
                For n As Integer = 2 To UBound(Args.AsArray()) - 1
                    If Args.AsArray()(n).Value Is Nothing Then
                        Return Nothing
                    ElseIf Not (Args.AsArray()(n).TypeCode = 5006) Then
                        Return Nothing
                    Else
                        Dim id As Autodesk.AutoCAD.DatabaseServices.ObjectId = Args.AsArray()(n).Value
                        ' If an entity cannot be opened, the error is written to the command line
                        ' and the loop continues, leaving that slot Nothing in the array given to
                        ' Contours.Add.
                        Try
                            Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction
                                Dim ent As Autodesk.AutoCAD.DatabaseServices.Entity = TryCast(acTrans.GetObject(id, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, False), Autodesk.AutoCAD.DatabaseServices.Entity)
                                objectArray(n - 2) = ent.AcadObject
                                acTrans.Commit()
                            End Using
                        Catch ex As Exception
                            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & ex.Message)
                        End Try

                    End If
                Next
                ' All collected entities go into one Contours.Add call named after the surface,
                ' and Update is called afterwards so the surface reflects the new data.
                oSurface.Contours.Add(objectArray, oSurface.Name, 0, 0, 100, 1)
                oSurface.Update()
            Else
                Return Nothing
            End If
        End If
    End Function

    ''' <summary>
    ''' Adds each listed entity to a TIN surface as its own standard breakline. It expects the same
    ''' layout as AddContour but needs only two elements. An invalid entity element stops the loop
    ''' with Exit For, and breaklines already added remain.
    ''' </summary>
    Public Function AddBreakline(ByVal Args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer)
        If Args Is Nothing Then
            Return Nothing
        ElseIf UBound(Args.AsArray) < 1 Then
            Return Nothing
        ElseIf Args.AsArray()(0).Value Is Nothing Then
            Return Nothing
        ElseIf Not (Args.AsArray()(0).TypeCode = 5006) Then
            Return Nothing
        ElseIf Args.AsArray()(1).Value Is Nothing Then
            Return Nothing
        ElseIf Not (Args.AsArray()(1).TypeCode = 5016) Then
            Return Nothing
        Else

            Dim Surface_ID As Long = Args.AsArray()(0).Value.OldIdPtr
            Dim ProfileSurface As Object = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(Surface_ID)
            If TypeOf ProfileSurface Is Autodesk.AECC.Interop.Land.AeccTinSurface Then
                Dim oSurface As Autodesk.AECC.Interop.Land.AeccTinSurface = DirectCast(ProfileSurface, Autodesk.AECC.Interop.Land.AeccTinSurface)

                For n As Integer = 2 To UBound(Args.AsArray()) - 1
                    If Args.AsArray()(n).Value Is Nothing Then
                        Exit For
                    ElseIf Not (Args.AsArray()(n).TypeCode = 5006) Then
                        Exit For
                    Else
                        Dim OldPtr As Long = Args.AsArray()(n).Value.OldIdPtr
                        Dim id As Autodesk.AutoCAD.DatabaseServices.ObjectId = Args.AsArray()(n).Value
                        Dim obj As Object = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(OldPtr)
                        Try
                            Dim objectArray(0 To 0) As Autodesk.AutoCAD.Interop.Common.AcadObject
                            ' Breakline creation and Update run per entity inside its own
                            ' transaction, so an exception on one entity is reported and the loop
                            ' moves on to the next.
                            Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction
                                Dim ent As Autodesk.AutoCAD.DatabaseServices.Entity = TryCast(acTrans.GetObject(id, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, False), Autodesk.AutoCAD.DatabaseServices.Entity)
                                objectArray(0) = ent.AcadObject
                                oSurface.Breaklines.AddStandardBreakline(objectArray, oSurface.Name, 1)
                                oSurface.Update()
                                acTrans.Commit()
                            End Using
                        Catch ex As Exception
                            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & ex.Message)
                        End Try

                    End If
                Next
            Else
                Return Nothing
            End If
        End If
    End Function

End Module
