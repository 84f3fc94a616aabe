' Prompts for entities and rejects picks of the wrong kind. The single-pick overloads loop on
' Editor.GetEntity, open each pick read-only in a short transaction, and find its class by looking
' up its COM ObjectName in the runtime class dictionary. They return the first pick that equals or
' derives from an allowed class, or the first non-OK prompt result. The string overload resolves a
' class name and delegates to the RXClass overload. GetEntities instead filters a selection set by
' DXF type names.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports System.Linq
Imports System.Runtime.InteropServices


Public NotInheritable Class GetEntityHelper

    ''' <summary>
    ''' The private constructor keeps the class from being instantiated; it is used only through its
    ''' shared members.
    ''' </summary>
    Private Sub New()
        ' Intentionally left empty.
    End Sub

    Public Shared Function GetEntity(ByVal options As PromptEntityOptions, ByVal editor As Editor, ByVal AllowedRXClassName As String) As PromptEntityResult

        ' The name is looked up in the runtime class dictionary. A name not registered there
        ' raises ArgumentException before any prompt appears.
        Dim objClass As RXClass = TryCast(Autodesk.AutoCAD.Runtime.SystemObjects.ClassDictionary(AllowedRXClassName), RXClass)

        If objClass Is Nothing Then
            Throw New ArgumentException("Unknown RXClass")
        End If

        Return GetEntity(options, editor, objClass)
    End Function


    Public Shared Function GetEntity(ByVal options As PromptEntityOptions, ByVal editor As Editor, ByVal allowedClass As RXClass) As PromptEntityResult

        'Translate the DxfName to a class dxf values, leave the Values array empty if none
        Dim objectClassName As String
        ' The class's DXF name is preferred in the retry message, falling back to its class name
        ' when the DXF name is empty.
        objectClassName = allowedClass.DxfName
        If String.IsNullOrEmpty(objectClassName) Then
            objectClassName = allowedClass.Name
        End If

        Dim reply As String = String.Empty
        ' The article depends only on the first letter: a name starting with A in any case gets
        ' "an", as in "Requires an ARC,", and all others get "a".
        If (objectClassName.ToUpper().StartsWith("A")) Then reply = String.Format(vbLf & "Invalid response: Requires an {0},", objectClassName) Else reply = String.Format(vbLf & "Invalid response: Requires a {0},", objectClassName)
        'Loop until we have a result
        Dim promptResult As PromptEntityResult = Nothing
        While True

            promptResult = editor.GetEntity(options)
            ' Cancel, keyword or any other non-OK status ends the loop at once and is handed back
            ' to the caller unchanged.
            If promptResult.Status <> PromptStatus.OK Then Return promptResult
            Using objTr As Transaction = promptResult.ObjectId.Database.TransactionManager.StartTransaction()
                'Check the object's class
                Dim objectClass As RXClass = GetActualRXClass(objTr.GetObject(promptResult.ObjectId, OpenMode.ForRead, False))
                objTr.Commit()
                'If the object is of the correct class,
                'break the loop and return the result
                If objectClass = allowedClass OrElse objectClass.IsDerivedFrom(allowedClass) Then
                    Return promptResult
                End If
                'Otherwise tell the user what went wrong and try again
                editor.WriteMessage(reply)
            End Using
        End While
    End Function

    Public Shared Function GetEntity(ByVal options As PromptEntityOptions, ByVal editor As Editor, ByVal allowedClass As RXClass()) As PromptEntityResult

        'Translate the DxfNames to class dxf values, leave the Values array empty if none
        Dim objectClassNames As String() = New String(allowedClass.GetUpperBound(0)) {}
        For i As Integer = 0 To allowedClass.GetUpperBound(0)
            objectClassNames(i) = allowedClass(i).DxfName
            If String.IsNullOrEmpty(objectClassNames(i)) Then
                objectClassNames(i) = allowedClass(i).Name
            End If
        Next
        Dim reply As String = String.Empty
        ' The message lists every allowed name joined by " or ", as in "Requires LINE or ARC".
        reply = String.Format(vbLf & "Invalid response: Requires ")
        For i As Integer = 0 To allowedClass.GetUpperBound(0)
            If i > 0 Then reply = reply & " or "
            reply = reply & objectClassNames(i)
        Next
        'Loop until we have a result
        Dim promptResult As PromptEntityResult = Nothing
        While True
            promptResult = editor.GetEntity(options)
            If promptResult.Status <> PromptStatus.OK Then Return promptResult
            Using objTr As Transaction = promptResult.ObjectId.Database.TransactionManager.StartTransaction()
                'Check the object's class
                Dim objectClass As RXClass = GetActualRXClass(objTr.GetObject(promptResult.ObjectId, OpenMode.ForRead, False))
                objTr.Commit()
                'If the object is of the correct class,
                'break the loop and return the result
                For i As Integer = 0 To allowedClass.GetUpperBound(0)
                    If objectClass = allowedClass(i) OrElse objectClass.IsDerivedFrom(allowedClass(i)) Then
                        Return promptResult
                    End If
                Next
                'Otherwise tell the user what went wrong and try again
                editor.WriteMessage(reply)
            End Using
        End While
    End Function

    Private Shared Function GetActualRXClass(ByVal obj As DBObject) As RXClass

        Return TryCast(Autodesk.AutoCAD.Runtime.SystemObjects.ClassDictionary(GetObjectName(obj)), RXClass)
    End Function

    Private Shared Function GetObjectName(ByVal obj As DBObject) As String
        ' ObjectName is read late-bound from the COM wrapper through reflection. The Finally block
        ' releases that wrapper whether or not the read succeeds.
        Dim comObj = obj.AcadObject
        Try
            Return TryCast(comObj.GetType().InvokeMember("ObjectName", System.Reflection.BindingFlags.GetProperty, Nothing, comObj, New Object() {}), String)
        Finally
            Marshal.ReleaseComObject(comObj)
        End Try
    End Function
    Public Shared Function GetEntities(ByVal options As PromptSelectionOptions, editor As Editor, ByVal AllowedDXFCodes As List(Of String)) As List(Of ObjectId)
        ' The filter array holds the opening "<or" marker, one DxfCode.Start (entity type) entry
        ' per name and the closing "or>" marker, hence Count + 2 slots. {"LINE","ARC"} gives <or,
        ' LINE, ARC, or>.
        Dim objSSFType As TypedValue() = New TypedValue(AllowedDXFCodes.Count + 1) {}
        Dim i As Integer = 1
        objSSFType.SetValue(New TypedValue(-4, "<or"), 0)
        For Each str As String In AllowedDXFCodes
            objSSFType.SetValue(New TypedValue(DxfCode.Start, str), i)
            i += 1
        Next
        objSSFType.SetValue(New TypedValue(-4, "or>"), i)
        Dim filter As New SelectionFilter(objSSFType)
        Dim promptResult As PromptSelectionResult = editor.GetSelection(options, filter)

        If promptResult.Status = PromptStatus.OK Then
            Return promptResult.Value.GetObjectIds().ToList()

        End If

        ' A cancelled or failed selection yields an empty list instead of Nothing.
        Return New List(Of ObjectId)()
    End Function
End Class
