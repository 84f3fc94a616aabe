' Makes each selected Civil 3D pipe's flow direction follow its end elevations, so flow runs from
' the higher end to the lower. All pipes are checked and changed inside one transaction that is
' committed once at the end.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.DatabaseServices
Public Class CorrectPipeFlowDirection

    Public Shared Sub CorrectFlowDirectionCommand()
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Try
            Using tr As Transaction = doc.TransactionManager.StartTransaction
                Dim objectids = ed.GetPipes(vbLf & "Select Pipes: ")

                ' An empty selection leaves the Using block without Commit, so the transaction is
                ' discarded.
                If objectids.Count = 0 Then
                    Exit Sub
                End If

                Dim anychanges As Boolean = False
                For Each objectd As ObjectId In objectids
                    ' Selected objects that are not pipes are skipped.
                    Dim _civilpipe As Pipe = TryCast(objectd.GetObject(OpenMode.ForRead), Pipe)
                    If _civilpipe IsNot Nothing Then
                        ' Example: start Z 10.5 and end Z 9.8 gives StartToEnd. Equal elevations
                        ' match neither branch, so the pipe is left as it is.
                        If _civilpipe.StartPoint.Z > _civilpipe.EndPoint.Z AndAlso _civilpipe.FlowDirectionMethod <> FlowDirectionMethodType.StartToEnd Then
                            ' The pipe is opened for write only when its method must change.
                            _civilpipe.UpgradeOpen()
                            _civilpipe.FlowDirectionMethod = FlowDirectionMethodType.StartToEnd
                            anychanges = True
                        ElseIf _civilpipe.StartPoint.Z < _civilpipe.EndPoint.Z AndAlso _civilpipe.FlowDirectionMethod <> FlowDirectionMethodType.EndToStart Then
                            _civilpipe.UpgradeOpen()
                            _civilpipe.FlowDirectionMethod = FlowDirectionMethodType.EndToStart
                            anychanges = True
                        End If
                    End If
                Next
                tr.Commit()
            End Using
        Catch ex As Exception
            ' An exception skips Commit, so no pipe change is kept.
            ed.WriteMessage(vbLf & " Error: " & ex.Message)
        End Try

    End Sub

End Class
