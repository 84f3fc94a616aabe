Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Module EditorExtensions

    Public Function GetPolyline(ed As Editor, prompt As String) As ObjectId

        ' Create the option object
        Dim opt As New PromptEntityOptions(vbNewLine & prompt)
        ' Use our GetEntity function
        Dim entClass As String = RXObject.GetClass(GetType(Polyline)).Name
        ' Only the Polyline class name is passed, so other curve types are not asked for here.
        Dim res As PromptEntityResult = GetEntityHelper.GetEntity(opt, ed, entClass)

        ' If the result is OK, try to get the entity ID

        If res.Status <> PromptStatus.OK Then
            Return ObjectId.Null
        Else
            Return res.ObjectId
        End If

    End Function

    ''' <summary>
    ''' Returns a Civil.Pipe
    ''' </summary>
    ''' <param name="ed"></param>
    ''' <param name="prompt"></param>
    ''' <returns></returns>
    Public Function GetPipe(ed As Editor, prompt As String) As ObjectId

        ' Create the option object
        Dim opt As New PromptEntityOptions(vbNewLine & prompt)
        ' Use our GetEntity function
        Dim entClass As String = RXObject.GetClass(GetType(Pipe)).Name
        Dim res As PromptEntityResult = GetEntityHelper.GetEntity(opt, ed, entClass)

        ' If the result is OK, try to get the entity ID

        If res.Status <> PromptStatus.OK Then
            Return ObjectId.Null
        Else
            Return res.ObjectId
        End If

    End Function
    ''' <summary>
    '''  Returns a Civil.Structure
    ''' </summary>
    ''' <param name="ed"></param>
    ''' <param name="prompt"></param>
    ''' <returns></returns>
    Public Function GetStructure(ed As Editor, prompt As String) As ObjectId

        ' Create the option object
        Dim opt As New PromptEntityOptions(vbNewLine & prompt)
        ' Use our GetEntity function
        Dim entClass As String = RXObject.GetClass(GetType([Structure])).Name
        Dim res As PromptEntityResult = GetEntityHelper.GetEntity(opt, ed, entClass)

        ' If the result is OK, try to get the entity ID

        If res.Status <> PromptStatus.OK Then
            Return ObjectId.Null
        Else
            Return res.ObjectId
        End If
    End Function
    '''<summary>
    ''' Returns a Civil.Pipe or Civil.Structure
    ''' </summary>
    ''' <param name="ed"></param>
    ''' <param name="prompt"></param>
    ''' <returns></returns>
    Public Function GetPipeOrStructure(ed As Editor, prompt As String) As ObjectId

        ' Create an array of RXClass items for structures and pipes
        ' using C3D classes

        Dim entClass As String
        ' The upper bound is 1, so the array holds two entries: structure and pipe.
        Dim allowedClasses(1) As RXClass

        Dim opt As New PromptEntityOptions(vbNewLine & prompt)
        entClass = RXObject.GetClass(GetType([Structure])).Name
        ' TryCast gives Nothing if the class name is not found in the class dictionary.
        allowedClasses(0) = TryCast(SystemObjects.ClassDictionary(entClass), RXClass)
        entClass = RXObject.GetClass(GetType(Pipe)).Name
        allowedClasses(1) = TryCast(SystemObjects.ClassDictionary(entClass), RXClass)

        ' Now use our GetEntity function

        Dim res As PromptEntityResult = GetEntityHelper.GetEntity(opt, ed, allowedClasses)

        ' If the result is OK, try to get the entity ID

        If res.Status <> PromptStatus.OK Then
            Return ObjectId.Null
        Else
            Return res.ObjectId
        End If
    End Function

    ''' <summary>
    ''' Gets Civil.Pipes from the drawing space
    ''' </summary>
    ''' <returns></returns>
    Public Function GetPipes(ed As Editor, sPrompt As String) As List(Of ObjectId)
        'Select Pipes
        Dim plAO As New List(Of ObjectId)
        Try
            Dim selpipeType As New List(Of TypedValue)
            ' Filtering on the DXF start code keeps window and crossing selections limited to
            ' pipes.
            selpipeType.Add(New TypedValue(DxfCode.Start, RXObject.GetClass(GetType(Pipe)).DxfName))
            Dim plselFtr As New SelectionFilter(selpipeType.ToArray)
            Dim plselOptions As New Autodesk.AutoCAD.EditorInput.PromptSelectionOptions()
            plselOptions.MessageForAdding = sPrompt
            plselOptions.MessageForRemoval = vbLf & "Not a pipe!"
            plselOptions.AllowDuplicates = True

            Dim plSelRes As PromptSelectionResult = ed.GetSelection(plselOptions, plselFtr)
            ' Cancel, an empty pick and an exception all return an empty list, so callers cannot
            ' tell them apart.
            If Not plSelRes.Status = PromptStatus.OK Then Return plAO
            Dim plSelSet As SelectionSet = plSelRes.Value
            plAO = plSelSet.GetObjectIds.ToList
        Catch
            plAO = New List(Of ObjectId)
        End Try
        Return plAO
    End Function

    ''' <summary>
    ''' Gets Civil.Structures from the drawing space. 
    ''' Returns an empty list if no structures are selected. 
    ''' </summary>
    ''' <returns></returns>
    Public Function GetStructures(ed As Editor, sPrompt As String) As List(Of ObjectId)
        'Picking Structures
        Dim plStr As New List(Of ObjectId)
        Try
            Dim selpplType As New List(Of TypedValue)
            ' Filtering on the DXF start code limits the selection set to structures.
            selpplType.Add(New TypedValue(DxfCode.Start, RXObject.GetClass(GetType([Structure])).DxfName))
            Dim plselFtr As New SelectionFilter(selpplType.ToArray)
            Dim plselOptions As New Autodesk.AutoCAD.EditorInput.PromptSelectionOptions()
            plselOptions.MessageForAdding = sPrompt
            plselOptions.MessageForRemoval = vbLf & "Not a structure!"
            plselOptions.AllowDuplicates = True

            Dim plSelRes As PromptSelectionResult = ed.GetSelection(plselOptions, plselFtr)
            If Not plSelRes.Status = PromptStatus.OK Then Return plStr
            Dim plSelSet As SelectionSet = plSelRes.Value
            plStr = plSelSet.GetObjectIds.ToList
        Catch
            plStr = New List(Of ObjectId)
        End Try

        Return plStr

    End Function

    ''' <summary>
    ''' Gets Civil.profileviews from the drawing space
    ''' </summary>
    ''' <returns></returns>
    Public Function GetProfileViews(ed As Editor, sPrompt As String) As List(Of ObjectId)
        'Select Profile Views
        Dim plAO As New List(Of ObjectId)
        Try
            Dim selpvsType As New List(Of TypedValue)
            ' Filtering on the DXF start code limits the selection set to profile views.
            selpvsType.Add(New TypedValue(DxfCode.Start, RXObject.GetClass(GetType(ProfileView)).DxfName))
            Dim plselFtr As New SelectionFilter(selpvsType.ToArray)
            Dim plselOptions As New Autodesk.AutoCAD.EditorInput.PromptSelectionOptions()
            plselOptions.MessageForAdding = sPrompt
            plselOptions.MessageForRemoval = vbLf & "Not a profile view!"
            plselOptions.AllowDuplicates = True

            Dim plSelRes As PromptSelectionResult = ed.GetSelection(plselOptions, plselFtr)
            If Not plSelRes.Status = PromptStatus.OK Then Return plAO
            Dim plSelSet As SelectionSet = plSelRes.Value
            plAO = plSelSet.GetObjectIds.ToList
        Catch
            plAO = New List(Of ObjectId)
        End Try
        Return plAO
    End Function

    ''' <summary>
    ''' Gets an Alignment, Polyline (2D or 3D), Arc or LIne. 
    ''' </summary>
    ''' <param name="ed"></param>
    ''' <param name="prompt"></param>
    ''' <returns></returns>
    Public Function GetAlignLinePolylineOrArc(ed As Editor, prompt As String) As ObjectId
        ' Create the option object
        Dim opt As New PromptEntityOptions(vbNewLine & prompt)
        ' AutoCAD requires the reject message to be set before AddAllowedClass is called, so this
        ' line must stay first.
        opt.SetRejectMessage(vbLf & "Must be an alignment, polyline, or arc")
        ' False means subclasses of each type are accepted as well. Polyline3d is not in the list,
        ' so 3D polylines are rejected.
        opt.AddAllowedClass(GetType(Alignment), False)
        opt.AddAllowedClass(GetType(Polyline), False)
        opt.AddAllowedClass(GetType(Polyline2d), False)
        opt.AddAllowedClass(GetType(Arc), False)
        opt.AddAllowedClass(GetType(Line), False)
        ' Ask the user to select an entity
        Dim res As PromptEntityResult = ed.GetEntity(opt)

        ' If the result is OK, try to get the entity ID
        If res.Status <> PromptStatus.OK Then
            Return ObjectId.Null
        Else
            Return res.ObjectId
        End If
    End Function

    ''' <summary>
    ''' Get a Point Block or COGO point
    ''' </summary>
    ''' <param name="ed"></param>
    ''' <param name="prompt"></param>
    ''' <returns></returns>
    Public Function GetBlock(ed As Editor, prompt As String) As ObjectId


        Try
            Dim selTypes As New List(Of TypedValue)
            ' The "<or" and "or>" pair groups the three type codes, so an entity matching any one
            ' of them passes the filter.
            selTypes.Add(New TypedValue(DxfCode.Operator, "<or"))
            selTypes.Add(New TypedValue(DxfCode.Start, "AECC_COGO_POINT"))
            selTypes.Add(New TypedValue(DxfCode.Start, "INSERT"))
            selTypes.Add(New TypedValue(DxfCode.Start, "AECC_POINT"))
            selTypes.Add(New TypedValue(DxfCode.Operator, "or>"))
            Dim flt As New SelectionFilter(selTypes.ToArray)

            Dim opts As New PromptSelectionOptions()
            opts.MessageForAdding = prompt
            opts.MessageForRemoval = vbLf & "Not a point!"
            opts.AllowDuplicates = True
            ' SingleOnly ends the prompt after one pick, so First returns that single entity.
            opts.SingleOnly = True

            Dim rs As PromptSelectionResult = ed.GetSelection(opts, flt)
            If Not rs.Status = PromptStatus.OK Then
                Return ObjectId.Null
            End If
            Dim id As ObjectId = rs.Value.GetObjectIds.First

            ' INSERT is the DXF name of a block reference.
            If id.ObjectClass.DxfName.StartsWith("INSERT") Then
                Dim br As BlockReference = TryCast(id.GetObject(OpenMode.ForRead), BlockReference)
                Dim bname As String = br.Name
                ' A block named POINT prints the message and prompts again. The result of the
                ' repeated call, including Null on cancel, is returned as is.
                If bname = "POINT" Then
                    ed.WriteMessage(vbNewLine & "Block must be a point block." & vbNewLine)
                    Return GetBlock(ed, prompt)
                End If
            End If

            Return id

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return ObjectId.Null
        End Try
    End Function

End Module
