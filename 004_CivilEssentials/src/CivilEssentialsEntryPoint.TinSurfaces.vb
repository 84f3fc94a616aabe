' Bridges AutoLISP and .NET. Each LispFunction here unpacks a positional ResultBuffer from a LISP
' call. It then either loads the values into a WinForms dialog and shows it modally, or passes
' them on to SurfaceFunctions. Finally it packs the outcome into a new ResultBuffer that LISP
' reads back by position. The dialog functions copy every argument onto dialog properties before
' showing the dialog and read those properties back after it returns, so argument order and result
' order are the whole contract with the LISP side. The surface functions keep no state and return
' whatever name or buffer SurfaceFunctions produces.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.Civil
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Customization
Imports CivilEssentials.Dynamo.Graph.NodeModels
Imports CivilEssentials.Dynamo.ProtoCore.AST.AssociativeAST
Imports Autodesk.Civil.Land
Imports System.Net.NetworkInformation


Imports AutoCADPublish = Autodesk.AutoCAD.PlottingServices.Publisher
Imports Acad = Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.Interop
Imports System.Drawing.Printing

Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports BUtils

Partial Public Class CivilEssentialsEntryPoint
    ''' <summary>
    ''' LISP result-type code for a 16-bit integer; elements tagged with it reach LISP as integers.
    ''' </summary>
    Public Const RTSHORT As Integer = 5003
    ''' <summary>
    ''' Result code that makes the element read as nil in LISP; it carries no value, so its
    ''' TypedValue is built from the code alone.
    ''' </summary>
    Public Const RTNIL As Integer = 5019
    ''' <summary>
    ''' Result code for the LISP symbol T, used below as the true side of each checkbox flag.
    ''' </summary>
    Public Const RTT As Integer = 5021

#Region "form3dPolyline"
    <LispFunction("NET_frm3dPline")>
    Public Function NET_frm3dPline(args As ResultBuffer) As ResultBuffer
        Dim typedValue As TypedValue

        ' Properties are assigned before ShowModalDialog so the dialog holds the caller's values
        ' when it opens; the same properties are read back once it returns.
        Dim dlg As New frm3dPline()
        dlg.Text = "Multiple 3D Polyline"

        typedValue = args.AsArray()(0)
        ' CInt converts the incoming LISP integer element to Integer; the flag elements below go
        ' through CBool and the text elements through CStr.
        dlg.ISGUTTER = CInt(typedValue.Value)

        typedValue = args.AsArray()(1)
        dlg.LeftUse4 = CBool(typedValue.Value)

        typedValue = args.AsArray()(2)
        dlg.LeftOffset4 = CStr(typedValue.Value)

        typedValue = args.AsArray()(3)
        dlg.LeftElev4 = CStr(typedValue.Value)

        typedValue = args.AsArray()(4)
        dlg.LeftLayer4 = CStr(typedValue.Value)

        typedValue = args.AsArray()(5)
        dlg.LeftBlkAtEnd4 = CBool(typedValue.Value)


        ' Each left group takes five consecutive indices, so left group n starts at 1 + 5 * (4 -
        ' n): group 4 at 1, group 3 at 6, group 2 at 11, group 1 at 16.
        typedValue = args.AsArray()(6)
        dlg.LeftUse3 = CBool(typedValue.Value)

        typedValue = args.AsArray()(7)
        dlg.LeftOffset3 = CStr(typedValue.Value)

        typedValue = args.AsArray()(8)
        dlg.LeftElev3 = CStr(typedValue.Value)

        typedValue = args.AsArray()(9)
        dlg.LeftLayer3 = CStr(typedValue.Value)

        typedValue = args.AsArray()(10)
        dlg.LeftBlkAtEnd3 = CBool(typedValue.Value)

        typedValue = args.AsArray()(11)
        dlg.LeftUse2 = CBool(typedValue.Value)

        typedValue = args.AsArray()(12)
        dlg.LeftOffset2 = CStr(typedValue.Value)

        typedValue = args.AsArray()(13)
        dlg.LeftElev2 = CStr(typedValue.Value)

        typedValue = args.AsArray()(14)
        dlg.LeftLayer2 = CStr(typedValue.Value)

        typedValue = args.AsArray()(15)
        dlg.LeftBlkAtEnd2 = CBool(typedValue.Value)

        typedValue = args.AsArray()(16)
        dlg.LeftUse1 = CBool(typedValue.Value)

        typedValue = args.AsArray()(17)
        dlg.LeftOffset1 = CStr(typedValue.Value)

        typedValue = args.AsArray()(18)
        dlg.LeftElev1 = CStr(typedValue.Value)

        typedValue = args.AsArray()(19)
        dlg.LeftLayer1 = CStr(typedValue.Value)

        typedValue = args.AsArray()(20)
        dlg.LeftBlkAtEnd1 = CBool(typedValue.Value)

        typedValue = args.AsArray()(21)
        ' The centerline group has no block-at-end flag, so it takes only indices 21 to 24 and the
        ' right side begins at 25.
        dlg.CLUse = CBool(typedValue.Value)

        typedValue = args.AsArray()(22)
        dlg.CLOffset = CStr(typedValue.Value)

        typedValue = args.AsArray()(23)
        dlg.CLElev = CStr(typedValue.Value)

        typedValue = args.AsArray()(24)
        dlg.CLLayer = CStr(typedValue.Value)

        typedValue = args.AsArray()(25)
        ' Right group n starts at 25 + 5 * (n - 1): group 1 at 25, group 2 at 30, group 3 at 35,
        ' group 4 at 40, ending at index 44.
        dlg.RightUse1 = CBool(typedValue.Value)

        typedValue = args.AsArray()(26)
        dlg.RightOffset1 = CStr(typedValue.Value)

        typedValue = args.AsArray()(27)
        dlg.RightElev1 = CStr(typedValue.Value)

        typedValue = args.AsArray()(28)
        dlg.RightLayer1 = CStr(typedValue.Value)

        typedValue = args.AsArray()(29)
        dlg.RightBlkAtEnd1 = CBool(typedValue.Value)

        typedValue = args.AsArray()(30)
        dlg.RightUse2 = CBool(typedValue.Value)

        typedValue = args.AsArray()(31)
        dlg.RightOffset2 = CStr(typedValue.Value)

        typedValue = args.AsArray()(32)
        dlg.RightElev2 = CStr(typedValue.Value)

        typedValue = args.AsArray()(33)
        dlg.RightLayer2 = CStr(typedValue.Value)

        typedValue = args.AsArray()(34)
        dlg.RightBlkAtEnd2 = CBool(typedValue.Value)

        typedValue = args.AsArray()(35)
        dlg.RightUse3 = CBool(typedValue.Value)

        typedValue = args.AsArray()(36)
        dlg.RightOffset3 = CStr(typedValue.Value)

        typedValue = args.AsArray()(37)
        dlg.RightElev3 = CStr(typedValue.Value)

        typedValue = args.AsArray()(38)
        dlg.RightLayer3 = CStr(typedValue.Value)

        typedValue = args.AsArray()(39)
        dlg.RightBlkAtEnd3 = CBool(typedValue.Value)

        typedValue = args.AsArray()(40)
        dlg.RightUse4 = CBool(typedValue.Value)

        typedValue = args.AsArray()(41)
        dlg.RightOffset4 = CStr(typedValue.Value)

        typedValue = args.AsArray()(42)
        dlg.RightElev4 = CStr(typedValue.Value)

        typedValue = args.AsArray()(43)
        dlg.RightLayer4 = CStr(typedValue.Value)

        typedValue = args.AsArray()(44)
        dlg.RightBlkAtEnd4 = CBool(typedValue.Value)

        ' The DialogResult is not kept, so the properties are returned the same way however the
        ' dialog was closed.
        Application.ShowModalDialog(dlg)

        ' The result mirrors the input order element for element, 45 entries, each tagged RTSTR,
        ' so the LISP side reads every value back at the position it was sent from.
        Dim result As New ResultBuffer()
        With dlg
            result.Add(New TypedValue(RTSTR, .ISGUTTER))
            result.Add(New TypedValue(RTSTR, .LeftUse4))
            result.Add(New TypedValue(RTSTR, .LeftOffset4))
            result.Add(New TypedValue(RTSTR, .LeftElev4))
            result.Add(New TypedValue(RTSTR, .LeftLayer4))
            result.Add(New TypedValue(RTSTR, .LeftBlkAtEnd4))

            result.Add(New TypedValue(RTSTR, .LeftUse3))
            result.Add(New TypedValue(RTSTR, .LeftOffset3))
            result.Add(New TypedValue(RTSTR, .LeftElev3))
            result.Add(New TypedValue(RTSTR, .LeftLayer3))
            result.Add(New TypedValue(RTSTR, .LeftBlkAtEnd3))

            result.Add(New TypedValue(RTSTR, .LeftUse2))
            result.Add(New TypedValue(RTSTR, .LeftOffset2))
            result.Add(New TypedValue(RTSTR, .LeftElev2))
            result.Add(New TypedValue(RTSTR, .LeftLayer2))
            result.Add(New TypedValue(RTSTR, .LeftBlkAtEnd2))

            result.Add(New TypedValue(RTSTR, .LeftUse1))
            result.Add(New TypedValue(RTSTR, .LeftOffset1))
            result.Add(New TypedValue(RTSTR, .LeftElev1))
            result.Add(New TypedValue(RTSTR, .LeftLayer1))
            result.Add(New TypedValue(RTSTR, .LeftBlkAtEnd1))

            result.Add(New TypedValue(RTSTR, .CLUse))
            result.Add(New TypedValue(RTSTR, .CLOffset))
            result.Add(New TypedValue(RTSTR, .CLElev))
            result.Add(New TypedValue(RTSTR, .CLLayer))

            result.Add(New TypedValue(RTSTR, .RightUse1))
            result.Add(New TypedValue(RTSTR, .RightOffset1))
            result.Add(New TypedValue(RTSTR, .RightElev1))
            result.Add(New TypedValue(RTSTR, .RightLayer1))
            result.Add(New TypedValue(RTSTR, .RightBlkAtEnd1))

            result.Add(New TypedValue(RTSTR, .RightUse2))
            result.Add(New TypedValue(RTSTR, .RightOffset2))
            result.Add(New TypedValue(RTSTR, .RightElev2))
            result.Add(New TypedValue(RTSTR, .RightLayer2))
            result.Add(New TypedValue(RTSTR, .RightBlkAtEnd2))

            result.Add(New TypedValue(RTSTR, .RightUse3))
            result.Add(New TypedValue(RTSTR, .RightOffset3))
            result.Add(New TypedValue(RTSTR, .RightElev3))
            result.Add(New TypedValue(RTSTR, .RightLayer3))
            result.Add(New TypedValue(RTSTR, .RightBlkAtEnd3))

            result.Add(New TypedValue(RTSTR, .RightUse4))
            result.Add(New TypedValue(RTSTR, .RightOffset4))
            result.Add(New TypedValue(RTSTR, .RightElev4))
            result.Add(New TypedValue(RTSTR, .RightLayer4))
            result.Add(New TypedValue(RTSTR, .RightBlkAtEnd4))

        End With
        ' Close runs only after every property has been copied into the result buffer.
        dlg.Close()
        dlg = Nothing

        Return result
    End Function
#End Region

#Region "Setup Dialog"
    ''' <summary>
    ''' Exposed to LISP as NET_frmSetup. It needs at least 12 arguments (indices 0 to 11), and a
    ''' 13th, the point group, is optional.
    ''' </summary>
    <LispFunction("NET_frmSetup")>
    Public Function NET_frmSetup(args As ResultBuffer) As ResultBuffer

        Dim dlg As New frmSetup()

        Dim typedValue As TypedValue
        typedValue = args.AsArray()(0)
        dlg.ucs = CBool(typedValue.Value)

        typedValue = args.AsArray()(1)
        dlg.ans = CBool(typedValue.Value)

        typedValue = args.AsArray()(2)
        dlg.pt_text = CInt(typedValue.Value)

        typedValue = args.AsArray()(3)
        dlg.Filename = CStr(typedValue.Value)

        typedValue = args.AsArray()(4)
        dlg.ptnumber = CStr(typedValue.Value)

        typedValue = args.AsArray()(5)
        dlg.txtht = CStr(typedValue.Value)

        typedValue = args.AsArray()(6)
        dlg.File_Switch = CBool(typedValue.Value)

        typedValue = args.AsArray()(7)
        dlg.chkz = CBool(typedValue.Value)

        typedValue = args.AsArray()(8)
        dlg.chkMetric = CBool(typedValue.Value)

        typedValue = args.AsArray()(9)
        dlg.chkUsFeetProperty = CBool(typedValue.Value)

        typedValue = args.AsArray()(10)
        dlg.LayoutDefaultFileExt = CInt(typedValue.Value)

        typedValue = args.AsArray()(11)
        dlg.optlGSIopt = CInt(typedValue.Value)

        ' UBound gives the highest index, so this holds only when 13 or more elements were passed.
        ' With exactly 12, PointGroup keeps whatever value the dialog itself holds, and that value
        ' is still returned below.
        If UBound(args.AsArray) >= 12 Then
            typedValue = args.AsArray()(12)
            dlg.PointGroup = CStr(typedValue.Value)
        End If

        ' Unlike the 3D polyline bridge, this one keeps the DialogResult and reports it as the
        ' last result element.
        Dim user As DialogResult = Application.ShowModalDialog(dlg)
        Dim result As New ResultBuffer()
        ' Checkbox flags go back as T or nil, so LISP can test them directly with if or cond.
        If dlg.ucs = True Then
            result.Add(New TypedValue(RTT, CBool(dlg.ucs)))
        Else
            result.Add(New TypedValue(RTNIL))
        End If
        If dlg.ans = True Then
            result.Add(New TypedValue(RTT, CBool(dlg.ans)))
        Else
            result.Add(New TypedValue(RTNIL))
        End If

        ' The returned layout is 15 elements: ucs, ans, pt_text, Filename, ptnumber, txtht,
        ' File_Switch, chkz, chkMetric, chkUsFeetProperty, LayoutDefaultFileExt, optlGSIopt,
        ' PropertycboTxtH, PointGroup and the OK flag.
        result.Add(New TypedValue(RTSHORT, CInt(dlg.pt_text)))
        result.Add(New TypedValue(RTSTR, CStr(dlg.Filename)))
        result.Add(New TypedValue(RTSTR, CStr(dlg.ptnumber)))
        result.Add(New TypedValue(RTSTR, CStr(dlg.txtht)))
        result.Add(New TypedValue(RTSHORT, dlg.File_Switch))
        If dlg.chkz = True Then
            result.Add(New TypedValue(RTT, CBool(dlg.chkz)))
        Else
            result.Add(New TypedValue(RTNIL))
        End If
        If dlg.chkMetric = True Then
            result.Add(New TypedValue(RTT, CBool(dlg.chkMetric)))
        Else
            result.Add(New TypedValue(RTNIL))
        End If
        If dlg.chkUsFeetProperty = True Then
            result.Add(New TypedValue(RTT, CBool(dlg.chkUsFeetProperty)))
        Else
            result.Add(New TypedValue(RTNIL))
        End If

        result.Add(New TypedValue(RTSHORT, CInt(dlg.LayoutDefaultFileExt)))
        result.Add(New TypedValue(RTSHORT, CInt(dlg.optlGSIopt)))
        ' PropertycboTxtH is not among the inputs; it is only read from the dialog after it
        ' returns.
        result.Add(New TypedValue(RTSTR, CStr(dlg.PropertycboTxtH)))
        result.Add(New TypedValue(RTSTR, CStr(dlg.PointGroup)))
        ' The final element is 1 when the user pressed OK and 0 otherwise. For example, editing
        ' Filename and then cancelling still returns the edited Filename in slot 4 but ends with
        ' 0, so this flag is what separates a confirmed edit from a cancelled one.
        If user = DialogResult.OK Then
            result.Add(New TypedValue(RTSHORT, 1))
        Else
            result.Add(New TypedValue(RTSHORT, 0))
        End If
        dlg.Close()
        dlg = Nothing

        Return result
    End Function

    ''' <summary>
    ''' Exposed to LISP as NET_frmSetup_Acad. It reads the same first 12 arguments as NET_frmSetup,
    ''' takes no point group, and drives frmSetup_ACAD instead.
    ''' </summary>
    <LispFunction("NET_frmSetup_Acad")>
    Public Function NET_frmSetup_Acad(args As ResultBuffer) As ResultBuffer

        Dim dlg As New frmSetup_ACAD()

        Dim typedValue As TypedValue
        typedValue = args.AsArray()(0)
        dlg.ucs = CBool(typedValue.Value)

        typedValue = args.AsArray()(1)
        dlg.ans = CBool(typedValue.Value)

        typedValue = args.AsArray()(2)
        dlg.pt_text = CInt(typedValue.Value)

        typedValue = args.AsArray()(3)
        dlg.Filename = CStr(typedValue.Value)

        typedValue = args.AsArray()(4)
        dlg.ptnumber = CStr(typedValue.Value)

        typedValue = args.AsArray()(5)
        dlg.txtht = CStr(typedValue.Value)

        typedValue = args.AsArray()(6)
        dlg.File_Switch = CBool(typedValue.Value)

        typedValue = args.AsArray()(7)
        dlg.chkz = CBool(typedValue.Value)

        typedValue = args.AsArray()(8)
        dlg.chkMetric = CBool(typedValue.Value)

        typedValue = args.AsArray()(9)
        dlg.chkUsFeetProperty = CBool(typedValue.Value)

        typedValue = args.AsArray()(10)
        dlg.LayoutDefaultFileExt = CInt(typedValue.Value)

        typedValue = args.AsArray()(11)
        dlg.optlGSIopt = CInt(typedValue.Value)

        Dim user As DialogResult = Application.ShowModalDialog(dlg)
        Dim result As New ResultBuffer()

        ' Here a false flag is returned as the integer 0 rather than nil. In LISP, 0 is non-nil,
        ' so on this path the flags are told apart by value, not by a truth test.
        If dlg.ucs = True Then
            result.Add(New TypedValue(RTT, CBool(dlg.ucs)))
        Else
            result.Add(New TypedValue(RTSHORT, 0))
        End If

        If dlg.ans = True Then
            result.Add(New TypedValue(RTT, CBool(dlg.ans)))
        Else
            result.Add(New TypedValue(RTSHORT, 0))
        End If

        result.Add(New TypedValue(RTSHORT, CInt(dlg.pt_text)))
        result.Add(New TypedValue(RTSTR, CStr(dlg.Filename)))
        result.Add(New TypedValue(RTSTR, CStr(dlg.ptnumber)))
        result.Add(New TypedValue(RTSTR, CStr(dlg.txtht)))
        result.Add(New TypedValue(RTSHORT, dlg.File_Switch))
        If dlg.chkz = True Then
            result.Add(New TypedValue(RTT, CBool(dlg.chkz)))
        Else
            result.Add(New TypedValue(RTSHORT, 0))
        End If

        If dlg.chkMetric = True Then
            result.Add(New TypedValue(RTT, CBool(dlg.chkMetric)))
        Else
            result.Add(New TypedValue(RTSHORT, 0))
        End If
        If dlg.chkUsFeetProperty = True Then
            result.Add(New TypedValue(RTT, CBool(dlg.chkUsFeetProperty)))
        Else
            result.Add(New TypedValue(RTSHORT, 0))
        End If

        result.Add(New TypedValue(RTSHORT, CInt(dlg.LayoutDefaultFileExt)))
        result.Add(New TypedValue(RTSHORT, CInt(dlg.optlGSIopt)))
        result.Add(New TypedValue(RTSTR, CStr(dlg.PropertycboTxtH)))
        ' An empty string fills the point-group slot, so the buffer keeps the same 15-element
        ' layout as NET_frmSetup and the OK flag stays last.
        result.Add(New TypedValue(RTSTR, ""))
        If user = DialogResult.OK Then
            result.Add(New TypedValue(RTSHORT, 1))
        Else
            result.Add(New TypedValue(RTSHORT, 0))
        End If

        dlg.Close()
        dlg = Nothing

        Return result
    End Function
#End Region

    ''' <summary>
    ''' Registered under the LISP name NET_frmLPick_OLD, which differs from the method name. It
    ''' ignores its arguments, shows frmLPick modally and returns an empty buffer, so nothing set in
    ''' the dialog reaches the caller through this function.
    ''' </summary>
    <LispFunction("NET_frmLPick_OLD")>
    Public Function NET_frmLPick(args As ResultBuffer) As ResultBuffer
        Dim dlg As New frmLPick()
        Application.ShowModalDialog(dlg)
        Dim result As New ResultBuffer()
        dlg.Close()
        Return result
    End Function
#Region "SURFACE TOOLS"
    ''' <summary>
    ''' Reads six arguments: five strings (name, description, elevation label, multiply factor,
    ''' point object) and an AcadEntity at index 5. All six go to SurfaceFunctions.AddTinSurface,
    ''' and no values are added to the returned buffer.
    ''' </summary>
    <LispFunction("NET_AddTinSurface")>
    Public Function NET_AddTinSurface(args As ResultBuffer) As ResultBuffer
        Dim dlg As New frmSetup()
        Dim typedValue As TypedValue
        typedValue = args.AsArray()(0)
        Dim name As String = CStr(typedValue.Value)

        typedValue = args.AsArray()(1)
        Dim description As String = CStr(typedValue.Value)

        typedValue = args.AsArray()(2)
        Dim ElevationLabel As String = CStr(typedValue.Value)

        typedValue = args.AsArray()(3)
        Dim MultiplyFactor As String = CStr(typedValue.Value)

        typedValue = args.AsArray()(4)
        Dim PointObject As String = CStr(typedValue.Value)

        typedValue = args.AsArray()(5)
        ' CType throws InvalidCastException when the sixth element holds a value that is not an
        ' AcadEntity.
        Dim DTMSurface As AcadEntity = CType(typedValue.Value, AcadEntity)

        SurfaceFunctions.AddTinSurface(name, description, ElevationLabel, MultiplyFactor, PointObject, DTMSurface)

        Dim result As New ResultBuffer()
        Return result
    End Function
    ''' <summary>
    ''' Takes a corridor name and a name list passed as one string, and returns as a single string
    ''' element the surface name that SurfaceFunctions.Create3dVolumeSurface reports.
    ''' </summary>
    <LispFunction("NET_Create3dVolumeSurface")>
    Public Function NET_Create3dVolumeSurface(args As ResultBuffer) As ResultBuffer
        Dim namelist As String
        Dim typedValue As TypedValue

        typedValue = args.AsArray()(0)
        Dim corridorName As String = CStr(typedValue.Value)


        typedValue = args.AsArray()(1)
        namelist = CStr(typedValue.Value)
        Dim surfacename As String = SurfaceFunctions.Create3dVolumeSurface(corridorName, namelist)
        Dim result As New ResultBuffer()
        result.Add(New TypedValue(RTSTR, surfacename))

        Return result
    End Function
    ''' <summary>
    ''' Same shape as the volume-surface bridge: a target surface name and a name-list string go in,
    ''' one string element comes out.
    ''' </summary>
    <LispFunction("NET_PasteSurface")>
    Public Function NET_PasteSurface(args As ResultBuffer) As ResultBuffer
        Dim namelist As String
        Dim typedValue As TypedValue

        typedValue = args.AsArray()(0)
        Dim targetDtmName As String = CStr(typedValue.Value)


        typedValue = args.AsArray()(1)
        namelist = CStr(typedValue.Value)
        Dim surfacename As String = SurfaceFunctions.PasteSurface(targetDtmName, namelist)
        Dim result As New ResultBuffer()
        result.Add(New TypedValue(RTSTR, surfacename))

        Return result
    End Function
    ''' <summary>
    ''' Returns the buffer built by SurfaceFunctions.GetTriangles unchanged, so its element layout
    ''' is whatever that method produces.
    ''' </summary>
    <LispFunction("NET_GetSurfaceTriangles")>
    Public Function NET_GetSurfaceTriangles(args As ResultBuffer) As ResultBuffer
        Dim typedValue As TypedValue
        typedValue = args.AsArray()(0)
        Dim TargetTin As String = CStr(typedValue.Value)
        Return SurfaceFunctions.GetTriangles(TargetTin)
    End Function
    ''' <summary>
    ''' The argument order differs from the call order: LISP passes (compare, target, third), but
    ''' SurfaceFunctions.SurfaceDifference receives the third argument first. For example,
    ''' (NET_SurfaceDifference "A" "B" "C") calls SurfaceDifference("C", "A", "B").
    ''' </summary>
    <LispFunction("NET_SurfaceDifference")>
    Public Function NET_SurfaceDifference(args As ResultBuffer) As ResultBuffer
        Dim typedValue As TypedValue
        typedValue = args.AsArray()(0)
        Dim SurfaceToCompare As String = CStr(typedValue.Value)
        typedValue = args.AsArray()(1)
        Dim TargetTin As String = CStr(typedValue.Value)
        typedValue = args.AsArray()(2)
        Return SurfaceFunctions.SurfaceDifference(CStr(typedValue.Value), SurfaceToCompare, TargetTin)
    End Function
    ''' <summary>
    ''' Passes the first argument as the source surface and the second as the destination, and
    ''' returns the name that SurfaceFunctions.CopyPointsSurfaceToSurface reports as one string
    ''' element.
    ''' </summary>
    <LispFunction("NET_CopyPointsSurfaceToSurface")>
    Public Function NET_CopyPointsSurfaceToSurface(args As ResultBuffer) As ResultBuffer
        Dim typedValue As TypedValue
        Dim CopyFromPointsSurface As String
        Dim PasteInSurface As String
        typedValue = args.AsArray()(0)
        CopyFromPointsSurface = CStr(typedValue.Value)
        typedValue = args.AsArray()(1)
        PasteInSurface = CStr(typedValue.Value)
        Dim surfacename As String = SurfaceFunctions.CopyPointsSurfaceToSurface(CopyFromPointsSurface, PasteInSurface)
        Dim result As New ResultBuffer()
        result.Add(New TypedValue(RTSTR, CStr(surfacename)))
        Return result
    End Function
#End Region 'SURFACE TOOLS


End Class
