Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

''' <summary>
''' This class contains several methods to assist when a user is required to select objects in 
''' AutoCAD. When AutoCAD is awaiting input for Application.DocumentManager.MdiActiveDocument.Editor.GetEntity. Some
''' commands need a specific type of object OR objects and may require a selection filter. Also
''' when using selection filters a great number of objects can be found that are not of interest.
''' These methods will allow the developer to specify a required type or types or upon failure
''' to do so will ignore the unrequired objects and have the user re-enter the selection.
''' </summary>
''' <remarks></remarks>
Public NotInheritable Class GetEntityHelper
    Private Sub New()
    End Sub

    ''' <summary>
    ''' This method will force selection of a specific object in AutoCAD.
    ''' </summary>
    ''' <param name="options">This is the same Options parameter that is required in the method
    ''' Application.DocumentManager.MdiActiveDocument.Editor.GetEntity.</param>
    ''' <param name="editor">The Editor object instance.</param>
    ''' <param name="AllowedRXClassName">The text of the required class that must be selected.
    ''' This would be the same string as passed to Database.GetObject.</param>
    ''' <returns>The PromptEntityResult object that is a required parameter.</returns>
    ''' <remarks>Use the function in the following manner:
    ''' <code>
    ''' Function ExampleCode() As Integer
    ''' Dim editor As Editor = Application.DocumentManager.MdiActiveDocument.Editor
    ''' Dim result As PromptEntityResult = GetEntityHelper.GetEntity(New PromptEntityOptions("Select a polyline."), editor, "AcDbPolyline")
    ''' If result.Status <> PromptStatus.OK Then Return 0
    ''' Dim vertices As Integer
    ''' Using tr as Transaction = result.ObjectId.Database.TransactionManager.StartTransaction
    '''     vertices = CType(tr.GetObject(result.ObjectId, OpenMode.ForRead, False), Polyline).NumberOfVertices
    '''     tr.Commit()
    ''' End Using
    ''' Return vertices
    ''' End Function
    ''' </code></remarks>
    Public Shared Function GetEntity(options As PromptEntityOptions, editor As Editor, ByVal AllowedRXClassName As String) As PromptEntityResult
        ' The name is looked up in the runtime class dictionary, so it must be a registered class
        ' name such as "AcDbPolyline"; an unknown name throws before the user is prompted.
        Dim allowedClass As RXClass = TryCast(Autodesk.AutoCAD.Runtime.SystemObjects.ClassDictionary(AllowedRXClassName), RXClass)
        If allowedClass Is Nothing Then
            Throw New ArgumentException("Unknown RXClass")
        Else
            Return GetEntity(options, editor, allowedClass)
        End If
    End Function

    ''' <summary>
    ''' This method will force selection of a specific object in AutoCAD.
    ''' </summary>
    ''' <param name="options">This is the same Options parameter that is required in the method
    ''' Application.DocumentManager.MdiActiveDocument.Editor.GetEntity.</param>
    ''' <param name="editor">The Editor object instance.</param>
    ''' <param name="allowedClass">The required Class that must be selected.</param>
    ''' <returns>The PromptEntityResult object that is a required parameter.</returns>
    ''' <remarks>
    ''' Use the function in the following manner:
    ''' <code>
    ''' Function ExampleCode() As ObjectId
    ''' Dim editor As Editor = Application.DocumentManager.MdiActiveDocument.Editor
    ''' Dim result As PromptEntityResult = GetEntityHelper.GetEntity(New PromptEntityOptions("Select a solid."), editor, RXClass.GetClass(GetType(Solid3d)))
    ''' If result.Status <> PromptStatus.OK Then Return ObjectId.Null
    ''' Return result.ObjectId
    ''' End Function
    ''' </code></remarks>
    Public Shared Function GetEntity(options As PromptEntityOptions, editor As Editor, ByVal allowedClass As RXClass) As PromptEntityResult
        ' Prefer the DXF name for the message; a class with no DXF name falls back to its class
        ' name.
        Dim allowedText As String = allowedClass.DxfName
        If String.IsNullOrEmpty(allowedText) Then
            allowedText = allowedClass.Name
        End If
        Dim errMsg As String = String.Empty
        ' The article comes from the first letter only: "ARC" gives "Requires an ARC," and "LINE"
        ' gives "Requires a LINE,".
        If allowedText.ToUpper.StartsWith("A") Then
            errMsg = String.Format(vbLf & "Invalid response: Requires an {0},", allowedText)
        Else
            errMsg = String.Format(vbLf & "Invalid response: Requires a {0},", allowedText)
        End If
        ' Repeats until the user picks an allowed object or the prompt ends with a status other
        ' than OK; there is no other exit.
        While True
            Dim result As PromptEntityResult = editor.GetEntity(options)
            ' Any non-OK status is handed back unchanged, so the caller must check Status.
            If result.Status <> PromptStatus.OK Then
                Return result
            End If
            ' The transaction is opened only to read the picked object and is committed before any
            ' message is written.
            Using tr As Transaction = result.ObjectId.Database.TransactionManager.StartTransaction
                ' The class comes from the object's COM ObjectName, not from its managed wrapper
                ' type.
                Dim obj As RXClass = GetActualRXClass(tr.GetObject(result.ObjectId, OpenMode.ForRead, False))
                tr.Commit()
                ' Subclasses count as matches, so asking for a base class accepts every class
                ' derived from it.
                If obj = allowedClass OrElse obj.IsDerivedFrom(allowedClass) Then
                    Return result
                Else
                    editor.WriteMessage(errMsg)
                End If
            End Using
        End While
    End Function

    ''' <summary>
    ''' This method will force selection of one of several objects types.
    ''' </summary>
    ''' <param name="options">This is the same Options parameter that is required in the method
    ''' Application.DocumentManager.MdiActiveDocument.Editor.GetEntity.</param>
    ''' <param name="editor">The Editor object instance.</param>
    ''' <param name="allowedClass">The multiple required Class object instances inside an Array.
    ''' </param>
    ''' <returns>The PromptEntityResult object that is a required parameter.</returns>
    ''' <remarks>This method will allow a user to specify more than one selectable class. If only 
    ''' one selectable class had be required then consider
    ''' using GetEntityHelper.GetEntity(PromptEntityOptions, Editor, String) or 
    ''' GetEntityHelper.GetEntity(PromptEntityOptions, Editor, RXClass). Use the function in the 
    ''' following manner:
    ''' <code>
    ''' Function ExampleCode() As ObjectId
    ''' Dim editor As Editor = Application.DocumentManager.MdiActiveDocument.Editor
    ''' Dim result As PromptEntityResult = GetEntityHelper.GetEntity(New PromptEntityOptions("Select a text, mtext or viewport."), editor,
    ''' 		new Autodesk.AutoCAD.Runtime.RXClass() {RXClass.GetClass(GetType(DBText)), 
    ''' 		RXClass.GetClass(GetType(MText)), RXClass.GetClass(GetType(Viewport))})
    ''' If result.Status <> PromptStatus.OK Then Return ObjectId.Null
    ''' Return result.ObjectId
    ''' End Function
    ''' </code></remarks>
    Public Shared Function GetEntity(options As PromptEntityOptions, editor As Editor, ByVal allowedClass() As RXClass) As PromptEntityResult
        ' There is one display name per allowed class, at the same index. An empty array leaves
        ' nothing to match, so the prompt repeats until the user cancels.
        Dim allowedText(allowedClass.GetUpperBound(0)) As String
        Dim i As Integer = 0
        While i <= allowedClass.GetUpperBound(0)
            allowedText(i) = allowedClass(i).DxfName
            If String.IsNullOrEmpty(allowedText(i)) Then allowedText(i) = allowedClass(i).Name
            i += 1
        End While
        Dim errMsg As String = String.Empty
        ' The message is built once, outside the loop. Example: DBText and MText give "Invalid
        ' response: Requires TEXT or MTEXT", with no article and no trailing comma.
        errMsg = String.Format(vbLf & "Invalid response: Requires ")
        i = 0
        While i <= allowedClass.GetUpperBound(0)
            If i > 0 Then
                errMsg += " or "
            End If
            errMsg += allowedText(i)
            i += 1
        End While
        While True
            Dim result As PromptEntityResult = editor.GetEntity(options)
            If result.Status <> PromptStatus.OK Then
                Return result
            End If
            Using tr As Transaction = result.ObjectId.Database.TransactionManager.StartTransaction
                Dim obj As RXClass = GetActualRXClass(tr.GetObject(result.ObjectId, OpenMode.ForRead, False))
                tr.Commit()
                i = 0
                ' Stops at the first class the object equals or derives from; the order of the
                ' array does not change the result.
                While i <= allowedClass.GetUpperBound(0)
                    If obj = allowedClass(i) OrElse obj.IsDerivedFrom(allowedClass(i)) Then
                        Return result
                    End If
                    i += 1
                End While
                ' This is reached only when no allowed class matched, and the loop then prompts
                ' again.
                editor.WriteMessage(errMsg)
            End Using
        End While
    End Function

    ''' <summary>
    ''' Returns Nothing when the object name is not a registered class name.
    ''' </summary>
    Private Shared Function GetActualRXClass(obj As DBObject) As RXClass
        Return TryCast(Autodesk.AutoCAD.Runtime.SystemObjects.ClassDictionary(GetObjectName(obj)), RXClass)
    End Function

    ''' <summary>
    ''' Reads ObjectName by late binding on the object's COM wrapper. TryCast yields Nothing if the
    ''' property is not a String.
    ''' </summary>
    Private Shared Function GetObjectName(obj As DBObject) As String
        Dim acadObj As Object = obj.AcadObject
        Try
            Return TryCast(acadObj.GetType.InvokeMember("ObjectName", Reflection.BindingFlags.GetProperty, Nothing, acadObj, New Object() {}), String)
        Finally
            ' Finally releases the COM wrapper even if the property read throws, so no reference
            ' is held per pick (a host whose objects are not COM wrappers has none to release).
            If System.Runtime.InteropServices.Marshal.IsComObject(acadObj) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(acadObj)
        End Try
    End Function
    
    ''' <summary>
    ''' This method will allow a user to specify objects of various object types via 
    ''' different selection methods.
    ''' </summary>
    ''' <param name="options">Determines the valid user selection methods.</param>
    ''' <param name="editor">The Editor object instance.</param>
    ''' <param name="AllowedDXFCodes">The various object types (DXF start names) that must be
    ''' selected. They are combined with an "or" clause in the selection filter.</param>
    ''' <returns>An ObjectId list that contains the objects that match the selection methods 
    ''' allowed by the options and the AllowedDXFCodes.</returns>
    ''' <remarks>Use the function in the following manner:
    ''' <code>
    ''' Function ExampleCode() As List(Of ObjectId)
    '''		Dim dxfList as New List(Of String)
    '''		dxfList.Add("ARC")
    ''' 		dxfList.Add("LINE")
    ''' 		Dim selOptions as New Autodesk.AutoCAD.EditorInput.PromptSelectionOptions
    ''' 		selOptions.MessageForAdding = vbLf & "Select some objects (no text)."
    ''' 		Return GetEntityHelper.GetEntities(selOptions, ed, dxfList)
    ''' End Function
    ''' </code></remarks>
    Public Shared Function GetEntities(options As PromptSelectionOptions, editor As Editor, AllowedDXFCodes As List(Of String)) As List(Of ObjectId)
        ' Two extra slots hold the opening and closing operators. Example: ARC and LINE give four
        ' entries: "<or", ARC, LINE, "or>".
        Dim tv As TypedValue() = New TypedValue(AllowedDXFCodes.Count + 1) {}
        Dim v As Integer = 1
        tv.SetValue(New TypedValue(DxfCode.Operator, "<or"), 0)
        For Each st As String In AllowedDXFCodes
            tv.SetValue(New TypedValue(DxfCode.Start, st), v)
            v += 1
        Next
        ' After the loop v equals Count + 1, which is the last slot.
        tv.SetValue(New TypedValue(DxfCode.Operator, "or>"), v)
        Dim sf As New SelectionFilter(tv)
        ' The editor applies the filter while the user selects, so only matching objects end up in
        ' the set.
        Dim tmpSelRes As PromptSelectionResult = editor.GetSelection(options, sf)
        ' Cancel, an empty pick or any other non-OK status all return an empty list.
        If tmpSelRes.Status <> PromptStatus.OK Then Return New List(Of ObjectId)
        Return tmpSelRes.Value.GetObjectIds.ToList
    End Function
End Class
