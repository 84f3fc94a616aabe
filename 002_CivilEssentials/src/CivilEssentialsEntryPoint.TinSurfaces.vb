' Connects AutoLISP to .NET code. Each LispFunction reads the values Lisp passed by their fixed
' position in the ResultBuffer. It then either fills a modal form with them or passes them to
' SurfaceFunctions, and packs the outcome into a new ResultBuffer. The dialog wrappers follow a
' strict order: set form properties, call ShowModalDialog (which blocks until the form closes),
' read the properties back, then close the form. The surface wrappers pass names through and
' return either one string wrapped as RTSTR or the ResultBuffer that SurfaceFunctions builds.
' Argument and result positions are the only contract with the Lisp caller, so reordering a line
' here shifts every later value on the Lisp side.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

Partial Public Class CivilEssentialsEntryPoint

    ''' <summary>
    ''' Needs at least 45 values, in this layout: index 0 is the gutter switch; then four five-value
    ''' groups for the left side, outermost first (4 down to 1); then four centerline values, which
    ''' have no BlkAtEnd; then four five-value groups for the right side, innermost first (1 up to
    ''' 4). So 1 + 20 + 4 + 20 = 45, and index 44 is the last one read. A shorter list throws an
    ''' index error before the form is shown.
    ''' </summary>
    <LispFunction("NET_frm3dPline")>
    Public Function NET_frm3dPline(args As ResultBuffer) As ResultBuffer
        Dim frm3dPline As New frm3dPline
        frm3dPline.Text = "Multiple 3D Polyline"
        With frm3dPline
            ' Value is an Object, so the cast to each property's type happens at run time, and a
            ' Lisp value of an unsuitable kind throws at that line.
            .ISGUTTER = args.AsArray()(0).Value
            .LeftUse4 = args.AsArray()(1).Value
            .LeftOffset4 = args.AsArray()(2).Value
            .LeftElev4 = args.AsArray()(3).Value
            .LeftLayer4 = args.AsArray()(4).Value
            .LeftBlkAtEnd4 = args.AsArray()(5).Value
            .LeftUse3 = args.AsArray()(6).Value
            .LeftOffset3 = args.AsArray()(7).Value
            .LeftElev3 = args.AsArray()(8).Value
            .LeftLayer3 = args.AsArray()(9).Value
            .LeftBlkAtEnd3 = args.AsArray()(10).Value
            .LeftUse2 = args.AsArray()(11).Value
            .LeftOffset2 = args.AsArray()(12).Value
            .LeftElev2 = args.AsArray()(13).Value
            .LeftLayer2 = args.AsArray()(14).Value
            .LeftBlkAtEnd2 = args.AsArray()(15).Value
            .LeftUse1 = args.AsArray()(16).Value
            .LeftOffset1 = args.AsArray()(17).Value
            .LeftElev1 = args.AsArray()(18).Value
            .LeftLayer1 = args.AsArray()(19).Value
            .LeftBlkAtEnd1 = args.AsArray()(20).Value
            ' The centerline group has only four values, which is why RightUse1 lands on index 25
            ' and not 26.
            .CLUse = args.AsArray()(21).Value
            .CLOffset = args.AsArray()(22).Value
            .CLElev = args.AsArray()(23).Value
            .CLLayer = args.AsArray()(24).Value
            .RightUse1 = args.AsArray()(25).Value
            .RightOffset1 = args.AsArray()(26).Value
            .RightElev1 = args.AsArray()(27).Value
            .RightLayer1 = args.AsArray()(28).Value
            .RightBlkAtEnd1 = args.AsArray()(29).Value
            .RightUse2 = args.AsArray()(30).Value
            .RightOffset2 = args.AsArray()(31).Value
            .RightElev2 = args.AsArray()(32).Value
            .RightLayer2 = args.AsArray()(33).Value
            .RightBlkAtEnd2 = args.AsArray()(34).Value
            .RightUse3 = args.AsArray()(35).Value
            .RightOffset3 = args.AsArray()(36).Value
            .RightElev3 = args.AsArray()(37).Value
            .RightLayer3 = args.AsArray()(38).Value
            .RightBlkAtEnd3 = args.AsArray()(39).Value
            .RightUse4 = args.AsArray()(40).Value
            .RightOffset4 = args.AsArray()(41).Value
            .RightElev4 = args.AsArray()(42).Value
            .RightLayer4 = args.AsArray()(43).Value
            .RightBlkAtEnd4 = args.AsArray()(44).Value
        End With
        ' The dialog result is not kept. Whatever the form holds when it closes is returned,
        ' whether the user confirmed or cancelled.
        Application.ShowModalDialog(frm3dPline)
        ' Every value goes back as RTSTR, in the same 45-slot order as the input, so the Lisp side
        ' can read results at the same indices it used to send them.
        Dim s_results As New ResultBuffer
        With frm3dPline
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .ISGUTTER))

            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .LeftUse4))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .LeftOffset4))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .LeftElev4))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .LeftLayer4))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .LeftBlkAtEnd4))

            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .LeftUse3))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .LeftOffset3))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .LeftElev3))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .LeftLayer3))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .LeftBlkAtEnd3))

            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .LeftUse2))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .LeftOffset2))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .LeftElev2))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .LeftLayer2))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .LeftBlkAtEnd2))

            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .LeftUse1))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .LeftOffset1))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .LeftElev1))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .LeftLayer1))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .LeftBlkAtEnd1))

            ' As on input, the centerline writes four entries, which keeps the right-side groups
            ' at the same positions as in the argument list.
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .CLUse))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .CLOffset))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .CLElev))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .CLLayer))

            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .RightUse1))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .RightOffset1))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .RightElev1))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .RightLayer1))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .RightBlkAtEnd1))

            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .RightUse2))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .RightOffset2))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .RightElev2))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .RightLayer2))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .RightBlkAtEnd2))

            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .RightUse3))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .RightOffset3))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .RightElev3))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .RightLayer3))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .RightBlkAtEnd3))

            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .RightUse4))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .RightOffset4))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .RightElev4))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .RightLayer4))
            s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .RightBlkAtEnd4))
        End With
        ' Close and the Nothing assignment come only after every property has been copied into
        ' s_results. Reading the form after disposal could not be relied on.
        frm3dPline.Close()
        frm3dPline = Nothing
        Return s_results
    End Function

    ''' <summary>
    ''' Needs 12 values at indices 0 to 11, and an optional point group at index 12. Returns 15
    ''' entries: 14 form values followed by a 1/0 flag for whether the dialog ended with OK.
    ''' </summary>
    <LispFunction("NET_frmSetup")>
    Public Function NET_frmSetup(args As ResultBuffer) As ResultBuffer

        Dim frmSetup As New frmSetup
        Dim FormDialogResults As DialogResult
        With frmSetup
            ' Index 2 (pt_text) and index 6 (File_Switch) are sent back as RTSHORT. Index 3 to
            ' index 5 go back as strings. So the Lisp side should pass them in matching kinds for
            ' the late-bound casts to succeed.
            Dim TYPEDVALUEArgs = args.AsArray()(0)
            .ucs = TYPEDVALUEArgs.Value
            Dim TYPEDVALUEArgs_1 = args.AsArray()(1)
            .ans = TYPEDVALUEArgs_1.Value
            Dim TYPEDVALUEArgs_2 = args.AsArray()(2)
            .pt_text = TYPEDVALUEArgs_2.Value
            Dim TYPEDVALUEArgs_3 = args.AsArray()(3)
            .Filename = TYPEDVALUEArgs_3.Value
            Dim TYPEDVALUEArgs_4 = args.AsArray()(4)
            .ptnumber = TYPEDVALUEArgs_4.Value
            Dim TYPEDVALUEArgs_5 = args.AsArray()(5)
            .txtht = TYPEDVALUEArgs_5.Value
            Dim TYPEDVALUEArgs_6 = args.AsArray()(6)
            .File_Switch = TYPEDVALUEArgs_6.Value
            Dim TYPEDVALUEArgs_7 = args.AsArray()(7)
            .chkz = TYPEDVALUEArgs_7.Value
            Dim TYPEDVALUEArgs_8 = args.AsArray()(8)
            .chkMetric = TYPEDVALUEArgs_8.Value
            Dim TYPEDVALUEArgs_9 = args.AsArray()(9)
            .chkUsFeetProperty = TYPEDVALUEArgs_9.Value
            Dim TYPEDVALUEArgs_10 = args.AsArray()(10)
            .LayoutDefaultFileExt = TYPEDVALUEArgs_10.Value
            Dim TYPEDVALUEArgs_11 = args.AsArray()(11)
            .optlGSIopt = TYPEDVALUEArgs_11.Value
            ' UBound gives the highest index, so this is true only when 13 or more values were
            ' passed. With 12, PointGroup keeps whatever default the form gives it.
            If UBound(args.AsArray()) >= 12 Then
                Dim TYPEDVALUEArgs_12 = args.AsArray()(12)
                .PointGroup = TYPEDVALUEArgs_12.Value
            End If

        End With
        ' The dialog result is saved here and appended as the last entry after the form's values
        ' are collected.
        FormDialogResults = Application.ShowModalDialog(frmSetup)

        Dim LF_Results As New ResultBuffer
        With frmSetup
            ' A true flag goes back as T, and anything else as nil. So on the Lisp side each flag
            ' can be tested directly for truth.
            If .ucs = True Then
                LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTT, .ucs))
            Else
                LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTNIL))
            End If
            If .ans = True Then
                LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTT, .ans))
            Else
                LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTNIL))
            End If
            LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSHORT, .pt_text))
            LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .Filename))
            LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .ptnumber))
            LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .txtht))
            LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSHORT, .File_Switch))
            If .chkz = True Then
                LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTT, .chkz))
            Else
                LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTNIL))
            End If
            If .chkMetric = True Then
                LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTT, .chkMetric))
            Else
                LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTNIL))
            End If
            If .chkUsFeetProperty = True Then
                LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTT, .chkUsFeetProperty))
            Else
                LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTNIL))
            End If
            LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSHORT, .LayoutDefaultFileExt))
            LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSHORT, .optlGSIopt))
            ' PropertycboTxtH is never set from the arguments. Its value comes only from the form,
            ' so it is an output-only slot at position 12.
            LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .PropertycboTxtH))
            ' PointGroup is always written to position 13, even when no 13th argument was given.
            ' This keeps the list length at 15 either way.
            LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .PointGroup))
        End With

        ' Position 14 is 1 only for OK. Cancel or any other close gives 0. The form values before
        ' it are still filled in, so callers should check this flag before using them.
        If FormDialogResults = Windows.Forms.DialogResult.OK Then
            LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSHORT, 1))
        Else
            LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSHORT, 0))
        End If
        frmSetup.Close()
        frmSetup = Nothing
        Return LF_Results
    End Function

    ''' <summary>
    ''' Uses the same 12-value input layout as NET_frmSetup at indices 0 to 11. There is no optional
    ''' point group, and any extra values are ignored. Also returns 15 entries in the same order,
    ''' but two things differ: a false flag comes back as short 0 instead of nil, and the point
    ''' group slot is an empty string.
    ''' </summary>
    <LispFunction("NET_frmSetup_Acad")>
    Public Function NET_frmSetup_Acad(args As ResultBuffer) As ResultBuffer
        Dim frmSetup_ACAD As New frmSetup_ACAD
        Dim FormDialogResults As DialogResult
        With frmSetup_ACAD
            Dim TYPEDVALUEArgs = args.AsArray()(0)
            .ucs = TYPEDVALUEArgs.Value
            Dim TYPEDVALUEArgs_1 = args.AsArray()(1)
            .ans = TYPEDVALUEArgs_1.Value
            Dim TYPEDVALUEArgs_2 = args.AsArray()(2)
            .pt_text = TYPEDVALUEArgs_2.Value
            Dim TYPEDVALUEArgs_3 = args.AsArray()(3)
            .Filename = TYPEDVALUEArgs_3.Value
            Dim TYPEDVALUEArgs_4 = args.AsArray()(4)
            .ptnumber = TYPEDVALUEArgs_4.Value
            Dim TYPEDVALUEArgs_5 = args.AsArray()(5)
            .txtht = TYPEDVALUEArgs_5.Value
            Dim TYPEDVALUEArgs_6 = args.AsArray()(6)
            .File_Switch = TYPEDVALUEArgs_6.Value
            Dim TYPEDVALUEArgs_7 = args.AsArray()(7)
            .chkz = TYPEDVALUEArgs_7.Value
            Dim TYPEDVALUEArgs_8 = args.AsArray()(8)
            .chkMetric = TYPEDVALUEArgs_8.Value
            Dim TYPEDVALUEArgs_9 = args.AsArray()(9)
            .chkUsFeetProperty = TYPEDVALUEArgs_9.Value
            Dim TYPEDVALUEArgs_10 = args.AsArray()(10)
            .LayoutDefaultFileExt = TYPEDVALUEArgs_10.Value
            Dim TYPEDVALUEArgs_11 = args.AsArray()(11)
            .optlGSIopt = TYPEDVALUEArgs_11.Value
        End With
        FormDialogResults = Application.ShowModalDialog(frmSetup_ACAD)

        Dim LF_Results As New ResultBuffer
        With frmSetup_ACAD
            If .ucs = True Then
                LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTT, .ucs))
            Else
                ' In AutoLISP, 0 is not nil. So the Lisp caller must compare these flag slots
                ' against 0, not test them for truth as it can with NET_frmSetup's results.
                LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSHORT, 0))
            End If
            If .ans = True Then
                LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTT, .ans))
            Else
                LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSHORT, 0))
            End If
            LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSHORT, .pt_text))
            LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .Filename))
            LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .ptnumber))
            LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .txtht))
            LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSHORT, .File_Switch))
            If .chkz = True Then
                LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTT, .chkz))
            Else
                LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSHORT, 0))
            End If
            If .chkMetric = True Then
                LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTT, .chkMetric))
            Else
                LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSHORT, 0))
            End If
            If .chkUsFeetProperty = True Then
                LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTT, .chkUsFeetProperty))
            Else
                LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSHORT, 0))
            End If
            LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSHORT, .LayoutDefaultFileExt))
            LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSHORT, .optlGSIopt))
            LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, .PropertycboTxtH))
            ' The empty string fills the point group position, so the OK flag stays at position 14
            ' as in NET_frmSetup. This lets the same Lisp code read both lists by index.
            LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, ""))
        End With
        If FormDialogResults = Windows.Forms.DialogResult.OK Then
            LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSHORT, 1))
        Else
            LF_Results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSHORT, 0))
        End If
        frmSetup_ACAD.Close()
        frmSetup_ACAD = Nothing
        Return LF_Results
    End Function

    ''' <summary>
    ''' The Lisp name comes from the attribute, so Lisp calls this NET_frmLPick_OLD, even though the
    ''' method is NET_frmLPick. Arguments and the dialog result are ignored, and the returned
    ''' ResultBuffer has no entries.
    ''' </summary>
    <LispFunction("NET_frmLPick_OLD")>
    Public Function NET_frmLPick(args As ResultBuffer) As ResultBuffer
        Dim dialogResults As DialogResult
        Dim frm As New frmLPick
        dialogResults = Application.ShowModalDialog(frm)

        Dim s_results = New ResultBuffer
        frm.Close()
        frm = Nothing
        Return s_results
    End Function

    ''' <summary>
    ''' Expects six values: five strings (surface name, base name, block name, minimum vertex value,
    ''' and a second block name) and, at index 5, the boundary entity.
    ''' </summary>
    <LispFunction("NET_AddTinSurface")>
    Public Function NET_AddTinSurface(args As ResultBuffer) As ResultBuffer
        Dim strSurfaceName, strBaseName, strBlockName, strMinSrfcVertex, strBlockName_s As String
        Dim selobj As Autodesk.AutoCAD.Interop.Common.AcadEntity
        Dim frmSetupForm As New frmSetup
        Dim TYPEDVALUEArgs = args.AsArray()(0)
        strSurfaceName = TYPEDVALUEArgs.Value
        Dim TYPEDVALUEArgs_1 = args.AsArray()(1)
        strBaseName = TYPEDVALUEArgs_1.Value
        Dim TYPEDVALUEArgs_2 = args.AsArray()(2)
        strBlockName = TYPEDVALUEArgs_2.Value
        Dim TYPEDVALUEArgs_3 = args.AsArray()(3)
        strMinSrfcVertex = TYPEDVALUEArgs_3.Value
        Dim TYPEDVALUEArgs_4 = args.AsArray()(4)
        strBlockName_s = TYPEDVALUEArgs_4.Value
        ' CType to ObjectId succeeds only if index 5 holds an entity name. Any other kind of value
        ' throws InvalidCastException before the COM lookup runs.
        Dim TYPEDVALUEArgs_5 = args.AsArray()(5)
        ' the boundary comes as an entity name; the COM side takes its old-style id, as the breakline function does
        selobj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(CType(TYPEDVALUEArgs_5.Value, ObjectId).OldIdPtr.ToInt64)
        ' Lisp gets an empty ResultBuffer back no matter what AddTinSurface did. Any outcome must
        ' be observed in the drawing, not through this return value.
        Call SurfaceFunctions.AddTinSurface(strSurfaceName, strBaseName, strBlockName, strMinSrfcVertex, strBlockName_s, selobj)
        Return New ResultBuffer
    End Function

    ''' <summary>
    ''' Takes the base surface name and the comparison surface name, in that order. The string from
    ''' Create3dVolumeSurface is returned to Lisp as a single RTSTR entry.
    ''' </summary>
    <LispFunction("NET_Create3dVolumeSurface")>
    Public Function NET_Create3dVolumeSurface(args As ResultBuffer) As ResultBuffer

        Dim BaseSurface_Name As String
        Dim CompSurface_name As String
        Dim resbuff As String
        Dim TYPEDVALUEArgs = args.AsArray()(0)
        BaseSurface_Name = TYPEDVALUEArgs.Value
        Dim TYPEDVALUEArgs_1 = args.AsArray()(1)
        CompSurface_name = TYPEDVALUEArgs_1.Value
        resbuff = SurfaceFunctions.Create3dVolumeSurface(BaseSurface_Name, CompSurface_name)
        Dim s_results = New ResultBuffer
        s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, resbuff))

        Return s_results
    End Function

    ''' <summary>
    ''' Index 0 names the surface to copy and index 1 the new surface. PasteSurface's string result
    ''' comes back as a one-entry list.
    ''' </summary>
    <LispFunction("NET_PasteSurface")>
    Public Function NET_PasteSurface(args As ResultBuffer) As ResultBuffer
        Dim copysurface_name, newsurface_name, paste_result As String

        Dim TYPEDVALUEArgs = args.AsArray()(0)
        copysurface_name = TYPEDVALUEArgs.Value
        Dim TYPEDVALUEArgs_1 = args.AsArray()(1)
        newsurface_name = TYPEDVALUEArgs_1.Value
        paste_result = SurfaceFunctions.PasteSurface(copysurface_name, newsurface_name)
        Dim s_results = New ResultBuffer
        s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, paste_result))

        Return s_results
    End Function

    ''' <summary>
    ''' The buffer from GetTriangles is returned unchanged. Its layout is set entirely by
    ''' SurfaceFunctions, and this wrapper adds nothing to it.
    ''' </summary>
    <LispFunction("NET_GetSurfaceTriangles")>
    Public Function NET_GetSurfaceTriangles(args As ResultBuffer) As ResultBuffer
        Dim surfacename As String
        Dim resultBuff As ResultBuffer
        Dim TYPEDVALUEArgs = args.AsArray()(0)
        surfacename = TYPEDVALUEArgs.Value
        resultBuff = SurfaceFunctions.GetTriangles(surfacename)
        Return resultBuff
    End Function

    ''' <summary>
    ''' Lisp passes the two source surfaces first and the result surface name third. The call below
    ''' reorders them, because SurfaceDifference takes the result name as its first parameter.
    ''' </summary>
    <LispFunction("NET_SurfaceDifference")>
    Public Function NET_SurfaceDifference(args As ResultBuffer) As ResultBuffer
        Dim surfacename, surface1, surface2 As String

        Dim resultBuff As ResultBuffer
        Dim TYPEDVALUEArgs = args.AsArray()(0)
        surface1 = TYPEDVALUEArgs.Value
        Dim TYPEDVALUEArgs_1 = args.AsArray()(1)
        surface2 = TYPEDVALUEArgs_1.Value
        Dim TYPEDVALUEArgs_2 = args.AsArray()(2)
        surfacename = TYPEDVALUEArgs_2.Value
        ' As with the triangle query, the buffer from SurfaceDifference goes back to Lisp as is.
        resultBuff = SurfaceFunctions.SurfaceDifference(surfacename, surface1, surface2)
        Return resultBuff
    End Function

    ''' <summary>
    ''' Index 0 names the source surface and index 1 the target surface. The result string from
    ''' CopyPointsSurfaceToSurface is returned as one RTSTR entry.
    ''' </summary>
    <LispFunction("NET_CopyPointsSurfaceToSurface")>
    Public Function NET_CopyPointsSurfaceToSurface(args As ResultBuffer) As ResultBuffer
        Dim strSurface, strNewSurface, strResult As String

        Dim TYPEDVALUEArgs = args.AsArray()(0)
        strSurface = TYPEDVALUEArgs.Value
        Dim TYPEDVALUEArgs_1 = args.AsArray()(1)
        strNewSurface = TYPEDVALUEArgs_1.Value
        strResult = SurfaceFunctions.CopyPointsSurfaceToSurface(strSurface, strNewSurface)

        Dim s_results = New ResultBuffer
        s_results.Add(New TypedValue(CivilEssentialsEntryPoint.RTSTR, strResult))

        Return s_results
    End Function

End Class
