' Moves the labels on a picked structure profile label's layer so that each one's top edge lines
' up with the bottom of the profile view containing it. The user picks a label, and a helper
' returns the profile view at the picked point. The view's bounding box then becomes a crossing
' window filtered to the label's layer. Each selected object is moved through the Civil 3D COM
' interface inside one transaction, which is committed after the loop.
Imports Autodesk.AutoCAD.ApplicationServices '.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Windows

Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Imports Civil = Autodesk.Civil
Imports CivSurf = Autodesk.Civil.DataShortcuts
Imports Aecc = Autodesk.AECC.Interop
Imports System.Windows.Forms
Imports ACApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports DocColl = Autodesk.AutoCAD.ApplicationServices.DocumentCollection
Public Class MovePipeLabels
    Public Function Pick_From_Profile(ByVal ThePrompt As String) As Boolean
        Dim found As Boolean = False
        Dim LabelY As Double
        ' found becomes True as soon as the transaction commits, so the loop body runs once unless
        ' an early return leaves first.
        While Not found
            Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            Dim acCurEd As Autodesk.AutoCAD.EditorInput.Editor = acDoc.Editor

            'Ask user to select a structure label in the profile
            Dim LabelOption As New PromptEntityOptions(ThePrompt)
            Dim LabelPickedPoint As PromptEntityResult = GetEntityHelper.GetEntity(LabelOption, acCurEd, "AeccDBStructureProfileLabel")

            If Not (LabelPickedPoint.Status = PromptStatus.OK) Then
                Return False
            End If
            Dim ProfileLabelId As ObjectId = LabelPickedPoint.ObjectId

            'From the userpick find the view rectangle
            Dim PickedProfileViewRect2D As New Point2d(LabelPickedPoint.PickedPoint.X, LabelPickedPoint.PickedPoint.Y)
            Dim ProfileLabel As Aecc.Pipe.AeccStructureProfileLabel = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(ProfileLabelId.OldIdPtr)
            Dim SelectedProfileView As Aecc.Land.AeccProfileView = ceProfileView.Get_ProfileView_From_Point(PickedProfileViewRect2D, True, "Please Pick the Profile View that the Label is in")

            Dim pt1, pt2 As Object
            pt1 = Nothing : pt2 = Nothing
            SelectedProfileView.GetBoundingBox(pt1, pt2)
            Dim ProfViewRectLowerLeft As New Point3d(pt1)
            Dim ProfViewRectUpperRight As New Point3d(pt2)

            ' The view's lower edge is the target height for every label top.
            LabelY = ProfViewRectLowerLeft.Y

            Dim MyTypes(0) As TypedValue
            ' DXF group code 8 filters by layer, so every object on the label's layer that crosses
            ' the view's box is selected, not only the picked label.
            MyTypes(0) = New TypedValue(8, ProfileLabel.Layer)
            Dim MyFilter As New SelectionFilter(MyTypes)

            Dim myDeltaPos(2) As Double
            Dim myReferencePoint(2) As Double
            Dim myMovePoint(2) As Double
            Dim myDeltaPos1(2) As Double
            myDeltaPos(0) = 0.0 : myDeltaPos(1) = 0.0 : myDeltaPos(2) = 0.0
            ' COM Move shifts by the vector from its first point to its second, so this pair moves
            ' a label one unit down, and the reversed pair in the Catch moves it back.
            myReferencePoint(0) = 0.0 : myReferencePoint(1) = -1.0 : myReferencePoint(2) = 0.0
            myMovePoint(0) = 0.0 : myMovePoint(1) = 0.0 : myMovePoint(2) = 0.0

            Dim ProfileCrossingWindowResult As PromptSelectionResult = acCurEd.SelectCrossingWindow(ProfViewRectLowerLeft, ProfViewRectUpperRight, MyFilter)
            ProfileCrossingWindowResult = acCurEd.SelectCrossingWindow(ProfViewRectLowerLeft, ProfViewRectUpperRight, MyFilter)

            If ProfileCrossingWindowResult.Status = PromptStatus.Error Then
                Return False
            End If
            Dim SSet As SelectionSet = ProfileCrossingWindowResult.Value
            Dim AnArray() As ObjectId = SSet.GetObjectIds
            Dim mydb As Database = ACApp.DocumentManager.MdiActiveDocument.Database
            Dim myTrans As TransactionManager = mydb.TransactionManager
            Dim NewTrans As Transaction = myTrans.StartTransaction
            Using NewTrans
                Dim ss1 As ObjectId
                For Each ss1 In AnArray
                    ' The third argument also opens erased objects.
                    Dim ent1 As Entity = CType(myTrans.GetObject(ss1, OpenMode.ForRead, True), Entity)
                    ' An AutoCAD runtime error on one entity is reported, any first move is undone,
                    ' and the loop moves on to the next entity.
                    Dim firstMoveDone As Boolean = False
                    ' Only AutoCAD runtime exceptions are handled per entity; any other exception
                    ' leaves the function, and the uncommitted transaction is disposed.
                    Try
                        ProfileLabel = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(ent1.ObjectId.OldIdPtr)
                        ProfileLabel.Move(myDeltaPos, myReferencePoint)
                        firstMoveDone = True
                        ProfileLabel.GetBoundingBox(pt1, pt2)
                        ProfViewRectLowerLeft = New Point3d(pt1)
                        ProfViewRectUpperRight = New Point3d(pt2)
                        ' The offset takes the label's top to LabelY: with the view bottom at 100
                        ' and the label top at 130, the label moves -30 along Y.
                        myDeltaPos1(0) = 0.0 : myDeltaPos1(1) = LabelY - ProfViewRectUpperRight.Y : myDeltaPos1(2) = 0.0
                        ProfileLabel.Move(myMovePoint, myDeltaPos1)
                        acCurEd.WriteMessage(vbLf + "You selected: " + ent1.GetType.FullName + " " + ProfileLabel.Layer + " " +
                                             CObj(ProfileLabel).LabelStyleName)
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        If firstMoveDone Then ProfileLabel.Move(myReferencePoint, myDeltaPos)
                        acCurEd.WriteMessage(vbLf + "Could not move label: " + ex.Message)
                    End Try
                Next
                NewTrans.Commit()
                found = True
            End Using

            If Not found Then
                Util.Print_To_Command_Line(vbLf & "Invalid response: Requires a pipe in the profile.")
            End If
        End While
        ' True means a label was picked and the selection processed; False comes only from a
        ' cancelled pick or a selection error.
        Return True
    End Function

End Class
