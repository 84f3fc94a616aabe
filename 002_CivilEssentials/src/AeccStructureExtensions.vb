Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AECC.Interop.Pipe

Module AeccStructureExtensions

    ''' <summary>
    ''' Returns the name of the first catchment among the objects that reference this structure, or
    ''' "" when none does. All objects are opened within a transaction on the active document's
    ''' database.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetCatchmentAreaName(structureToFind As AeccStructure) As String
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        Dim currDb As Database = doc.Database

        ' Returns the name of the Catchment if the Structure is associated to one
        Using trans As Transaction = currDb.TransactionManager.StartTransaction

            Dim rFiler As ReferenceFiler = New ReferenceFiler
            Dim val As ObjectId = DBObject.FromAcadObject(structureToFind)
            Dim dbObj As DBObject = val.GetObject(OpenMode.ForRead)
            dbObj.DwgOut(rFiler)

            ' Start drilling down from the very beginning
            ' Next would be to check if the StorageStructure is in
            ' the Catchment Area dictionary. If so, return the Catchment Area Name property.
            For Each ent In DrillDown(currDb, val)
                Dim entId As ObjectId
                If IsNothing(ent) Then entId = Nothing Else entId = ent
                ' The class name is upper-cased before comparing, so its case does not matter. The
                ' catchment's Name is read before the transaction ends.
                If entId.ObjectClass.Name.ToUpper = "AECCDBCATCHMENTAREA" Then Return CType(entId.GetObject(OpenMode.ForRead), Catchment).Name
            Next

        End Using

        Return ""  'Return empty string

    End Function

    ''' <summary>
    '''     Gets the userdefined property of a structure.  If the property is null or somehow
    '''     generates an error then the string "not set" is returned.
    ''' </summary>
    ''' <param name="structureToFind">The required structure object.</param>
    ''' <param name="udpDescription">The name of the userdefined property to be set.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetUdpProperty(structureToFind As AeccStructure, ByRef udpDescription As String) As String
        ' A null or empty description returns "" rather than "Not Set", so callers can tell that
        ' no lookup was attempted.
        If String.IsNullOrEmpty(udpDescription) Then Return ""
        Try
            ' If no field matches, this returns Nothing and the next line throws, so the result is
            ' "Not Set".
            Dim fieldToGet As PartDataFieldInfo = GetContextByDescription(structureToFind, udpDescription)
            Dim pdr As AeccPartDataRecord = structureToFind.PartDataRecord
            Dim pdf As AeccPartDataField = pdr.FindByContext(fieldToGet.Context)
            Return pdf.Tag.ToString
        Catch
            Return "Not Set"
        End Try
    End Function

    ''' <summary>
    '''     Sets the userdefined property of a structure.  If this property has not yet been
    '''     previously set for this structure it will need to write to the structures dictionary.  The first
    '''     time the userdefined property is set for ANY structure will be slightly slower than it will be
    '''     from then on only for the structure because it will need to Append the UDP to the drawing's dictionary.
    ''' </summary>
    ''' <param name="structureToFind">The required structure object.</param>
    ''' <param name="udpDescription">The name of the userdefined property to be set.</param>
    ''' <param name="udpValue">The value of the userdefined property to be set.</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Sub SetUdpProperty(structureToFind As AeccStructure, ByRef udpDescription As String, ByRef udpValue As String)
        ' Tries to change an existing field first. If that throws, the description is appended to
        ' the structure's part data and the update is tried once more. Only
        ' Autodesk.AutoCAD.Runtime.Exception is caught by the outer handler; other exception types
        ' reach the caller.
        Try
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
            Dim currDb As Database

            currDb = doc.Database
            Using tr As Transaction = currDb.TransactionManager.StartTransaction
                Dim structureObjectId As ObjectId = DBObject.FromAcadObject(structureToFind)    ' structureToFind.ObjectId
                Dim structureCivUv As Autodesk.Civil.DatabaseServices.Structure
                ' Opened ForWrite because PartData is assigned back to this object below.
                structureCivUv = structureObjectId.GetObject(OpenMode.ForWrite)

                Dim partData As PartDataRecord = structureCivUv.PartData
                Try    ' see if UDP has already been set at least once and if so, simply change its value
                    Dim fieldData = GetContextByDescription(structureToFind, udpDescription)
                    Dim partDataField As Autodesk.Civil.DatabaseServices.PartDataField
                    partDataField = partData.GetDataFieldBy(fieldData.Name)
                    partDataField.Value = udpValue
                    structureCivUv.PartData = partData
                Catch
                    Try     ' if UDP has not been previously set we must append the description first (may take a while)
                        ' Failed lookups are not cached by GetContextByDescription, so the lookup
                        ' below scans the structure's fields again.
                        structureToFind.PartDataRecord.Append(udpDescription, 0)
                        Dim fieldData = GetContextByDescription(structureToFind, udpDescription)
                        partData = structureCivUv.PartData
                        Dim partDataField As Autodesk.Civil.DatabaseServices.PartDataField
                        partDataField = partData.GetDataFieldBy(fieldData.Name)
                        partDataField.Value = udpValue
                        structureCivUv.PartData = partData
                    Catch
                        ' A second failure is only reported on the command line; no exception
                        ' reaches the caller.
                        Util.Print_To_Command_Line(Environment.NewLine & "Could not set the UDP value for " & structureToFind.Name)
                    End Try
                End Try
                ' The commit runs whether or not either attempt succeeded.
                tr.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Util.Print_To_Command_Line(Environment.NewLine & "Could not set the UDP value for " & structureToFind.Name & ": " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    '''     Explores an objects hard pointers.
    ''' </summary>
    ''' <param name="db">The db of the objects to be examined.</param>
    ''' <param name="val">The ObjectId needing explored.</param>
    ''' <returns>A collection of ObjectIds.</returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function DrillDown(ByRef db As Database, ByRef val As ObjectId) As ObjectIdCollection
        Return BruteForceFindReferences(val)
    End Function

    ''' <summary>
    '''     Finds the ObjectId of other ObjectIds for which it references.  This
    '''     essentially runs a general brute force attack searching predefined
    '''     top-level dictionaries.
    ''' </summary>
    ''' <param name="val">The ObjectId to be examined.</param>
    ''' <returns>A collection of ObjectIds.</returns>
    Private Function BruteForceFindReferences(ByRef val As ObjectId) As ObjectIdCollection
        Dim hardPtIds As ObjectIdCollection = New ObjectIdCollection()
        ' References are searched in the database that owns val.
        Dim currDb As Database = val.Database

        ' The walk starts at the named objects dictionary and each symbol table. Only objects
        ' reachable from these through hard ownership are visited.
        ProcessObject(val, currDb.NamedObjectsDictionaryId, hardPtIds)
        ProcessObject(val, currDb.BlockTableId, hardPtIds)
        ProcessObject(val, currDb.DimStyleTableId, hardPtIds)
        ProcessObject(val, currDb.LayerTableId, hardPtIds)
        ProcessObject(val, currDb.LinetypeTableId, hardPtIds)
        ProcessObject(val, currDb.RegAppTableId, hardPtIds)
        ProcessObject(val, currDb.TextStyleTableId, hardPtIds)
        ProcessObject(val, currDb.UcsTableId, hardPtIds)
        ProcessObject(val, currDb.ViewportTableId, hardPtIds)
        ProcessObject(val, currDb.ViewTableId, hardPtIds)

        Return hardPtIds
    End Function

    ''' <summary>
    '''     Process a single DBObject factoring in if
    '''     this object hard points to our objectId of interest.
    ''' </summary>
    ''' <param name="lookForObjId">The ObjectId that we want to look for in the provided DBObject.</param>
    ''' <param name="curObjId">The DBObject to check.</param>
    ''' <param name="hardPtIds"></param>
    Private Sub ProcessObject(lookForObjId As ObjectId, curObjId As ObjectId, ByRef hardPtIds As ObjectIdCollection)
        ' Null ids are skipped. Every other id is opened ForRead, so a transaction must be active
        ' on its database.
        If curObjId <> ObjectId.Null Then
            Dim curDbObj As DBObject = curObjId.GetObject(OpenMode.ForRead)
            If curDbObj IsNot Nothing Then
                Dim refFiler As ReferenceFiler = New ReferenceFiler()
                curDbObj.DwgOut(refFiler)
                RecordReferences(lookForObjId, curDbObj, refFiler, hardPtIds)

                ' Recurses once per hard-owned child. Every object in the ownership tree is
                ' opened, so a large drawing means many opens.
                For i As Integer = 0 To refFiler.HardOwnershipIds.Count - 1
                    ProcessObject(lookForObjId, refFiler.HardOwnershipIds(i), hardPtIds)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    '''     Checks if the examined object contains a reference to the desired object.
    ''' </summary>
    ''' <param name="lookForObjId">The desired object to check for.</param>
    ''' <param name="objToCheck">The examined object.</param>
    ''' <param name="filer">The ReferenceFiler object.</param>
    ''' <param name="hardPtIds">The list of ObjectIds to be appended to.</param>
    Private Sub RecordReferences(lookForObjId As ObjectId, objToCheck As DBObject, filer As ReferenceFiler, ByRef hardPtIds As ObjectIdCollection)
        ' Any of the four reference kinds records the object. An object that refers to val in more
        ' than one way is added once per kind, so the collection can hold duplicates.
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


    '''--------------------------------------------------------------------------------------------------------------------------

    ''' <summary>
    '''     Finds the part data field of a structure whose description matches the given description.
    '''     Found fields are cached by structure and description.
    ''' </summary>
    ''' <returns>The field information, or Nothing if no field matches.</returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetContextByDescription(str As AeccStructure, description As String) As PartDataFieldInfo
        ' One cache serves all structures, keyed by the drawing, the structure and the description
        ' exactly as passed in. Matching below trims and ignores case, so "Depth" and "depth " get
        ' separate entries. Only matches are cached, so a miss rescans on every call.
        Dim structureId As ObjectId = DBObject.FromAcadObject(str)
        Dim cacheKey As String = structureId.Database.GetHashCode.ToString & "|" & structureId.ToString & "|" & description
        If _DescriptionToContext Is Nothing Then
            _DescriptionToContext = New Dictionary(Of String, PartDataFieldInfo)
        Else
            Dim result As PartDataFieldInfo
            If _DescriptionToContext.TryGetValue(cacheKey, result) Then
                Return result
            End If
        End If
        Dim structureCivUV As Autodesk.Civil.DatabaseServices.Structure = structureId.GetObject(OpenMode.ForRead)
        Dim partData As PartDataRecord = structureCivUV.PartData
        Try
            For Each field As Autodesk.Civil.DatabaseServices.PartDataField In partData.GetAllDataFields
                If field.Description.Trim.ToUpper = description.Trim.ToUpper Then
                    Dim fieldInfo As New PartDataFieldInfo
                    fieldInfo.Context = field.ContextString
                    fieldInfo.Name = field.Name
                    fieldInfo.Description = field.Description
                    _DescriptionToContext.Add(cacheKey, fieldInfo)
                    Return fieldInfo
                End If
            Next
            Return Nothing
        Catch
            Return Nothing
        End Try
    End Function
    Private _DescriptionToContext As Dictionary(Of String, PartDataFieldInfo)
    ''' <summary>
    ''' Lets callers clear or replace the cache. Setting it to Nothing makes the next lookup start a
    ''' new one.
    ''' </summary>
    Public Property DescriptionToContext As Dictionary(Of String, PartDataFieldInfo)
        Get
            Return _DescriptionToContext
        End Get
        Set(value As Dictionary(Of String, PartDataFieldInfo))
            _DescriptionToContext = value
        End Set
    End Property

    ''' <summary>
    ''' With an alignment, returns the structure's station on it. Without one, or when an error
    ''' occurs, the result is currentSta plus the structure's width, e.g. 100 + 4 = 104. When str is
    ''' Nothing, currentSta is returned unchanged.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetStation(str As AeccStructure, alignToUse As Autodesk.AECC.Interop.Land.AeccAlignment, currentSta As Double) As Double
        Try
            If alignToUse IsNot Nothing Then
                Dim sta As Double = 0
                Dim offset As Double = 0
                alignToUse.StationOffset(str.Position.X, str.Position.Y, sta, offset)
                currentSta = sta
                Return sta
            End If
            Return currentSta + str.StructureDiameterOrWidth
        Catch
            If str Is Nothing Then
                Return currentSta
            Else
                Return currentSta + str.StructureDiameterOrWidth
            End If
        End Try

    End Function

    ''' <summary>
    ''' Builds a closed rectangle around the structure's position, with z dropped. It is
    ''' StructureDiameterOrWidth along the rotation and StructureLength across it. Example: rotation
    ''' 0, position (10,20), width 4, length 6 gives corners (12,23), (8,23), (8,17), (12,17). The
    ''' polyline is not added to any database.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetOutlinePolyline(str As AeccStructure) As Polyline
        'Create the profile view polylines
        Dim PVVertex As New Polyline
        Dim PVVRotation As Double

        PVVRotation = str.Rotation
        Dim PVPt_2 As Autodesk.AutoCAD.Geometry.Point3d = New Autodesk.AutoCAD.Geometry.Point3d(str.Position.X, str.Position.Y, 0)
        Dim PVPt_1 As Autodesk.AutoCAD.Geometry.Point2d = PolarPoint(PVPt_2, PVVRotation, str.StructureDiameterOrWidth / 2).ToPoint2d
        ' 1.5707963267948966 is pi/2 radians, so each step turns 90 degrees and the four sides
        ' close the loop.
        PVVRotation += 1.5707963267948966

        Dim PVPt_3 As Autodesk.AutoCAD.Geometry.Point2d = PolarPoint(PVPt_1.ToPoint3d, PVVRotation, str.StructureLength / 2).ToPoint2d
        PVVRotation += 1.5707963267948966

        Dim PVPt_4 As Autodesk.AutoCAD.Geometry.Point2d = PolarPoint(PVPt_3.ToPoint3d, PVVRotation, str.StructureDiameterOrWidth).ToPoint2d
        PVVRotation += 1.5707963267948966

        Dim PVPt_5 As Autodesk.AutoCAD.Geometry.Point2d = PolarPoint(PVPt_4.ToPoint3d, PVVRotation, str.StructureLength).ToPoint2d
        PVVRotation += 1.5707963267948966

        Dim PVPt_6 As Autodesk.AutoCAD.Geometry.Point2d = PolarPoint(PVPt_5.ToPoint3d, PVVRotation, str.StructureDiameterOrWidth).ToPoint2d

        ' PVPt_1 and PVPt_2 only locate the first corner. The four corners become vertices with
        ' zero bulge and width.
        PVVertex.AddVertexAt(0, PVPt_3, 0, 0, 0)
        PVVertex.AddVertexAt(1, PVPt_4, 0, 0, 0)
        PVVertex.AddVertexAt(2, PVPt_5, 0, 0, 0)
        PVVertex.AddVertexAt(3, PVPt_6, 0, 0, 0)
        PVVertex.Closed = True

        Return PVVertex

    End Function

End Module
