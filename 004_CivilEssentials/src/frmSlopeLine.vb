' A dialog that trades values with AutoLISP: on load it fills its distance, length and count
' fields and a mode flag from the association data in qGL_Data, and on OK it packs the three
' fields into a nested list in qGL_RetVal. Until OK is clicked, qGL_RetVal holds a single nil, so
' any other way of closing hands nil back.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.Runtime


Public Class frmSlopeLine

    ''' <summary>
    ''' Result read back after the dialog closes; empty until Load adds the default nil.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer
    ''' <summary>
    ''' Set from the "toggle" entry on load; True opens the slope-line help topic, False the
    ''' ditch-line topic.
    ''' </summary>
    Public qGL_Toggle As Boolean

    Public qGL_Data As TypedValue()

    Private Sub cmdCancel_Click(sender As Object, _
                                e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(sender As Object, _
                              e As EventArgs) Handles cmdHelp.Click

        Dim qGL_db As Database = ceDatabase.GetCurDwg()

        Try
            ' FindFile searches the host's support paths; any exception from the lookup or
            ' ShowHelp leaves the form open without help.
            Dim qGL_strHelpPath As String = _
                        HostApplicationServices.Current.FindFile _
                        ("Civil3dEssentials.chm", qGL_db, 0)

            If qGL_Toggle = True Then
                Help.ShowHelp(Me.cmdHelp, qGL_strHelpPath, "Slopeline.htm")
            Else
                Help.ShowHelp(Me.cmdHelp, qGL_strHelpPath, "Ditchline.htm")
            End If

        Catch ex As Exception
        End Try
    End Sub


    Private Sub frmSlopeLine_Load(sender As Object, e As EventArgs) _
        Handles Me.Load

        ' Default result, so Cancel or closing the window gives the caller nil.
        qGL_RetVal.Add(New TypedValue(LispDataType.Nil))

        Dim qGL_arrayAssoc As New ArrayList

        qGL_arrayAssoc.Clear()
        ' The first item of the returned list is the key's value; an empty list or a Nothing item
        ' keeps the control's default, e.g. no "txtDist" entry leaves txtDist unchanged.
        qGL_arrayAssoc = solleRen_CleanAssoc(qGL_Data, "txtDist")
        If qGL_arrayAssoc.Count > 0 Then
            If Not qGL_arrayAssoc.Item(0) Is Nothing Then
                Me.txtDist.Value = CDec(qGL_arrayAssoc.Item(0))
            End If
        End If

        qGL_arrayAssoc.Clear()
        qGL_arrayAssoc = solleRen_CleanAssoc(qGL_Data, "txtLength")
        If qGL_arrayAssoc.Count > 0 Then
            If Not qGL_arrayAssoc.Item(0) Is Nothing Then
                Me.txtLength.Value = CDec(qGL_arrayAssoc.Item(0))
            End If
        End If

        qGL_arrayAssoc.Clear()
        qGL_arrayAssoc = solleRen_CleanAssoc(qGL_Data, "txtNo")
        If qGL_arrayAssoc.Count > 0 Then
            If Not qGL_arrayAssoc.Item(0) Is Nothing Then
                ' CInt rounds halves to even, so 2.5 becomes 2.
                Me.txtNo.Value = CInt(qGL_arrayAssoc.Item(0))
            End If
        End If

        qGL_arrayAssoc.Clear()
        qGL_arrayAssoc = solleRen_CleanAssoc(qGL_Data, "toggle")
        If qGL_arrayAssoc.Count > 0 Then
            If Not qGL_arrayAssoc.Item(0) Is Nothing Then
                qGL_Toggle = CBool(qGL_arrayAssoc.Item(0))
            End If
        End If


    End Sub
    Private Sub cmdOK_Click(sender As Object, _
                            e As EventArgs) Handles cmdOK.Click

        ' Drops the nil-only buffer before building the real result.
        qGL_RetVal.Dispose()
        qGL_RetVal = New ResultBuffer

        ' Outer list of three pairs, e.g. (("txtDist" 1.5) ("txtLength" 10.0) ("txtNo" 3.0));
        ' txtNo goes out as a Double and the toggle is not returned.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtDist"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(Me.txtDist.Value)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtLength"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(Me.txtLength.Value)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "txtNo"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, CDbl(Me.txtNo.Value)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        Me.Close()

    End Sub
End Class
