' Moves structure profile labels within a profile view so that their tops line up just above the
' view's bottom edge. The user picks one label, then the profile view. Every entity on that
' label's layer that crosses the view's bounding box is then moved vertically through its COM
' object inside one transaction.
Imports System
Imports System.Math
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Public Class MovePipeLabels


    Public Sub New()


    End Sub

    ''' <summary>
    ''' Returns False if the label pick fails or the crossing selection reports an error, otherwise
    ''' True. The loop body runs once and leaves through Exit Do.
    ''' </summary>
    Public Function Pick_From_Profile(ThePrompt As String) As Boolean

        Dim SelectAgain As Boolean = False
        Do Until SelectAgain = True
            Dim MyEd As Editor
            MyEd = Application.DocumentManager.MdiActiveDocument.Editor
            Dim prProfileLabelSelOptions = New PromptEntityOptions(ThePrompt)
            Dim prProfileLabelSelresults = GetEntityHelper.GetEntity(prProfileLabelSelOptions, MyEd, "AeccDBStructureProfileLabel")
            If prProfileLabelSelresults.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                Return False
            End If

            Dim ProfileLabelobjId As ObjectId = prProfileLabelSelresults.ObjectId
            Dim ProfileLabelSelectionPoint As Autodesk.AutoCAD.Geometry.Point2d
            ProfileLabelSelectionPoint = New Point2d(prProfileLabelSelresults.PickedPoint.X, prProfileLabelSelresults.PickedPoint.Y)

            Dim pipeProfLabel As Autodesk.AECC.Interop.Pipe.AeccStructureProfileLabel = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(ProfileLabelobjId.OldIdPtr.ToInt64)

            Dim TheProfileView As Autodesk.AECC.Interop.Land.AeccProfileView
            TheProfileView = ceProfileView.Get_ProfileView_From_Point(ProfileLabelSelectionPoint, True, "Please Pick the Profile View that the Label is in")
            Dim ptX As Object = Nothing, ptY As Object = Nothing
            TheProfileView.GetBoundingBox(ptX, ptY)
            Dim ProfileViewMinPoint As Point3d = New Point3d(ptX)
            Dim ProfileViewMaxPoint As Point3d = New Point3d(ptY)

            Dim PipeLabelLayer As String
            PipeLabelLayer = pipeProfLabel.Layer

            Dim LabelOriginalLocationY As Double
            ' Captured before the loop because the loop reuses ProfileViewMinPoint and
            ' ProfileViewMaxPoint for each label's own box.
            LabelOriginalLocationY = (ProfileViewMinPoint.Y)

            Dim filterList2 As TypedValue() = New TypedValue(0) {}
            ' Group code 8 filters by layer name, so only entities on the picked label's layer are
            ' selected.
            filterList2(0) = New TypedValue(8, pipeProfLabel.Layer)
            Dim selFilter2 = New SelectionFilter(filterList2)
            Dim arr_summpipes(2) As Double
            Dim arr_summpipesSource(2) As Double
            Dim arr_summpipesDest(2) As Double
            arr_summpipesSource(0) = 0
            arr_summpipesSource(1) = 0
            arr_summpipesSource(2) = 0


            Dim arr_label(2) As Double
            arr_label(0) = 0
            ' Move shifts by the destination minus this source point, so the source's -1 in Y adds
            ' one unit to the shift.
            arr_label(1) = -1
            arr_label(2) = 0


            arr_summpipesDest(0) = 0
            arr_summpipesDest(1) = 0
            arr_summpipesDest(2) = 0

            Dim profSelResults As PromptSelectionResult
            profSelResults = MyEd.SelectCrossingWindow(ProfileViewMinPoint, ProfileViewMaxPoint, selFilter2)

            If profSelResults.Status = PromptStatus.Error Then
                Return False
            End If
            Dim profarrayids = profSelResults.Value.GetObjectIds()
            Dim CivDoc = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager
            Using profTrans As Transaction = CivDoc.StartTransaction
                For Each ent In profarrayids
                    ' Opened for read with erased objects included; the change itself is made
                    ' through the COM object, not this entity.
                    Dim profPipeLabel = CType(CivDoc.GetObject(ent, OpenMode.ForRead, True), Autodesk.AutoCAD.DatabaseServices.Entity)

                    ' An AutoCAD runtime exception from any step skips that entity without a
                    ' message. Other exception types are not caught.
                    Try
                        pipeProfLabel = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(profPipeLabel.ObjectId.OldIdPtr.ToInt64)
                        pipeProfLabel.GetBoundingBox(ptX, ptY)
                        ProfileViewMinPoint = New Point3d(ptX)
                        ProfileViewMaxPoint = New Point3d(ptY)
                        arr_summpipesDest(0) = 0
                        ' Example: a view bottom at Y 100 and a label top at Y 130 give a
                        ' destination Y of -30. Subtracting the source Y of -1 makes the shift
                        ' -29, leaving the label top at 101.
                        arr_summpipesDest(1) = LabelOriginalLocationY - ProfileViewMaxPoint.Y
                        arr_summpipesDest(2) = 0
                        pipeProfLabel.Move(arr_label, arr_summpipesDest)
                        MyEd.WriteMessage(vbLf & "You selected: " & profPipeLabel.GetType().FullName & " " & pipeProfLabel.Layer & " " & CObj(pipeProfLabel).LabelStyleName)
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    End Try
                Next
                profTrans.Commit()
            End Using
            Exit Do
        Loop
        Return True
    End Function

End Class
