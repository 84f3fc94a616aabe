' Lets the user pick Civil 3D pipes and sets each pipe's flow direction method to match its slope:
' start to end when the start point is higher, end to start when the end point is higher. Pipes
' that are level or already match are left alone. All changes are made in one transaction that is
' committed at the end, and any exception is reported on the command line.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Public Class CorrectPipeFlowDirection
    Public Shared Sub CorrectFlowDirectionCommand()
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = acDoc.Editor
        Try
            Using tx As Transaction = acDoc.TransactionManager.StartTransaction()
                Dim result As List(Of ObjectId) = ed.GetPipes(vbLf & "Select Pipes: ")
                ' Leaving here disposes the transaction without a commit, so nothing in the
                ' drawing changes.
                If result.Count = 0 Then Exit Sub
                Dim save As Boolean = False
                For Each pipeId As ObjectId In result
                    ' Ids that are not pipes give Nothing and are skipped. Each pipe is opened for
                    ' read and upgraded to write only when its method must change. For example,
                    ' start Z 10.5 and end Z 9.8 with the method not StartToEnd is set to
                    ' StartToEnd.
                    Dim pipeObj As Autodesk.Civil.DatabaseServices.Pipe = TryCast(pipeId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Pipe)
                    If pipeObj IsNot Nothing Then
                        If pipeObj.StartPoint.Z > pipeObj.EndPoint.Z AndAlso pipeObj.FlowDirectionMethod <> Autodesk.Civil.DatabaseServices.FlowDirectionMethodType.StartToEnd Then
                            pipeObj.UpgradeOpen()
                            pipeObj.FlowDirectionMethod = Autodesk.Civil.DatabaseServices.FlowDirectionMethodType.StartToEnd

                            save = True
                        ElseIf pipeObj.StartPoint.Z < pipeObj.EndPoint.Z AndAlso pipeObj.FlowDirectionMethod <> Autodesk.Civil.DatabaseServices.FlowDirectionMethodType.EndToStart Then
                            pipeObj.UpgradeOpen()
                            pipeObj.FlowDirectionMethod = Autodesk.Civil.DatabaseServices.FlowDirectionMethodType.EndToStart

                            save = True

                        End If
                    End If
                Next
                If save Then

                End If
                tx.Commit()
            End Using
        Catch ex As System.Exception
            ' Because the commit is inside the Try, an exception before it leaves every pipe
            ' change uncommitted.
            ed.WriteMessage(vbLf & " Error: " & ex.Message)
        End Try
    End Sub
End Class
