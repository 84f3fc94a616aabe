Option Strict Off
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry

Partial Public Class CivilEssentialsEntryPoint

#Region "License"
    Private Shared LicChecker As CivilEssentialsLicense.LicenseChecker
#End Region

#Region "Lisp Functions (CE)"
    Private o_excel As ceExcel
#End Region

    ''' <summary>
    ''' These are the AutoLISP result-buffer type codes. They are compared with TypedValue.TypeCode
    ''' to check the arguments that LISP passes in.
    ''' </summary>
    Public Const RTNONE As Integer = 5000
    Public Const RTREAL As Integer = 5001
    Public Const RTPOINT As Integer = 5002
    Public Const RTSHORT As Integer = 5003
    Public Const RTANG As Integer = 5004
    Public Const RTSTR As Integer = 5005
    Public Const RTENAME As Integer = 5006
    Public Const RTPICKS As Integer = 5007
    Public Const RTORINT As Integer = 5008
    Public Const RT3DPOINT As Integer = 5009
    Public Const RTLONG As Integer = 5010
    Public Const RTVOID As Integer = 5014
    Public Const RTLB As Integer = 5016
    Public Const RTLE As Integer = 5017
    Public Const RTDOTE As Integer = 5018
    Public Const RTNIL As Integer = 5019
    Public Const RTDXF0 As Integer = 5020
    Public Const RTT As Integer = 5021
    Public Const RTRESBUF As Integer = 5023
    Public Const RTMODELESS As Integer = 5027

    Public blah As Autodesk.AECC.Interop.Pipe.AeccStructure

#Region "Lisp Functions (CE)"
#Region "cePoint"


    ''' <summary>
    ''' This takes exactly six arguments: x, y, two strings, a number and a string. Any argument
    ''' error prints a message in the AutoLISP style and returns 0.
    ''' </summary>
    <LispFunctionAttribute("CE_Create_AeccPoint")>
    Public Function CE_Create_AeccPoint(args As ResultBuffer) As Integer

        ' A call with no arguments passes Nothing: it gets the too-few-arguments message.
        If args Is Nothing Then args = New ResultBuffer()
        'Check to see if there are too many arguments
        If args.AsArray.Length > 6 Then
            ' The message imitates the format of AutoLISP's own errors, so it reads like a
            ' built-in failure.
            Util.Print_To_Command_Line("; error: too many arguments")
            Return 0
        End If

        'Check to see if there are too few arguments
        If args.AsArray.Length < 6 Then
            Util.Print_To_Command_Line("; error: too few arguments")
            Return 0
        End If

        'Check if input is the correct type: real
        If Not (args.AsArray(0).TypeCode = RTREAL) And
                Not (args.AsArray(0).TypeCode = RTSHORT) And
                Not (args.AsArray(0).TypeCode = RTLONG) Then

            Util.Print_To_Command_Line("; error: bad argument type: numberp: " & args.AsArray(0).Value)
            Return 0
        End If

        'Check if input is the correct type: real
        If Not (args.AsArray(1).TypeCode = RTREAL) And
                Not (args.AsArray(1).TypeCode = RTSHORT) And
                Not (args.AsArray(1).TypeCode = RTLONG) Then

            Util.Print_To_Command_Line("; error: bad argument type: numberp: " & args.AsArray(1).Value)
            Return 0
        End If

        'Check to that the input is the correct type: string
        If Not (args.AsArray(2).TypeCode = RTSTR) Then
            Util.Print_To_Command_Line("; error: bad argument type: stringp: " & args.AsArray(2).Value)
            Return 0
        End If

        If Not (args.AsArray(3).TypeCode = RTSTR) Then
            Util.Print_To_Command_Line("; error: bad argument type: stringp: " & args.AsArray(3).Value)
            Return 0
        End If

        'Check if input is the correct type: real
        If Not (args.AsArray(4).TypeCode = RTREAL) And
                Not (args.AsArray(4).TypeCode = RTSHORT) And
                Not (args.AsArray(4).TypeCode = RTLONG) Then

            Util.Print_To_Command_Line("; error: bad argument type: numberp: " & args.AsArray(4).Value)
            Return 0
        End If

        'Check to that the input is the correct type: string
        If Not (args.AsArray(5).TypeCode = RTSTR) Then
            Util.Print_To_Command_Line("; error: bad argument type: stringp: " & args.AsArray(5).Value)
            Return 0
        End If

        ' With Option Strict Off, a short or long Value widens to Double here.
        Dim In1 As Double = args.AsArray(0).Value
        Dim In2 As Double = args.AsArray(1).Value
        Dim In3 As String = args.AsArray(2).Value
        Dim In4 As String = args.AsArray(3).Value
        Dim In5 As Double = args.AsArray(4).Value
        Dim In6 As String = args.AsArray(5).Value

        ' Get the current database and start the Transaction Manager
        Dim CurDB As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

        ' The transaction is committed before the result is checked, so it is committed on every
        ' return path.
        Using my_Transaction As Transaction = CurDB.TransactionManager.StartTransaction
            Dim resultP As Long = cePoint.Add_by_X_Y(In1, In2, In3, In4, In5, In6)
            my_Transaction.Commit()

            ' A result of -9999 goes back to LISP as 0, the same value as an argument error.
            If resultP = -9999 Then
                Return 0
            Else
                Return resultP
            End If
        End Using

    End Function


    ''' <summary>
    ''' Add a civil3d point to the current drawing database
    ''' </summary>
    ''' <param name="args">seven arguments: two numbers, three strings, a number and a string</param>
    ''' <returns>the result of the point creation, 0 on failure</returns>

    <LispFunctionAttribute("CE_Create_AeccPoint2")>
    Public Function CE_Create_AeccPoint2(args As ResultBuffer) As Integer

        ' A call with no arguments passes Nothing: it gets the too-few-arguments message.
        If args Is Nothing Then args = New ResultBuffer()
        'Check to see if there are too many arguments
        If args.AsArray.Length > 7 Then
            Util.Print_To_Command_Line("; error: too many arguments")
            Return 0
        End If

        'Check to see if there are too few arguments
        If args.AsArray.Length < 7 Then
            Util.Print_To_Command_Line("; error: too few arguments")
            Return 0
        End If

        'Check if input is the correct type: real
        If Not (args.AsArray(0).TypeCode = RTREAL) And
               Not (args.AsArray(0).TypeCode = RTSHORT) And
                Not (args.AsArray(0).TypeCode = RTLONG) Then

            Util.Print_To_Command_Line("; error: bad argument type: numberp: " & args.AsArray(0).Value)
            Return 0
        End If

        'Check if input is the correct type: real
        If Not (args.AsArray(1).TypeCode = RTREAL) And
               Not (args.AsArray(1).TypeCode = RTSHORT) And
                Not (args.AsArray(1).TypeCode = RTLONG) Then

            Util.Print_To_Command_Line("; error: bad argument type: numberp: " & args.AsArray(1).Value)
            Return 0
        End If

        'Check to that the input is the correct type: string
        If Not (args.AsArray(2).TypeCode = RTSTR) Then
            Util.Print_To_Command_Line("; error: bad argument type: stringp: " & args.AsArray(2).Value)
            Return 0
        End If

        If Not (args.AsArray(3).TypeCode = RTSTR) Then
            Util.Print_To_Command_Line("; error: bad argument type: stringp: " & args.AsArray(3).Value)
            Return 0
        End If

        'Check if input is the correct type: real
        If Not (args.AsArray(5).TypeCode = RTREAL) And
               Not (args.AsArray(5).TypeCode = RTSHORT) And
                 Not (args.AsArray(5).TypeCode = RTLONG) Then

            Util.Print_To_Command_Line("; error: bad argument type: numberp: " & args.AsArray(5).Value)
            Return 0
        End If

        'Check to that the input is the correct type: string
        If Not (args.AsArray(6).TypeCode = RTSTR) Then
            Util.Print_To_Command_Line("; error: bad argument type: stringp: " & args.AsArray(6).Value)
            Return 0
        End If

        Dim In1 As Double = args.AsArray(0).Value
        Dim In2 As Double = args.AsArray(1).Value
        Dim In3 As String = args.AsArray(2).Value
        Dim In4 As String = args.AsArray(3).Value
        Dim In5 As String = args.AsArray(4).Value
        Dim In6 As Double = args.AsArray(5).Value
        Dim In7 As String = args.AsArray(6).Value



        ' This call has no transaction around it, unlike the six-argument version.
        Dim resultP As Long = cePoint.Add_by_X_Y(In1, In2, In3, In4, In5, In6, In7)

        If resultP = -9999 Then
            Return 0
        Else
            Return resultP
        End If


    End Function

    <LispFunctionAttribute("CE_Create_Multiple_AeccPoint_Without_Description")>
    Public Function CE_Create_Multiple_AeccPoint(args As ResultBuffer)

        'Check minimum argument count
        If args Is Nothing OrElse args.AsArray.Length < 5 Then
            Util.Print_To_Command_Line("; error: too few arguments")
            Return Nothing  ' Temporary Value 
        End If

        'Verify First Argument is String
        If Not (args.AsArray(0).TypeCode = RTSTR) Then
            Util.Print_To_Command_Line("; error: bad argument type: stringp: " & args.AsArray(0).Value)
            Return Nothing  ' Temporary Value 
        End If

        'Verify Second Argument is String
        If Not (args.AsArray(1).TypeCode = RTSTR) Then
            Util.Print_To_Command_Line("; error: bad argument type: stringp: " & args.AsArray(1).Value)
            Return Nothing  ' Temporary Value 
        End If

        'Verify Third Argument is List
        If Not (args.AsArray(2).TypeCode = RTLB) Then
            ' RTLB marks the start of a LISP list, and each Point3d inside it comes through as its
            ' own RT3DPOINT item.
            Util.Print_To_Command_Line("; error: No Point List Provided")
            Return Nothing  ' Temporary Value 
        End If

        'Verify All arguments between the brackets are points
        Dim counter As Integer
        ' When this loop ends, counter is one past its last value, Length - 1, so the check below
        ' looks at the final argument, which must close the list.
        For counter = 3 To args.AsArray.Length - 2
            If Not (args.AsArray(counter).TypeCode = RT3DPOINT) Then
                Util.Print_To_Command_Line("; error: List Item " & (counter - 3) & " is not a point")
                Return Nothing
            End If
        Next

        'Verify Last Argument is End of List
        If Not (args.AsArray(counter).TypeCode = RTLE) Then
            Util.Print_To_Command_Line("; error: No Point List Provided")
            Return Nothing  ' Temporary Value 
        End If


        Dim In1 As String = args.AsArray(0).Value
        Dim In2 As String = args.AsArray(1).Value
        Dim In3 As String = args.AsArray(2).Value

        'Define number of points         
        Dim numberpoints As Integer
        ' The list arrives flattened as two strings, RTLB, the points, then RTLE, so there are
        ' Length - 4 points. Dim points(n) holds n + 1 items, so n is Length - 5. For example, 7
        ' arguments give numberpoints 2 and room for points 0 to 2, which is three points.
        numberpoints = args.AsArray.Length - 5

        'Create and populate point array
        Dim points(numberpoints) As Point3d

        For counter = 3 To args.AsArray.Length - 2
            points(counter - 3) = args.AsArray(counter).Value
        Next

        cePoint.Add_Multiple_by_X_Y(In1, In2, points)

        ' This always returns nil to LISP, whatever the point creation did.
        Return Nothing

    End Function


    ''' <summary>
    ''' Ask for the settings of an Alignment to be created from a polyline
    ''' </summary>
    ''' <param name="args">no arguments</param>
    ''' <returns>name, layer, style and label style as strings, Nothing when cancelled</returns>

    <LispFunctionAttribute("CE_Create_Alignment_From_Pline")>
    Public Function CE_Create_Alignment_From_Pline(args As ResultBuffer)

        'Check to see if there are too many arguments
        If Not (args Is Nothing) Then
            Util.Print_To_Command_Line("; error: too many arguments")
            Return Nothing  ' Temporary Value 

        End If

        'Local Variables
        Dim OkOrCancel As Boolean
        Dim AlignName As String
        Dim AlignLayer As String
        Dim AlignStyle As String
        Dim AlignLabelStyle As String

        'Create New Form
        Dim frm As New frmCreateAlignmentFromPline
        OkOrCancel = Util.ShowModalDialog(frm) = DialogResult.OK

        ' The form values are read before Close and Dispose below. They are read even on cancel,
        ' but are only returned on OK.
        AlignName = frm.AlnName
        AlignLayer = frm.AlnLayer
        AlignStyle = frm.AlnStyle
        AlignLabelStyle = frm.AlnLabelStyle

        'Close Instance of Form
        frm.Close()
        frm.Dispose()
        frm = Nothing
        If OkOrCancel = False Then
            Return Nothing  ' Temporary Value 
        End If


        ' Return values to lisp
        Dim result As New ResultBuffer
        ' The caller depends on this fixed order: name, layer, style, then label style.
        result.Add(New TypedValue(RTSTR, AlignName))
        result.Add(New TypedValue(RTSTR, AlignLayer))
        result.Add(New TypedValue(RTSTR, AlignStyle))
        result.Add(New TypedValue(RTSTR, AlignLabelStyle))
        Return result

    End Function

#End Region
#Region "Forms"

    ''' <summary>
    ''' Launch the Fillet Calculator
    ''' </summary>
    ''' <param name="args">RTSTR Radius, Setback_Length, Chord_Length defaults</param>
    ''' <returns>RTSTR Radius,Setback_Length/Widht, Chord_Length/Height, RTSHORT return status</returns>
    ''' <remarks>The radius of the fillet as well as the calculated setback and chord length/height</remarks>
    <LispFunctionAttribute("NET_frm3dCurb")>
    Public Function NET_frm3dCurb(ByVal args As ResultBuffer) As ResultBuffer

        'Create a new form
        Dim frmInstance As frm3dCurb = New frm3dCurb

        'Populate default values
        Dim rbItem As Autodesk.AutoCAD.DatabaseServices.TypedValue
        ' There is no count check here, so the caller must pass all three defaults or the indexing
        ' throws.
        rbItem = args.AsArray(0)
        frmInstance.Radius = rbItem.Value

        rbItem = args.AsArray(1)
        frmInstance.SetBackLength = rbItem.Value

        rbItem = args.AsArray(2)
        frmInstance.ChordLength = rbItem.Value

        'Launch the modal dialog
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frmInstance)
        'Create a result buffer
        Dim resbuf As New ResultBuffer

        ' The values are returned whether or not the user accepted the dialog. ReturnStatus is
        ' what lets LISP tell the outcome.
        resbuf.Add(New TypedValue(RTSTR, frmInstance.Radius))
        resbuf.Add(New TypedValue(RTSTR, frmInstance.SetBackLength))
        resbuf.Add(New TypedValue(RTSTR, frmInstance.ChordLength))
        resbuf.Add(New TypedValue(RTSHORT, frmInstance.ReturnStatus))

        'Return the result buffer
        frmInstance.Close()
        frmInstance.Dispose()
        frmInstance = Nothing
        Return resbuf

    End Function

    ''' <summary>
    ''' Launch form for project info
    ''' </summary>
    ''' <param name="args">information shown on the form</param>
    ''' <returns>true  is successful</returns>

    ' This function will fill the labels/buttons of the form using a result buffer of information in AutoLisp.
    <LispFunctionAttribute("CE_frmAbout")>
    Public Function CE_frmAbout(ByVal args As ResultBuffer) As Boolean

        ' Create an instance of the Form
        Dim frmInstance As frmAbout = New frmAbout
        ' Info fills the form from args before it is shown, so the labels are set when the dialog
        ' opens.
        frmInstance.Info(args)
        'Launches the form as a dialog box (so that we can NOT work in the 
        'AutoCAD Editor while the dialog box is active).
        frmInstance.ShowDialog()
        frmInstance.Close()
        frmInstance.Dispose()
        frmInstance = Nothing
        ' This always returns True once the dialog has closed.
        Return True

    End Function

    <LispFunctionAttribute("CE_frmAboutdealer")>
    Public Function CE_frmAboutdealer(ByVal args As ResultBuffer) As Boolean

        ' Create an instance of the Form
        Dim frmInstance As frmAboutDealer = New frmAboutDealer
        frmInstance.Info(args)
        'Launches the form as a dialog box (so that we can NOT work in the 
        'AutoCAD Editor while the dialog box is active).
        frmInstance.ShowDialog()
        frmInstance.Close()
        frmInstance.Dispose()
        frmInstance = Nothing
        Return True

    End Function

    ' This function will display the Ini file creator feature to allow changes to the Ini file.
    <LispFunctionAttribute("NET_frmMenuSettings")>
    Public Function NET_frmMenuSettings(ByVal args As ResultBuffer) As Boolean

        'Create a new form
        Dim frmInstance As frmMenuSettings = New frmMenuSettings

        ' Populate default values
        Dim rbItem As Autodesk.AutoCAD.DatabaseServices.TypedValue
        ' Only the first argument, the INI file name, is read. Any further arguments are ignored.
        rbItem = args.AsArray(0)
        frmInstance.INIFileName = rbItem.Value


        'Launch the modal dialog
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frmInstance)
        Dim resbuf As New ResultBuffer

        frmInstance.Close()
        frmInstance.Dispose()
        frmInstance = Nothing
        Return True

    End Function

    <LispFunctionAttribute("NET_frmD")>
    Public Function NET_frmD(ByVal args As ResultBuffer) As Boolean

        ' The same index i is passed to all three calls, so the call order below must match the
        ' order of the lists LISP sends.
        Dim i As Integer = 0

        'Create a new form
        Dim frmInstance As frmD = New frmD

        'args is passed from calling LISP file
        'this shows the order of passed values for frmD
        '0 - Surface_List (name) as string item array
        '1 - Eg_OS_List (name code) as string item array
        '2 - Fg_OS_List (name code) as string item array

        frmInstance.Surface_List = MoveResultBufferListToStringArray(args, i)
        frmInstance.Eg_OS_List = MoveResultBufferListToStringArray(args, i)
        frmInstance.Fg_OS_List = MoveResultBufferListToStringArray(args, i)

        'Launch the modal dialog
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frmInstance)

        Dim resbuf As New ResultBuffer

        frmInstance.Close()
        frmInstance.Dispose()
        frmInstance = Nothing
        Return True

    End Function

    <LispFunctionAttribute("NET_ShowProgress")>
    Public Function NET_Progress(args As ResultBuffer) As Boolean

        Dim rbItem As Autodesk.AutoCAD.DatabaseServices.TypedValue
        rbItem = args.AsArray(0)
        Dim val As String = rbItem.Value

    End Function

    ''' <summary>
    ''' Nothing is assigned to the return value, so LISP always gets nil.
    ''' </summary>
    <LispFunctionAttribute("NET_UpdateProgress")>
    Public Function NET_UpdateProgress(args As ResultBuffer) As Boolean

        Dim rbItem As Autodesk.AutoCAD.DatabaseServices.TypedValue
        rbItem = args.AsArray(0)
        Dim val As String = rbItem.Value

        ' The leading line feed puts each progress message on its own command line.
        Autodesk.AutoCAD.ApplicationServices.
            Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & val)
        ' This forces a redraw so the message shows before control goes back to the LISP loop.
        Autodesk.AutoCAD.ApplicationServices.Core.Application.UpdateScreen()


        ' Pumping the Windows message queue lets the editor repaint during a long LISP loop that
        ' calls this repeatedly.
        System.Windows.Forms.Application.DoEvents()
    End Function


    <LispFunctionAttribute("NET_CloseProgress")>
    Public Function NET_CloseProgress(args As ResultBuffer) As Boolean

    End Function

#End Region
#End Region

End Class
