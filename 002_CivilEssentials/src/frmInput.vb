' A dialog that edits nine rows of settings, named L4, L3, L2, L1, CL, R1, R2, R3 and R4, each
' with an on/off flag, an offset, an elevation or grade value and a layer, plus an end-block flag
' and four entity picks that only show in gutter mode. Load fills the fields and controls from the
' caller's typed-value list. The buttons edit the controls, or exchange them with a nine-line
' comma-separated text file. OK packs everything into a LISP-style association list in qGL_RetVal
' and closes the form. The row order L4 to R4 is shared by the input list, the returned list and
' the file, so all three must change together. qGL_isGutter picks the file extension and help
' topic, and decides whether block flags are shown, read and written.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports System.IO
Imports System.Runtime.InteropServices
''' <summary>
''' Load reads qGL_Data, so the caller must fill it before the form loads. The result is left in
''' qGL_RetVal and in the file and pick fields, not in a dialog result.
''' </summary>
Public Class frmInput
    ''' <summary>
    ''' Has three possible final states: a full association list after OK, Nothing after Cancel, or
    ''' the single nil that Load adds if the form is closed any other way.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer
    ''' <summary>
    ''' Input from the caller. Load reads it by key through solleRen_CleanAssoc: "qGL_FileIn",
    ''' "qGL_FileOut", "isGutter" and "adu_3d_pl_default_more".
    ''' </summary>
    Public qGL_Data() As TypedValue
    ''' <summary>
    ''' Set from the input list, replaced by the file chosen in cmdRead_Click, and sent back under
    ''' the same key by OK.
    ''' </summary>
    Public qGL_FileIn As String = ""
    ''' <summary>
    ''' Set from the input list, replaced by the file chosen in cmdSave_Click, and returned by OK.
    ''' </summary>
    Public qGL_FileOut As String = ""
    ''' <summary>
    ''' Each of the four pick fields holds an entity handle as a hex string, or an empty string when
    ''' nothing was picked. All four are returned by OK.
    ''' </summary>
    Public qGL_PickLeft1 As String = ""
    Public qGL_PickLeft2 As String = ""
    Public qGL_PickRight1 As String = ""
    Public qGL_PickRight2 As String = ""
    ''' <summary>
    ''' 1 means gutter mode and 0 means the other mode. It is written only through IsGutter, and the
    ''' helper functions and file routines read it directly.
    ''' </summary>
    Private qGL_isGutter As Integer = 0
    ''' <summary>
    ''' After Load, holds the default-values list with its key and closing entry removed: indices 0
    ''' to 26 are offset, elevation and layer triples for L4 to R4, and indices 27 to 35 are the
    ''' nine flags in the same order.
    ''' </summary>
    Public qGL_InitArrray As New ArrayList

    ''' <summary>
    ''' Setting it stores 1 or 0 in qGL_isGutter and also switches the gutter-only controls, so set
    ''' it through the property rather than the field, or the form and the stored mode disagree.
    ''' </summary>
    Public Property IsGutter As Boolean
        Get
            Return qGL_isGutter = 1
        End Get
        Set(value As Boolean)
            If value Then
                qGL_isGutter = 1
            Else
                qGL_isGutter = 0
            End If

            ' The eight end-block checkboxes only apply in gutter mode. CL has none, which is why
            ' the returned BlockAtEnd list carries a nil in its place.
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

            ' The same E column is labelled as a grade in gutter mode and as an elevation
            ' difference otherwise.
            If value Then Label2.Text = "Grade" Else Label2.Text = "Elev Diff"
        End Set
    End Property
    ''' <summary>
    ''' Replaces qGL_RetVal with a nested list: ((qGL_FileIn file) (qGL_FileOut file) four pick
    ''' pairs (adu_3d_pl_default_more 27 texts 9 flags) (BlockAtEnd 9 entries)). Then it closes the
    ''' form.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' The buffer still holds the nil added in Load, so it is disposed and rebuilt rather than
        ' appended to.
        qGL_RetVal.Dispose()
        qGL_RetVal = New ResultBuffer
        ' The first ListBegin opens the outer list and is closed by the last ListEnd. Each later
        ' ListBegin/ListEnd pair wraps one key and its values.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "qGL_FileIn"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, qGL_FileIn))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "qGL_FileOut"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, qGL_FileOut))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "qGL_PickLeft1"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, qGL_PickLeft1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "qGL_PickLeft2"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, qGL_PickLeft2))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "qGL_PickRight1"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, qGL_PickRight1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "qGL_PickRight2"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, qGL_PickRight2))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        ' The texts follow the row order L4, L3, L2, L1, CL, R1 to R4, with offset, elevation and
        ' layer for each row. Load reads them back by the same positions, so the order here and in
        ' Load must match.
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "adu_3d_pl_default_more"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtL4O.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtL4E.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtL4L.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtL3O.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtL3E.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtL3L.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtL2O.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtL2E.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtL2L.Text))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtL1O.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtL1E.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtL1L.Text))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtCLO.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtCLE.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtCLL.Text))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtR1O.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtR1E.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtR1L.Text))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtR2O.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtR2E.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtR2L.Text))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtR3O.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtR3E.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtR3L.Text))

        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtR4O.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtR4E.Text))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, txtR4L.Text))

        ' Each flag is T when checked and nil when not. They follow the same row order, so after
        ' Load drops the key they land at indices 27 to 35.
        If chkL4.Checked Then qGL_RetVal.Add(New TypedValue(LispDataType.T_atom, chkL4.Checked)) Else qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        If chkL3.Checked Then qGL_RetVal.Add(New TypedValue(LispDataType.T_atom, chkL3.Checked)) Else qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        If chkL2.Checked Then qGL_RetVal.Add(New TypedValue(LispDataType.T_atom, chkL2.Checked)) Else qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        If chkL1.Checked Then qGL_RetVal.Add(New TypedValue(LispDataType.T_atom, chkL1.Checked)) Else qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        If chkCL.Checked Then qGL_RetVal.Add(New TypedValue(LispDataType.T_atom, chkCL.Checked)) Else qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        If chkR1.Checked Then qGL_RetVal.Add(New TypedValue(LispDataType.T_atom, chkR1.Checked)) Else qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        If chkR2.Checked Then qGL_RetVal.Add(New TypedValue(LispDataType.T_atom, chkR2.Checked)) Else qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        If chkR3.Checked Then qGL_RetVal.Add(New TypedValue(LispDataType.T_atom, chkR3.Checked)) Else qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        If chkR4.Checked Then qGL_RetVal.Add(New TypedValue(LispDataType.T_atom, chkR4.Checked)) Else qGL_RetVal.Add(New TypedValue(LispDataType.Nil))


        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        ' Each entry is 1 or 0, stored as a Double, in the same row order. For example, only L2B
        ' and R1B checked gives 0 0 1 0 nil 1 0 0 0.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
        qGL_RetVal.Add(New TypedValue(LispDataType.Text, "BlockAtEnd"))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, qF_Bool1OrO(chkL4B.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, qF_Bool1OrO(chkL3B.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, qF_Bool1OrO(chkL2B.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, qF_Bool1OrO(chkL1B.Checked)))
        ' Stands in for the CL row, which has no end-block checkbox, and keeps the nine positions
        ' lined up with the rows.
        qGL_RetVal.Add(New TypedValue(LispDataType.Nil))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, qF_Bool1OrO(chkR1B.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, qF_Bool1OrO(chkR2B.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, qF_Bool1OrO(chkR3B.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.Double, qF_Bool1OrO(chkR4B.Checked)))
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        ' Closes the outer list opened at the start.
        qGL_RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        Me.Close()
    End Sub

    ''' <summary>
    ''' Copies each left row onto the matching right row (L1 to R1, up to L4 to R4), including the
    ''' flag, values, layer and end-block flag. CL and the left rows are not changed.
    ''' </summary>
    Private Sub btnMirror_Click(sender As Object, e As EventArgs) Handles cmdMirror.Click
        chkR1.Checked = chkL1.Checked
        txtR1O.Value = txtL1O.Value
        txtR1E.Value = txtL1E.Value
        ' Copying the index works because Load fills every layer list with the same layers in the
        ' same order.
        txtR1L.SelectedIndex = txtL1L.SelectedIndex
        chkR1B.Checked = chkL1B.Checked
        chkR2.Checked = chkL2.Checked
        txtR2O.Value = txtL2O.Value
        txtR2E.Value = txtL2E.Value
        txtR2L.SelectedIndex = txtL2L.SelectedIndex
        chkR2B.Checked = chkL2B.Checked
        chkR3.Checked = chkL3.Checked
        txtR3O.Value = txtL3O.Value
        txtR3E.Value = txtL3E.Value
        txtR3L.SelectedIndex = txtL3L.SelectedIndex
        chkR3B.Checked = chkL3B.Checked
        chkR4.Checked = chkL4.Checked
        txtR4O.Value = txtL4O.Value
        txtR4E.Value = txtL4E.Value
        txtR4L.SelectedIndex = txtL4L.SelectedIndex
        chkR4B.Checked = chkL4B.Checked

    End Sub

    ''' <summary>
    ''' Leaving qGL_RetVal as Nothing is how the caller can tell Cancel apart from OK or from a
    ''' plain close.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        qGL_RetVal = Nothing
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs in order: it reads file names, mode and defaults from qGL_Data, fills the layer lists,
    ''' then applies the saved defaults over the current-layer selection.
    ''' </summary>
    Private Sub frmInput_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Gives the result a nil value in case the form is closed without OK or Cancel.
        qGL_RetVal.Add(New TypedValue(LispDataType.Nil))

        'From LISP to dialog
        Dim res As New ArrayList
        'file in file out
        res.Clear()
        ' A missing key or a null first value leaves the field at its empty default.
        res = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "qGL_FileIn")
        If res.Count > 0 Then
            If IsNothing(res(0)) = False Then
                qGL_FileIn = res(0).ToString
            End If
        End If
        res.Clear()
        res = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "qGL_FileOut")
        If res.Count > 0 Then
            If IsNothing(res(0)) = False Then
                qGL_FileOut = res(0).ToString
            End If
        End If
        'check gutter?
        res.Clear()
        res = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "isGutter")
        ' Only 0 or 1 changes the mode. Any other value leaves qGL_isGutter at 0 and the controls
        ' as they were set at design time.
        If res(0) = 0 Then
            IsGutter = False
        ElseIf res(0) = 1 Then
            IsGutter = True
        End If

        res.Clear()
        res = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "adu_3d_pl_default_more")
        If res.Count > 0 Then
            If IsNothing(res(0)) = False Then
                ' qGL_InitArrray and res are the same list, so the two removals below also strip
                ' the key from index 0 and the last entry from qGL_InitArrray.
                qGL_InitArrray = res
                res.RemoveAt(0)
                res.RemoveAt((res.Count - 1))

            End If
        End If
        ' Turns on the pick buttons and end-block checkboxes in gutter mode. A row flag set later
        ' in Load can still change a row's block checkbox through its CheckedChanged handler.
        If qGL_isGutter = 1 Then
            'enable more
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
        ' This layer list is also used further down to check that a saved layer exists before it
        ' is selected.
        Dim listLayers As List(Of String) = qM_AutoCADcommands.solleRen_GetAllLayers
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Dim shortLayerList() As String
        Dim CLAYER As String = Application.GetSystemVariable("CLAYER").ToString
        ' Every one of the nine layer lists gets the same items. Each starts on the current layer
        ' from CLAYER, and IndexOf returns -1 when that layer is not in the list, which leaves
        ' nothing selected.
        shortLayerList = listLayers.ToArray
        txtL1L.Items.AddRange(shortLayerList)
        txtL1L.SelectedIndex = txtL1L.Items.IndexOf(CLAYER)
        txtL2L.Items.AddRange(shortLayerList)
        txtL2L.SelectedIndex = txtL2L.Items.IndexOf(CLAYER)
        txtL3L.Items.AddRange(shortLayerList)
        txtL3L.SelectedIndex = txtL3L.Items.IndexOf(CLAYER)
        txtL4L.Items.AddRange(shortLayerList)
        txtL4L.SelectedIndex = txtL4L.Items.IndexOf(CLAYER)
        txtCLL.Items.AddRange(shortLayerList)
        txtCLL.SelectedIndex = txtCLL.Items.IndexOf(CLAYER)
        txtR1L.Items.AddRange(shortLayerList)
        txtR1L.SelectedIndex = txtR1L.Items.IndexOf(CLAYER)
        txtR2L.Items.AddRange(shortLayerList)
        txtR2L.SelectedIndex = txtR2L.Items.IndexOf(CLAYER)
        txtR3L.Items.AddRange(shortLayerList)
        txtR3L.SelectedIndex = txtR3L.Items.IndexOf(CLAYER)
        txtR4L.Items.AddRange(shortLayerList)
        txtR4L.SelectedIndex = txtR4L.Items.IndexOf(CLAYER)

        ' Runs only when defaults were supplied. The indices follow the layout that btnOK_Click
        ' writes.
        If qGL_InitArrray.Count > 0 Then
            If IsNothing(qGL_InitArrray(0)) = False Then
                txtL4O.Text = qGL_InitArrray(0).ToString
                txtL4E.Text = qGL_InitArrray(1).ToString
                Dim newLay As String = qGL_InitArrray(2).ToString
                ' A saved layer that exists in the drawing is selected in the list. A layer that is
                ' not in the drawing leaves the CLAYER selection in place.
                If listLayers.Contains(newLay) Then
                    txtL4L.SelectedIndex = txtL4L.Items.IndexOf(newLay)
                End If
                txtL3O.Text = qGL_InitArrray(3).ToString
                txtL3E.Text = qGL_InitArrray(4).ToString
                newLay = qGL_InitArrray(5).ToString
                If listLayers.Contains(newLay) Then
                    txtL3L.SelectedIndex = txtL3L.Items.IndexOf(newLay)
                End If
                txtL2O.Text = qGL_InitArrray(6).ToString
                txtL2E.Text = qGL_InitArrray(7).ToString
                newLay = qGL_InitArrray(8).ToString
                If listLayers.Contains(newLay) Then
                    txtL2L.SelectedIndex = txtL2L.Items.IndexOf(newLay)
                End If
                txtL1O.Text = qGL_InitArrray(9).ToString
                txtL1E.Text = qGL_InitArrray(10).ToString
                newLay = qGL_InitArrray(11).ToString
                If listLayers.Contains(newLay) Then
                    txtL1L.SelectedIndex = txtL1L.Items.IndexOf(newLay)
                End If

                txtCLO.Text = qGL_InitArrray(12).ToString
                txtCLE.Text = qGL_InitArrray(13).ToString
                newLay = qGL_InitArrray(14).ToString
                If listLayers.Contains(newLay) Then
                    txtCLL.SelectedIndex = txtCLL.Items.IndexOf(newLay)
                End If

                txtR1O.Text = qGL_InitArrray(15).ToString
                txtR1E.Text = qGL_InitArrray(16).ToString
                newLay = qGL_InitArrray(17).ToString
                If listLayers.Contains(newLay) Then
                    txtR1L.SelectedIndex = txtR1L.Items.IndexOf(newLay)
                End If

                txtR2O.Text = qGL_InitArrray(18).ToString
                txtR2E.Text = qGL_InitArrray(19).ToString
                newLay = qGL_InitArrray(20).ToString
                If listLayers.Contains(newLay) Then
                    txtR2L.SelectedIndex = txtR2L.Items.IndexOf(newLay)
                End If

                txtR3O.Text = qGL_InitArrray(21).ToString
                txtR3E.Text = qGL_InitArrray(22).ToString
                newLay = qGL_InitArrray(23).ToString
                If listLayers.Contains(newLay) Then
                    txtR3L.SelectedIndex = txtR3L.Items.IndexOf(newLay)
                End If

                txtR4O.Text = qGL_InitArrray(24).ToString
                txtR4E.Text = qGL_InitArrray(25).ToString
                newLay = qGL_InitArrray(26).ToString
                If listLayers.Contains(newLay) Then
                    txtR4L.SelectedIndex = txtR4L.Items.IndexOf(newLay)
                End If

                ' A flag is only ever turned on here. A value that is not True leaves the checkbox
                ' as it was, so its row's enabled state does not change either.
                If qGL_InitArrray(31) = True Then
                    chkCL.Checked = True
                End If
                If qGL_InitArrray(32) = True Then
                    chkR1.Checked = True
                End If
                If qGL_InitArrray(30) = True Then
                    chkL1.Checked = True
                End If
                If qGL_InitArrray(29) = True Then
                    chkL2.Checked = True
                End If
                If qGL_InitArrray(33) = True Then
                    chkR2.Checked = True
                End If
                If qGL_InitArrray(28) = True Then
                    chkL3.Checked = True
                End If
                If qGL_InitArrray(34) = True Then
                    chkR3.Checked = True
                End If
                If qGL_InitArrray(27) = True Then
                    chkL4.Checked = True
                End If
                If qGL_InitArrray(35) = True Then
                    chkR4.Checked = True
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Each assignment fires the row's CheckedChanged handler, so checking all rows also enables
    ''' all their inputs. cmdUnAll_Click disables them the same way.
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
#Region "File IO routines"
    ''' <summary>
    ''' Lets the user pick a settings file and load its nine lines into the rows. Nothing changes
    ''' unless the dialog returns OK and the file exists.
    ''' </summary>
    Private Sub cmdRead_Click(sender As Object, e As EventArgs) Handles cmdRead.Click

        Dim FileName As String = qGL_FileIn
        Dim ext As String
        Dim fDb As Database = ceDatabase.GetCurDwg
        Dim tplPath As String = Nothing
        Try
            ' Any failure while searching is swallowed and tplPath stays Nothing, so the dialog
            ' falls back to the file's own folder.
            tplPath = HostApplicationServices.Current.FindFile("lds3.vlx", fDb, FindFileHint.Default)
        Catch ex As System.Exception

        End Try

        ' When the file is found, its folder plus a tpl subfolder becomes the dialog's starting
        ' folder.
        If tplPath IsNot Nothing Then
            tplPath = IO.Path.GetFullPath(tplPath) 'finds the full path 
            tplPath = IO.Path.GetDirectoryName(tplPath) 'Gets the Directory of the Full Path
            tplPath = tplPath & "\tpl"
        End If
        ' Makes the name match the mode. For example, a stored Site.m3d becomes Site.g3d in gutter
        ' mode, and Site.g3d becomes Site.m3d in the other mode.
        If qGL_isGutter = 1 Then
            ext = "g3d"
            If FileName.Contains(".m3d") Then
                FileName = FileName.Replace(".m3d", ".g3d")
            End If
        Else
            ext = "m3d"
            If FileName.Contains(".g3d") Then
                FileName = FileName.Replace(".g3d", ".m3d")
            End If
        End If

        'Check file exist
        If FileName = "" Or (System.IO.File.Exists(FileName) = False) Then
            ' With an empty or missing input file, the default is the drawing's folder and base
            ' name plus the mode's extension. For example, a drawing named Site.dwg gives Site.g3d
            ' in gutter mode.
            FileName = Application.GetSystemVariable("DWGPREFIX").ToString +
            Path.GetFileNameWithoutExtension(Application.GetSystemVariable("DWGNAME").ToString) _
           & "." & ext
        End If
        Dim openFileDialog1 As New OpenFileDialog()
        If tplPath Is Nothing Then
            openFileDialog1.InitialDirectory = FileName
        Else
            openFileDialog1.InitialDirectory = tplPath
        End If
        openFileDialog1.FileName = FileName
        ' Offers the mode's extension first, and FilterIndex 1 selects it.
        openFileDialog1.Filter = ext + "  files (*." + ext + ")|*." + ext + "|All files (*.*)|*.*"
        openFileDialog1.FilterIndex = 1
        openFileDialog1.RestoreDirectory = True
        If openFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' Cleared first so that a file whose lines have no fifth field leaves every end-block
            ' flag off.
            chkL1B.Checked = False
            chkL2B.Checked = False
            chkL3B.Checked = False
            chkL4B.Checked = False
            chkR1B.Checked = False
            chkR2B.Checked = False
            chkR3B.Checked = False
            chkR4B.Checked = False
            FileName = openFileDialog1.FileName
            If System.IO.File.Exists(FileName) Then

                Dim lineIn() As String = System.IO.File.ReadAllLines(FileName)
                qGL_FileIn = FileName
                'CL
                Dim temp() As String
                ' Only the text "1" checks the row, and anything else unchecks it. For example,
                ' "1,2.5,0.02,Road" checks CL with offset 2.5, elevation 0.02 and layer Road.
                temp = lineIn(4).Split(New Char() {CChar(",")})
                If temp(0) = "1" Then
                    chkCL.Checked = True
                Else
                    chkCL.Checked = False
                End If
                txtCLO.Text = temp(1)
                txtCLE.Text = temp(2)
                txtCLL.Text = temp(3)
                temp = lineIn(3).Split(New Char() {CChar(",")})
                If temp(0) = "1" Then
                    chkL1.Checked = True
                Else
                    chkL1.Checked = False
                End If
                txtL1O.Text = temp(1)
                txtL1E.Text = temp(2)
                txtL1L.Text = temp(3)
                ' The fifth field sets the block flag only in gutter mode and only when it is 1,
                ' so an m3d file read in the other mode never turns these on.
                If temp.Length > 4 Then chkL1B.Checked = qF_IntToBoolIsGutter(CInt(temp(4)))
                temp = lineIn(2).Split(New Char() {CChar(",")})
                If temp(0) = "1" Then
                    chkL2.Checked = True
                Else
                    chkL2.Checked = False
                End If
                txtL2O.Text = temp(1)
                txtL2E.Text = temp(2)
                txtL2L.Text = temp(3)
                If temp.Length > 4 Then chkL2B.Checked = qF_IntToBoolIsGutter(CInt(temp(4)))
                temp = lineIn(1).Split(New Char() {CChar(",")})
                If temp(0) = "1" Then
                    chkL3.Checked = True
                Else
                    chkL3.Checked = False
                End If
                txtL3O.Text = temp(1)
                txtL3E.Text = temp(2)
                txtL3L.Text = temp(3)
                If temp.Length > 4 Then chkL3B.Checked = qF_IntToBoolIsGutter(CInt(temp(4)))
                temp = lineIn(0).Split(New Char() {CChar(",")})
                If temp(0) = "1" Then
                    chkL4.Checked = True
                Else
                    chkL4.Checked = False
                End If
                txtL4O.Text = temp(1)
                txtL4E.Text = temp(2)
                txtL4L.Text = temp(3)
                If temp.Length > 4 Then chkL4B.Checked = qF_IntToBoolIsGutter(CInt(temp(4)))

                temp = lineIn(5).Split(New Char() {CChar(",")})
                If temp(0) = "1" Then
                    chkR1.Checked = True
                Else
                    chkR1.Checked = False
                End If
                txtR1O.Text = temp(1)
                txtR1E.Text = temp(2)
                txtR1L.Text = temp(3)
                If temp.Length > 4 Then chkR1B.Checked = qF_IntToBoolIsGutter(CInt(temp(4)))
                temp = lineIn(6).Split(New Char() {CChar(",")})
                If temp(0) = "1" Then
                    chkR2.Checked = True
                Else
                    chkR2.Checked = False
                End If
                txtR2O.Text = temp(1)
                txtR2E.Text = temp(2)
                txtR2L.Text = temp(3)
                If temp.Length > 4 Then chkR2B.Checked = qF_IntToBoolIsGutter(CInt(temp(4)))
                temp = lineIn(7).Split(New Char() {CChar(",")})
                If temp(0) = "1" Then
                    chkR3.Checked = True
                Else
                    chkR3.Checked = False
                End If
                txtR3O.Text = temp(1)
                txtR3E.Text = temp(2)
                txtR3L.Text = temp(3)
                If temp.Length > 4 Then chkR3B.Checked = qF_IntToBoolIsGutter(CInt(temp(4)))
                temp = lineIn(8).Split(New Char() {CChar(",")})
                If temp(0) = "1" Then
                    chkR4.Checked = True
                Else
                    chkR4.Checked = False
                End If
                txtR4O.Text = temp(1)
                txtR4E.Text = temp(2)
                txtR4L.Text = temp(3)
                If temp.Length > 4 Then chkR4B.Checked = qF_IntToBoolIsGutter(CInt(temp(4)))
            End If
        End If
        If openFileDialog1 IsNot Nothing Then openFileDialog1.Dispose()

    End Sub


    ''' <summary>
    ''' Builds the nine lines in the same order and format cmdRead_Click reads, then writes them to
    ''' a file chosen by the user. The values are taken when the button is clicked, before the
    ''' dialog opens.
    ''' </summary>
    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Dim lineOut As New List(Of String)
        Dim templine As String
        Dim checkState As Integer
        'l4
        If chkL4.Checked Then
            checkState = 1
        Else
            checkState = 0
        End If
        ' Example: L4 checked, offset 3, elevation 0.5, layer Curb and block checked gives
        ' "1,3,0.5,Curb,1" in gutter mode, but "1,3,0.5,Curb,0" in the other mode, because the
        ' helper forces 0 there.
        templine = checkState.ToString + "," + txtL4O.Text + "," + txtL4E.Text + "," + txtL4L.Text + "," + qF_Bool1OrOIsGutter(chkL4B.Checked).ToString
        lineOut.Add(templine)

        If chkL3.Checked Then
            checkState = 1
        Else
            checkState = 0
        End If
        templine = checkState.ToString + "," + txtL3O.Text + "," + txtL3E.Text + "," + txtL3L.Text + "," + qF_Bool1OrOIsGutter(chkL3B.Checked).ToString
        lineOut.Add(templine)

        If chkL2.Checked Then
            checkState = 1
        Else
            checkState = 0
        End If
        templine = checkState.ToString + "," + txtL2O.Text + "," + txtL2E.Text + "," + txtL2L.Text + "," + qF_Bool1OrOIsGutter(chkL2B.Checked).ToString
        lineOut.Add(templine)

        If chkL1.Checked Then
            checkState = 1
        Else
            checkState = 0
        End If
        templine = checkState.ToString + "," + txtL1O.Text + "," + txtL1E.Text + "," + txtL1L.Text + "," + qF_Bool1OrOIsGutter(chkL1B.Checked).ToString
        lineOut.Add(templine)

        If chkCL.Checked Then
            checkState = 1
        Else
            checkState = 0
        End If

        ' CL has no block checkbox, so its fifth field is always 0.
        templine = checkState.ToString + "," + txtCLO.Text + "," + txtCLE.Text + "," + txtCLL.Text + "," + qF_Bool1OrOIsGutter(False).ToString
        lineOut.Add(templine)

        If chkR1.Checked Then
            checkState = 1
        Else
            checkState = 0
        End If

        templine = checkState.ToString + "," + txtR1O.Text + "," + txtR1E.Text + "," + txtR1L.Text + "," + qF_Bool1OrOIsGutter(chkR1B.Checked).ToString
        lineOut.Add(templine)

        If chkR2.Checked Then
            checkState = 1
        Else
            checkState = 0
        End If

        templine = checkState.ToString + "," + txtR2O.Text + "," + txtR2E.Text + "," + txtR2L.Text + "," + qF_Bool1OrOIsGutter(chkR2B.Checked).ToString
        lineOut.Add(templine)

        If chkR3.Checked Then
            checkState = 1
        Else
            checkState = 0
        End If

        templine = checkState.ToString + "," + txtR3O.Text + "," + txtR3E.Text + "," + txtR3L.Text + "," + qF_Bool1OrOIsGutter(chkR3B.Checked).ToString
        lineOut.Add(templine)

        If chkR4.Checked Then
            checkState = 1
        Else
            checkState = 0
        End If

        templine = checkState.ToString + "," + txtR4O.Text + "," + txtR4E.Text + "," + txtR4L.Text + "," + qF_Bool1OrOIsGutter(chkR4B.Checked).ToString
        lineOut.Add(templine)

        ' save to file m3d/g3d
        Dim ext As String
        ' The same extension swap as in cmdRead_Click, here applied to the output name. Note that
        ' ext includes the dot here.
        Dim FileName As String = qGL_FileOut
        If qGL_isGutter = 1 Then
            ext = ".g3d"
            If FileName.Contains(".m3d") Then
                FileName = FileName.Replace(".m3d", ".g3d")
            End If
        Else
            ext = ".m3d"
            If FileName.Contains(".g3d") Then
                FileName = FileName.Replace(".g3d", ".m3d")
            End If
        End If

        ' With no output name, or a name whose folder does not exist, the default is the drawing's
        ' folder and name with the mode's extension.
        If FileName = "" Then
            FileName = Application.GetSystemVariable("DWGPREFIX").ToString +
        Path.GetFileNameWithoutExtension(Application.GetSystemVariable("DWGNAME").ToString) _
         & ext
        Else
            'check file directory
            If IO.Directory.Exists(Path.GetDirectoryName(FileName)) = False Then
                ' A bare name with no folder also lands here, because its directory part is empty
                ' and does not exist as a folder.
                FileName = Application.GetSystemVariable("DWGPREFIX").ToString +
           Path.GetFileNameWithoutExtension(Application.GetSystemVariable("DWGNAME").ToString) _
          & ext
            End If

        End If

        ' FilterIndex 2 starts on the all-files filter, unlike the read dialog, which starts on
        ' the mode's extension.
        Dim SaveFileDialog1 = New SaveFileDialog()
        SaveFileDialog1.InitialDirectory = FileName
        SaveFileDialog1.FileName = FileName
        SaveFileDialog1.Filter = ext & "  files (*" & ext & ")|*" & ext & "|All files (*.*)|*.*"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.RestoreDirectory = True
        ' qGL_FileOut only changes, and the file is only written, when the user confirms.
        If SaveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim fileSave As String = SaveFileDialog1.FileName
            qGL_FileOut = fileSave

            ' CreateText overwrites an existing file of that name.
            Dim file As System.IO.TextWriter = System.IO.File.CreateText(fileSave)
            For Each eachLine As String In lineOut
                file.WriteLine(eachLine)
            Next
            file.Flush()
            file.Close()
        End If
        If SaveFileDialog1 IsNot Nothing Then SaveFileDialog1.Dispose()
    End Sub
#End Region

    ''' <summary>
    ''' Asks the user to pick one entity in the drawing and stores its handle for the L2 pick. The
    ''' other three pick handlers work the same way for their own field.
    ''' </summary>
    Private Sub gbnPickL2_Click(sender As Object, e As EventArgs) Handles gbnPickL2.Click
        ' Cleared before prompting, so a cancelled pick or an error leaves the field empty rather
        ' than keeping an earlier handle.
        qGL_PickLeft2 = ""

        Try
            Dim acDocEd As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            Dim acEntPrompt As PromptEntityResult
            acEntPrompt = acDocEd.GetEntity(vbCrLf & "Please select entity : ")
            If acEntPrompt.Status = PromptStatus.OK Then
                ' Hex gives the handle in uppercase hex. For example, a handle value of 655 is
                ' stored as "28F".
                qGL_PickLeft2 = Hex(acEntPrompt.ObjectId.Handle.Value)
            End If


        Catch ex As System.Exception
            MsgBox(ex.Message.ToString)

        End Try


    End Sub

    ''' <summary>
    ''' Same as gbnPickL2_Click, but stores into qGL_PickLeft1.
    ''' </summary>
    Private Sub gbnPickL_Click(sender As Object, e As EventArgs) Handles gbnPickL.Click
        qGL_PickLeft1 = ""

        Try
            Dim acDocEd As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            Dim acEntPrompt As PromptEntityResult
            acEntPrompt = acDocEd.GetEntity(vbCrLf & "Please select entity : ")
            If acEntPrompt.Status = PromptStatus.OK Then
                qGL_PickLeft1 = Hex(acEntPrompt.ObjectId.Handle.Value)
            End If


        Catch ex As System.Exception
            MsgBox(ex.Message.ToString)

        End Try
    End Sub

    ''' <summary>
    ''' Same as gbnPickL2_Click, but stores into qGL_PickRight1.
    ''' </summary>
    Private Sub gbnPickR_Click(sender As Object, e As EventArgs) Handles gbnPickR.Click
        qGL_PickRight1 = ""

        Try
            Dim acDocEd As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            Dim acEntPrompt As PromptEntityResult
            acEntPrompt = acDocEd.GetEntity(vbCrLf & "Please select entity : ")
            If acEntPrompt.Status = PromptStatus.OK Then
                qGL_PickRight1 = Hex(acEntPrompt.ObjectId.Handle.Value)
            End If


        Catch ex As System.Exception
            MsgBox(ex.Message.ToString)

        End Try
    End Sub

    ''' <summary>
    ''' Same as gbnPickL2_Click, but stores into qGL_PickRight2.
    ''' </summary>
    Private Sub gbnPickR2_Click(sender As Object, e As EventArgs) Handles gbnPickR2.Click
        qGL_PickRight2 = ""

        Try
            Dim acDocEd As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            Dim acEntPrompt As PromptEntityResult
            acEntPrompt = acDocEd.GetEntity(vbCrLf & "Please select entity : ")
            If acEntPrompt.Status = PromptStatus.OK Then
                qGL_PickRight2 = Hex(acEntPrompt.ObjectId.Handle.Value)
            End If


        Catch ex As System.Exception
            MsgBox(ex.Message.ToString)

        End Try
    End Sub
    ''' <summary>
    ''' Maps True to 1 and False to 0. It is used for the BlockAtEnd values and by the gutter-aware
    ''' helper below.
    ''' </summary>
    Public Function qF_Bool1OrO(q_Bool As Boolean) As Integer
        If q_Bool = True Then
            Return 1
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Returns 0 whenever the mode is not gutter, so files saved in that mode always carry 0 as the
    ''' fifth field.
    ''' </summary>
    Public Function qF_Bool1OrOIsGutter(q_Bool As Boolean) As Integer
        If qGL_isGutter = 1 Then
            Return qF_Bool1OrO(q_Bool)
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' True only when the mode is gutter and the value is exactly 1. For example, 1 in the other
    ''' mode gives False, and 2 in gutter mode gives False.
    ''' </summary>
    Public Function qF_IntToBoolIsGutter(q_ch As Integer) As Boolean
        If qGL_isGutter = 1 And q_ch = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Opens the help file found on the search path: a named topic in the non-gutter mode and the
    ''' default page in gutter mode. Any exception from the lookup or the display is swallowed, so
    ''' no help appears and no error is shown.
    ''' </summary>
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        If qGL_isGutter = 0 Then
            'm3d
            Dim fDb As Database = ceDatabase.GetCurDwg
            Try
                Dim path As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", fDb, FindFileHint.Default)
                System.Windows.Forms.Help.ShowHelp(Me.cmdHelp, path, "Multiple_3d_Polylines.htm")
            Catch ex As System.Exception

            End Try
        Else
            'g3D
            Dim fDb As Database = ceDatabase.GetCurDwg
            Try
                Dim path As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", fDb, FindFileHint.Default)
                System.Windows.Forms.Help.ShowHelp(Me.cmdHelp, path, "")
            Catch ex As System.Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Enables a row's inputs only while its flag is checked. The same pattern is repeated for each
    ''' row, and it fires on both user clicks and code changes to Checked.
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
    ''' Only the elevation and layer follow the CL flag. The CL offset keeps its enabled state, and
    ''' CL has no block checkbox.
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
