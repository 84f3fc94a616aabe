' A Windows Forms dialog, run inside AutoCAD, that edits nine parallel line rows: four left, a
' center and four right. Each row has an on flag, an offset, an elevation or grade value, a layer
' and, in gutter mode, an end-block flag; gutter mode also adds four entity picks. The caller
' fills qGL_Data with an association list before showing the form, and the Load handler reads file
' paths, the gutter switch and stored defaults from it, then fills the layer lists from the
' drawing. The user can load and save the rows as a nine-line comma-separated .m3d or .g3d text
' file, copy left rows onto the right, and pick entities. OK packs everything into qGL_RetVal as a
' nested Lisp list for the caller, and Cancel sets it to Nothing. qGL_isGutter, set through
' IsGutter, decides which controls are visible, which file extension is used and whether block
' flags are read or written.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Public Class frmInput
    ''' <summary>
    ''' Result read by the caller after the form closes. Load seeds it with a single nil, OK
    ''' replaces it with the full nested list, and Cancel sets it to Nothing, so the three outcomes
    ''' can be told apart.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer
    ''' <summary>
    ''' Association list that must be assigned before the form loads. Load looks up the keys
    ''' qGL_FileIn, qGL_FileOut, isGutter and adu_3d_pl_default_more in it through
    ''' solleRen_CleanAssoc.
    ''' </summary>
    Public qGL_Data() As TypedValue
    ''' <summary>
    ''' Read path. Load takes it from qGL_Data, cmdRead replaces it after reading an existing file,
    ''' and OK returns it so a later call can propose the same file again.
    ''' </summary>
    Public qGL_FileIn As String = ""
    ''' <summary>
    ''' Save path, kept the same way as qGL_FileIn but replaced by cmdSave whenever the save dialog
    ''' is confirmed.
    ''' </summary>
    Public qGL_FileOut As String = ""
    ''' <summary>
    ''' The four pick fields hold an entity handle as an upper-case hexadecimal string, or an empty
    ''' string when nothing was picked. They start empty on every form instance, only the gutter
    ''' pick buttons set them, and OK returns all four as key/value pairs.
    ''' </summary>
    Public qGL_PickLeft1 As String = ""
    Public qGL_PickLeft2 As String = ""
    Public qGL_PickRight1 As String = ""
    Public qGL_PickRight2 As String = ""
    ''' <summary>
    ''' 1 for gutter mode and 0 otherwise. IsGutter is its Boolean view; the file handlers and the
    ''' block-flag conversions test the integer directly.
    ''' </summary>
    Private qGL_isGutter As Integer = 0
    ''' <summary>
    ''' Stored defaults after the first and last entries are removed in Load. Indexes 0 to 26 hold
    ''' offset, elevation and layer triples for rows L4, L3, L2, L1, center, R1, R2, R3, R4, and
    ''' indexes 27 to 35 hold the nine on flags in the same row order, which is the order OK writes
    ''' after the adu_3d_pl_default_more key.
    ''' </summary>
    Public qGL_InitArrray As New ArrayList
    ''' <summary>
    '''  Get or sets qGL_isGutter
    '''  NOTE : IsGutter changes the Label of the Input dialoge
    ''' </summary>
    Public Property IsGutter() As Boolean
        Get
            ' Any stored value other than 1 reads as False.
            Return qGL_isGutter = 1
        End Get

        Set(ByVal value As Boolean)
            If value = True Then
                qGL_isGutter = 1
            Else
                qGL_isGutter = 0
            End If
            ' Besides storing the mode, the setter shows or hides the gutter-only controls: the
            ' eight end-block checkboxes, the four pick buttons and Label3. It only changes
            ' visibility; enabling these controls happens in Load and in the row CheckedChanged
            ' handlers.
            chkL4B.Visible = value
            chkL3B.Visible = value
            chkL2B.Visible = value
            chkL1B.Visible = value
            chkR1B.Visible = value
            chkR2B.Visible = value
            chkR3B.Visible = value
            chkR4B.Visible = value

            gbnPickR.Visible = value
            gbnPickR2.Visible = value
            gbnPickL.Visible = value
            gbnPickL2.Visible = value
            Label3.Visible = value

            If value = True Then
                Label2.Text = "Grade" ' Label names for eleation fields change for gutter
            Else
                Label2.Text = "Elev Diff"
            End If

        End Set
    End Property

    ''' <summary>
    ''' Builds the result as one outer Lisp list holding six (key value) pairs for the two paths and
    ''' the four picks, then an adu_3d_pl_default_more list of 27 strings and 9 T/nil flags, then a
    ''' BlockAtEnd list. The form closes afterwards. Every ListBegin here has a matching ListEnd, so
    ''' any new entry must keep the pairs balanced.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim qLayer As String
        ' The buffer left by Load, which holds a single nil, or by an earlier OK is disposed and
        ' replaced, so the result holds only this run's data.
        qGL_RetVal.Dispose()
        qGL_RetVal = New ResultBuffer
        ' This outer list is closed by the last ListEnd of the handler; the next ListBegin opens
        ' the first key/value pair.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qLayer = "qGL_FileIn"
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, qLayer))
        qLayer = qGL_FileIn
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, qLayer))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qLayer = "qGL_FileOut"
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, qLayer))
        qLayer = qGL_FileOut
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, qLayer))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qLayer = "qGL_PickLeft1"
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, qLayer))
        qLayer = qGL_PickLeft1
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, qLayer))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qLayer = "qGL_PickLeft2"
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, qLayer))
        qLayer = qGL_PickLeft2
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, qLayer))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qLayer = "qGL_PickRight1"
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, qLayer))
        qLayer = qGL_PickRight1
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, qLayer))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qLayer = "qGL_PickRight2"
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, qLayer))
        qLayer = qGL_PickRight2
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, qLayer))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        ' 4 Left
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        ' Rows run from the outermost left to the outermost right, each as offset, elevation and
        ' layer text taken straight from the controls, so empty or non-numeric text is passed on
        ' unchanged. Load reads the same order back at indexes 0 to 26.
        qLayer = "adu_3d_pl_default_more"
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, qLayer))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtL4O.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtL4E.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtL4L.Text))
        ' 3 Left
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtL3O.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtL3E.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtL3L.Text))
        ' 2 Left
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtL2O.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtL2E.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtL2L.Text))
        ' 1 Left
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtL1O.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtL1E.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtL1L.Text))
        'Center
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtCLO.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtCLE.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtCLL.Text))
        'right 1
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtR1O.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtR1E.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtR1L.Text))
        'right 2
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtR2O.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtR2E.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtR2L.Text))
        'right 3
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtR3O.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtR3E.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtR3L.Text))
        'right 4
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtR4O.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtR4E.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtR4L.Text))
        ' L4
        If chkL4.Checked = True Then
            ' Nine flags follow in the same row order. A checked row gives T and an unchecked one
            ' gives nil, so the list always has 36 items after the key.
            qGL_RetVal.Add(New TypedValue(LispDataType.T_atom, chkL4.Checked))
        Else
            qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        End If
        If chkL3.Checked = True Then
            qGL_RetVal.Add(New TypedValue(LispDataType.T_atom, chkL3.Checked))
        Else
            qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        End If
        If chkL2.Checked = True Then
            qGL_RetVal.Add(New TypedValue(LispDataType.T_atom, chkL2.Checked))
        Else
            qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        End If
        If chkL1.Checked = True Then
            qGL_RetVal.Add(New TypedValue(LispDataType.T_atom, chkL1.Checked))
        Else
            qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        End If
        If chkCL.Checked = True Then
            qGL_RetVal.Add(New TypedValue(LispDataType.T_atom, chkCL.Checked))
        Else
            qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        End If

        If chkR1.Checked = True Then
            qGL_RetVal.Add(New TypedValue(LispDataType.T_atom, chkR1.Checked))
        Else
            qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        End If
        If chkR2.Checked = True Then
            qGL_RetVal.Add(New TypedValue(LispDataType.T_atom, chkR2.Checked))
        Else
            qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        End If
        If chkR3.Checked = True Then
            qGL_RetVal.Add(New TypedValue(LispDataType.T_atom, chkR3.Checked))
        Else
            qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        End If
        If chkR4.Checked = True Then
            qGL_RetVal.Add(New TypedValue(LispDataType.T_atom, chkR4.Checked))
        Else
            qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        End If

        ' Closes the adu_3d_pl_default_more list opened before the L4 row.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        ' BlockAtEnd has nine slots in row order, 1.0 or 0.0 for each side row. They use the plain
        ' conversion, so they are written whether or not gutter mode is on, and a hidden checkbox
        ' still contributes its Checked state.
        qLayer = "BlockAtEnd"
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, qLayer))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, qF_Bool1OrO(chkL4B.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, qF_Bool1OrO(chkL3B.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, qF_Bool1OrO(chkL2B.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, qF_Bool1OrO(chkL1B.Checked)))

        ' The center row has no end-block checkbox. Its slot holds nil so that R1 to R4 stay at
        ' positions six to nine after the key.
        qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, qF_Bool1OrO(chkR1B.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, qF_Bool1OrO(chkR2B.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, qF_Bool1OrO(chkR3B.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, qF_Bool1OrO(chkR4B.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        ' Closes the outer list opened at the start of the handler.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))

        Me.Close()
    End Sub
    ''' <summary>
    ''' Copies each left row onto the right row at the same distance from the center (L1 to R1
    ''' through L4 to R4): flag, offset, elevation, layer selection and end-block flag. Offsets are
    ''' copied as they are with no sign change. The center row and the left rows are not modified.
    ''' </summary>
    Private Sub btnMirror_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMirror.Click
        chkR1.Checked = chkL1.Checked             'right1
        txtR1O.Value = txtL1O.Value
        txtR1E.Value = txtL1E.Value
        ' The layer is copied by index. This matches the same name because Load fills every layer
        ' list from one array in one order.
        txtR1L.SelectedIndex = txtL1L.SelectedIndex
        chkR1B.Checked = chkL1B.Checked

        chkR2.Checked = chkL2.Checked            'right2
        txtR2O.Value = txtL2O.Value
        txtR2E.Value = txtL2E.Value
        txtR2L.SelectedIndex = txtL2L.SelectedIndex
        chkR2B.Checked = chkL2B.Checked

        chkR3.Checked = chkL3.Checked            'right3
        txtR3O.Value = txtL3O.Value
        txtR3E.Value = txtL3E.Value
        txtR3L.SelectedIndex = txtL3L.SelectedIndex
        chkR3B.Checked = chkL3B.Checked

        chkR4.Checked = chkL4.Checked            'right4
        txtR4O.Value = txtL4O.Value
        txtR4E.Value = txtL4E.Value
        txtR4L.SelectedIndex = txtL4L.SelectedIndex
        chkR4B.Checked = chkL4B.Checked

    End Sub

    ''' <summary>
    ''' Nothing, rather than an empty buffer, is what tells the caller the dialog was cancelled.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        qGL_RetVal = Nothing
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs once when the form is shown, and qGL_Data must already be set. The order matters:
    ''' gutter mode is set before the gutter controls are enabled, and the layer lists are filled
    ''' before stored layer names are selected in them.
    ''' </summary>
    Private Sub frmInput_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim qArr As ArrayList
        Dim qResList As List(Of String)
        ' Default result if the form closes without OK or Cancel running.
        qGL_RetVal.Add(New TypedValue(LispDataType.Nil))

        '==============================================================
        qArr = New ArrayList
        qArr.Clear()
        qArr = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "qGL_FileIn")
        ' When a lookup gives no items, or a first item of Nothing, the field keeps its current
        ' value.
        If qArr.Count > 0 Then
            If Not qArr(0) Is Nothing Then
                qGL_FileIn = qArr(0).ToString
            End If
        End If
        '
        qArr.Clear()
        qArr = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "qGL_FileOut")
        If qArr.Count > 0 Then
            If Not qArr(0) Is Nothing Then
                qGL_FileOut = qArr(0).ToString
            End If
        End If
        '= Is Gutter ======================================
        qArr.Clear()
        qArr = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "isGutter")
        ' Only 0 and 1 switch the mode. Any other value leaves IsGutter unset, so its setter does
        ' not run and the controls keep their designer state.
        If qArr(0) = 0 Then
            Me.IsGutter = False
        ElseIf qArr(0) = 1 Then
            Me.IsGutter = True
        End If
        '====================================================
        qArr.Clear()
        qArr = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "adu_3d_pl_default_more")
        If qArr.Count > 0 Then
            If Not qArr(0) Is Nothing Then
                ' qGL_InitArrray and qArr refer to the same ArrayList, so the two removals below
                ' also shift qGL_InitArrray. Afterwards index 0 is the L4 offset.
                qGL_InitArrray = qArr
                qArr.RemoveAt(0)
                qArr.RemoveAt(qArr.Count - 1)
            End If
        End If

        '==============================================================
        If qGL_isGutter = 1 Then
            ' In gutter mode the pick buttons and end-block checkboxes are enabled here. After
            ' this, each row's CheckedChanged handler enables or disables that row's end-block
            ' checkbox as the row is toggled.
            gbnPickL2.Enabled = True
            gbnPickL.Enabled = True
            gbnPickR2.Enabled = True
            gbnPickR.Enabled = True
            chkL1B.Enabled = True
            chkL2B.Enabled = True
            chkL3B.Enabled = True
            chkL4B.Enabled = True
            chkR1B.Enabled = True
            chkR2B.Enabled = True
            chkR3B.Enabled = True
            chkR4B.Enabled = True

        End If
        'the list of existing layers'
        qResList = qM_AutoCADcommands.solleRen_GetAllLayers

        Dim acCurDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        ' Each layer list receives every layer in the drawing, with the current layer (CLAYER)
        ' selected. If IndexOf finds no match it returns -1, which leaves that list with no
        ' selection.
        Dim qCurrentLayer As String = Application.GetSystemVariable("CLAYER").ToString
        Dim qLayerArray() As String = qResList.ToArray
        txtL1L.Items.AddRange(qLayerArray)
        txtL1L.SelectedIndex = txtL1L.Items.IndexOf(qCurrentLayer)

        txtL2L.Items.AddRange(qLayerArray)
        txtL2L.SelectedIndex = txtL2L.Items.IndexOf(qCurrentLayer)

        txtL3L.Items.AddRange(qLayerArray)
        txtL3L.SelectedIndex = txtL3L.Items.IndexOf(qCurrentLayer)

        txtL4L.Items.AddRange(qLayerArray)
        txtL4L.SelectedIndex = txtL4L.Items.IndexOf(qCurrentLayer)

        txtCLL.Items.AddRange(qLayerArray)
        txtCLL.SelectedIndex = txtCLL.Items.IndexOf(qCurrentLayer)

        txtR1L.Items.AddRange(qLayerArray)
        txtR1L.SelectedIndex = txtR1L.Items.IndexOf(qCurrentLayer)

        txtR2L.Items.AddRange(qLayerArray)
        txtR2L.SelectedIndex = txtR2L.Items.IndexOf(qCurrentLayer)

        txtR3L.Items.AddRange(qLayerArray)
        txtR3L.SelectedIndex = txtR3L.Items.IndexOf(qCurrentLayer)

        txtR4L.Items.AddRange(qLayerArray)
        txtR4L.SelectedIndex = txtR4L.Items.IndexOf(qCurrentLayer)

        ' Stored defaults overwrite what was set above. An empty list, or a first item of Nothing,
        ' leaves the current-layer selections and the designer values in place.
        If qGL_InitArrray.Count > 0 Then
            If Not qGL_InitArrray(0) Is Nothing Then
                Dim qlayer As String
                ' Each row reads three consecutive entries. For example, the L3 row reads indexes
                ' 3, 4 and 5 as offset, elevation and layer, and R4 reads 24, 25 and 26.
                txtL4O.Text = qGL_InitArrray(0).ToString
                txtL4E.Text = qGL_InitArrray(1).ToString
                qlayer = qGL_InitArrray(2).ToString
                ' A stored layer that still exists is selected in the list. A layer no longer in
                ' the drawing keeps the current-layer selection.
                If qResList.Contains(qlayer) Then
                    txtL4L.SelectedIndex = txtL4L.Items.IndexOf(qlayer)
                End If
                txtL3O.Text = qGL_InitArrray(3).ToString
                txtL3E.Text = qGL_InitArrray(4).ToString
                qlayer = qGL_InitArrray(5).ToString
                If qResList.Contains(qlayer) Then
                    txtL3L.SelectedIndex = txtL3L.Items.IndexOf(qlayer)
                End If
                txtL2O.Text = qGL_InitArrray(6).ToString
                txtL2E.Text = qGL_InitArrray(7).ToString
                qlayer = qGL_InitArrray(8).ToString
                If qResList.Contains(qlayer) Then
                    txtL2L.SelectedIndex = txtL2L.Items.IndexOf(qlayer)
                End If
                txtL1O.Text = qGL_InitArrray(9).ToString
                txtL1E.Text = qGL_InitArrray(10).ToString
                qlayer = qGL_InitArrray(11).ToString
                If qResList.Contains(qlayer) Then
                    txtL1L.SelectedIndex = txtL1L.Items.IndexOf(qlayer)
                End If

                txtCLO.Text = qGL_InitArrray(12).ToString
                txtCLE.Text = qGL_InitArrray(13).ToString
                qlayer = qGL_InitArrray(14).ToString
                If qResList.Contains(qlayer) Then
                    txtCLL.SelectedIndex = txtCLL.Items.IndexOf(qlayer)
                End If

                txtR1O.Text = qGL_InitArrray(15).ToString
                txtR1E.Text = qGL_InitArrray(16).ToString
                qlayer = qGL_InitArrray(17).ToString
                If qResList.Contains(qlayer) Then
                    txtR1L.SelectedIndex = txtR1L.Items.IndexOf(qlayer)
                End If

                txtR2O.Text = qGL_InitArrray(18).ToString
                txtR2E.Text = qGL_InitArrray(19).ToString
                qlayer = qGL_InitArrray(20).ToString
                If qResList.Contains(qlayer) Then
                    txtR2L.SelectedIndex = txtR2L.Items.IndexOf(qlayer)
                End If

                txtR3O.Text = qGL_InitArrray(21).ToString
                txtR3E.Text = qGL_InitArrray(22).ToString
                qlayer = qGL_InitArrray(23).ToString
                If qResList.Contains(qlayer) Then
                    txtR3L.SelectedIndex = txtR3L.Items.IndexOf(qlayer)
                End If

                txtR4O.Text = qGL_InitArrray(24).ToString
                txtR4E.Text = qGL_InitArrray(25).ToString
                qlayer = qGL_InitArrray(26).ToString
                If qResList.Contains(qlayer) Then
                    txtR4L.SelectedIndex = txtR4L.Items.IndexOf(qlayer)
                End If

                ' The flags at 27 to 35 follow the row order L4, L3, L2, L1, center, R1 to R4, so
                ' 31 is the center. Only True sets a checkbox; a stored False leaves the checkbox
                ' as it was rather than clearing it.
                If qGL_InitArrray(31) = True Then chkCL.Checked = True
                If qGL_InitArrray(32) = True Then chkR1.Checked = True
                If qGL_InitArrray(30) = True Then chkL1.Checked = True
                If qGL_InitArrray(29) = True Then chkL2.Checked = True
                If qGL_InitArrray(33) = True Then chkR2.Checked = True
                If qGL_InitArrray(28) = True Then chkL3.Checked = True
                If qGL_InitArrray(34) = True Then chkR3.Checked = True
                If qGL_InitArrray(27) = True Then chkL4.Checked = True
                If qGL_InitArrray(35) = True Then chkR4.Checked = True

            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks all nine row flags. Each change fires that row's CheckedChanged handler, which
    ''' enables the row's inputs.
    ''' </summary>
    Private Sub cmdAll_Click(sender As Object, e As EventArgs) Handles cmdAll.Click
        chkCL.Checked = True
        chkL1.Checked = True
        chkR1.Checked = True
        chkL2.Checked = True
        chkR2.Checked = True
        chkL3.Checked = True
        chkR3.Checked = True
        chkL4.Checked = True
        chkR4.Checked = True
    End Sub

    ''' <summary>
    ''' Clears all nine row flags, and the CheckedChanged handlers then disable the matching row
    ''' inputs.
    ''' </summary>
    Private Sub cmdUnAll_Click(sender As Object, e As EventArgs) Handles cmdUnAll.Click
        chkCL.Checked = False
        chkL1.Checked = False
        chkR1.Checked = False
        chkL2.Checked = False
        chkR2.Checked = False
        chkL3.Checked = False
        chkR3.Checked = False
        chkL4.Checked = False
        chkR4.Checked = False
    End Sub

    ''' <summary>
    ''' Loads the nine rows from a text file chosen in an open dialog. The dialog starts in a tpl
    ''' folder beside lds3.vlx when the support search finds that file, and otherwise at the
    ''' proposed path itself. The proposed name comes from qGL_FileIn with its extension adjusted to
    ''' the mode, or from the drawing name.
    ''' </summary>
    Private Sub cmdRead_Click(sender As Object, e As EventArgs) Handles cmdRead.Click
        Dim qstr As String = qGL_FileIn
        Dim qStrType As String
        ' The current drawing's database is passed to FindFile, which uses it for the support-path
        ' search.
        Dim qDwg As Database = ceDatabase.GetCurDwg
        Dim qTPLpath As String

        Try
            ' Any failure here is swallowed, leaving qTPLpath Nothing, which makes the dialog
            ' start at the proposed file path instead.
            qTPLpath = HostApplicationServices.Current.FindFile("lds3.vlx", qDwg, FindFileHint.Default)
        Catch ex As Exception
        End Try

        If qTPLpath IsNot Nothing Then
            qTPLpath = System.IO.Path.GetFullPath(qTPLpath)
            qTPLpath = System.IO.Path.GetDirectoryName(qTPLpath)
            ' For example, lds3.vlx found at C:\Apps\lds3.vlx gives C:\Apps\tpl.
            qTPLpath = qTPLpath & "\tpl"
        End If

        If qGL_isGutter = 1 Then ' is Gutter
            ' The extension follows the mode: g3d for gutter and m3d otherwise. String.Replace
            ' swaps every occurrence, so C:\jobs\a.m3d becomes C:\jobs\a.g3d in gutter mode.
            qStrType = "g3d"
            If qstr.Contains(".m3d") Then qstr = qstr.Replace(".m3d", ".g3d")
        Else
            qStrType = "m3d"
            If qstr.Contains(".g3d") Then qstr = qstr.Replace(".g3d", ".m3d")
        End If

        ' An empty or missing file falls back to the drawing's folder and name with the mode's
        ' extension. For example, DWGPREFIX C:\jobs\ and DWGNAME site.dwg give C:\jobs\site.m3d
        ' outside gutter mode.
        If qstr = "" Or (Not IO.File.Exists(qstr)) Then
            qstr = Application.GetSystemVariable("DWGPREFIX").ToString & System.IO.Path.GetFileNameWithoutExtension(Application.GetSystemVariable("DWGNAME").ToString) & "." & qStrType
        End If

        Using qFileDialog As New System.Windows.Forms.OpenFileDialog
            If qTPLpath Is Nothing Then
                qFileDialog.InitialDirectory = qstr
            Else
                qFileDialog.InitialDirectory = qTPLpath
            End If
            qFileDialog.FileName = qstr
            ' Filter index 1 preselects the mode's own extension.
            qFileDialog.Filter = qStrType & "  files (*." & qStrType & ")|*." & qStrType & "|All files (*.*)|*.*"
            qFileDialog.FilterIndex = 1
            qFileDialog.RestoreDirectory = True
            If qFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then

                ' End-block flags are cleared before reading, so rows whose lines have only four
                ' fields end up unchecked.
                chkL1B.Checked = False
                chkL2B.Checked = False
                chkL3B.Checked = False
                chkL4B.Checked = False
                chkR1B.Checked = False
                chkR2B.Checked = False
                chkR3B.Checked = False
                chkR4B.Checked = False

                Dim qStr2 As String = qFileDialog.FileName

                Dim qArrEle2() As String
                ' If the chosen file does not exist, nothing changes except the end-block flags
                ' that were just cleared.
                If IO.File.Exists(qStr2) Then
                    Dim qArrData2() As String = System.IO.File.ReadAllLines(qStr2)
                    qGL_FileIn = qStr2
                    ' The file is expected to hold at least nine lines in the order cmdSave writes
                    ' them: L4, L3, L2, L1, center, R1, R2, R3, R4. Each line is
                    ' flag,offset,elevation,layer with an optional fifth block field, and lines
                    ' past the ninth are ignored. The center row, index 4, is read first.
                    qArrEle2 = qArrData2(4).Split(",")

                    ' Only the exact text 1 turns a row on. Anything else, such as 0, 1.0 or " 1",
                    ' turns it off.
                    If qArrEle2(0) = "1" Then
                        chkCL.Checked = True
                    Else
                        chkCL.Checked = False
                    End If
                    txtCLO.Text = qArrEle2(1)
                    txtCLE.Text = qArrEle2(2)
                    txtCLL.Text = qArrEle2(3)

                    qArrEle2 = qArrData2(3).Split(",")
                    If qArrEle2(0) = "1" Then
                        chkL1.Checked = True
                    Else
                        chkL1.Checked = False
                    End If

                    txtL1O.Text = qArrEle2(1)
                    txtL1E.Text = qArrEle2(2)
                    txtL1L.Text = qArrEle2(3)
                    If qArrEle2.Length > 4 Then  ' for compatibility with older commands
                        ' The fifth field is parsed with CInt and becomes True only when it is 1
                        ' and the form is in gutter mode, so a non-gutter form ignores stored
                        ' block flags.
                        chkL1B.Checked = qF_IntToBoolIsGutter(CInt(qArrEle2(4)))
                    End If
                    ' L2
                    qArrEle2 = qArrData2(2).Split(",")
                    If qArrEle2(0) = "1" Then
                        chkL2.Checked = True
                    Else
                        chkL2.Checked = False
                    End If

                    txtL2O.Text = qArrEle2(1)
                    txtL2E.Text = qArrEle2(2)
                    txtL2L.Text = qArrEle2(3)
                    If qArrEle2.Length > 4 Then  ' for compatibility with older commands
                        chkL2B.Checked = qF_IntToBoolIsGutter(CInt(qArrEle2(4)))
                    End If

                    ' L3
                    qArrEle2 = qArrData2(1).Split(",")
                    If qArrEle2(0) = "1" Then
                        chkL3.Checked = True
                    Else
                        chkL3.Checked = False
                    End If

                    txtL3O.Text = qArrEle2(1)
                    txtL3E.Text = qArrEle2(2)
                    txtL3L.Text = qArrEle2(3)
                    If qArrEle2.Length > 4 Then  ' for compatibility with older commands
                        chkL3B.Checked = qF_IntToBoolIsGutter(CInt(qArrEle2(4)))
                    End If

                    ' L4
                    qArrEle2 = qArrData2(0).Split(",")
                    If qArrEle2(0) = "1" Then
                        chkL4.Checked = True
                    Else
                        chkL4.Checked = False
                    End If

                    txtL4O.Text = qArrEle2(1)
                    txtL4E.Text = qArrEle2(2)
                    txtL4L.Text = qArrEle2(3)
                    If qArrEle2.Length > 4 Then  ' for compatibility with older commands
                        chkL4B.Checked = qF_IntToBoolIsGutter(CInt(qArrEle2(4)))
                    End If
                    ' R1
                    qArrEle2 = qArrData2(5).Split(",")
                    If qArrEle2(0) = "1" Then
                        chkR1.Checked = True
                    Else
                        chkR1.Checked = False
                    End If

                    txtR1O.Text = qArrEle2(1)
                    txtR1E.Text = qArrEle2(2)
                    txtR1L.Text = qArrEle2(3)
                    If qArrEle2.Length > 4 Then  ' for compatibility with older commands
                        chkR1B.Checked = qF_IntToBoolIsGutter(CInt(qArrEle2(4)))
                    End If
                    ' R2
                    qArrEle2 = qArrData2(6).Split(",")
                    If qArrEle2(0) = "1" Then
                        chkR2.Checked = True
                    Else
                        chkR2.Checked = False
                    End If

                    txtR2O.Text = qArrEle2(1)
                    txtR2E.Text = qArrEle2(2)
                    txtR2L.Text = qArrEle2(3)
                    If qArrEle2.Length > 4 Then  ' for compatibility with older commands
                        chkR2B.Checked = qF_IntToBoolIsGutter(CInt(qArrEle2(4)))
                    End If
                    ' R3
                    qArrEle2 = qArrData2(7).Split(",")
                    If qArrEle2(0) = "1" Then
                        chkR3.Checked = True
                    Else
                        chkR3.Checked = False
                    End If

                    txtR3O.Text = qArrEle2(1)
                    txtR3E.Text = qArrEle2(2)
                    txtR3L.Text = qArrEle2(3)
                    If qArrEle2.Length > 4 Then  ' for compatibility with older commands
                        chkR3B.Checked = qF_IntToBoolIsGutter(CInt(qArrEle2(4)))
                    End If
                    ' R4
                    qArrEle2 = qArrData2(8).Split(",")
                    If qArrEle2(0) = "1" Then
                        chkR4.Checked = True
                    Else
                        chkR4.Checked = False
                    End If

                    txtR4O.Text = qArrEle2(1)
                    txtR4E.Text = qArrEle2(2)
                    txtR4L.Text = qArrEle2(3)
                    If qArrEle2.Length > 4 Then  ' for compatibility with older commands
                        chkR4B.Checked = qF_IntToBoolIsGutter(CInt(qArrEle2(4)))
                    End If

                End If
            End If

        End Using
    End Sub

    ''' <summary>
    ''' Writes the nine rows to a text file chosen in a save dialog, one line per row from L4 to R4,
    ''' in the layout cmdRead reads back.
    ''' </summary>
    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Dim qstr As String
        Dim qStrType As String
        Dim qResLine As String
        Dim qResList As New List(Of String)
        Dim qTempInt As Integer

        If qGL_isGutter = 1 Then ' is Gutter
            qF_Bool1OrO(chkL4B.Checked)
        End If

        If chkL4.Checked = True Then qTempInt = 1 Else qTempInt = 0
        ' For example, a checked L4 row with offset 3.5, elevation -0.15, layer 0 and its block
        ' box checked gives 1,3.5,-0.15,0,1 in gutter mode and 1,3.5,-0.15,0,0 otherwise, because
        ' the fifth field goes through the gutter-aware conversion.
        qResLine = qTempInt.ToString & "," & txtL4O.Text & "," & txtL4E.Text & "," & txtL4L.Text & "," & qF_Bool1OrOIsGutter(chkL4B.Checked).ToString
        qResList.Add(qResLine)

        If chkL3.Checked = True Then qTempInt = 1 Else qTempInt = 0
        qResLine = qTempInt.ToString & "," & txtL3O.Text & "," & txtL3E.Text & "," & txtL3L.Text & "," & qF_Bool1OrOIsGutter(chkL3B.Checked).ToString
        qResList.Add(qResLine)

        If chkL2.Checked = True Then qTempInt = 1 Else qTempInt = 0
        qResLine = qTempInt.ToString & "," & txtL2O.Text & "," & txtL2E.Text & "," & txtL2L.Text & "," & qF_Bool1OrOIsGutter(chkL2B.Checked).ToString
        qResList.Add(qResLine)

        If chkL1.Checked = True Then qTempInt = 1 Else qTempInt = 0
        qResLine = qTempInt.ToString & "," & txtL1O.Text & "," & txtL1E.Text & "," & txtL1L.Text & "," & qF_Bool1OrOIsGutter(chkL1B.Checked).ToString
        qResList.Add(qResLine)

        If chkCL.Checked = True Then qTempInt = 1 Else qTempInt = 0
        ' The center row has no end-block checkbox, so its fifth field is always 0.
        qResLine = qTempInt.ToString & "," & txtCLO.Text & "," & txtCLE.Text & "," & txtCLL.Text & "," & qF_Bool1OrOIsGutter(False).ToString
        qResList.Add(qResLine)

        If chkR1.Checked = True Then qTempInt = 1 Else qTempInt = 0
        qResLine = qTempInt.ToString & "," & txtR1O.Text & "," & txtR1E.Text & "," & txtR1L.Text & "," & qF_Bool1OrOIsGutter(chkR1B.Checked).ToString
        qResList.Add(qResLine)

        If chkR2.Checked = True Then qTempInt = 1 Else qTempInt = 0
        qResLine = qTempInt.ToString & "," & txtR2O.Text & "," & txtR2E.Text & "," & txtR2L.Text & "," & qF_Bool1OrOIsGutter(chkR2B.Checked).ToString
        qResList.Add(qResLine)

        If chkR3.Checked = True Then qTempInt = 1 Else qTempInt = 0
        qResLine = qTempInt.ToString & "," & txtR3O.Text & "," & txtR3E.Text & "," & txtR3L.Text & "," & qF_Bool1OrOIsGutter(chkR3B.Checked).ToString
        qResList.Add(qResLine)

        If chkR4.Checked = True Then qTempInt = 1 Else qTempInt = 0
        qResLine = qTempInt.ToString & "," & txtR4O.Text & "," & txtR4E.Text & "," & txtR4L.Text & "," & qF_Bool1OrOIsGutter(chkR4B.Checked).ToString
        qResList.Add(qResLine)

        ' The proposed path starts from qGL_FileOut with its extension adjusted to the mode. It
        ' falls back to the drawing's folder and name when the path is empty or its folder does
        ' not exist.
        qstr = qGL_FileOut
        If qGL_isGutter = 1 Then ' is Gutter
            qStrType = "g3d"
            If qstr.Contains(".m3d") Then qstr = qstr.Replace(".m3d", ".g3d")
        Else
            qStrType = "m3d"
            If qstr.Contains(".g3d") Then qstr = qstr.Replace(".g3d", ".m3d")
        End If

        If qstr = "" Then
            qstr = Application.GetSystemVariable("DWGPREFIX").ToString & System.IO.Path.GetFileNameWithoutExtension(Application.GetSystemVariable("DWGNAME").ToString) & "." & qStrType
        Else
            If Not System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(qstr)) Then
                qstr = Application.GetSystemVariable("DWGPREFIX").ToString & System.IO.Path.GetFileNameWithoutExtension(Application.GetSystemVariable("DWGNAME").ToString) & "." & qStrType
            End If
        End If

        Dim qFileDialog = New System.Windows.Forms.SaveFileDialog
        qFileDialog.InitialDirectory = qstr
        qFileDialog.FileName = qstr
        qFileDialog.Filter = qStrType & "  files (*." & qStrType & ")|*." & qStrType & "|All files (*.*)|*.*"
        ' Filter index 2 preselects All files, unlike cmdRead, which preselects the mode's
        ' extension.
        qFileDialog.FilterIndex = 2
        qFileDialog.RestoreDirectory = True

        Using qFileDialog
            If qFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim qstr2 As String
                qstr2 = qFileDialog.FileName
                ' qGL_FileOut is updated before the file is written, and OK returns it.
                qGL_FileOut = qstr2
                Dim writer As System.IO.TextWriter
                ' File.CreateText creates the file or overwrites an existing one, so earlier
                ' contents are replaced by the nine lines.
                writer = IO.File.CreateText(qstr2)
                For Each line As String In qResList
                    writer.WriteLine(line)
                Next
                writer.Flush()
                writer.Close()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Stores the handle of an entity picked in the drawing as the second left pick. The field is
    ''' cleared first, so a cancelled or failed pick leaves it empty rather than keeping an earlier
    ''' handle. Errors are shown in a message box.
    ''' </summary>
    Private Sub gbnPickL2_Click(sender As Object, e As EventArgs) Handles gbnPickL2.Click
        qGL_PickLeft2 = ""
        Try
            Dim entity As PromptEntityResult = Application.DocumentManager.MdiActiveDocument.Editor.GetEntity(vbCrLf & "Please select entity : ")
            If entity.Status <> PromptStatus.OK Then
                Exit Sub
            End If
            ' Hex turns the handle's numeric value into upper-case hexadecimal; for example, 2748
            ' gives ABC.
            qGL_PickLeft2 = Hex(entity.ObjectId.Handle.Value)
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as gbnPickL2_Click, filling the first left pick.
    ''' </summary>
    Private Sub gbnPickL_Click(sender As Object, e As EventArgs) Handles gbnPickL.Click
        qGL_PickLeft1 = ""
        Try
            Dim entity As PromptEntityResult = Application.DocumentManager.MdiActiveDocument.Editor.GetEntity(vbCrLf & "Please select entity : ")
            If entity.Status <> PromptStatus.OK Then
                Exit Sub
            End If
            qGL_PickLeft1 = Hex(entity.ObjectId.Handle.Value)
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as gbnPickL2_Click, filling the first right pick.
    ''' </summary>
    Private Sub gbnPickR_Click(sender As Object, e As EventArgs) Handles gbnPickR.Click
        qGL_PickRight1 = ""
        Try
            Dim entity As PromptEntityResult = Application.DocumentManager.MdiActiveDocument.Editor.GetEntity(vbCrLf & "Please select entity : ")
            If entity.Status <> PromptStatus.OK Then
                Exit Sub
            End If
            qGL_PickRight1 = Hex(entity.ObjectId.Handle.Value)
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as gbnPickL2_Click, filling the second right pick.
    ''' </summary>
    Private Sub gbnPickR2_Click(sender As Object, e As EventArgs) Handles gbnPickR2.Click
        qGL_PickRight2 = ""
        Try
            Dim entity As PromptEntityResult = Application.DocumentManager.MdiActiveDocument.Editor.GetEntity(vbCrLf & "Please select entity : ")
            If entity.Status <> PromptStatus.OK Then
                Exit Sub
            End If
            qGL_PickRight2 = Hex(entity.ObjectId.Handle.Value)
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        End Try
    End Sub

    Public Function qF_Bool1OrO(ByVal q_Bool As Boolean) As Integer
        ''' <summary>
        ''' Convert False True to 0 1 </br>
        ''' will not check for IsGuter or not! use  </br>
        ''' <seealso cref="qF_Bool1OrOIsGutter"/>
        ''' </summary>
        Dim qRes As Integer
        ' OK stores this result as a Double, so the Lisp side receives 1.0 or 0.0.
        If q_Bool = True Then
            qRes = 1
        Else
            qRes = 0
        End If
        Return qRes
    End Function
    Public Function qF_Bool1OrOIsGutter(ByVal q_Bool As Boolean) As Integer
        ''' <summary>
        ''' Convert False True to 0 1 if isGutter  </br>
        ''' <seealso cref="qF_Bool1OrO"/>
        ''' </summary>
        Dim qRes As Integer
        ' Outside gutter mode the result is 0 whatever the input. True gives 1 in gutter mode and
        ' 0 otherwise, which is how cmdSave writes the fifth field.
        If qGL_isGutter = 1 Then

            qRes = qF_Bool1OrO(q_Bool)
        Else
            qRes = 0
        End If
        Return qRes
    End Function

    Public Function qF_IntToBoolIsGutter(ByVal q_ch As Integer) As Boolean
        ''' <summary>
        ''' Convert 1 to True if and only IsGutter </br>
        ''' this is for compatibility with older commands </br>
        ''' <seealso cref="qF_Bool1OrOIsGutter"/>
        Dim qRes As Boolean
        ' Both conditions must hold: 1 in a non-gutter form gives False, and any value other than
        ' 1 gives False in either mode.
        If qGL_isGutter = 1 And q_ch = 1 Then
            qRes = True
        Else
            qRes = False
        End If
        Return qRes
    End Function


    ''' <summary>
    ''' Both branches locate the help file through the support search. Non-gutter mode opens a named
    ''' topic, while gutter mode opens the file with an empty topic. Any failure, including the file
    ''' not being found, is swallowed, so the button then does nothing.
    ''' </summary>
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        If qGL_isGutter = 0 Then
            Dim qDwg As Database = ceDatabase.GetCurDwg
            Dim qhelpFilePath As String
            Try  ' before this  the file will be in the tpl folder 
                qhelpFilePath = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", qDwg, FindFileHint.Default)
                Help.ShowHelp(CType(Me.cmdHelp, Control), qhelpFilePath, "Multiple_3d_Polylines.htm")
            Catch ex As Exception
            End Try
        Else
            Dim qDwg As Database = ceDatabase.GetCurDwg
            Dim qhelpFilePath As String
            Try  ' before this  the file will be in the tpl folder 
                qhelpFilePath = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", qDwg, FindFileHint.Default)
                Help.ShowHelp(CType(Me.cmdHelp, Control), qhelpFilePath, "")
            Catch ex As Exception
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Enables the row's offset, elevation, layer and end-block controls only while the row is
    ''' checked. The other side rows are handled the same way.
    ''' </summary>
    Private Sub chkL1_CheckedChanged(sender As Object, e As EventArgs) Handles chkL1.CheckedChanged
        txtL1E.Enabled = chkL1.Checked
        txtL1O.Enabled = chkL1.Checked
        txtL1L.Enabled = chkL1.Checked
        chkL1B.Enabled = chkL1.Checked
    End Sub
    Private Sub chkL4_CheckedChanged(sender As Object, e As EventArgs) Handles chkL4.CheckedChanged
        txtL4E.Enabled = chkL4.Checked
        txtL4O.Enabled = chkL4.Checked
        txtL4L.Enabled = chkL4.Checked
        chkL4B.Enabled = chkL4.Checked
    End Sub

    Private Sub chkL3_CheckedChanged(sender As Object, e As EventArgs) Handles chkL3.CheckedChanged
        txtL3E.Enabled = chkL3.Checked
        txtL3O.Enabled = chkL3.Checked
        txtL3L.Enabled = chkL3.Checked
        chkL3B.Enabled = chkL3.Checked
    End Sub

    Private Sub chkL2_CheckedChanged(sender As Object, e As EventArgs) Handles chkL2.CheckedChanged
        txtL2E.Enabled = chkL2.Checked
        txtL2O.Enabled = chkL2.Checked
        txtL2L.Enabled = chkL2.Checked
        chkL2B.Enabled = chkL2.Checked
    End Sub

    ''' <summary>
    ''' Only the elevation and layer controls follow the center flag. The center has no end-block
    ''' checkbox, and its offset control is not toggled here.
    ''' </summary>
    Private Sub chkCL_CheckedChanged(sender As Object, e As EventArgs) Handles chkCL.CheckedChanged
        txtCLE.Enabled = chkCL.Checked
        txtCLL.Enabled = chkCL.Checked
    End Sub

    Private Sub chkR1_CheckedChanged(sender As Object, e As EventArgs) Handles chkR1.CheckedChanged
        txtR1E.Enabled = chkR1.Checked
        txtR1O.Enabled = chkR1.Checked
        txtR1L.Enabled = chkR1.Checked
        chkR1B.Enabled = chkR1.Checked
    End Sub

    Private Sub chkR2_CheckedChanged(sender As Object, e As EventArgs) Handles chkR2.CheckedChanged
        txtR2E.Enabled = chkR2.Checked
        txtR2O.Enabled = chkR2.Checked
        txtR2L.Enabled = chkR2.Checked
        chkR2B.Enabled = chkR2.Checked
    End Sub

    Private Sub chkR3_CheckedChanged(sender As Object, e As EventArgs) Handles chkR3.CheckedChanged
        txtR3E.Enabled = chkR3.Checked
        txtR3O.Enabled = chkR3.Checked
        txtR3L.Enabled = chkR3.Checked
        chkR3B.Enabled = chkR3.Checked
    End Sub

    Private Sub chkR4_CheckedChanged(sender As Object, e As EventArgs) Handles chkR4.CheckedChanged
        txtR4E.Enabled = chkR4.Checked
        txtR4O.Enabled = chkR4.Checked
        txtR4L.Enabled = chkR4.Checked
        chkR4B.Enabled = chkR4.Checked
    End Sub


End Class
