' Toggles every Civil surface in the active drawing between its own style and the document's
' hide-surface style, inside one transaction. A text flag stored under "Civil Essentials" records
' the current state. Each run reads that flag and writes its opposite, then either saves each
' surface's style Id and applies the hidden style, or reads the saved Ids back. The helper
' functions wrap Util's dictionary read and write calls, each storing a single TypedValue per key.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil

Public Class SurfacesToggle
    ''' <summary>
    ''' Saves whether the surfaces are currently hidden
    ''' </summary>
    Private Const SurfacesToggleKey = "SurfToggleKey"
    ''' <summary>
    ''' for use per surface, so iterate
    ''' </summary>
    Private Const SurfacesToggleStyleObjIdKey = "SurfacesToggleStyleObjIdKey"

    Public Shared Sub RunCommand()

        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor

        Using trans As Transaction = db.TransactionManager.StartTransaction

            Dim civDoc As CivilDocument = CivilApplication.ActiveDocument

            Dim hidden_style As ObjectId = civDoc.GetHideSurfaceStyle
            Dim saveVal = GetTextValueFromDictionary(SurfacesToggleKey, False.ToString)
            ' An absent flag reads as "False", so the first run hides: shouldShowAll is False, the
            ' flag becomes "True", and the second run restores.
            Dim shouldShowAll As Boolean = saveVal = True.ToString

            SaveTextValueToDictionary(SurfacesToggleKey, (Not shouldShowAll).ToString)

            For Each id As ObjectId In civDoc.GetSurfaceIds

                Dim curSurf As Autodesk.Civil.DatabaseServices.Surface = TryCast(id.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Surface)
                Dim curSurfExDic = curSurf.ExtensionDictionary
                If curSurfExDic.IsNull Then
                    curSurf.CreateExtensionDictionary()
                End If
                If shouldShowAll Then
                    ' The key embeds the surface name, so a surface renamed between runs finds no
                    ' Id saved under its new name.
                    Dim surfStyleId = GetObjIdValueFromDictionary(SurfacesToggleStyleObjIdKey & "-" & curSurf.Name)
                    ' Restores only a saved Id that is not null, not erased and of the surface
                    ' style class; otherwise the surface keeps its current style.
                    If Not surfStyleId.IsErased AndAlso
                       Not surfStyleId.IsNull AndAlso
                       surfStyleId.ObjectClass.Name = "AeccDbSurfaceStyle" Then
                        curSurf.StyleId = surfStyleId
                    End If
                Else
                    ' The current style must be saved before it is replaced, or the next run has
                    ' nothing to restore.
                    SaveObjectIdValueToDictionary(SurfacesToggleStyleObjIdKey & "-" & curSurf.Name, curSurf.StyleId)
                    curSurf.StyleId = hidden_style
                End If
            Next

            trans.Commit()
        End Using


    End Sub

    Private Shared Function GetTextValueFromDictionary(saveValueName As String, defaultValue As String) As String
        Dim rbOffset As ResultBuffer = Util.Read_From_Dictionary("Civil Essentials", saveValueName)
        '   setting the default value to a string here
        Dim offset As String = defaultValue
        If rbOffset IsNot Nothing Then
            ' Only the first value in the buffer is read, in its string form.
            offset = rbOffset.AsArray()(0).Value.ToString()
        End If

        Return offset
    End Function

    Private Shared Function GetObjIdValueFromDictionary(saveValueName As String) As ObjectId
        Dim rbOffset As ResultBuffer = Util.Read_From_Dictionary("Civil Essentials", saveValueName)
        Dim styleObjId As ObjectId = ObjectId.Null
        If rbOffset IsNot Nothing Then
            styleObjId = CType(rbOffset.AsArray()(0).Value, ObjectId)
        End If

        Return styleObjId
    End Function

    Private Shared Sub SaveTextValueToDictionary(saveValueName As String, value As String)
        Util.Write_To_Dictionary("Civil Essentials", saveValueName, New ResultBuffer(New TypedValue(DxfCode.Text, value)))
    End Sub

    Private Shared Sub SaveObjectIdValueToDictionary(saveValueName As String, value As ObjectId)
        Util.Write_To_Dictionary("Civil Essentials", saveValueName, New ResultBuffer(New TypedValue(DxfCode.SoftPointerId, value)))
    End Sub
End Class
