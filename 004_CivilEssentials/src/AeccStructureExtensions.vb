Option Compare Text
Imports Autodesk.AECC.Interop.Pipe
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.Civil.DatabaseServices

Module AeccStructureExtensions

    <System.Runtime.CompilerServices.Extension>
    Public Function GetCatchmentAreaName(ByVal structureToFind As AeccStructure) As String
        ' Works against the active document's database, so the structure must belong to the
        ' drawing that is currently active.
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Application.DocumentManager.MdiActiveDocument.Database
        ' Nothing is modified, so the transaction is disposed without Commit.
        Using db.TransactionManager.StartTransaction()
            Dim refFiler As New ReferenceFiler
            Dim objId As Autodesk.AutoCAD.DatabaseServices.ObjectId = DBObject.FromAcadObject(structureToFind)
            Dim o As Autodesk.AutoCAD.DatabaseServices.DBObject = objId.GetObject(OpenMode.ForRead)
            o.DwgOut(refFiler)
            ' Returns the first catchment among the objects that reference the structure, in the
            ' order BruteForceFindReferences scans the database.
            For Each id As Autodesk.AutoCAD.DatabaseServices.ObjectId In AeccStructureExtensions.DrillDown(db, objId)
                ' Matches on the runtime class name, so an id is opened only once its type is
                ' known to be a catchment.
                If id.ObjectClass.Name.ToUpper = "AECCDBCATCHMENTAREA" Then
                    Return CType(id.GetObject(OpenMode.ForRead), Catchment).Name
                End If
            Next
        End Using
        ' An empty string means no catchment references the structure.
        Return ""
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function GetUdpProperty(ByVal structureToFind As AeccStructure, ByRef udpDescription As String) As String
        ' A blank description gives "", which is distinct from the "Not Set" returned for a
        ' description that cannot be resolved.
        If String.IsNullOrEmpty(udpDescription) Then Return ""
        Try
            Dim context As PartDataFieldInfo = GetContextByDescription(structureToFind, udpDescription)
            ' If no field has this description, the context is Nothing and reading it throws,
            ' which ends in "Not Set".
            Return CType(CType(structureToFind.PartDataRecord, Autodesk.AECC.Interop.Pipe.AeccPartDataRecord).FindByContext(context.Context), Autodesk.AECC.Interop.Pipe.AeccPartDataField).Tag.ToString
        Catch
        End Try
        ' "Not Set" covers an unknown description as well as any failure while reading the field.
        Return "Not Set"
    End Function

    ''' <summary>
    ''' This should work in basically all cases. It will try and set the value of the udp, appending if need be.
    ''' Will return a warning if the user has passed in something that could not go both ways in CU.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Sub SetUdpProperty(ByVal structureToFind As AeccStructure, ByRef udpDescription As String, ByRef udpValue As String)
        ' Only AutoCAD runtime exceptions are caught and reported here; the inner handlers already catch
        ' everything raised while setting the value.
        Try
            Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Application.DocumentManager.MdiActiveDocument.Database
            Using trans As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
                Dim objId As Autodesk.AutoCAD.DatabaseServices.ObjectId = DBObject.FromAcadObject(structureToFind)
                ' The structure is opened for write in this transaction so that assigning PartData
                ' is saved on Commit.
                Dim struct As [Structure] = CType(objId.GetObject(OpenMode.ForWrite), [Structure])
                Dim pRec As PartDataRecord = struct.PartData
                Try
                    Dim context As PartDataFieldInfo
                    context = GetContextByDescription(structureToFind, udpDescription)
                    pRec.GetDataFieldBy(context.Name).Value = udpValue
                    ' The edited record is assigned back to the structure so the change is stored
                    ' with it.
                    struct.PartData = pRec
                Catch ex As Exception
                    'Probably not there, try appending
                    Try
                        ' A failed lookup is never cached, so the lookup after Append rescans the
                        ' structure's fields.
                        structureToFind.PartDataRecord.Append(udpDescription, Autodesk.AECC.Interop.Pipe.AeccSubdivisionType.kBySize)
                        Dim context As PartDataFieldInfo
                        context = GetContextByDescription(structureToFind, udpDescription)
                        pRec = struct.PartData
                        pRec.GetDataFieldBy(context.Name).Value = udpValue
                        struct.PartData = pRec
                    Catch innerEx As Exception
                        ' A failure is reported only on the command line; no exception reaches the
                        ' caller.
                        Util.Print_To_Command_Line(Environment.NewLine & "Could not set the UDP value for " & structureToFind.Name)
                    End Try
                End Try
                ' Commit also runs when both attempts failed; in that case nothing has changed.
                trans.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Util.Print_To_Command_Line(Environment.NewLine & "Could not set the UDP value for " & structureToFind.Name & ": " & ex.Message)
        End Try
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Function DrillDown(ByRef db As Autodesk.AutoCAD.DatabaseServices.Database, ByRef val As Autodesk.AutoCAD.DatabaseServices.ObjectId) As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
        ' Searches the database that owns val.
        Return BruteForceFindReferences(val)
    End Function

    ''' <summary>
    ''' This walks every object owned by the named objects dictionary and by each symbol table, so
    ''' its cost grows with the size of the drawing.
    ''' </summary>
    Private Function BruteForceFindReferences(ByRef val As Autodesk.AutoCAD.DatabaseServices.ObjectId) As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
        Dim hardPtIds As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = val.Database
        'Do it for all dictionaries in the database
        ProcessObject(val, db.NamedObjectsDictionaryId, hardPtIds)

        'Also for all tables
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

    ''' <summary>
    ''' Recursion follows only hard ownership, which forms a tree, so pointer references never lead
    ''' back to an object already visited.
    ''' </summary>
    Private Sub ProcessObject(ByVal lookForObjId As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByVal curObjId As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByRef hardPtIds As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection)
        ' A null id ends this branch of the walk.
        If curObjId = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null Then
            Return
        End If

        ' ObjectId.GetObject needs an active top transaction, so every caller must have one open.
        Dim obj As Autodesk.AutoCAD.DatabaseServices.DBObject = curObjId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

        If obj IsNot Nothing Then
            'Wblock the object to a ReferenceFiler, this will examine the object and
            'list everything it owns (HardPointerID and HardOwnershipIDs).
            Dim filer As New ReferenceFiler
            obj.DwgOut(filer)

            'Check if the references were the ObjectID we're looking for
            RecordReferences(lookForObjId, obj, filer, hardPtIds)

            'Check all the child objects that this object owns
            For i As Integer = 0 To filer.HardOwnershipIds.Count - 1
                'This is a recursive call
                ProcessObject(lookForObjId, filer.HardOwnershipIds(i), hardPtIds)
            Next
        End If
    End Sub

    ''' <summary>
    ''' An object that refers to the target in more than one way is added once for each way, so the
    ''' result can contain duplicates.
    ''' </summary>
    Private Sub RecordReferences(ByVal lookForObjId As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByVal objToCheck As Autodesk.AutoCAD.DatabaseServices.DBObject, ByVal filer As ReferenceFiler, ByRef hardPtIds As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection)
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
    ''' Caches a dictionary which maps a structure and a description of its UDPs to that UDP's context 
    ''' </summary>
    Private _DescriptionToContext As Dictionary(Of String, PartDataFieldInfo)
    ' All the below definitely do not belong to the structures.
    ''' <summary>
    ''' Attempts to find a UDP on the structure with the passed in description. If found, return a composite object
    ''' with that UDP's context. Else: return nothing.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetContextByDescription(ByVal str As AeccStructure, ByVal description As String) As PartDataFieldInfo
        ' The cache is shared by the whole module and keyed by the drawing, the structure and the
        ' description, so each structure resolves its own context. Keys
        ' are case- and space-sensitive even though the match below ignores both.
        Dim objId As Autodesk.AutoCAD.DatabaseServices.ObjectId = DBObject.FromAcadObject(str)
        Dim cacheKey As String = objId.Database.GetHashCode.ToString & "|" & objId.ToString & "|" & description
        If _DescriptionToContext Is Nothing Then
            _DescriptionToContext = New Dictionary(Of String, PartDataFieldInfo)
        Else
            Dim found As PartDataFieldInfo
            If _DescriptionToContext.TryGetValue(cacheKey, found) Then
                Return found
            End If
        End If

        Dim pRec As PartDataRecord = CType(objId.GetObject(OpenMode.ForRead), [Structure]).PartData
        Try
            For Each d As PartDataField In pRec.GetAllDataFields
                If d.Description.Trim.ToUpper = description.Trim.ToUpper Then
                    Dim toRet As New PartDataFieldInfo
                    toRet.Context = d.ContextString
                    toRet.Name = d.Name
                    toRet.Description = d.Description
                    ' Only successful lookups are cached; a miss is searched again on every call.
                    _DescriptionToContext.Add(cacheKey, toRet)
                    Return toRet
                End If
            Next
        Catch
        End Try
        ' Nothing is returned both when no field matches and when reading the fields throws.
        Return Nothing
    End Function

    ''' <summary>
    ''' Setting this to Nothing clears the cache; the next lookup creates a new one.
    ''' </summary>
    Public Property DescriptionToContext() As Dictionary(Of String, PartDataFieldInfo)
        Get
            Return _DescriptionToContext
        End Get
        Set(ByVal Value As Dictionary(Of String, PartDataFieldInfo))
            _DescriptionToContext = Value
        End Set
    End Property

    ''' <summary>
    ''' This resets the starting current station. For the few that actually matter, they in general should be center of the thing.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetStation(ByVal str As AeccStructure, ByVal alignToUse As AeccAlignment, ByVal currentSta As Double) As Double
        Try
            If alignToUse IsNot Nothing Then
                Dim sta As Double
                Dim offset As Double
                alignToUse.StationOffset(str.Position.X, str.Position.Y, sta, offset)
                ' currentSta is passed ByVal, so this assignment is not visible to the caller.
                currentSta = sta
                Return sta
            Else
                ' Without an alignment the station advances by the structure's width, e.g. 100 + 4
                ' = 104.
                Return currentSta + str.StructureDiameterOrWidth
            End If
        Catch
        End Try
        'Failsafe
        If str Is Nothing Then
            Return currentSta
        End If
        Return currentSta + str.StructureDiameterOrWidth
    End Function
    ''' <summary>
    ''' Gets a polyline representing the outline of the structure. Very handy for plotting things outside of the structure.
    ''' REQUIRES: All structures be rectilinear.. sorry :\ Most of them of course are.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetOutlinePolyline(ByVal str As AeccStructure) As Polyline
        ' The result is a rectangle with its width along the rotation and its length across it.
        ' Example: centre (0,0), rotation 0, width 4, length 2 gives p1 (2,0) and corners (2,1),
        ' (-2,1), (-2,-1), (2,-1).
        Dim toRet As New Polyline
        Dim ang As Double = str.Rotation
        'p1
        Dim p1 As Point2d = Point3dExtensions.ToPoint2d(PolarPoint(New Point3d(str.Position.X, str.Position.Y, 0), ang, str.StructureDiameterOrWidth / 2))
        'Rotate
        ang = ang + (Math.PI / 2)
        'p2
        Dim p2 As Point2d = Point3dExtensions.ToPoint2d(PolarPoint(Point2dExtensions.ToPoint3d(p1), ang, str.StructureLength / 2))
        'Rotate
        ang = ang + (Math.PI / 2)
        'p3
        Dim p3 As Point2d = Point3dExtensions.ToPoint2d(PolarPoint(Point2dExtensions.ToPoint3d(p2), ang, str.StructureDiameterOrWidth))
        'Rotate
        ang = ang + (Math.PI / 2)
        'p4
        Dim p4 As Point2d = Point3dExtensions.ToPoint2d(PolarPoint(Point2dExtensions.ToPoint3d(p3), ang, str.StructureLength))
        'Rotate
        ang = ang + (Math.PI / 2)
        'p5
        Dim p5 As Point2d = Point3dExtensions.ToPoint2d(PolarPoint(Point2dExtensions.ToPoint3d(p4), ang, str.StructureDiameterOrWidth))

        ' p1 is only the midpoint of a side used to reach the first corner; Closed draws the edge
        ' from p5 back to p2. The polyline lies at zero elevation and is not added to any
        ' database.
        toRet.AddVertexAt(0, p2, 0, 0, 0)
        toRet.AddVertexAt(1, p3, 0, 0, 0)
        toRet.AddVertexAt(2, p4, 0, 0, 0)
        toRet.AddVertexAt(3, p5, 0, 0, 0)
        toRet.Closed = True
        Return toRet
    End Function
End Module
