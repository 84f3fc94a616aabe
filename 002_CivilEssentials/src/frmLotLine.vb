' Windows dialog for lot-line settings that moves its whole state in and out through one
' ResultBuffer. The Arguments getter packs a return code, the summary text fields and one nested
' group per grid row into a fresh buffer. The setter reads the same keys back into the labels,
' text boxes and grid. Each command button records a return code in _ReturnCode and hides the form
' instead of closing it, so the form instance stays alive and Arguments can still be read
' afterwards.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Public Class frmLotLine

    ''' <summary>
    ''' Starts as CANCEL, so the getter reports CANCEL until a button handler runs. Only the button
    ''' handlers change it and nothing here resets it, so a form that is shown again keeps the last
    ''' code until another button is pressed.
    ''' </summary>
    Dim _ReturnCode As String = "CANCEL"
    ''' <summary>
    ''' The getter and setter use the same key names, so a buffer read from one form can be set on
    ''' another. The getter's "returncode" entry is not read back by the setter.
    ''' </summary>
    Public Property Arguments As ResultBuffer
        Get
            'we are building it to start
            Arguments = New ResultBuffer
            ceResultBuffer.AddStringToResult(Arguments, "returncode", _ReturnCode)

            ' The two label texts are written out along with the inputs, so a round trip restores
            ' the last displayed totals without recomputing them.
            ceResultBuffer.AddStringToResult(Arguments, "totallotlengthleft",
                                             lblTotalLotLengthLeft.Text)
            ceResultBuffer.AddStringToResult(Arguments, "frontwidthalongsetback",
                                             txtFrontWidthalongSetback.Text)
            ceResultBuffer.AddStringToResult(Arguments, "setbackosdistance",
                                             txtSetbackOSDistance.Text)
            ceResultBuffer.AddStringToResult(Arguments, "backwidth",
                                             txtBackWidth.Text)
            ceResultBuffer.AddStringToResult(Arguments, "approxarea",
                                             lblApproxArea.Text)


            'go over each row and add the information
            Dim i As Integer
            ' Grid rows are numbered from zero, but each row is stored under a one-based key. For
            ' example, a grid with 3 rows produces nested groups "1", "2" and "3".
            For i = 0 To dginfo.RowCount - 1
                ' Each row gets its own buffer of ten named values: a setback, then an offset, a
                ' width and a label flag for each of red, yellow and cyan.
                Dim rowbuff As New ResultBuffer
                Dim dr = dginfo.Rows(i)

                ceResultBuffer.AddStringToResult(rowbuff, "setback",
                                                 CStr(dr.Cells("setback").Value))
                ceResultBuffer.AddStringToResult(rowbuff, "redos",
                                                 CStr(dr.Cells("redos").Value))
                ceResultBuffer.AddStringToResult(rowbuff, "redwidth",
                                                 CStr(dr.Cells("redwidth").Value))
                ' CBool turns an empty (Nothing) cell into False, so a label checkbox the user
                ' never touched is written as False.
                ceResultBuffer.AddBooleanToResult(rowbuff, "redlabel",
                                                  CBool(dr.Cells("redlabel").Value))
                ceResultBuffer.AddStringToResult(rowbuff, "yellowos",
                                                 CStr(dr.Cells("yellowos").Value))
                ceResultBuffer.AddStringToResult(rowbuff, "yellowwidth",
                                                 CStr(dr.Cells("yellowwidth").Value))
                ceResultBuffer.AddBooleanToResult(rowbuff, "yellowlabel",
                                                  CBool(dr.Cells("yellowlabel").Value))
                ceResultBuffer.AddStringToResult(rowbuff, "cyanos",
                                                 CStr(dr.Cells("cyanos").Value))
                ceResultBuffer.AddStringToResult(rowbuff, "cyanwidth",
                                                 CStr(dr.Cells("cyanwidth").Value))
                ceResultBuffer.AddBooleanToResult(rowbuff, "cyanlabel",
                                                  CBool(dr.Cells("cyanlabel").Value))

                ' The row buffer is nested under its row number, which is the key the setter loop
                ' looks up.
                ceResultBuffer.AddResultBufferToResult(Arguments, CStr(i + 1), rowbuff)
            Next
        End Get
        Set(value As ResultBuffer)
            'get the data and return
            Dim groupbuff As ResultBuffer

            'get the general form data
            groupbuff = ceResultBuffer.GetGroup(value, "totallotlengthleft")
            ' A missing key leaves the control's current text unchanged. When the key is present,
            ' only the first value in its group is used.
            If groupbuff IsNot Nothing Then
                lblTotalLotLengthLeft.Text = CStr(groupbuff.AsArray()(0).Value)
            End If

            groupbuff = ceResultBuffer.GetGroup(value, "frontwidthalongsetback")
            If groupbuff IsNot Nothing Then
                txtFrontWidthalongSetback.Text = CStr(groupbuff.AsArray()(0).Value)
            End If
            groupbuff = ceResultBuffer.GetGroup(value, "setbackosdistance")
            If groupbuff IsNot Nothing Then
                txtSetbackOSDistance.Text = CStr(groupbuff.AsArray()(0).Value)
            End If
            groupbuff = ceResultBuffer.GetGroup(value, "backwidth")
            If groupbuff IsNot Nothing Then
                txtBackWidth.Text = CStr(groupbuff.AsArray()(0).Value)
            End If

            groupbuff = ceResultBuffer.GetGroup(value, "approxarea")
            If groupbuff IsNot Nothing Then
                lblApproxArea.Text = CStr(groupbuff.AsArray()(0).Value)
            End If

            'now cycle through the whole set of lot lines
            Dim i As Integer
            Dim subbuffer As ResultBuffer
            ' Only groups "1" through "6" are read. A buffer written from a grid with 8 rows
            ' restores just its first six. A missing number is skipped and the loop goes on, so
            ' groups "1" and "3" become grid rows 0 and 1.
            For i = 1 To 6
                groupbuff = ceResultBuffer.GetGroup(value, CStr(i))

                If groupbuff IsNot Nothing Then
                    ' A key missing from a group leaves its value Nothing, or False for the booleans.
                    Dim _setback As String = Nothing, _redos As String = Nothing, _redwidth As String = Nothing
                    Dim _redlabel As Boolean = False
                    Dim _yellowos As String = Nothing, _yellowwidth As String = Nothing
                    Dim _yellowlabel As Boolean = False
                    Dim _cyanos As String = Nothing, _cyanwidth As String = Nothing
                    Dim _cyanlabel As Boolean = False

                    ' Each field is looked up separately, so a row group holding only some keys
                    ' still yields a row with the rest left at their defaults.
                    subbuffer = ceResultBuffer.GetGroup(groupbuff, "setback")
                    If subbuffer IsNot Nothing Then _setback = CStr(subbuffer.AsArray()(0).Value)
                    subbuffer = ceResultBuffer.GetGroup(groupbuff, "redos")
                    If subbuffer IsNot Nothing Then _redos = CStr(subbuffer.AsArray()(0).Value)
                    subbuffer = ceResultBuffer.GetGroup(groupbuff, "redwidth")
                    If subbuffer IsNot Nothing Then _redwidth = CStr(subbuffer.AsArray()(0).Value)
                    subbuffer = ceResultBuffer.GetGroup(groupbuff, "redlabel")
                    If subbuffer IsNot Nothing Then _redlabel = CBool(subbuffer.AsArray()(0).Value)

                    subbuffer = ceResultBuffer.GetGroup(groupbuff, "yellowos")
                    If subbuffer IsNot Nothing Then _yellowos = CStr(subbuffer.AsArray()(0).Value)
                    subbuffer = ceResultBuffer.GetGroup(groupbuff, "yellowwidth")
                    If subbuffer IsNot Nothing Then _yellowwidth = CStr(subbuffer.AsArray()(0).Value)
                    subbuffer = ceResultBuffer.GetGroup(groupbuff, "yellowlabel")
                    If subbuffer IsNot Nothing Then _yellowlabel = CBool(subbuffer.AsArray()(0).Value)

                    subbuffer = ceResultBuffer.GetGroup(groupbuff, "cyanos")
                    If subbuffer IsNot Nothing Then _cyanos = CStr(subbuffer.AsArray()(0).Value)
                    subbuffer = ceResultBuffer.GetGroup(groupbuff, "cyanwidth")
                    If subbuffer IsNot Nothing Then _cyanwidth = CStr(subbuffer.AsArray()(0).Value)
                    subbuffer = ceResultBuffer.GetGroup(groupbuff, "cyanlabel")
                    If subbuffer IsNot Nothing Then _cyanlabel = CBool(subbuffer.AsArray()(0).Value)

                    Dim drinput As New DataGridViewRow
                    ' Rows are appended to whatever the grid already holds. The setter never
                    ' clears the grid, so setting Arguments twice on the same form adds the rows
                    ' twice.
                    Dim rowindex As Integer = dginfo.Rows.Add()
                    drinput = dginfo.Rows(rowindex)

                    ' Cells are addressed by column name, so the grid must have columns with
                    ' exactly these ten names. The getter relies on the same names.
                    drinput.Cells("setback").Value = _setback
                    drinput.Cells("redos").Value = _redos
                    drinput.Cells("redwidth").Value = _redwidth
                    drinput.Cells("redlabel").Value = _redlabel

                    drinput.Cells("yellowos").Value = _yellowos
                    drinput.Cells("yellowwidth").Value = _yellowwidth
                    drinput.Cells("yellowlabel").Value = _yellowlabel

                    drinput.Cells("cyanos").Value = _cyanos
                    drinput.Cells("cyanwidth").Value = _cyanwidth
                    drinput.Cells("cyanlabel").Value = _cyanlabel
                End If

            Next
        End Set
    End Property

    ''' <summary>
    ''' OK, like every button below, only records its code and hides the form. Any action the code
    ''' calls for happens wherever Arguments is read.
    ''' </summary>
    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        _ReturnCode = "OK"
        Me.Hide()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        _ReturnCode = "CANCEL"
        Me.Hide()
    End Sub

    Private Sub cmdPrepBack_Click(sender As Object, e As EventArgs) Handles cmdPrepBack.Click
        _ReturnCode = "PREPBACK"
        Me.Hide()
    End Sub

    Private Sub cmdPrepFront_Click(sender As Object, e As EventArgs) Handles cmdPrepFront.Click
        _ReturnCode = "PREPFRONT"
        Me.Hide()
    End Sub

    ''' <summary>
    ''' The pick and prep codes hide the form without clearing any fields. If the same instance is
    ''' shown again, the user's entries are still in place.
    ''' </summary>
    Private Sub cmdPickBackPoint_Click(sender As Object, e As EventArgs) Handles cmdPickBackPoint.Click
        _ReturnCode = "PICKBACKPOINT"
        Me.Hide()
    End Sub

    Private Sub cmdPickFrontPoint_Click(sender As Object, e As EventArgs) Handles cmdPickFrontPoint.Click
        _ReturnCode = "PICKFRONTPOINT"
        Me.Hide()
    End Sub

    Private Sub frmLotLine_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Help is reported through the return code in the same way, rather than being handled inside
    ''' the form.
    ''' </summary>
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        _ReturnCode = "HELP"
        Me.Hide()
    End Sub
End Class
