' Wraps Editor prompts that let the user pick Civil 3D and AutoCAD entities and return their
' ObjectIds. Single picks filter by class, either through GetEntityHelper.GetEntity or through
' PromptEntityOptions allowed classes, and they map a non-OK prompt status to ObjectId.Null.
' Multi-picks filter a selection by DXF type name and return a list, which is empty on cancel or
' on any exception. Option Compare Text makes the block name test in GetBlock case-insensitive.
Option Compare Text
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Module EditorExtensions
    <Runtime.CompilerServices.Extension()>
    Public Function GetPolyline(ByVal ed As Editor, ByVal prompt As String) As ObjectId
        'NOTE: Only direct reference to this pline object is possible, if reference goes through an xref wont be granted yet.
        Dim options As PromptEntityOptions = New PromptEntityOptions(System.Environment.NewLine & prompt)
        ' GetEntityHelper.GetEntity receives the RX class name as its filter, not the .NET type.
        Dim sClassName As String = RXObject.GetClass(GetType(Polyline)).Name
        Dim result As PromptEntityResult = GetEntityHelper.GetEntity(options, ed, sClassName)

        ' Cancel, empty input and errors all collapse to ObjectId.Null, so callers must test for
        ' that value rather than for the status.
        If result.Status <> PromptStatus.OK Then
            Return ObjectId.Null
        End If

        Return result.ObjectId
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function GetPipe(ByVal ed As Editor, ByVal prompt As String) As ObjectId
        'NOTE: Only direct reference to this pipe object is possible, if reference goes through an xref wont be granted yet.
        Dim options As PromptEntityOptions = New PromptEntityOptions(System.Environment.NewLine & prompt)
        ' Same single-pick pattern as GetPolyline, filtered on the Pipe RX class name.
        Dim sClassName As String = RXObject.GetClass(GetType(Pipe)).Name
        Dim result As PromptEntityResult = GetEntityHelper.GetEntity(options, ed, sClassName)

        If result.Status <> PromptStatus.OK Then
            Return ObjectId.Null
        End If

        Return result.ObjectId
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function GetStructure(ByVal ed As Editor, ByVal prompt As String) As ObjectId
        'NOTE: Only direct reference to this structure object is possible, if reference goes through an xref wont be granted yet.
        Dim options As PromptEntityOptions = New PromptEntityOptions(System.Environment.NewLine & prompt)
        ' Same pattern again for Structure; the brackets are needed because Structure is a Visual
        ' Basic keyword.
        Dim sClassName As String = RXObject.GetClass(GetType([Structure])).Name
        Dim result As PromptEntityResult = GetEntityHelper.GetEntity(options, ed, sClassName)

        If result.Status <> PromptStatus.OK Then
            Return ObjectId.Null
        End If

        Return result.ObjectId
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function GetPipeOrStructure(ByVal ed As Editor, ByVal prompt As String) As ObjectId
        'NOTE: Only direct reference to object is possible, if reference goes through an xref wont be granted yet.
        Dim filter(1) As RXClass
        Dim options As PromptEntityOptions = New PromptEntityOptions(System.Environment.NewLine & prompt)
        Dim sClassName As String = RXObject.GetClass(GetType([Structure])).Name
        ' TryCast leaves the slot as Nothing if the class dictionary has no entry of that name.
        filter(0) = TryCast(SystemObjects.ClassDictionary(sClassName), RXClass)
        sClassName = RXObject.GetClass(GetType(Pipe)).Name
        filter(1) = TryCast(SystemObjects.ClassDictionary(sClassName), RXClass)
        ' Passes both classes in a single prompt to the array overload of
        ' GetEntityHelper.GetEntity.
        Dim result As PromptEntityResult = GetEntityHelper.GetEntity(options, ed, filter)

        If result.Status <> PromptStatus.OK Then
            Return ObjectId.Null
        End If

        Return result.ObjectId
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function GetPipes(ByVal ed As Editor, ByVal sPrompt As String) As List(Of ObjectId)
        Dim o_Pipes As New List(Of ObjectId)

        Try
            Dim typeList = New List(Of TypedValue)
            ' DxfCode.Start filters on the entity's DXF type name, so only pipes can enter the
            ' selection set.
            typeList.Add(New TypedValue(DxfCode.Start, RXObject.GetClass(GetType(Pipe)).DxfName))
            Dim typeFilter As New SelectionFilter(typeList.ToArray)

            Dim options As PromptSelectionOptions = New PromptSelectionOptions
            options.MessageForAdding = sPrompt
            options.MessageForRemoval = vbLf & "Not a pipe!"
            ' AllowDuplicates is set, and the returned ids are not de-duplicated here.
            options.AllowDuplicates = True
            Dim result As PromptSelectionResult = ed.GetSelection(options, typeFilter)

            'selection failure
            If result.Status <> PromptStatus.OK Then
                ' Returns the empty list, not Nothing, on cancel or any other non-OK status.
                Return o_Pipes
            End If

            'selection success
            o_Pipes = result.Value.GetObjectIds.ToList

        Catch
            ' Any exception during the prompt also yields an empty list.
            o_Pipes = New List(Of ObjectId)
        End Try

        Return o_Pipes
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function GetStructures(ByVal ed As Editor, ByVal sPrompt As String) As List(Of ObjectId)
        Dim o_Structures As New List(Of ObjectId)

        Try
            Dim typeList = New List(Of TypedValue)
            ' Same selection pattern as GetPipes, filtered on the Structure DXF name.
            typeList.Add(New TypedValue(DxfCode.Start, RXObject.GetClass(GetType([Structure])).DxfName))
            Dim typeFilter As New SelectionFilter(typeList.ToArray)

            Dim options As PromptSelectionOptions = New PromptSelectionOptions
            options.MessageForAdding = sPrompt
            options.MessageForRemoval = vbLf & "Not a structure!"
            options.AllowDuplicates = True
            Dim result As PromptSelectionResult = ed.GetSelection(options, typeFilter)

            'selection failure
            If result.Status <> PromptStatus.OK Then
                Return o_Structures
            End If

            'selection success
            o_Structures = result.Value.GetObjectIds.ToList

        Catch
            o_Structures = New List(Of ObjectId)
        End Try

        Return o_Structures
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function GetProfileViews(ByVal ed As Editor, ByVal sPrompt As String) As List(Of ObjectId)
        Dim o_ProfileViews As New List(Of ObjectId)

        Try
            Dim typeList = New List(Of TypedValue)
            ' Same pattern for profile views.
            typeList.Add(New TypedValue(DxfCode.Start, RXObject.GetClass(GetType(ProfileView)).DxfName))
            Dim typeFilter As New SelectionFilter(typeList.ToArray)

            Dim options As PromptSelectionOptions = New PromptSelectionOptions
            options.MessageForAdding = sPrompt
            options.MessageForRemoval = vbLf & "Not a profile view!"
            options.AllowDuplicates = True
            Dim result As PromptSelectionResult = ed.GetSelection(options, typeFilter)

            'selection failure
            If result.Status <> PromptStatus.OK Then
                Return o_ProfileViews
            End If

            'selection success
            o_ProfileViews = result.Value.GetObjectIds.ToList

        Catch
            o_ProfileViews = New List(Of ObjectId)
        End Try

        Return o_ProfileViews
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function GetAlignLinePolylineOrArc(ByVal ed As Editor, ByVal prompt As String) As ObjectId
        Dim pLineOptions As PromptEntityOptions = New PromptEntityOptions(System.Environment.NewLine & prompt)

        ' The reject message is set before AddAllowedClass, which the AutoCAD API requires; an
        ' exactMatch argument of False also admits subclasses of each listed class.
        pLineOptions.SetRejectMessage(vbLf & "Must be an alignment, polyline, or arc")
        pLineOptions.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.Alignment), False)
        pLineOptions.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.Polyline), False)
        pLineOptions.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.Polyline2d), False)
        pLineOptions.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.Arc), False)
        ' Lines are accepted as well, along with lightweight and 2D polylines.
        pLineOptions.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.Line), False)

        ' Unlike the helpers above, this calls ed.GetEntity directly with the allowed-class
        ' options.
        Dim pLinePntRes As PromptEntityResult = ed.GetEntity(pLineOptions)

        If pLinePntRes.Status = PromptStatus.OK Then
            Dim pLineId As ObjectId = pLinePntRes.ObjectId
            Return pLineId
        End If

        Return ObjectId.Null

    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function GetBlock(ByVal ed As Editor, ByVal prompt As String) As ObjectId
        Dim point As ObjectId
        Try
            Dim typeList As New List(Of TypedValue)
            ' The <or and or> operators group the three DXF names, so COGO points, block
            ' references and AECC_POINT objects all pass the filter.
            typeList.Add(New TypedValue(DxfCode.Operator, "<or"))
            typeList.Add(New TypedValue(DxfCode.Start, "AECC_COGO_POINT"))
            typeList.Add(New TypedValue(DxfCode.Start, "INSERT"))
            typeList.Add(New TypedValue(DxfCode.Start, "AECC_POINT"))
            typeList.Add(New TypedValue(DxfCode.Operator, "or>"))
            Dim typeFilter As New SelectionFilter(typeList.ToArray)

            Dim options As PromptSelectionOptions = New PromptSelectionOptions
            options.MessageForAdding = prompt
            options.MessageForRemoval = vbLf & "Not a point!"
            options.AllowDuplicates = True
            ' SingleOnly ends the selection after one pick, so First below takes that object.
            options.SingleOnly = True
            Dim result As PromptSelectionResult = ed.GetSelection(options, typeFilter)

            'selection failure
            If result.Status <> PromptStatus.OK Then
                Return ObjectId.Null
            End If

            'selection success
            point = result.Value.GetObjectIds.First

            'If an Insert.. check if its a point still
            If point.ObjectClass.DxfName.StartsWith("INSERT") Then
                Dim pointInsert As BlockReference = TryCast(point.GetObject(OpenMode.ForRead), BlockReference)
                ' Under Option Compare Text this matches POINT in any letter case.
                If pointInsert.Name = "POINT" Then
                    'Point still but need to be a block
                    ed.WriteMessage(System.Environment.NewLine & "Block must be a point block." & System.Environment.NewLine)
                    ' A block named POINT triggers a message and a recursive re-prompt, nesting
                    ' one call per rejected pick until another object is chosen or the prompt
                    ' ends.
                    Return ed.GetBlock(prompt)
                Else
                    'block with redefined name
                    Return point
                End If
            End If

            ' COGO points, AECC_POINT objects and blocks with any other name are returned
            ' directly.
            Return point
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return ObjectId.Null
        End Try
    End Function

End Module
