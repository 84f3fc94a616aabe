Imports Autodesk.AutoCAD.ApplicationServices 'uniquement 2015
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Module qM_AutoCADcommands
    ''' <summary>
    ''' Zoom to a certain object
    ''' </summary>     
    Public Sub solleRen_Zoom(pMin As Point3d, pMax As Point3d)
        ' Zoom to a certain object
        Dim dPWidth As Double = Math.Abs(pMax.X - pMin.X)
        Dim dPHeight As Double = Math.Abs(pMax.Y - pMin.Y)

        ' pMin is taken as the lower-left corner. (0,0) and (100,50) give center (50,25), width
        ' 100 and height 50.
        Dim ptCenter As New Point2d(pMin.X + (dPWidth / 2.0), pMin.Y + (dPHeight / 2.0))
        Dim vTR As New ViewTableRecord()

        ' Aspect ratios are compared: height is set when the area is relatively taller than the
        ' view, and width otherwise. A zero width makes the ratio infinite, so height is set.
        If vTR.Height / vTR.Width < dPHeight / dPWidth Then
            vTR.Height = dPHeight
        Else
            vTR.Width = dPWidth
        End If

        vTR.CenterPoint = ptCenter
        ' A +Z view direction gives a plan view looking down.
        vTR.ViewDirection = New Vector3d(0.0, 0.0, 1.0)
        ' The view is always applied to the active document.
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        ed.SetCurrentView(vTR)
    End Sub

    ''' <summary>
    ''' Get all the layers of the current database as a string list
    ''' </summary>    
    Public Function solleRen_GetAllLayers() As List(Of String)
        Dim myLayers As New List(Of String)
        ' setup environment
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim oTr As Transaction = db.TransactionManager.StartTransaction
        ' get layer table
        Using oTr

            Dim acLyrTbl As LayerTable
            ' The table and its records are only opened for read, and names are returned in table
            ' order.
            acLyrTbl = oTr.GetObject(db.LayerTableId, OpenMode.ForRead)

            'Loop through collection of Layers
            For Each acObjId As ObjectId In acLyrTbl

                Dim acLyrTblRec As LayerTableRecord

                acLyrTblRec = oTr.GetObject(acObjId, OpenMode.ForRead)

                myLayers.Add(acLyrTblRec.Name)


            Next
            oTr.Commit()
            oTr.Dispose()
        End Using

        Return myLayers

    End Function

    ''' <summary>
    ''' Get all the TextStyles of the current database as a string list
    ''' </summary> 
    Public Function solleRen_GetAllTextStyles() As List(Of String)

        Dim myTextStyles As New List(Of String)
        ' setup environment
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim oTr As Transaction = db.TransactionManager.StartTransaction
        ' get text style table
        Using oTr
            Dim acTxtStylTbl As TextStyleTable
            ' This follows the same read-only pattern as the layer list.
            acTxtStylTbl = oTr.GetObject(db.TextStyleTableId, OpenMode.ForRead)

            'Loop through collection of text styles
            For Each acObjId As ObjectId In acTxtStylTbl

                Dim acTxtStylTblRec As TextStyleTableRecord

                acTxtStylTblRec = oTr.GetObject(acObjId, OpenMode.ForRead)

                myTextStyles.Add(acTxtStylTblRec.Name)


            Next
            oTr.Commit()
            oTr.Dispose()
        End Using
        Return myTextStyles

    End Function

    ''' <summary>
    ''' Select a point on the current database
    ''' </summary> 
    Public Function solleRen_GetPoint(q_Message As String) As Point3d
        ' setup environment
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim acEd As Editor = doc.Editor

        Dim acPnt3d As Point3d
        Dim acPtRes As PromptPointResult
        Dim acPtOpt As New PromptPointOptions("")
        acPtOpt.Message = vbLf & q_Message
        acPtRes = acEd.GetPoint(acPtOpt)
        acPnt3d = acPtRes.Value
        ' Only Cancel is checked. Point3d is a structure, so Nothing returns (0,0,0), which cannot
        ' be told apart from a picked origin. Any other non-OK status returns the result's Value
        ' as is.
        If acPtRes.Status = PromptStatus.Cancel Then
            Return Nothing
        End If

        Return acPnt3d
    End Function

    ''' <summary>
    ''' Select a point on the current database with a base point
    ''' </summary> 
    Public Function qF_GetPoint(q_Message As String, q_ptBase As Point3d) As Point3d
        ' setup environment
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim acEd As Editor = doc.Editor

        Dim acPnt3d As Point3d
        Dim acPtRes As PromptPointResult
        Dim acPtOpt As New PromptPointOptions("")
        ' The base point draws a rubber-band line from q_ptBase while the user picks.
        acPtOpt.UseBasePoint = True
        acPtOpt.BasePoint = q_ptBase
        acPtOpt.Message = vbLf & q_Message
        acPtRes = acEd.GetPoint(acPtOpt)
        acPnt3d = acPtRes.Value
        If acPtRes.Status = PromptStatus.Cancel Then
            Return Nothing
        End If

        Return acPnt3d
    End Function


    ''' <summary>
    ''' Select a point on the current database
    ''' </summary> 
    Public Function solleRen_GetPointOrNull(q_Message As String) As Point3d?
        ' setup environment
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim acEd As Editor = doc.Editor

        Dim acPnt3d As Point3d
        Dim acPtRes As PromptPointResult
        Dim acPtOpt As New PromptPointOptions("")
        acPtOpt.Message = vbLf & q_Message
        acPtRes = acEd.GetPoint(acPtOpt)
        acPnt3d = acPtRes.Value
        ' Here Nothing becomes a null Point3d?, so unlike solleRen_GetPoint a cancel can be told apart
        ' from a picked origin.
        If acPtRes.Status = PromptStatus.Cancel Then
            Return Nothing
        End If

        Return acPnt3d
    End Function


End Module
