' Adds a structure to a pipe network under a caller-chosen name template. It saves the network's
' StructureNameTemplate, puts nameFormat in its place, calls the network's own AddStructure, and
' then writes the saved template back. Each step catches its own exception and reports it to the
' active document's editor, so a failure in one step does not stop the steps after it.
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Module NetworkExtensions


    ''' <summary>
    ''' Works around a bug in AddStructure not passing NameTemplate argument correctly
    ''' </summary>
    ''' <param name="netwrk"></param>
    ''' <param name="structureFamilyId"></param>
    ''' <param name="structureSizeId"></param>
    ''' <param name="location"></param>
    ''' <param name="rotation"></param>
    ''' <param name="newStructureId"></param>
    ''' <param name="applyRules"></param>
    ''' <param name="nameFormat"></param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub AddStructure(ByVal netwrk As Network,
                               ByVal structureFamilyId As ObjectId,
                               ByVal structureSizeId As ObjectId,
                               ByVal location As Point3d,
                               ByVal rotation As Double,
                               ByRef newStructureId As ObjectId,
                               ByVal applyRules As Boolean, ByVal nameFormat As String)
        ' The network's structure name template is read so it can be written back after the add.
        Dim sNameStructureTemplate As String
        ' The current template has to be read before it is replaced, so the restore step at the
        ' end writes back the old value and not nameFormat.
        Try
            sNameStructureTemplate = netwrk.StructureNameTemplate
        Catch ex As Exception
            DebugProc.ddebug(1, String.Format("addStructureNameFormatError:{0}\n\r{1}", ex.Message, ex.StackTrace))
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(Environment.NewLine + "Error setting name format: " + ex.Message)
        End Try

        ' An empty or Nothing nameFormat leaves the template alone, and the same test skips the
        ' restore below, so the network keeps its own naming.
        If Not String.IsNullOrEmpty(nameFormat) Then
            netwrk.StructureNameTemplate = nameFormat
        End If

        Try
            ' newStructureId is passed ByRef straight through, so the caller gets back the id that
            ' the network's AddStructure sets.
            netwrk.AddStructure(structureFamilyId, structureSizeId, location, rotation, newStructureId, applyRules)
        Catch ex As Exception
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(Environment.NewLine + "Error adding structure: " + ex.Message)
        End Try

        ' This runs even when the add threw, because that exception was caught above, so the
        ' network's template is put back after a failed add too.
        If Not String.IsNullOrEmpty(nameFormat) Then
            Try
                netwrk.StructureNameTemplate = sNameStructureTemplate
            Catch ex As Exception
                DebugProc.ddebug(1, String.Format("addStructureNameFormatError:{0}\n\r{1}", ex.Message, ex.StackTrace))
                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(Environment.NewLine + "Error setting name format back: " + ex.Message)
            End Try
        End If

    End Sub
End Module
