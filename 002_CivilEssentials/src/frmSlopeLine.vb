' Acts as a dialog that exchanges slope or ditch line settings with AutoLISP through
' ResultBuffers. The caller fills qGL_Data with stored key/value data before the form loads, and
' Load copies the matching values into the controls and the toggle. After the form closes, the
' caller reads qGL_RetVal: it holds nil unless OK was pressed, in which case it holds a nested
' list of the three numeric settings.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Public Class frmSlopeLine
    ''' <summary>
    ''' Holds nil until OK rebuilds it, so Cancel or closing the window hands nil back to the
    ''' caller.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer
    Public qGL_Toggle As Boolean
    Public qGL_Data() As TypedValue


    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim db As Database = ceDatabase.GetCurDwg
        Try
            ' Any failure to locate or open the help file is swallowed by the empty Catch, so Help
            ' then does nothing.
            Dim AppPath As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", db, FindFileHint.Default)
            ' The toggle loaded from qGL_Data picks the topic: True opens the slope line page,
            ' otherwise the ditch line page.
            If qGL_Toggle = True Then
                Help.ShowHelp(Me.cmdHelp, AppPath, "Slopeline.htm")
            Else
                Help.ShowHelp(Me.cmdHelp, AppPath, "Ditchline.htm")
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub frmSlopeLine_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        qGL_RetVal.Add(New TypedValue(CLng(LispDataType.Nil)))
        Dim tmp As New ArrayList
        tmp.Clear()
        ' Only the first returned item is used for each key, and a missing or empty entry leaves
        ' the control's designer default.
        tmp = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtDist")
        If tmp.Count > 0 Then
            If tmp(0) IsNot Nothing Then
                Me.txtDist.Value = CType(tmp(0), Decimal)
            End If

        End If

        Call tmp.Clear()
        tmp = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtLength")
        If tmp.Count > 0 Then
            If tmp(0) IsNot Nothing Then
                Me.txtLength.Value = CType(tmp(0), Decimal)
            End If

        End If

        Call tmp.Clear()
        tmp = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtNo")
        If tmp.Count > 0 Then
            If tmp(0) IsNot Nothing Then
                ' The stored count passes through Integer, so a fractional value becomes a whole
                ' number before reaching the control.
                Me.txtNo.Value = CDec(CType(tmp(0), Integer))
            End If
        End If
        Call tmp.Clear()
        tmp = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "toggle")
        If tmp.Count > 0 Then
            If tmp(0) IsNot Nothing Then
                qGL_Toggle = CType(tmp(0), Boolean)
            End If
        End If

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        qGL_RetVal.Dispose()
        qGL_RetVal = New ResultBuffer
        ' The result has the form (("txtDist" d) ("txtLength" d) ("txtNo" d)). The toggle is not
        ' written back.
        qGL_RetVal.Add(New TypedValue(CLng(LispDataType.ListBegin), -1))  'list begin

        'Key StringValue
        qGL_RetVal.Add(New TypedValue(CLng(LispDataType.ListBegin), -1))  'list begin
        qGL_RetVal.Add(New TypedValue(CLng(LispDataType.Text), "txtDist"))
        qGL_RetVal.Add(New TypedValue(CLng(LispDataType.Double), Me.txtDist.Value))
        qGL_RetVal.Add(New TypedValue(CLng(LispDataType.ListEnd), -1))  'Key StringValue list end

        qGL_RetVal.Add(New TypedValue(CLng(LispDataType.ListBegin), -1))  'list begin
        qGL_RetVal.Add(New TypedValue(CLng(LispDataType.Text), "txtLength"))
        qGL_RetVal.Add(New TypedValue(CLng(LispDataType.Double), Me.txtLength.Value))
        qGL_RetVal.Add(New TypedValue(CLng(LispDataType.ListEnd), -1))  'Key StringValue list end

        qGL_RetVal.Add(New TypedValue(CLng(LispDataType.ListBegin), -1))  'list begin
        qGL_RetVal.Add(New TypedValue(CLng(LispDataType.Text), "txtNo"))
        qGL_RetVal.Add(New TypedValue(CLng(LispDataType.Double), Me.txtNo.Value))
        qGL_RetVal.Add(New TypedValue(CLng(LispDataType.ListEnd), -1))  'Key StringValue list end

        qGL_RetVal.Add(New TypedValue(CLng(LispDataType.ListEnd), -1))  'list end

        Me.Close()
    End Sub
End Class
