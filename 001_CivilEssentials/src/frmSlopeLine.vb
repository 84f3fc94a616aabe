' Lets the user edit three numeric settings and hands them back as a Lisp-style result. The caller
' fills qGL_Data before the form loads. Load looks up each setting by key and fills the matching
' control. OK rebuilds qGL_RetVal from the controls and closes the form. Cancel leaves the nil
' that Load put in qGL_RetVal, which the caller can tell apart from a list.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.Civil.ApplicationServices



Public Class frmSlopeLine
    ''' <summary>
    ''' Holds a lone nil after Load; OK replaces it with a nested list of name and value pairs.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer
    Public qGL_Toggle As Boolean
    ''' <summary>
    ''' Must be set before the form loads, because Load reads every setting from it by key.
    ''' </summary>
    Public qGL_Data As TypedValue()
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim qHelpNameF As String
        Dim db As Database = ceDatabase.GetCurDwg()
        Try
            qHelpNameF = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", db, FindFileHint.Default)
            ' The toggle comes only from qGL_Data in Load. True opens the Slopeline topic, and
            ' anything else opens Ditchline.
            If qGL_Toggle Then
                Help.ShowHelp(cmdHelp, qHelpNameF, "Slopeline.htm")
            Else
                Help.ShowHelp(cmdHelp, qHelpNameF, "Ditchline.htm")
            End If
        Catch ex As System.Exception
        End Try
    End Sub

    Private Sub frmSlopeLine_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        Dim qCleanList As New ArrayList
        '1 - first distance
        qCleanList.Clear()
        ' Only the first value found for a key is used. A missing key or a Nothing value leaves
        ' the control's designer default.
        qCleanList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtDist")
        If qCleanList.Count > 0 Then
            If qCleanList(0) IsNot Nothing Then
                txtDist.Value = CDec(qCleanList(0))
            End If
        End If
        '2 Distance
        qCleanList.Clear()
        qCleanList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtLength")
        If qCleanList.Count > 0 Then
            If qCleanList(0) IsNot Nothing Then
                txtLength.Value = CDec(qCleanList(0))
            End If
        End If
        '3 no
        qCleanList.Clear()
        qCleanList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "txtNo")
        If qCleanList.Count > 0 Then
            If qCleanList(0) IsNot Nothing Then
                txtNo.Value = CInt(qCleanList(0))
            End If
        End If
        'toggle
        qCleanList.Clear()
        qCleanList = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "toggle")
        If qCleanList.Count > 0 Then
            If qCleanList(0) IsNot Nothing Then
                ' The toggle only chooses the help topic and is not written back on OK.
                qGL_Toggle = CBool(qCleanList(0))
            End If
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Disposes the buffer holding the nil from Load before building the new result.
        qGL_RetVal.Dispose()
        qGL_RetVal = New ResultBuffer

        ' Builds (("txtDist" 1.5) ("txtLength" 10.0) ("txtNo" 3.0)), with an outer ListBegin
        ' matched by the final ListEnd.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtDist"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, txtDist.Value))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtLength"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, txtLength.Value))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtNo"))
        ' txtNo goes back as a Double, although Load reads it with CInt.
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, txtNo.Value))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        Me.Close()
    End Sub

End Class
