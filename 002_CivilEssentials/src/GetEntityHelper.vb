' Prompts the user to pick one entity and keeps re-prompting until the picked object's runtime
' class equals, or derives from, an allowed class. The string overload resolves a class name and
' hands off to the single-class overload, while the array overload accepts any of several classes.
' The object's actual class comes from the ObjectName of its COM object rather than from its
' managed type. Any prompt status other than OK is returned to the caller at once. GetEntities
' instead filters a multi-selection with an OR over DXF start names.
Imports Autodesk.AutoCAD.ApplicationServices 'uniquement 2015
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Public NotInheritable Class GetEntityHelper
    Private Sub New()
    End Sub
    Public Shared Function GetEntity(ByVal options As PromptEntityOptions, ByVal editor As Editor,
                                     ByVal AllowedRXClassName As String) As PromptEntityResult
        ' The class dictionary is keyed by the runtime class name; a name not registered there
        ' gives Nothing and the call throws.
        Dim allowedClass = TryCast(SystemObjects.ClassDictionary(AllowedRXClassName), RXClass)

        If allowedClass Is Nothing Then
            Throw New ArgumentException("Unknown RXClass")
        End If

        Return GetEntity(options, editor, allowedClass)
    End Function

    Public Shared Function GetEntity(ByVal options As PromptEntityOptions, ByVal editor As Editor,
                                     ByVal allowedClass As RXClass) As PromptEntityResult
        ' The message prefers the DXF name and falls back to the class name when the class has no
        ' DXF name.
        Dim strObjectName As String = allowedClass.DxfName

        If String.IsNullOrEmpty(strObjectName) Then
            strObjectName = allowedClass.Name
        End If

        Dim promptString = String.Empty

        ' The article depends only on the first letter, so "ARC" gets "an" and "LINE" gets "a".
        If strObjectName.ToUpper().StartsWith("A") Then
            promptString = String.Format(vbLf & "Invalid response: Requires an {0},", strObjectName)
        Else
            promptString = String.Format(vbLf & "Invalid response: Requires a {0},", strObjectName)
        End If

        Do
            Dim result = editor.GetEntity(options)

            If result.Status <> PromptStatus.OK Then
                Return result
            End If

            ' The picked object is opened read-only in its own database's transaction; the commit
            ' only closes that read.
            Using tr = result.ObjectId.Database.TransactionManager.StartTransaction()
                Dim dbobj = tr.GetObject(result.ObjectId, OpenMode.ForRead, False)
                Dim objectRxClass = GetActualRXClass(dbobj)
                tr.Commit()

                ' A match on any base class also counts, so an allowed base class admits every
                ' class derived from it.
                If objectRxClass = allowedClass OrElse objectRxClass.IsDerivedFrom(allowedClass) Then
                    Return result
                Else
                    ' On a mismatch the loop prints the message and prompts again; it ends only on
                    ' a non-OK status or a matching object.
                    editor.WriteMessage(promptString)
                End If
            End Using
        Loop
    End Function

    Public Shared Function GetEntity(ByVal options As PromptEntityOptions, ByVal editor As Editor,
                                     ByVal allowedClass As RXClass()) As PromptEntityResult
        Dim strObjectName(allowedClass.GetUpperBound(0)) As String
        Dim i As Integer = 0 : Do Until i > allowedClass.GetUpperBound(0) : strObjectName(i) = allowedClass(i).DxfName
            If String.IsNullOrEmpty(strObjectName(i)) Then strObjectName(i) = allowedClass(i).Name
            i = i + 1 : Loop
        Dim promptString = String.Empty
        promptString = String.Format(vbLf & "Invalid response: Requires ")
        ' The names are joined with " or ", so {LINE, ARC} gives "Invalid response: Requires LINE
        ' or ARC".
        i = 0 : Do Until i > allowedClass.GetUpperBound(0) : If i > 0 Then promptString = promptString & " or "
            promptString = promptString & strObjectName(i) : i = i + 1 : Loop
        Do
            Dim result = editor.GetEntity(options) : If result.Status <> PromptStatus.OK Then Return result
            Using tr = result.ObjectId.Database.TransactionManager.StartTransaction()
                Dim dbobj = tr.GetObject(result.ObjectId, OpenMode.ForRead, False)
                Dim objectRxClass = GetActualRXClass(dbobj) : tr.Commit()
                i = 0
                ' The first allowed class that equals or is a base of the picked class returns the
                ' result; if none does, the message is printed.
                Do Until i > allowedClass.GetUpperBound(0)
                    If objectRxClass = allowedClass(i) OrElse objectRxClass.IsDerivedFrom(allowedClass(i)) Then
                        Return result
                    End If
                    i = i + 1 : Loop
                editor.WriteMessage(promptString) : End Using
        Loop
    End Function
    Private Shared Function GetActualRXClass(ByVal obj As DBObject) As RXClass
        Return TryCast(SystemObjects.ClassDictionary(GetObjectName(obj)), RXClass)
    End Function

    Private Shared Function GetObjectName(ByVal obj As DBObject) As String
        ' ObjectName is read through late-bound reflection on the COM wrapper of the database
        ' object.
        Dim ob = obj.AcadObject

        Try
            Return TryCast(ob.[GetType]().InvokeMember("ObjectName", System.Reflection.BindingFlags.GetProperty, Nothing, ob, New Object() {}), String)
        Finally
            ' The Finally releases the COM reference even when the property read throws.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(ob)
        End Try
    End Function

    '2019 selection
    Public Shared Function GetEntities(ByVal options As PromptSelectionOptions, ByVal editor As Editor,
        ByVal AllowedDXFCodes As List(Of String)) As List(Of ObjectId)
        ' There are Count+2 slots: "<or" at 0, the names at 1 to Count, and "or>" at Count+1, so
        ' {"LINE","ARC"} gives 4 values.
        Dim TV(AllowedDXFCodes.Count + 1) As TypedValue
        Dim iTV As Integer = 1
        TV.SetValue(New TypedValue(CInt(DxfCode.Operator), "<or"), 0)
        For Each item In AllowedDXFCodes
            TV.SetValue(New TypedValue(CInt(DxfCode.Start), item), iTV)
            iTV = iTV + 1
        Next
        TV.SetValue(New TypedValue(CInt(DxfCode.Operator), "or>"), iTV)
        Dim filterlist As New SelectionFilter(TV)
        Dim PromptSelectionResult As PromptSelectionResult = editor.GetSelection(options, filterlist)
        ' Every non-OK status, cancel included, yields an empty list, so callers can't tell a
        ' cancel from an empty selection.
        If PromptSelectionResult.Status = PromptStatus.OK Then
            Return PromptSelectionResult.Value.GetObjectIds.ToList
        Else
            Return New List(Of ObjectId)
        End If
    End Function
End Class
