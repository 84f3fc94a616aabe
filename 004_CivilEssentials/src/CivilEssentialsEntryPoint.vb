' Connects AutoLISP to .NET: each method marked with LispFunction can be called from LISP by the
' quoted name and receives its arguments as a ResultBuffer. The point functions check the count
' and type of each argument, print an AutoLISP-style error message and bail out on the first
' mismatch, and otherwise pass the values to cePoint. The form functions follow one pattern: build
' the form, fill it from the arguments, show it modally, read its properties, then close and
' dispose it. The progress functions only echo text to the command line. Nothing returned to LISP
' as Nothing or False reaches it as nil.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Data.OleDb

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.TransactionManager
Imports Autodesk.AutoCAD.DatabaseServices.Filters
Imports Autodesk.AutoCAD.Analysis
Imports Autodesk.AutoCAD.UI
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry


Imports AeccDbMgd = Autodesk.Civil
Imports AeccApMgd = Autodesk.Civil.ApplicationServices
Imports CivilEssentials.CivilEssentialsLicense

Imports System
Imports System.Runtime.InteropServices.COMException
Imports System.Security
Imports System.Runtime.InteropServices
Imports System.Math
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms
Imports AcCoreMgd = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.Civil.DatabaseServices
Imports System.ComponentModel


Partial Public Class CivilEssentialsEntryPoint
    Private o_excel As ceExcel
    ''' <summary>
    ''' Declared Shared, so the class holds a single reference for all its instances rather than one
    ''' per instance.
    ''' </summary>
    Private Shared LicChecker As CivilEssentialsLicense.LicenseChecker 'License checker




#Region "AutoLISP Argument types Enumerations"
    ''' <summary>
    ''' Hex codes, with the decimal form in each trailing comment; for example &amp;H1388 = 1*4096 +
    ''' 3*256 + 8*16 + 8 = 5000, and each following code steps up by one except where the list skips
    ''' values.
    ''' </summary>
    Public Const RTNONE As Integer = &H1388         '''' nil  5000
    Public Const RTREAL As Integer = &H1389         '''' real 5001
    Public Const RTPOINT As Integer = &H138A        '''' 2D point 5002
    Public Const RTSHORT As Integer = &H138B        '''' integer 5003
    Public Const RTANG As Integer = &H138C          '''' angle 5004
    Public Const RTSTR As Integer = &H138D          '''' string 5005
    Public Const RTENAME As Integer = &H138E        '''' entity name 5006
    Public Const RTPICKS As Integer = &H138F        '''' selection set 5007
    Public Const RTORINT As Integer = &H1390        '''' orientation 5008
    Public Const RT3DPOINT As Integer = &H1391      '''' 3D point 5009
    Public Const RTLONG As Integer = &H1392         '''' integer 5010
    Public Const RTVOID As Integer = &H1396         '''' blank symbol 5014
    Public Const RTLB As Integer = &H1398           '''' opening parenthesis 5016
    Public Const RTLE As Integer = &H1399           '''' closing parenthesis 5017
    Public Const RTDOTE As Integer = &H139A         '''' dot 5018
    Public Const RTNIL As Integer = &H139B          '''' nil 5019
    Public Const RTDXF0 As Integer = &H139C         '''' dxf code 0 5020
    Public Const RTT As Integer = &H139D            '''' T atom 5021
    Public Const RTRESBUF As Integer = &H139F       '''' resbuf list 5023
    Public Const RTMODELESS As Integer = &H13A3     '''' 5027
#End Region



    'AutoLISP Callable Point command
    <LispFunction("CE_Create_AeccPoint")> _
        Public Function CE_Create_AeccPoint(ByVal args As ResultBuffer) As Integer

        ' Exactly six arguments are accepted, in this order: x, y, raw description, point group,
        ' z, point style. A call with no arguments passes Nothing and gets the too-few message.
        If args Is Nothing Then args = New ResultBuffer()
        ' Every failure path returns 0, which is what the LISP caller sees for a rejected call.
        If args.AsArray().Length > 6 Then
            Util.Print_To_Command_Line("; error: too many arguments")
            Return 0
        ElseIf args.AsArray().Length < 6 Then
            Util.Print_To_Command_Line("; error: too few arguments")
            Return 0
        Else

            ' VB evaluates each line as (TypeCode = X) = False, which is True when the type is not
            ' X. Because the three lines are joined by And, the argument is rejected only when it
            ' is none of Real, ShortInteger or Int32. A string "abc" gives True And True And True
            ' and prints the numberp error, while 12 (ShortInteger) makes the second test False
            ' and passes.
            If args.AsArray(0).TypeCode = Autodesk.AutoCAD.DatabaseServices.LispDataType.Real = False And _
                args.AsArray(0).TypeCode = Autodesk.AutoCAD.DatabaseServices.LispDataType.ShortInteger = False And _
                args.AsArray(0).TypeCode = Autodesk.AutoCAD.DatabaseServices.LispDataType.Int32 = False Then

                Util.Print_To_Command_Line(String.Format("; error: bad argument type: numberp: {0}", args.AsArray(0).Value))
                Return 0
            End If

            If args.AsArray(1).TypeCode = Autodesk.AutoCAD.DatabaseServices.LispDataType.Real = False And _
                args.AsArray(1).TypeCode = Autodesk.AutoCAD.DatabaseServices.LispDataType.ShortInteger = False And _
                args.AsArray(1).TypeCode = Autodesk.AutoCAD.DatabaseServices.LispDataType.Int32 = False Then

                Util.Print_To_Command_Line(String.Format("; error: bad argument type: numberp: {0}", args.AsArray(1).Value))
                Return 0
            End If

            ' The raw description and point group, at indexes 2 and 3, must be LISP strings.
            If args.AsArray(2).TypeCode <> Autodesk.AutoCAD.DatabaseServices.LispDataType.Text Then
                Util.Print_To_Command_Line(String.Format("; error: bad argument type: stringp: {0}", args.AsArray(2).Value))
                Return 0
            End If

            If args.AsArray(3).TypeCode <> Autodesk.AutoCAD.DatabaseServices.LispDataType.Text Then
                Util.Print_To_Command_Line(String.Format("; error: bad argument type: stringp: {0}", args.AsArray(3).Value))
                Return 0
            End If

            ' The z value at index 4 goes through the same three-type numeric test as x and y.
            If args.AsArray(4).TypeCode = Autodesk.AutoCAD.DatabaseServices.LispDataType.Real = False And _
                args.AsArray(4).TypeCode = Autodesk.AutoCAD.DatabaseServices.LispDataType.ShortInteger = False And _
                args.AsArray(4).TypeCode = Autodesk.AutoCAD.DatabaseServices.LispDataType.Int32 = False Then
                Util.Print_To_Command_Line(String.Format("; error: bad argument type: numberp: {0}", args.AsArray(4).Value))
                Return 0
            End If


            If args.AsArray(5).TypeCode <> Autodesk.AutoCAD.DatabaseServices.LispDataType.Text Then
                Util.Print_To_Command_Line(String.Format("; error: bad argument type: stringp: {0}", args.AsArray(5).Value))
                Return 0
            End If

            ' Value is an Object, so the Double locals rely on VB's implicit conversion; an
            ' integer 12 from LISP becomes 12.0.
            Dim dX As Double = args.AsArray(0).Value
            Dim dY As Double = args.AsArray(1).Value
            Dim sRawDescription As String = args.AsArray(2).Value
            Dim sPointGroup As String = args.AsArray(3).Value
            Dim dZ As Double = args.AsArray(4).Value
            Dim sPointStyle As String = args.AsArray(5).Value

            ' The transaction is opened on the active document's database around the cePoint call
            ' and is committed whether or not the call reports failure.
            Using txMe As Transaction = AcCoreMgd.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                Dim result As Long = cePoint.Add_by_X_Y(dX, dY, sRawDescription, sPointGroup, dZ, sPointStyle)
                txMe.Commit()

                ' -9999 is the failure value from Add_by_X_Y. Assigning False to this Integer
                ' function yields 0, the same value as the argument errors; any other result is
                ' narrowed from Long to Integer and returned.
                If result = -9999 Then
                    CE_Create_AeccPoint = False
                    Exit Function
                Else
                    CE_Create_AeccPoint = result
                    Exit Function
                End If
            End Using
        End If

    End Function


    'AutoLISP Callable Point command
    <LispFunction("CE_Create_AeccPoint2")> _
        Public Function CE_Create_AeccPoint2(ByVal args As ResultBuffer) As Integer


        ' Exactly seven arguments are accepted, in this order: x, y, raw description, point group,
        ' elevation, z, point style. A call with no arguments passes Nothing and gets the too-few
        ' message.
        If args Is Nothing Then args = New ResultBuffer()
        ' The same scheme as CE_Create_AeccPoint, with one more argument, so every index after 3
        ' is shifted by one.
        If args.AsArray().Length > 7 Then
            Util.Print_To_Command_Line("; error: too many arguments")
            Return 0
        ElseIf args.AsArray().Length < 7 Then
            Util.Print_To_Command_Line("; error: too few arguments")
            Return 0
        Else

            If args.AsArray(0).TypeCode = Autodesk.AutoCAD.DatabaseServices.LispDataType.Real = False And _
                args.AsArray(0).TypeCode = Autodesk.AutoCAD.DatabaseServices.LispDataType.ShortInteger = False And _
                args.AsArray(0).TypeCode = Autodesk.AutoCAD.DatabaseServices.LispDataType.Int32 = False Then
                Util.Print_To_Command_Line(String.Format("; error: bad argument type: numberp: {0}", args.AsArray(0).Value))
                Return 0
            End If

            If args.AsArray(1).TypeCode = Autodesk.AutoCAD.DatabaseServices.LispDataType.Real = False And _
                args.AsArray(1).TypeCode = Autodesk.AutoCAD.DatabaseServices.LispDataType.ShortInteger = False And _
                args.AsArray(1).TypeCode = Autodesk.AutoCAD.DatabaseServices.LispDataType.Int32 = False Then
                Util.Print_To_Command_Line(String.Format("; error: bad argument type: numberp: {0}", args.AsArray(1).Value))
                Return 0
            End If

            If args.AsArray(2).TypeCode <> Autodesk.AutoCAD.DatabaseServices.LispDataType.Text Then
                Util.Print_To_Command_Line(String.Format("; error: bad argument type: stringp: {0}", args.AsArray(2).Value))
                Return 0
            End If

            If args.AsArray(3).TypeCode <> Autodesk.AutoCAD.DatabaseServices.LispDataType.Text Then
                Util.Print_To_Command_Line(String.Format("; error: bad argument type: stringp: {0}", args.AsArray(3).Value))
                Return 0
            End If

            ' Index 4, the elevation, is not type-checked; only x, y, z and the three strings at
            ' 2, 3 and 6 are tested.
            If args.AsArray(5).TypeCode = Autodesk.AutoCAD.DatabaseServices.LispDataType.Real = False And _
                args.AsArray(5).TypeCode = Autodesk.AutoCAD.DatabaseServices.LispDataType.ShortInteger = False And _
                args.AsArray(5).TypeCode = Autodesk.AutoCAD.DatabaseServices.LispDataType.Int32 = False Then
                Util.Print_To_Command_Line(String.Format("; error: bad argument type: numberp: {0}", args.AsArray(5).Value))
                Return 0
            End If


            If args.AsArray(6).TypeCode <> Autodesk.AutoCAD.DatabaseServices.LispDataType.Text Then
                Util.Print_To_Command_Line(String.Format("; error: bad argument type: stringp: {0}", args.AsArray(6).Value))
                Return 0
            End If

            Dim dX As Double = args.AsArray(0).Value
            Dim dY As Double = args.AsArray(1).Value
            Dim sRawDescription As String = args.AsArray(2).Value
            Dim sPointGroup As String = args.AsArray(3).Value
            ' Whatever LISP type arrives at index 4 is converted to String by the assignment.
            Dim sElevation As String = args.AsArray(4).Value
            Dim dZ As Double = args.AsArray(5).Value
            Dim sPointStyle As String = args.AsArray(6).Value

            ' Calls the seven-parameter Add_by_X_Y with the elevation string and opens no
            ' transaction in this method.
            Dim result As Long = cePoint.Add_by_X_Y(dX, dY, sRawDescription, sPointGroup, sElevation, dZ, sPointStyle)
            If result = -9999 Then
                Return 0
            Else
                Return result
            End If

        End If

    End Function


    'AutoLISP Callable Point command
    <LispFunction("CE_Create_Multiple_AeccPoint_Without_Description")> _
    Public Function CE_Create_Multiple_AeccPoint(ByVal args As ResultBuffer) 'As Object

        ' OrElse stops before AsArray when args is Nothing. Five items is the smallest accepted
        ' layout: two strings, the list opener, one point and the list closer.
        If args Is Nothing OrElse args.AsArray().Length < 5 Then
            Util.Print_To_Command_Line("; error: too few arguments")
            Return Nothing
        Else

            If args.AsArray(0).TypeCode <> Autodesk.AutoCAD.DatabaseServices.LispDataType.Text Then
                Util.Print_To_Command_Line(String.Format("; error: bad argument type: stringp: {0}", args.AsArray(0).Value))
                Return Nothing
            End If

            If args.AsArray(1).TypeCode <> Autodesk.AutoCAD.DatabaseServices.LispDataType.Text Then
                Util.Print_To_Command_Line(String.Format("; error: bad argument type: stringp: {0}", args.AsArray(1).Value))
                Return Nothing
            End If

            ' A quoted list of points arrives flattened in the buffer: a ListBegin marker at index
            ' 2, one Point3d per item, then a ListEnd marker as the last item.
            If args.AsArray(2).TypeCode <> Autodesk.AutoCAD.DatabaseServices.LispDataType.ListBegin Then
                Util.Print_To_Command_Line(String.Format("; error: No Point List Provided"))
                Return Nothing
            End If

            Dim i As Integer = 3
            ' The upper bound Length - 5 gives Length - 4 slots, one per point between the
            ' markers. With 7 items (two strings, opener, three points, closer) the bound is 2,
            ' giving three slots for indexes 3 to 5.
            Dim dXYZList(args.AsArray().Length - 5) As Point3d

            ' The loop stops one short of the last item, so the closing marker is not tested as a
            ' point. The reported item number i - 3 is zero-based within the point list.
            Do Until i >= args.AsArray().Length - 1
                If args.AsArray(i).TypeCode <> Autodesk.AutoCAD.DatabaseServices.LispDataType.Point3d Then
                    Util.Print_To_Command_Line(String.Format("; error: List Item {0} is not a point", i - 3))
                    Return Nothing
                End If
                i += 1
            Loop

            ' After the loop i equals Length - 1, the last item, which must be the list closer.
            If args.AsArray(i).TypeCode <> Autodesk.AutoCAD.DatabaseServices.LispDataType.ListEnd Then
                Util.Print_To_Command_Line(String.Format("; error: No Point List Provided"))
                Return Nothing
            End If

            Dim sRawDescription As String = args.AsArray(0).Value
            Dim sPointGroup As String = args.AsArray(1).Value
            Dim sPointStyle As String = args.AsArray(2).Value

            i = 3

            ' Copies each point into slot i - 3; index 3 goes to slot 0.
            Do Until i >= args.AsArray().Length - 1
                dXYZList(i - 3) = args.AsArray(i).Value
                i += 1
            Loop

            ' The result of Add_Multiple_by_X_Y is not used, and LISP gets nil whether or not
            ' points were made.
            cePoint.Add_Multiple_by_X_Y(sRawDescription, sPointGroup, dXYZList)

            Return Nothing
        End If


    End Function


    'AutoLISP Callable Alignment from Polyline Form
    <LispFunction("CE_Create_Alignment_From_Pline")> _
    Public Function CE_Create_Alignment_From_Pline(ByVal args As ResultBuffer) 'As Object

        ' Takes no arguments; a call with any argument gets the too-many message.
        If Not args Is Nothing Then
            Util.Print_To_Command_Line("; error: too many arguments")
            Return Nothing
        Else
            Dim frmAlnFromPline As New frmCreateAlignmentFromPline


            Dim bDialogResult As Boolean
            ' The dialog result is reduced to a Boolean so the form can be closed before deciding
            ' what to return.
            If Util.ShowModalDialog(frmAlnFromPline) = DialogResult.OK Then
                bDialogResult = True
            Else
                bDialogResult = False
            End If


            ' The four values are read before Close and Dispose, and they are read whether or not
            ' the user pressed OK.
            Dim sAlignmentName As String = frmAlnFromPline.AlnName
            Dim sAlignmentLayer As String = frmAlnFromPline.AlnLayer
            Dim sAlignmentStyle As String = frmAlnFromPline.AlnStyle
            Dim sAlignmentLabelStyle As String = frmAlnFromPline.AlnLabelStyle


            'closes the form
            frmAlnFromPline.Close()
            frmAlnFromPline.Dispose()

            ' Cancel gives nil. OK gives a four-string list in the order name, layer, style, label
            ' style.
            If bDialogResult = False Then
                Return Nothing
            Else

                'returns various values
                Return New ResultBuffer(New TypedValue(Autodesk.AutoCAD.DatabaseServices.LispDataType.Text, sAlignmentName), _
                                             New TypedValue(Autodesk.AutoCAD.DatabaseServices.LispDataType.Text, sAlignmentLayer), _
                                             New TypedValue(Autodesk.AutoCAD.DatabaseServices.LispDataType.Text, sAlignmentStyle), _
                                             New TypedValue(Autodesk.AutoCAD.DatabaseServices.LispDataType.Text, sAlignmentLabelStyle))
            End If

        End If

    End Function

    <LispFunction("NET_frm3dCurb")> _
    Public Function NET_frm3dCurb(ByVal args As ResultBuffer) As ResultBuffer

        Dim frmCurb As New frm3dCurb()
        Dim arg As TypedValue

        ' Expects at least radius, setback length and chord length at indexes 0 to 2, with no
        ' count check. A missing item makes AsArray indexing throw, and a call with no arguments
        ' passes Nothing, so AsArray fails at once.
        arg = args.AsArray(0)
        frmCurb.Radius = arg.Value

        arg = args.AsArray(1)
        frmCurb.SetBackLength = arg.Value

        arg = args.AsArray(2)
        frmCurb.ChordLength = arg.Value


        ' AcApp.ShowModalDialog shows the form as a modal dialog of AutoCAD. Execution resumes
        ' here when the form closes, so the properties below hold what the user left in them.
        AcApp.ShowModalDialog(frmCurb)


        Dim rb As New ResultBuffer
        ' The three values go back tagged as Text whatever their property type. The fourth item,
        ' ReturnStatus, is tagged as a short integer, so LISP receives a four-item list.
        rb.Add(New TypedValue(Autodesk.AutoCAD.DatabaseServices.LispDataType.Text, frmCurb.Radius))
        rb.Add(New TypedValue(Autodesk.AutoCAD.DatabaseServices.LispDataType.Text, frmCurb.SetBackLength))
        rb.Add(New TypedValue(Autodesk.AutoCAD.DatabaseServices.LispDataType.Text, frmCurb.ChordLength))
        rb.Add(New TypedValue(Autodesk.AutoCAD.DatabaseServices.LispDataType.ShortInteger, frmCurb.ReturnStatus))



        frmCurb.Close()
        frmCurb.Dispose()
        frmCurb = Nothing
        Return rb

    End Function

    <LispFunction("CE_frmAbout")> _
        Public Function CE_frmAbout(ByVal args As ResultBuffer) As Boolean

        ' The form gets the whole argument buffer through Info and is shown with the plain
        ' WinForms ShowDialog rather than AutoCAD's ShowModalDialog.
        Dim i As New frmAbout

        i.Info(args)

        i.ShowDialog()

        i.Close()
        i.Dispose()

        ' True reaches LISP as T once the dialog has been dismissed.
        Return True

    End Function

    <LispFunction("CE_frmAboutdealer")> _
       Public Function CE_frmAboutdealer(ByVal args As ResultBuffer) As Boolean
        ' Same pattern as CE_frmAbout, with the dealer form.
        Dim j As New frmAboutDealer
        j.Info(args)
        j.ShowDialog()
        j.Close()
        j.Dispose()
        Return True
    End Function

    <LispFunction("NET_frmMenuSettings")> _
        Public Function NET_frmMenuSettings(ByVal args As ResultBuffer) As Boolean

        Dim frmMS As New frmMenuSettings()
        Dim arg As TypedValue

        ' The first argument becomes the INI file name; the form's outcome is not passed back, and
        ' LISP always receives T.
        arg = args.AsArray(0)
        frmMS.INIFileName = arg.Value

        AcApp.ShowModalDialog(frmMS)
        Dim rb As New ResultBuffer

        frmMS.Close()
        frmMS.Dispose()

        Return True

    End Function

    <LispFunction("NET_frmD")> _
       Public Function NET_frmD(ByVal args As ResultBuffer) As Boolean

        Dim frmD As New frmD()

        ' The same counter i, starting at 0, is handed to each of the three calls, which fill the
        ' surface, Eg and Fg lists from the one buffer in that order.
        Dim i As Integer = 0

        frmD.Surface_List = MoveResultBufferListToStringArray(args, i)
        frmD.Eg_OS_List = MoveResultBufferListToStringArray(args, i)
        frmD.Fg_OS_List = MoveResultBufferListToStringArray(args, i)

        ' Returns T after the dialog closes; nothing from the form is passed back to LISP.
        AcApp.ShowModalDialog(frmD)

        Dim rb As New ResultBuffer

        frmD.Close()
        frmD.Dispose()

        Return True

    End Function

    <LispFunction("NET_ShowProgress")> _
        Public Function NET_Progress(ByVal args As ResultBuffer) As Boolean

        Dim arg As TypedValue
        ' Only reads the first argument into sTitle; no window is shown and nil is returned.
        arg = args.AsArray(0)
        Dim sTitle As String = arg.Value
        Return False

    End Function

    <LispFunction("NET_UpdateProgress")> _
        Public Function NET_UpdateProgress(ByVal args As ResultBuffer) As Boolean

        Dim arg As TypedValue
        Dim sLabel As String
        arg = args.AsArray(0)
        sLabel = arg.Value

        ' The label is written on a new command-line line. UpdateScreen redraws, and DoEvents
        ' processes pending Windows messages, so the text appears while a long LISP loop is still
        ' running.
        AcApp.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & sLabel)
        AcCoreMgd.UpdateScreen()
        System.Windows.Forms.Application.DoEvents()
        Return False

    End Function

    <LispFunction("NET_CloseProgress")> _
            Public Function NET_CloseProgress(ByVal args As ResultBuffer) As Boolean

        ' Takes no action and returns nil.
        Return False
    End Function

End Class
