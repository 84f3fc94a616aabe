' Sets each selected Civil 3D pipe's flow direction so it runs from the higher end to the lower
' end, judged by the Z of its start and end points. All pipes are handled in one transaction. Each
' pipe is opened for write only when its method must change, and all changes are committed
' together. Any exception is reported on the command line.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class CorrectPipeFlowDirection

    Public Shared Sub CorrectFlowDirectionCommand()
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim ed = doc.Editor

        Try
            Using tr = doc.TransactionManager.StartTransaction()
                Dim pipeIds = ed.GetPipes(vbLf & "Select Pipes: ")
                If pipeIds.Count = 0 Then Exit Sub

                Dim dirChanged As Boolean = False
                For Each id In pipeIds
                    Dim pipe = TryCast(id.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Pipe)
                    If pipe IsNot Nothing Then
                        ' For example, start Z 10.0 and end Z 9.5 gives StartToEnd. Equal Z values
                        ' leave the pipe untouched.
                        If pipe.StartPoint.Z > pipe.EndPoint.Z Then
                            If pipe.FlowDirectionMethod <> Autodesk.Civil.DatabaseServices.FlowDirectionMethodType.StartToEnd Then
                                ' The pipe was opened for read, so it must be upgraded before its
                                ' property can be set.
                                pipe.UpgradeOpen()
                                pipe.FlowDirectionMethod = Autodesk.Civil.DatabaseServices.FlowDirectionMethodType.StartToEnd
                                dirChanged = True
                            End If
                        ElseIf pipe.StartPoint.Z < pipe.EndPoint.Z Then
                            If pipe.FlowDirectionMethod <> Autodesk.Civil.DatabaseServices.FlowDirectionMethodType.EndToStart Then
                                pipe.UpgradeOpen()
                                pipe.FlowDirectionMethod = Autodesk.Civil.DatabaseServices.FlowDirectionMethodType.EndToStart
                                dirChanged = True
                            End If
                        End If
                    End If
                Next

                ' Without this commit, disposing the transaction would roll back every change.
                tr.Commit()

            End Using
        Catch ex As System.Exception
            ed.WriteMessage(vbLf & " Error: " & ex.Message)
        End Try

    End Sub

End Class
