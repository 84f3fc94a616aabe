''' <summary>
''' Reads and writes user-defined part data on pipe network structures, finds which database objects
''' hold a given object's id, and derives a structure's station and plan outline. Both UDP getter
''' and setter resolve a field through GetContextByDescription, which matches descriptions ignoring
''' case and outer spaces and caches each hit in a module-wide dictionary. When updating an existing
''' field fails, the setter appends a string field and retries. The reference search starts at the
''' named objects dictionary and the symbol tables, then recurses through hard-ownership ids,
''' checking each object's filed ids for the target.
''' </summary>
Module AeccStructureExtensions
    Public Function GetUdpProperty(structureToFind As Autodesk.AECC.Interop.Pipe.AeccStructure, ByRef udpDescription As String) As String
        ' VB's = treats Nothing and "" as equal, so an empty description also returns "". Any
        ' later failure, such as no matching field leaving myField Nothing, ends in "Not Set".
        If udpDescription = Nothing Then Return ""
        Try
            Dim myField As PartDataFieldInfo = GetContextByDescription(structureToFind, udpDescription)
            ' The record entry is found by the field's context string, not its name, and its Tag
            ' is returned as text.
            Dim tag As String = structureToFind.PartDataRecord.FindByContext(myField.Context).Tag.ToString
            Return tag
        Catch ex As Exception
        End Try
        Return "Not Set"
    End Function
    Public Sub SetUdpProperty(structureToFind As Autodesk.AECC.Interop.Pipe.AeccStructure, ByRef udpDescription As String, ByRef udpValue As String)
        Try
            ' Only AutoCAD runtime exceptions are caught and reported here; anything else thrown outside the
            ' inner Try reaches the caller.
            Using t As Autodesk.AutoCAD.DatabaseServices.Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                ' The COM structure is mapped to its ObjectId and opened for write in this
                ' transaction, so that PartData can be replaced.
                Dim oid As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(structureToFind)
                Dim str As Autodesk.Civil.DatabaseServices.Structure = oid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                Dim pdr As Autodesk.Civil.DatabaseServices.PartDataRecord = str.PartData
                Dim pid As Autodesk.Civil.DatabaseServices.PartDataField
                Try
                    ' If no field has this description, myField is Nothing, myField.Name throws,
                    ' and the catch below appends the field instead.
                    Dim myField As PartDataFieldInfo = GetContextByDescription(structureToFind, udpDescription)
                    pid = pdr.GetDataFieldBy(myField.Name)
                    pid.Value = udpValue
                    ' The edited record is assigned back to the structure to store the change.
                    str.PartData = pdr
                Catch ex As Exception
                    Try
                        ' The field is appended through the COM record, named by the description.
                        ' The lookup below then scans again, because a failed lookup was never
                        ' cached.
                        structureToFind.PartDataRecord.Append(udpDescription, Autodesk.AECC.Interop.Pipe.AeccPartDataFieldType.aeccPdfString)
                        Dim myField As PartDataFieldInfo = GetContextByDescription(structureToFind, udpDescription)
                        ' PartData is read again so the record includes the newly appended field.
                        pdr = str.PartData
                        pid = pdr.GetDataFieldBy(myField.Name)
                        pid.Value = udpValue
                        str.PartData = pdr
                    Catch ex2 As Exception
                        Util.Print_To_Command_Line(Environment.NewLine & "Could not set the UDP value for " & structureToFind.Name)
                    End Try
                End Try
                ' The commit runs even when both attempts failed; in that case only a message is
                ' printed.
                t.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Util.Print_To_Command_Line(Environment.NewLine & "Could not set the UDP value for " & structureToFind.Name & ": " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The search always runs in val's own database.
    ''' </summary>
    Public Function DrillDown(ByRef db As Autodesk.AutoCAD.DatabaseServices.Database, ByRef val As Autodesk.AutoCAD.DatabaseServices.ObjectId) As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
        Return BruteForceFindReferences(val)
    End Function

    ''' <summary>
    ''' Only objects reachable through hard ownership from these roots are scanned.
    ''' </summary>
    Private Function BruteForceFindReferences(ByRef val As Autodesk.AutoCAD.DatabaseServices.ObjectId) As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
        Dim hardPtIds As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection()
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = val.Database
        ProcessObject(val, db.NamedObjectsDictionaryId, hardPtIds)
        ProcessObject(val, db.BlockTableId, hardPtIds)
        ProcessObject(val, db.DimStyleTableId, hardPtIds)
        ProcessObject(val, db.LayerTableId, hardPtIds)
        ProcessObject(val, db.LinetypeTableId, hardPtIds)
        ProcessObject(val, db.RegAppTableId, hardPtIds)
        ProcessObject(val, db.TextStyleTableId, hardPtIds)
        ProcessObject(val, db.UcsTableId, hardPtIds)
        ProcessObject(val, db.ViewportTableId, hardPtIds)
        ProcessObject(val, db.ViewTableId, hardPtIds)
        Return hardPtIds
    End Function
    Private Sub ProcessObject(lookForObjId As Autodesk.AutoCAD.DatabaseServices.ObjectId, curObjId As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByRef hardPtIds As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection)
        If curObjId = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null Then Return
        ' ObjectId.GetObject works through the top transaction, so the caller must have one open.
        Dim dbObj As Autodesk.AutoCAD.DatabaseServices.DBObject = curObjId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
        If dbObj Is Nothing Then Return
        Dim dxfOut As New ReferenceFiler()
        ' DwgOut streams the object into the filer, which sorts the ids it writes by reference
        ' kind. Those lists are checked for the target, and the hard-ownership list drives the
        ' recursion, for example block table to its records to their entities.
        dbObj.DwgOut(dxfOut)
        RecordReferences(lookForObjId, dbObj, dxfOut, hardPtIds)
        For i As Integer = 0 To dxfOut.HardOwnershipIds.Count - 1
            ProcessObject(lookForObjId, dxfOut.HardOwnershipIds(i), hardPtIds)
        Next
    End Sub
    Private Sub RecordReferences(lookForObjId As Autodesk.AutoCAD.DatabaseServices.ObjectId, objToCheck As Autodesk.AutoCAD.DatabaseServices.DBObject, filer As ReferenceFiler, ByRef hardPtIds As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection)
        ' Each of the four checks adds the object on its own, so Add is called once for every kind
        ' of reference that holds the id.
        If filer.HardPointerIds.Contains(lookForObjId) Then
            hardPtIds.Add(objToCheck.ObjectId)
        End If
        If filer.SoftPointerIds.Contains(lookForObjId) Then
            hardPtIds.Add(objToCheck.ObjectId)
        End If
        If filer.SoftOwnershipIds.Contains(lookForObjId) Then
            hardPtIds.Add(objToCheck.ObjectId)
        End If
        If filer.HardOwnershipIds.Contains(lookForObjId) Then
            hardPtIds.Add(objToCheck.ObjectId)
        End If
    End Sub
    ''' <summary>
    ''' The cache is module-wide and keyed by the drawing, the structure and the exact description
    ''' text, though matching ignores case and outer spaces.
    ''' </summary>
    Public Function GetContextByDescription(str As Autodesk.AECC.Interop.Pipe.AeccStructure, description As String) As PartDataFieldInfo
        Dim oid As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(str)
        ' The key joins the database hash, the id text and the raw description, e.g.
        ' "123|(2130)|Depth". "depth" gets a separate entry that points at the same field.
        Dim cacheKey As String = oid.Database.GetHashCode.ToString & "|" & oid.ToString & "|" & description
        ' The first call only creates the dictionary and skips the lookup. Setting
        ' DescriptionToContext to Nothing clears the cache in the same way.
        If _DescriptionToContext Is Nothing Then
            _DescriptionToContext = New Dictionary(Of String, PartDataFieldInfo)
        Else
            Dim desc As PartDataFieldInfo
            If _DescriptionToContext.TryGetValue(cacheKey, desc) Then
                Return desc
            End If
        End If

        Dim civStructure As Autodesk.Civil.DatabaseServices.Structure = oid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
        Dim PartDataRecord As Autodesk.Civil.DatabaseServices.PartDataRecord = civStructure.PartData
        Try
            For Each field As Autodesk.Civil.DatabaseServices.PartDataField In PartDataRecord.GetAllDataFields
                ' The first field whose trimmed, upper-cased description matches wins.
                If field.Description.Trim.ToUpper = description.Trim.ToUpper Then
                    Dim ctx As New PartDataFieldInfo
                    ctx.Context = field.ContextString
                    ctx.Name = field.Name
                    ctx.Description = field.Description
                    ' The key cannot already exist here, because a cached key would have returned
                    ' earlier.
                    _DescriptionToContext.Add(cacheKey, ctx)
                    Return ctx
                End If
            Next
            ' A miss is not cached, so every later call with the same key rescans all fields.
            ' Errors from the scan are swallowed and also give Nothing.
            Return Nothing
        Catch ex As Exception
        End Try
        Return Nothing
    End Function
    Public Property DescriptionToContext As Dictionary(Of String, PartDataFieldInfo)
        Get
            Return _DescriptionToContext
        End Get
        Set(value As Dictionary(Of String, PartDataFieldInfo))
            _DescriptionToContext = value
        End Set
    End Property
    Private _DescriptionToContext As Dictionary(Of String, PartDataFieldInfo)

    Public Function GetStation(str As Autodesk.AECC.Interop.Pipe.AeccStructure, alignToUse As Autodesk.AECC.Interop.Land.AeccAlignment, currentSta As Double) As Double
        Try
            ' With an alignment, the station comes from projecting the structure's position onto
            ' it. currentSta is ByVal, so setting it does not reach the caller.
            If alignToUse IsNot Nothing Then
                Dim sta As Double, off As Double
                alignToUse.StationOffset(str.Position.X, str.Position.Y, sta, off)
                currentSta = sta
                Return sta
            Else
                ' Without an alignment, the station advances by the structure's width, e.g.
                ' currentSta 100 and width 4 give 104. An exception falls through to the same step
                ' below.
                Return currentSta + str.StructureDiameterOrWidth
            End If
        Catch ex As Exception
        End Try
        If str Is Nothing Then
            Return currentSta
        Else
            Return currentSta + str.StructureDiameterOrWidth
        End If
    End Function
    Public Function GetOutlinePolyline(str As Autodesk.AECC.Interop.Pipe.AeccStructure) As Autodesk.AutoCAD.DatabaseServices.Polyline
        Dim outerLineToReturn As New Autodesk.AutoCAD.DatabaseServices.Polyline
        Dim ang As Double = str.Rotation
        ' The angle stays in radians. startPt lies half the width from the centre along the
        ' rotation. Because / returns Double in VB, each 90/180 step adds π/2.
        Dim startPt As Autodesk.AutoCAD.Geometry.Point2d = modGLOBAL.PolarPoint(New Autodesk.AutoCAD.Geometry.Point3d(str.Position.X, str.Position.Y, 0), ang, str.StructureDiameterOrWidth / 2).ToPoint2d
        ang += (90 / 180) * Math.PI
        ' Tracing position (0,0), rotation 0, width 4 and length 6 gives startPt (2,0), pt1 (2,3),
        ' pt2 (-2,3), pt3 (-2,-3) and pt4 (2,-3). The result is a rectangle with its width along
        ' the rotation and its length across it.
        Dim pt1 As Autodesk.AutoCAD.Geometry.Point2d = modGLOBAL.PolarPoint(startPt.ToPoint3d, ang, str.StructureLength / 2).ToPoint2d
        ang += (90 / 180) * Math.PI
        Dim pt2 As Autodesk.AutoCAD.Geometry.Point2d = modGLOBAL.PolarPoint(pt1.ToPoint3d, ang, str.StructureDiameterOrWidth).ToPoint2d
        ang += (90 / 180) * Math.PI
        Dim pt3 As Autodesk.AutoCAD.Geometry.Point2d = modGLOBAL.PolarPoint(pt2.ToPoint3d, ang, str.StructureLength).ToPoint2d
        ang += (90 / 180) * Math.PI
        Dim pt4 As Autodesk.AutoCAD.Geometry.Point2d = modGLOBAL.PolarPoint(pt3.ToPoint3d, ang, str.StructureDiameterOrWidth).ToPoint2d
        outerLineToReturn.AddVertexAt(0, pt1, 0, 0, 0)
        outerLineToReturn.AddVertexAt(1, pt2, 0, 0, 0)
        outerLineToReturn.AddVertexAt(2, pt3, 0, 0, 0)
        outerLineToReturn.AddVertexAt(3, pt4, 0, 0, 0)
        ' Closing the polyline joins pt4 back to pt1. The polyline belongs to no database, so the
        ' caller must add it or dispose of it.
        outerLineToReturn.Closed = True
        Return outerLineToReturn
    End Function
End Module
