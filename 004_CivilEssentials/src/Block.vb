' Wraps one block reference, identified by the ObjectId in m_ObjId, and reads or changes it in the
' active document's database. Every method opens its own short transaction. Methods that change
' the reference commit; methods that only read let the transaction end without a commit. The id
' must be set first, either by GetBlockInstance (interactive pick) or by the BlkObjId setter.
' Name, Space and AttColl fetch their values on first use and cache them in the protected fields,
' so later reads do not touch the database again.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Class Block
    ''' <summary>
    ''' Cached block name. GetBlockInstance, GetBlkSpaceType or the Name property fills it.
    ''' </summary>
    Protected m_Name As String
    ''' <summary>
    ''' Id of the wrapped block reference that every database method opens. It is ObjectId.Null
    ''' after a cancelled or failed pick.
    ''' </summary>
    Protected m_ObjId As ObjectId
    ''' <summary>
    ''' Cache for Space. It holds the text of BlkType.Model or BlkType.Paper once computed.
    ''' </summary>
    Protected m_Space As String
    Protected m_Searchable As Boolean
    ''' <summary>
    ''' Built once on the first AttColl read, from the id, name and flag in effect at that moment.
    ''' </summary>
    Protected m_AttColl As Attributes
    'Indicates that the only first attribute instance is considered, comparing it to the Attribute definition tag (the name used once the attribute is added..)
    'In case of wrong usage (block tag same as attributes tags) leads to duplicate code instances errors!
    Protected m_UseFirstAttOnly As Boolean = False
    Protected m_Handle As String
    ''' <summary>
    ''' Returns the reference's Position from a read-only transaction that is disposed without a
    ''' commit, since nothing was changed.
    ''' </summary>
    Public Function GetBlockInsPt() As Point3d
        Dim retVal As Point3d
        Using Trans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            Dim Bref = TryCast(Trans.GetObject(m_ObjId, OpenMode.ForRead), BlockReference)
            retVal = Bref.Position
        End Using
        Return retVal
    End Function

    ''' <summary>
    ''' Opens the reference for write through BlkObjId (the same field as m_ObjId) and commits, so
    ''' the hyperlink is stored in the drawing.
    ''' </summary>
    Public Sub AddHyperLink(ByVal hypLink As Autodesk.AutoCAD.DatabaseServices.HyperLink)
        Using Trans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            TryCast(Trans.GetObject(BlkObjId, OpenMode.ForWrite) _
            , BlockReference).Hyperlinks.Add(hypLink)
            Trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Prompts the user to pick a block reference and stores its id and name. Other cached fields
    ''' (m_Space, m_AttColl) are left as they were.
    ''' </summary>
    Public Sub GetBlockInstance()

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim peo As New PromptEntityOptions("Select a block instance: ")
        peo.SetRejectMessage("Only Select Blocks")
        peo.Message = "Select a block instance: "
        ' Passing False lets classes derived from BlockReference pass the filter too. AutoCAD
        ' requires the reject message to be set before this call.
        peo.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.BlockReference), False)
        Dim per As PromptEntityResult = Nothing
        Try
            per = ed.GetEntity(peo)
        Catch
            ed.WriteMessage("You did not select a valid entity")
        End Try
        ' Anything other than OK, such as Cancel or nothing picked, goes to the reset branch.
        If per.Status = PromptStatus.OK Then
            Using Trans As Transaction = doc.Database.TransactionManager.StartTransaction
                Dim oRef As Autodesk.AutoCAD.DatabaseServices.BlockReference = TryCast(Trans.GetObject(per.ObjectId, OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockReference)
                m_ObjId = oRef.ObjectId
                m_Name = oRef.Name
            End Using
        Else
            ' Clearing both fields makes Name return Nothing afterwards, because its lazy lookup
            ' is skipped for a null id.
            m_ObjId = ObjectId.Null
            m_Name = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Returns the layer of whichever entity the block definition enumerates first. The Return
    ''' inside the loop ends the search after one entity. A definition with no entities yields
    ''' ObjectId.Null.
    ''' </summary>
    Public Function GetFirstBlockEntityLayer() As ObjectId
        Using trans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            Dim bkRef As BlockReference = TryCast(trans.GetObject(m_ObjId, OpenMode.ForRead), BlockReference)
            Dim BtrId As ObjectId = bkRef.BlockTableRecord
            Dim btr As BlockTableRecord = TryCast(BtrId.GetObject(OpenMode.ForRead), BlockTableRecord)
            For Each Id As ObjectId In btr
                Dim ent As Entity = TryCast(Id.GetObject(OpenMode.ForRead), Entity)
                Return ent.LayerId
            Next
        End Using
        Return ObjectId.Null
    End Function

    ''' <summary>
    ''' Returns four values in a fixed order: index 0 to 2 are the X, Y and Z scale factors, and
    ''' index 3 is the rotation in radians.
    ''' </summary>
    Public Function GetScaleFactorsAndRotation() As List(Of Double)
        Dim retList As New List(Of Double)
        Using Trans As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            Dim Bref As BlockReference = TryCast(Trans.GetObject(m_ObjId, OpenMode.ForRead), BlockReference)
            retList.Add(Bref.ScaleFactors.X)
            retList.Add(Bref.ScaleFactors.Y)
            retList.Add(Bref.ScaleFactors.Z)
            retList.Add(Bref.Rotation)
        End Using
        Return retList
    End Function

    ''' <summary>
    ''' Replaces all three scale factors at once and commits; values need not be uniform.
    ''' </summary>
    Public Sub SetBlockScaleFactors(ByVal xScale As Double, ByVal yScale As Double, ByVal zScale As Double)
        Using Trans As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            TryCast(Trans.GetObject(m_ObjId, OpenMode.ForWrite), BlockReference).ScaleFactors = New Scale3d(xScale, yScale, zScale)
            Trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Also refreshes m_Name as a side effect. The Return statements inside Using still dispose the
    ''' transaction.
    ''' </summary>
    Protected Function GetBlkSpaceType() As String
        Using Trans As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            Dim oBref As BlockReference = TryCast(Trans.GetObject(BlkObjId, OpenMode.ForRead), BlockReference)
            m_Name = oBref.Name
            Dim oBTblRecord As BlockTableRecord = TryCast(Trans.GetObject(oBref.BlockId, OpenMode.ForRead), BlockTableRecord)
            ' BlockId is the record that owns the reference. ToUpper makes the check ignore case.
            ' Any other owner (a paper space layout or another block definition) is reported as
            ' Paper, and BlkTblRec is never returned from here.
            Dim checkSpace As Boolean = oBTblRecord.Name.ToUpper().Contains("MODEL_SPACE")
            If checkSpace = True Then
                Return (BlkType.Model.ToString)
            Else
                Return (BlkType.Paper.ToString)
            End If
        End Using
    End Function
    Protected Function GetBlockName() As String
        Using Trans As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            Dim oBRef As BlockReference = TryCast(Trans.GetObject(m_ObjId, OpenMode.ForRead), BlockReference)
            Return oBRef.Name
        End Using
    End Function

    Public Property Searchable() As Boolean
        Get
            Return m_Searchable
        End Get
        Set(ByVal value As Boolean)
            m_Searchable = value
        End Set
    End Property
    Public ReadOnly Property Name() As String
        Get
            ' Looks the name up only when nothing is cached and an id exists, so an unset or
            ' cleared instance returns Nothing instead of opening a null id.
            If m_Name Is Nothing And m_ObjId <> ObjectId.Null Then
                m_Name = GetBlockName()
            End If
            Return m_Name

        End Get
    End Property
    Public Property BlkObjId() As ObjectId
        Get
            Return m_ObjId
        End Get
        Set(ByVal value As ObjectId)
            m_ObjId = value
        End Set
    End Property
    Public ReadOnly Property AttColl() As Attributes
        Get
            If m_AttColl Is Nothing Then
                ' Later changes to BlkObjId or UseFirstAttOnly do not rebuild this cached
                ' collection.
                m_AttColl = New Attributes(BlkObjId, Name, m_UseFirstAttOnly)
            End If
            Return m_AttColl
        End Get
    End Property
    Public ReadOnly Property Space() As String
        Get
            If m_Space Is Nothing Then
                ' GetBlkSpaceType runs only on the first read. Later reads return the cached text
                ' even if the id has changed since.
                m_Space = Me.GetBlkSpaceType
            End If
            Return m_Space
        End Get
    End Property
    Public Property UseFirstAttOnly() As Boolean
        Get
            Return m_UseFirstAttOnly
        End Get
        Set(ByVal value As Boolean)
            m_UseFirstAttOnly = value
        End Set
    End Property
    Public ReadOnly Property Handle() As String
        Get
            Return m_Handle
        End Get
    End Property

    Public Overrides Function ToString() As String
        ' Goes through Name, so it may open a transaction the first time it is called.
        Return Me.Name
    End Function
    Public Enum BlkType
        Paper
        Model
        BlkTblRec
    End Enum
End Class
