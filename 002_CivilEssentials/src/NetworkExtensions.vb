Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.Settings

Module NetworkExtensions

    ''' <summary>
    ''' This method adds a structure to a pipe network.
    ''' </summary>
    ''' <param name="netwrk">The network.</param>
    ''' <param name="structureFamilyId">The structure family id.</param>
    ''' <param name="structureSizeId">The structure size id.</param>
    ''' <param name="location">The location.</param>
    ''' <param name="rotation">The rotation.</param>
    ''' <param name="newStructureId">The new structure object id.</param>
    ''' <param name="applyRules">if set to <c>true</c> [apply rules].</param>
    ''' <param name="nameFormat">The name format.</param>
    <System.Runtime.CompilerServices.Extension>
    Public Sub AddStructure(netwrk As Network,
                            ByVal structureFamilyId As ObjectId,
                            ByVal structureSizeId As ObjectId,
                            ByVal location As Point3d,
                            ByVal rotation As Double,
                            ByRef newStructureId As ObjectId,
                            applyRules As Boolean,
                            nameFormat As String)

        'GET CURRENT NAME FORMAT
        Dim currentNF As String
        ' The value to restore is read from the network's current template.
        Try
            currentNF = netwrk.StructureNameTemplate
        Catch ex As Exception
            DebugProc.ddebug(1, String.Format("addStructureNameFormatError:{0}\n\r{1}", ex.Message, ex.StackTrace))
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(System.Environment.NewLine & "Error setting name format: " & ex.Message)
        End Try
        ' A null or empty nameFormat leaves the template alone and also skips the restore below.
        If Not String.IsNullOrEmpty(nameFormat) Then
            netwrk.StructureNameTemplate = nameFormat
        End If
        Try
            ' On failure a message is written and newStructureId keeps its incoming value, so
            ' callers should check it.
            netwrk.AddStructure(structureFamilyId,
                                structureSizeId,
                                location,
                                rotation,
                                newStructureId,
                                applyRules)
        Catch ex As Exception
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(System.Environment.NewLine & "Error adding structure: " & ex.Message)
        End Try
        ' This restore runs even when adding failed, so the given format never stays on the
        ' network.
        If Not String.IsNullOrEmpty(nameFormat) Then
            Try
                netwrk.StructureNameTemplate = currentNF
            Catch ex As Exception
                DebugProc.ddebug(1, String.Format("addStructureNameFormatError:{0}\n\r{1}", ex.Message, ex.StackTrace))
                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(System.Environment.NewLine & "Error setting name format back: " & ex.Message)
            End Try
        End If
    End Sub

End Module
