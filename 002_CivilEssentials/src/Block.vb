' Wraps one block reference in the active drawing, identified by the ObjectId in m_ObjId, which is
' set either through BlkObjId or by prompting the user in GetBlockInstance. Every method opens its
' own transaction on the active document's database, works on the reference through that id, and
' commits only when it changes something. Name, Space and AttColl are worked out on first read and
' cached in their fields. The id, and UseFirstAttOnly for AttColl, must therefore be set before
' those properties are first read.
Imports System.Windows.Media.Imaging
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Class Block

    Protected m_Name As String 'block name
    Protected m_ObjId As ObjectId 'block objectID
    Protected m_Space As String 'Block Space: Model or Paper
    Protected m_Searchable As Boolean 'whether or not block may contain searchable text
    Protected m_AttColl As Attributes 'a collection of Attributes if they exist
    Protected m_UseFirstAttOnly As Boolean = False 'sets the number of attributes to use for creating attribute collection default is all
    Protected m_Handle As String 'Block tag handle

    ''' <summary>
    ''' GetBlkSpaceType produces only the Model and Paper names, as strings, for the Space property.
    ''' </summary>
    Public Enum BlkType
        Paper
        Model
        BlkTblRec
    End Enum

    ''' <summary>
    ''' Returns the insertion point stored on the reference. The transaction is only read from, so
    ''' it ends without a commit when the Using block exits.
    ''' </summary>
    Public Function GetBlockInsPt() As Point3d
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim dwg As Database = doc.Database
        Dim blkRef As BlockReference
        Using blkTrans As Transaction = dwg.TransactionManager.StartTransaction
            blkRef = TryCast(blkTrans.GetObject(m_ObjId, OpenMode.ForRead),  _
                BlockReference)
            Return blkRef.Position
        End Using
    End Function
    ''' <Summary>Adds a hyperlink to a blockRef</Summary>
    Public Sub AddHyperLink(ByVal hypLink As HyperLink)
        ' The reference is opened for write through BlkObjId. The Commit is what keeps the new
        ' hyperlink, because disposing an uncommitted transaction rolls the change back.
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim dwg As Database = doc.Database
        Dim blkRef As BlockReference
        Using blkTrans As Transaction = dwg.TransactionManager.StartTransaction
            blkRef = TryCast(blkTrans.GetObject(BlkObjId, OpenMode.ForWrite), BlockReference)
            ' Add the HyperLink to the Block
            blkRef.Hyperlinks.Add(hypLink)
            ' Save the new object to the database
            blkTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Asks the user to pick a block reference and stores its id and name. Any status other than
    ''' OK, such as a cancel, clears both, so Name later returns Nothing.
    ''' </summary>
    Public Sub GetBlockInstance()
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim prEntOpts As PromptEntityOptions = New PromptEntityOptions("Select a block instance: ")
        prEntOpts.SetRejectMessage("Only Select Blocks")
        prEntOpts.Message = "Select a block instance: "
        ' False also lets classes derived from BlockReference be picked. Other entities get the
        ' reject message and the prompt is shown again.
        prEntOpts.AddAllowedClass(GetType(BlockReference), False)
        Dim prEntRes As PromptEntityResult = Nothing
        Try
            prEntRes = ed.GetEntity(prEntOpts)
        Catch
            ed.WriteMessage("You did not select a valid entity")
        End Try
        If prEntRes.Status = PromptStatus.OK Then
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim dwg As Database = doc.Database
            Dim blkRef As BlockReference
            Using blkTrans As Transaction = dwg.TransactionManager.StartTransaction
                blkRef = TryCast(blkTrans.GetObject(prEntRes.ObjectId,  _
                    OpenMode.ForRead), BlockReference)
                m_ObjId = blkRef.ObjectId
                m_Name = blkRef.Name
            End Using
        Else
            m_ObjId = ObjectId.Null
            m_Name = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Returns the layer of the first entity in the block definition's enumeration order, reaching
    ''' the definition through the reference. An empty definition falls through the loop to
    ''' ObjectId.Null.
    ''' </summary>
    Public Function GetFirstBlockEntityLayer() As ObjectId

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim dwg As Database = doc.Database
        Using trans As Transaction = dwg.TransactionManager.StartTransaction()
            Dim blockRef As BlockReference = TryCast(trans.GetObject(m_ObjId, OpenMode.ForRead), BlockReference)
            Dim blockTblRec As BlockTableRecord = TryCast(blockRef.BlockTableRecord.GetObject(OpenMode.ForRead), BlockTableRecord)
            For Each objID As ObjectId In blockTblRec
                Dim ent As Entity = TryCast(objID.GetObject(OpenMode.ForRead), Entity)
                Return ent.LayerId
            Next
        End Using
        Return ObjectId.Null
    End Function
    ''' <summary>
    ''' Results come back by position: indexes 0 to 2 are the X, Y and Z scale factors and index 3
    ''' is the rotation in radians.
    ''' </summary>
    Public Function GetScaleFactorsAndRotation() As List(Of Double)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim dwg As Database = doc.Database

        Using trans As Transaction = dwg.TransactionManager.StartTransaction()
            Dim blockRef As BlockReference = TryCast(trans.GetObject(m_ObjId, OpenMode.ForRead), BlockReference)
            Dim scales As New List(Of Double)

            scales.Add(blockRef.ScaleFactors.X)
            scales.Add(blockRef.ScaleFactors.Y)
            scales.Add(blockRef.ScaleFactors.Z)
            scales.Add(blockRef.Rotation)
            Return scales
        End Using
        
    End Function
    ''' <summary>
    ''' Replaces all three scale factors at once, and the commit is required for the change to
    ''' persist.
    ''' </summary>
    Public Sub SetBlockScaleFactors(ByVal xScale As Double, ByVal yScale As Double, zScale As Double)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim dwg As Database = doc.Database
        Using trans As Transaction = dwg.TransactionManager.StartTransaction()
            Dim blockRef As BlockReference = TryCast(trans.GetObject(m_ObjId, OpenMode.ForWrite), BlockReference)
            blockRef.ScaleFactors = New Scale3d(xScale, yScale, zScale)
            trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Classifies the reference by the name of the record that owns it. A name containing
    ''' MODEL_SPACE in any case, such as *Model_Space, gives Model. Every other owner, including
    ''' layouts and block definitions, gives Paper. It also refreshes m_Name as a side effect.
    ''' </summary>
    Protected Function GetBlkSpaceType() As String
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim dwg As Database = doc.Database
        Using trans As Transaction = dwg.TransactionManager.StartTransaction()
            Dim blockRef As BlockReference = TryCast(trans.GetObject( _
            BlkObjId, OpenMode.ForRead), BlockReference)
            m_Name = blockRef.Name
            Dim blockTblRec As BlockTableRecord = TryCast(trans.GetObject( _
            blockRef.BlockId, OpenMode.ForRead), BlockTableRecord)
            If blockTblRec.Name.ToUpper.Contains("MODEL_SPACE") Then
                Return BlkType.Model.ToString
            Else
                Return BlkType.Paper.ToString
            End If
        End Using
    End Function
    Protected Function GetBlockName() As String
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim dwg As Database = doc.Database
        Using trans As Transaction = dwg.TransactionManager.StartTransaction()
            Dim blockRef As BlockReference = TryCast(trans.GetObject( _
            m_ObjId, OpenMode.ForRead), BlockReference)
            Return blockRef.Name
        End Using
    End Function
    Public Property Searchable As Boolean
        Set(value As Boolean)
            m_Searchable = value
        End Set
        Get
            Return m_Searchable
        End Get
    End Property
    Public ReadOnly Property Name As String
        Get
            ' The name is read from the drawing only when nothing is cached and an id is set, so a
            ' name already stored by GetBlockInstance or GetBlkSpaceType is reused.
            If m_Name Is Nothing And m_ObjId <> ObjectId.Null Then
                m_Name = GetBlockName()
            End If
            Return m_Name
        End Get
    End Property
    Public Property BlkObjId As ObjectId
        Get
            Return m_ObjId
        End Get
        Set(ByVal value As ObjectId)
            m_ObjId = value
        End Set
    End Property
    Public ReadOnly Property AttColl As Attributes
        Get
            ' Built once from the id, name and UseFirstAttOnly as they stand on first read. Later
            ' changes to the id or the flag do not rebuild it.
            If m_AttColl Is Nothing Then
                m_AttColl = New Attributes(Me.BlkObjId, Me.Name, m_UseFirstAttOnly)
            End If
            Return m_AttColl
        End Get
    End Property
    Public ReadOnly Property Space As String
        Get
            ' Computed once by GetBlkSpaceType, which also fills m_Name, and then served from the
            ' field.
            If m_Space Is Nothing Then
                m_Space = Me.GetBlkSpaceType()
            End If
            Return m_Space
        End Get
    End Property

    Public Property UseFirstAttOnly As Boolean
        Get
            Return m_UseFirstAttOnly
        End Get
        Set(ByVal value As Boolean)
            m_UseFirstAttOnly = value
        End Set
    End Property
    Public ReadOnly Property Handle As String
        Get
            Return m_Handle
        End Get
    End Property
    ''' <summary>
    ''' Lets lists and other controls show a Block by its name, loading the name from the drawing if
    ''' it is not yet cached.
    ''' </summary>
    Public Overrides Function toString() As String
        Return Me.Name
    End Function
End Class
