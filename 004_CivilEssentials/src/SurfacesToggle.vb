' Toggles every Civil surface in the active drawing between the document's hide style and the
' style it had before. RunCommand reads a True/False text flag from the "Civil Essentials"
' storage, writes the flipped flag back, then walks all surfaces. On a hiding pass it saves each
' surface's style id under a key built from the surface name and applies the hide style; on a
' restoring pass it reads that id back and reapplies it. The private helpers wrap Util's
' dictionary read and write for text and ObjectId values.
Option Compare Text
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Public Class SurfacesToggle
    ''' <summary>
    ''' Keys and obj ids for saving in drawing
    ''' </summary>
    Private Const SurfacesToggleKey As String = "SurfToggleKey"
    ''' <summary>
    ''' Per-surface keys are this constant, a hyphen and the surface name, so a surface renamed
    ''' between runs finds no saved id, reads ObjectId.Null and keeps its current style.
    ''' </summary>
    Private Const SurfacesToggleStyleObjIdKey As String = "SurfacesToggleStyleObjIdKey"
    Public Shared Sub RunCommand()
        'Get active doc
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Using tr As Transaction = db.TransactionManager.StartTransaction
            'Get active civil doc
            Dim currentCivilDoc As CivilDocument = CivilApplication.ActiveDocument
            ' A missing flag reads as "False", so the first run takes the hiding branch; the flag
            ' is flipped before the loop, and the comparison with True.ToString ignores case under
            ' Option Compare Text.
            Dim hideSurfaceStyle As ObjectId = currentCivilDoc.GetHideSurfaceStyle

            'Get current toggle val
            Dim currentToggleVal As Boolean = GetTextValueFromDictionary(SurfacesToggleKey, False.ToString) = True.ToString

            'Flip it
            SaveTextValueToDictionary(SurfacesToggleKey, (Not currentToggleVal).ToString)

            'For each surface in document
            For Each surfId As ObjectId In currentCivilDoc.GetSurfaceIds
                Dim surf As Autodesk.Civil.DatabaseServices.Surface = TryCast(surfId.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Surface)
                If surf.ExtensionDictionary.IsNull Then surf.CreateExtensionDictionary()
                If currentToggleVal Then
                    'If current value was true (on) then turn surface off
                    Dim surfStyleId As ObjectId = GetObjIdValueFromDictionary(SurfacesToggleStyleObjIdKey & "-" & surf.Name)
                    'Only try to set the style if it isn't erased and isn't null
                    If Not surfStyleId.IsErased AndAlso Not surfStyleId.IsNull AndAlso surfStyleId.ObjectClass.Name = "AeccDbSurfaceStyle" Then
                        ' When any check fails, the surface keeps the style it has now.
                        surf.StyleId = surfStyleId
                    End If
                Else
                    'Save surface style id
                    SaveObjectIdValueToDictionary(SurfacesToggleStyleObjIdKey & "-" & surf.Name, surf.StyleId)
                    ' The id is saved before the style is replaced, so the restoring pass gets the
                    ' original back.
                    surf.StyleId = hideSurfaceStyle
                End If
            Next
            tr.Commit()
        End Using
    End Sub


    ''' <summary>
    ''' Get text value from dictionary
    ''' </summary>
    Private Shared Function GetTextValueFromDictionary(ByVal saveValueName As String, ByVal defaultValue As String) As String
        Dim resOut As ResultBuffer = Util.Read_From_Dictionary("Civil Essentials", saveValueName)
        GetTextValueFromDictionary = defaultValue
        ' Only the first TypedValue of the stored buffer is read.
        If resOut IsNot Nothing Then GetTextValueFromDictionary = resOut.AsArray(0).Value.ToString
    End Function
    Private Shared Function GetObjIdValueFromDictionary(ByVal saveValueName As String) As ObjectId
        Dim resOut As ResultBuffer = Util.Read_From_Dictionary("Civil Essentials", saveValueName)
        GetObjIdValueFromDictionary = ObjectId.Null
        If resOut IsNot Nothing Then GetObjIdValueFromDictionary = CType(resOut.AsArray(0).Value, ObjectId)
    End Function
    Private Shared Sub SaveTextValueToDictionary(ByVal saveValueName As String, ByVal value As String)
        ' DXF group code 1 marks a text value, which GetTextValueFromDictionary reads back with
        ' ToString.
        Util.Write_To_Dictionary("Civil Essentials", saveValueName, New ResultBuffer(New TypedValue(1, value)))
    End Sub
    Private Shared Sub SaveObjectIdValueToDictionary(ByVal saveValueName As String, ByVal value As ObjectId)
        ' Stored under the soft-pointer DXF code; GetObjIdValueFromDictionary casts the first
        ' stored value straight back to ObjectId.
        Util.Write_To_Dictionary("Civil Essentials", saveValueName, New ResultBuffer(New TypedValue(DxfCode.SoftPointerId, value)))
    End Sub
End Class
