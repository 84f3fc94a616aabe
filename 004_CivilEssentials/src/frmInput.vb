' Dialog that collects settings for up to nine parallel rows: four left (L4 to L1), a centre line
' (CL) and four right (R1 to R4). Each row has an on/off flag, an offset, an elevation and a
' layer, and in gutter mode also an end-block flag, with four picked entities besides. The caller
' fills qGL_Data before the form loads, and Load takes file names, the gutter mode and saved
' defaults from it, fills every layer list and restores saved values. Read and Save exchange the
' same rows with a comma-separated .m3d or .g3d text file. OK packs everything into qGL_RetVal as
' nested LISP lists for the caller, and Cancel leaves it Nothing.
Option Compare Text

Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

''' <summary>
''' Each row uses one set of controls named by side and number: chkXX for on/off, txtXXO for offset,
''' txtXXE for elevation, txtXXL for the layer list and, on every row but the centre, chkXXB for the
''' end-block flag.
''' </summary>
Public Class frmInput

    'Return the result of the SDI 
    Public qGL_RetVal As ResultBuffer = New ResultBuffer
    ''' <summary>
    ''' Searched at load for the keys "qGL_FileIn", "qGL_FileOut", "isGutter" and
    ''' "pelriren_3d_pl_default_more".
    ''' </summary>
    Public qGL_Data() As TypedValue               ' Filter/Data Array

    Public qGL_FileIn As String = ""            ' file name to read (with ext)
    Public qGL_FileOut As String = ""           ' file name to save (with ext)

    ''' <summary>
    ''' Hex handle strings of entities picked with the four pick buttons. Each stays empty until a
    ''' pick succeeds and is cleared again whenever its button is pressed. OK sends each one under
    ''' its own key, empty or not.
    ''' </summary>
    Public qGL_PickLeft1 As String = ""
    Public qGL_PickLeft2 As String = ""
    Public qGL_PickRight1 As String = ""
    Public qGL_PickRight2 As String = ""

    ''' <summary>
    ''' Holds 1 for gutter mode and 0 otherwise. Save, Read and the qF_ helpers test this field
    ''' directly rather than the IsGutter property.
    ''' </summary>
    Private qGL_isGutter As Integer = 0
    ''' <summary>
    ''' Holds the saved defaults after the first and last items of their entry are removed. Indices
    ''' 0 to 26 are offset, elevation and layer for L4, L3, L2, L1, CL, R1, R2, R3 and R4 in turn,
    ''' and 27 to 35 are their on/off flags in the same row order, matching the layout OK writes.
    ''' </summary>
    Public qGL_InitArrray As ArrayList = New ArrayList

#Region "Properti"
    ''' <summary>
    ''' Setting this property does more than store the flag. It shows or hides every block checkbox,
    ''' all four pick buttons and Label3, and relabels Label2 as "Grade" in gutter mode or "Elev
    ''' Diff" otherwise.
    ''' </summary>
    Public Property IsGutter As Boolean
        Get
            ' Only a stored 1 reads as True.
            Return qGL_isGutter = 1
        End Get

        Set(value As Boolean)
            If value = True Then
                qGL_isGutter = 1
            Else
                qGL_isGutter = 0
            End If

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
                Label2.Text = "Grade"
            Else
                Label2.Text = "Elev Diff"
            End If
        End Set
    End Property
#End Region

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click

        ' The buffer from Load holds only a nil. It is disposed and replaced so the result does
        ' not start with that leftover nil, and pressing OK twice cannot append a second copy.
        qGL_RetVal.Dispose()
        qGL_RetVal = New ResultBuffer

        ' Codes follow AutoCAD's LispDataType: 5016 opens a list, 5017 closes it, 5005 is text,
        ' 5021 is T, 5019 is nil and 5001 is a real. This marker opens the outer list, which the
        ' last marker in this method closes. Every inner entry is a sublist that starts with its
        ' key text, so the caller can find values by key.
        qGL_RetVal.Add(New TypedValue(5016, -1)) 'pr5

        '------------------------------------------------------------------
        ' if you add fields to your form and remove/add fields you should define the number first
        qGL_RetVal.Add(New TypedValue(5016, -1)) ' userinput-1 FIle_I

        ' For example, a qGL_FileIn of "road.m3d" becomes the sublist ("qGL_FileIn" "road.m3d").
        ' An empty name still gives a two-item sublist with empty text.
        qGL_RetVal.Add(New TypedValue(5005, "qGL_FileIn")) ' description
        qGL_RetVal.Add(New TypedValue(5005, qGL_FileIn))
        ' Every opened sublist must be closed here, or the caller's list structure shifts.
        qGL_RetVal.Add(New TypedValue(5017, -1)) ' new section marker

        qGL_RetVal.Add(New TypedValue(5016, -1)) ' userinput-1 FIle_O

        qGL_RetVal.Add(New TypedValue(5005, "qGL_FileOut")) ' description
        qGL_RetVal.Add(New TypedValue(5005, qGL_FileOut))
        qGL_RetVal.Add(New TypedValue(5017, -1)) ' new section marker

        ' Pick handles are sent even when empty, so each pick sublist keeps its place and size.
        qGL_RetVal.Add(New TypedValue(5016, -1)) ' userinput-1 Pick L1

        qGL_RetVal.Add(New TypedValue(5005, "qGL_PickLeft1"))
        qGL_RetVal.Add(New TypedValue(5005, qGL_PickLeft1))
        qGL_RetVal.Add(New TypedValue(5017, -1))

        qGL_RetVal.Add(New TypedValue(5016, -1)) ' userinput-1 Pick L2

        qGL_RetVal.Add(New TypedValue(5005, "qGL_PickLeft2"))
        qGL_RetVal.Add(New TypedValue(5005, qGL_PickLeft2))
        qGL_RetVal.Add(New TypedValue(5017, -1))

        qGL_RetVal.Add(New TypedValue(5016, -1)) ' userinput-1 Pick R1

        qGL_RetVal.Add(New TypedValue(5005, "qGL_PickRight1"))
        qGL_RetVal.Add(New TypedValue(5005, qGL_PickRight1))
        qGL_RetVal.Add(New TypedValue(5017, -1))

        qGL_RetVal.Add(New TypedValue(5016, -1)) ' userinput-1 Pick R2

        qGL_RetVal.Add(New TypedValue(5005, "qGL_PickRight2"))
        qGL_RetVal.Add(New TypedValue(5005, qGL_PickRight2))
        qGL_RetVal.Add(New TypedValue(5017, -1))
        '----------------------------------------------------------------------------------------------
        ' L4 / H4
        qGL_RetVal.Add(New TypedValue(5016, -1))
        '----------------------------------------------------------------------------------------------
        qGL_RetVal.Add(New TypedValue(5005, "pelriren_3d_pl_default_more"))
        '----------------------------------------------------------------------------------------------

        qGL_RetVal.Add(New TypedValue(5005, txtL4O.Text)) ' offset
        ' Together with the key and the L4 offset above, this sublist receives 27 texts: offset,
        ' elevation and layer for L4 to L1, CL and R1 to R4, followed by nine T/nil flags in the
        ' same row order. Load's index table for qGL_InitArrray relies on exactly this order, so
        ' the two must change together.
        qGL_RetVal.Add(New TypedValue(5005, txtL4E.Text)) ' elev
        qGL_RetVal.Add(New TypedValue(5005, txtL4L.Text)) ' L

        '----------------------------------------------------------------------------------------------
        ' L3 / H3
        '----------------------------------------------------------------------------------------------

        qGL_RetVal.Add(New TypedValue(5005, txtL3O.Text)) ' offset
        qGL_RetVal.Add(New TypedValue(5005, txtL3E.Text)) ' elev
        qGL_RetVal.Add(New TypedValue(5005, txtL3L.Text)) ' L

        '----------------------------------------------------------------------------------------------
        ' L2 / H2
        '----------------------------------------------------------------------------------------------

        qGL_RetVal.Add(New TypedValue(5005, txtL2O.Text)) ' offset
        qGL_RetVal.Add(New TypedValue(5005, txtL2E.Text)) ' elev
        qGL_RetVal.Add(New TypedValue(5005, txtL2L.Text)) ' L

        '----------------------------------------------------------------------------------------------
        ' L1 / H1
        '----------------------------------------------------------------------------------------------

        qGL_RetVal.Add(New TypedValue(5005, txtL1O.Text)) ' offset
        qGL_RetVal.Add(New TypedValue(5005, txtL1E.Text)) ' elev
        qGL_RetVal.Add(New TypedValue(5005, txtL1L.Text)) ' L

        '----------------------------------------------------------------------------------------------
        ' Centerline
        '----------------------------------------------------------------------------------------------
        qGL_RetVal.Add(New TypedValue(5005, txtCLO.Text)) ' offset
        qGL_RetVal.Add(New TypedValue(5005, txtCLE.Text)) ' elev
        qGL_RetVal.Add(New TypedValue(5005, txtCLL.Text)) ' L

        '----------------------------------------------------------------------------------------------
        ' R1 / H1
        '----------------------------------------------------------------------------------------------

        qGL_RetVal.Add(New TypedValue(5005, txtR1O.Text)) ' offset
        qGL_RetVal.Add(New TypedValue(5005, txtR1E.Text)) ' elev
        qGL_RetVal.Add(New TypedValue(5005, txtR1L.Text)) ' L

        '----------------------------------------------------------------------------------------------
        ' R2 / H2
        '----------------------------------------------------------------------------------------------
        qGL_RetVal.Add(New TypedValue(5005, txtR2O.Text)) ' offset
        qGL_RetVal.Add(New TypedValue(5005, txtR2E.Text)) ' elev
        qGL_RetVal.Add(New TypedValue(5005, txtR2L.Text)) ' L

        '----------------------------------------------------------------------------------------------
        ' R3 / H3
        '----------------------------------------------------------------------------------------------

        qGL_RetVal.Add(New TypedValue(5005, txtR3O.Text)) ' offset
        qGL_RetVal.Add(New TypedValue(5005, txtR3E.Text)) ' elev
        qGL_RetVal.Add(New TypedValue(5005, txtR3L.Text)) ' L

        '----------------------------------------------------------------------------------------------
        ' R4 / H4
        '----------------------------------------------------------------------------------------------
        qGL_RetVal.Add(New TypedValue(5005, txtR4O.Text)) ' offset
        qGL_RetVal.Add(New TypedValue(5005, txtR4E.Text)) ' elev
        qGL_RetVal.Add(New TypedValue(5005, txtR4L.Text)) ' L

        '----------------------------------------------------------------------------------------------
        ' CheckBox
        ' Normal

        If chkL4.Checked = True Then
            ' A checked row adds T and an unchecked one adds nil. Each row therefore contributes
            ' exactly one item, and the flags sit at fixed positions after the 27 texts.
            qGL_RetVal.Add(New TypedValue(5021, chkL4.Checked))
        Else
            qGL_RetVal.Add(New TypedValue(5019))
        End If

        If chkL3.Checked = True Then
            qGL_RetVal.Add(New TypedValue(5021, chkL3.Checked))
        Else
            qGL_RetVal.Add(New TypedValue(5019))
        End If

        If chkL2.Checked = True Then
            qGL_RetVal.Add(New TypedValue(5021, chkL2.Checked))
        Else
            qGL_RetVal.Add(New TypedValue(5019))
        End If

        If chkL1.Checked = True Then
            qGL_RetVal.Add(New TypedValue(5021, chkL1.Checked))
        Else
            qGL_RetVal.Add(New TypedValue(5019))
        End If

        If chkCL.Checked = True Then
            qGL_RetVal.Add(New TypedValue(5021, chkCL.Checked))
        Else
            qGL_RetVal.Add(New TypedValue(5019))
        End If

        If chkR1.Checked = True Then
            qGL_RetVal.Add(New TypedValue(5021, chkR1.Checked))
        Else
            qGL_RetVal.Add(New TypedValue(5019))
        End If

        If chkR2.Checked = True Then
            qGL_RetVal.Add(New TypedValue(5021, chkR2.Checked))
        Else
            qGL_RetVal.Add(New TypedValue(5019))
        End If

        If chkR3.Checked = True Then
            qGL_RetVal.Add(New TypedValue(5021, chkR3.Checked))
        Else
            qGL_RetVal.Add(New TypedValue(5019))
        End If

        If chkR4.Checked = True Then
            qGL_RetVal.Add(New TypedValue(5021, chkR4.Checked))
        Else
            qGL_RetVal.Add(New TypedValue(5019))
        End If

        ' Closes the defaults sublist opened before its key.
        qGL_RetVal.Add(New TypedValue(5017, -1)) ' new section marker

        'userinput-1 Block at End Use
        '------------------------------------------------------------------------------------    
        qGL_RetVal.Add(New TypedValue(5016, -1)) ' userinput-1 bloc at end
        ' Block flags go out in the same side order, L4 to L1 then R1 to R4, as 1 or 0. The centre
        ' row has no block checkbox and always gets nil in the middle slot, so this sublist has
        ' nine values after its key. These flags are sent even outside gutter mode, where their
        ' checkboxes are hidden.
        qGL_RetVal.Add(New TypedValue(5005, "BlockAtEnd"))
        'Left
        qGL_RetVal.Add(New TypedValue(5001, Me.qF_Bool1OrO(Me.chkL4B.Checked)))
        qGL_RetVal.Add(New TypedValue(5001, Me.qF_Bool1OrO(Me.chkL3B.Checked)))
        qGL_RetVal.Add(New TypedValue(5001, Me.qF_Bool1OrO(Me.chkL2B.Checked)))
        qGL_RetVal.Add(New TypedValue(5001, Me.qF_Bool1OrO(Me.chkL1B.Checked)))

        'C 
        qGL_RetVal.Add(New TypedValue(5019))

        'R
        qGL_RetVal.Add(New TypedValue(5001, Me.qF_Bool1OrO(Me.chkR1B.Checked)))
        qGL_RetVal.Add(New TypedValue(5001, Me.qF_Bool1OrO(Me.chkR2B.Checked)))
        qGL_RetVal.Add(New TypedValue(5001, Me.qF_Bool1OrO(Me.chkR3B.Checked)))
        qGL_RetVal.Add(New TypedValue(5001, Me.qF_Bool1OrO(Me.chkR4B.Checked)))

        ' The first marker closes the BlockAtEnd sublist, and the second closes the outer list
        ' opened at the start of this method.
        qGL_RetVal.Add(New TypedValue(5017, -1)) ' end section

        qGL_RetVal.Add(New TypedValue(5017, -1)) ' end section

        '----------------------------------------------------------------------------------------------
        ' end
        '----------------------------------------------------------------------------------------------
        Me.Close()

    End Sub


    ''' <summary>
    ''' Copies each left row to the right row with the same number, L1 to R1 through L4 to R4:
    ''' on/off, offset, elevation, layer and block flag. The layer is copied by index, which matches
    ''' only because Load fills every layer list with the same names in the same order. The centre
    ''' row is untouched, and nothing is copied from right to left.
    ''' </summary>
    Private Sub btnMirror_Click(sender As Object, e As EventArgs) Handles cmdMirror.Click
        chkR1.Checked = chkL1.Checked
        txtR1O.Value = txtL1O.Value
        txtR1E.Value = txtL1E.Value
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
    ''' A result of Nothing is how the caller learns the dialog was cancelled.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        qGL_RetVal = Nothing
        Me.Close()

    End Sub


    ''' <summary>
    ''' Order matters here. Gutter mode must be known before the enable step, the layer lists must
    ''' be filled with the current layer preselected before saved defaults override them, and the
    ''' saved flags are applied last so their CheckedChanged handlers enable the matching inputs.
    ''' </summary>
    Private Sub frmInput_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' This is the result if the form is closed without OK or Cancel.
        qGL_RetVal.Add(New TypedValue(5019))

        Dim pelriren_CleanAssoc_Array As ArrayList = New ArrayList

        pelriren_CleanAssoc_Array.Clear()
        ' When the lookup returns at least one element and the first is not Nothing, that element
        ' becomes the input file name. Otherwise the field keeps its empty default.
        pelriren_CleanAssoc_Array = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "qGL_FileIn")
        ' get the file in
        If pelriren_CleanAssoc_Array.Count > 0 AndAlso pelriren_CleanAssoc_Array(0) IsNot Nothing Then
            Me.qGL_FileIn = pelriren_CleanAssoc_Array(0).ToString
        End If

        pelriren_CleanAssoc_Array.Clear()
        pelriren_CleanAssoc_Array = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "qGL_FileOut")
        ' get the file out
        If pelriren_CleanAssoc_Array.Count > 0 AndAlso pelriren_CleanAssoc_Array(0) IsNot Nothing Then
            Me.qGL_FileOut = pelriren_CleanAssoc_Array(0).ToString
        End If

        pelriren_CleanAssoc_Array.Clear()
        ' Only 0 and 1 run the IsGutter setter. Any other value leaves qGL_isGutter at its initial
        ' 0 without touching control visibility.
        pelriren_CleanAssoc_Array = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "isGutter")
        ' get the gutter mode
        If pelriren_CleanAssoc_Array(0) = 0 Then
            Me.IsGutter = False
        ElseIf pelriren_CleanAssoc_Array(0) = 1 Then
            Me.IsGutter = True
        End If

        pelriren_CleanAssoc_Array.Clear()
        pelriren_CleanAssoc_Array = solleRen_FilterAndData.solleRen_CleanAssoc(qGL_Data, "pelriren_3d_pl_default_more")

        If pelriren_CleanAssoc_Array.Count > 0 AndAlso pelriren_CleanAssoc_Array(0) IsNot Nothing Then
            ' qGL_InitArrray receives the same ArrayList object, not a copy, so the two RemoveAt
            ' calls below trim it as well. Dropping the first and last items puts the L4 offset at
            ' index 0.
            qGL_InitArrray = pelriren_CleanAssoc_Array
            pelriren_CleanAssoc_Array.RemoveAt(0)
            pelriren_CleanAssoc_Array.RemoveAt(pelriren_CleanAssoc_Array.Count - 1)
        End If

        ' In gutter mode, all pick buttons and block checkboxes start enabled. Afterwards, any
        ' change to a row's on/off checkbox sets that row's block checkbox Enabled to match.
        If qGL_isGutter = 1 Then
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

        ' Every layer list gets the same names in the same order, which Mirror relies on when it
        ' copies selections by index.
        Dim qLayers As List(Of String) = qM_AutoCADcommands.solleRen_GetAllLayers()

        Dim q_ClayerStr As String

        '@@@@@ C LAYER
        Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        ' CLAYER is the drawing's current layer, and each list preselects it. If it is not among
        ' the returned names, IndexOf gives -1, which leaves that list with no selection.
        Dim ClayerStr As String = GetSystemVariable("CLAYER").ToString

        Dim layers() As String = qLayers.ToArray()

        txtL1L.Items.AddRange(layers)
        txtL1L.SelectedIndex = txtL1L.Items.IndexOf(ClayerStr)

        txtL2L.Items.AddRange(layers)
        txtL2L.SelectedIndex = txtL2L.Items.IndexOf(ClayerStr)

        txtL3L.Items.AddRange(layers)
        txtL3L.SelectedIndex = txtL3L.Items.IndexOf(ClayerStr)

        txtL4L.Items.AddRange(layers)
        txtL4L.SelectedIndex = txtL4L.Items.IndexOf(ClayerStr)

        txtCLL.Items.AddRange(layers)
        txtCLL.SelectedIndex = txtCLL.Items.IndexOf(ClayerStr)

        txtR1L.Items.AddRange(layers)
        txtR1L.SelectedIndex = txtR1L.Items.IndexOf(ClayerStr)

        txtR2L.Items.AddRange(layers)
        txtR2L.SelectedIndex = txtR2L.Items.IndexOf(ClayerStr)

        txtR3L.Items.AddRange(layers)
        txtR3L.SelectedIndex = txtR3L.Items.IndexOf(ClayerStr)

        txtR4L.Items.AddRange(layers)
        txtR4L.SelectedIndex = txtR4L.Items.IndexOf(ClayerStr)


        ' Offsets and elevations are restored as text. A saved layer replaces the current-layer
        ' choice only when qLayers still contains it. List.Contains and Items.IndexOf are .NET
        ' calls, so unlike this file's = comparisons they are case-sensitive despite Option
        ' Compare Text.
        If Me.qGL_InitArrray.Count > 0 AndAlso Me.qGL_InitArrray(0) IsNot Nothing Then
            Me.txtL4O.Text = Me.qGL_InitArrray(0).ToString     ' offset    
            Me.txtL4E.Text = Me.qGL_InitArrray(1).ToString     ' elev      
            q_ClayerStr = Me.qGL_InitArrray(2).ToString      ' layer     

            ' A saved layer that no longer exists in the drawing is skipped, and the current-layer
            ' default stays. Otherwise the saved layer is selected in the list.
            If qLayers.Contains(q_ClayerStr) Then
                txtL4L.SelectedIndex = txtL4L.Items.IndexOf(q_ClayerStr)
            End If

            Me.txtL3O.Text = Me.qGL_InitArrray(3).ToString     ' offset    
            Me.txtL3E.Text = Me.qGL_InitArrray(4).ToString     ' elev      
            q_ClayerStr = Me.qGL_InitArrray(5).ToString      ' layer     

            If qLayers.Contains(q_ClayerStr) Then
                txtL3L.SelectedIndex = txtL3L.Items.IndexOf(q_ClayerStr)
            End If

            Me.txtL2O.Text = Me.qGL_InitArrray(6).ToString     ' offset    
            Me.txtL2E.Text = Me.qGL_InitArrray(7).ToString     ' elev      
            q_ClayerStr = Me.qGL_InitArrray(8).ToString      ' layer     

            If qLayers.Contains(q_ClayerStr) Then
                txtL2L.SelectedIndex = txtL2L.Items.IndexOf(q_ClayerStr)
            End If

            Me.txtL1O.Text = Me.qGL_InitArrray(9).ToString     ' offset    
            Me.txtL1E.Text = Me.qGL_InitArrray(10).ToString     ' elev      
            q_ClayerStr = Me.qGL_InitArrray(11).ToString      ' layer     

            If qLayers.Contains(q_ClayerStr) Then
                txtL1L.SelectedIndex = txtL1L.Items.IndexOf(q_ClayerStr)
            End If

            Me.txtCLO.Text = Me.qGL_InitArrray(12).ToString     ' offset    
            Me.txtCLE.Text = Me.qGL_InitArrray(13).ToString     ' elev      
            q_ClayerStr = Me.qGL_InitArrray(14).ToString      ' layer     

            If qLayers.Contains(q_ClayerStr) Then
                txtCLL.SelectedIndex = txtCLL.Items.IndexOf(q_ClayerStr)
            End If

            Me.txtR1O.Text = Me.qGL_InitArrray(15).ToString     ' offset    
            Me.txtR1E.Text = Me.qGL_InitArrray(16).ToString     ' elev      
            q_ClayerStr = Me.qGL_InitArrray(17).ToString      ' layer     

            If qLayers.Contains(q_ClayerStr) Then
                txtR1L.SelectedIndex = txtR1L.Items.IndexOf(q_ClayerStr)
            End If

            Me.txtR2O.Text = Me.qGL_InitArrray(18).ToString     ' offset    
            Me.txtR2E.Text = Me.qGL_InitArrray(19).ToString     ' elev      
            q_ClayerStr = Me.qGL_InitArrray(20).ToString      ' layer     

            If qLayers.Contains(q_ClayerStr) Then
                txtR2L.SelectedIndex = txtR2L.Items.IndexOf(q_ClayerStr)
            End If

            Me.txtR3O.Text = Me.qGL_InitArrray(21).ToString     ' offset    
            Me.txtR3E.Text = Me.qGL_InitArrray(22).ToString     ' elev      
            q_ClayerStr = Me.qGL_InitArrray(23).ToString      ' layer     

            If qLayers.Contains(q_ClayerStr) Then
                txtR3L.SelectedIndex = txtR3L.Items.IndexOf(q_ClayerStr)
            End If

            Me.txtR4O.Text = Me.qGL_InitArrray(24).ToString     ' offset    
            Me.txtR4E.Text = Me.qGL_InitArrray(25).ToString     ' elev      
            q_ClayerStr = Me.qGL_InitArrray(26).ToString      ' layer     

            If qLayers.Contains(q_ClayerStr) Then
                txtR4L.SelectedIndex = txtR4L.Items.IndexOf(q_ClayerStr)
            End If

            ' A flag is applied only when it was saved as True, and any other value leaves the
            ' checkbox as designed. Although these tests are written out of order, each index
            ' still maps to its row: 27 is L4, 28 L3, 29 L2, 30 L1, 31 CL, 32 R1, 33 R2, 34 R3 and
            ' 35 R4.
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


    End Sub


    ''' <summary>
    ''' Turns on all nine rows, the centre line included. Each row whose state actually changes
    ''' fires its CheckedChanged handler, which enables its inputs.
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
    ''' Turns off all nine rows. Their values are kept, but their inputs become disabled through the
    ''' CheckedChanged handlers.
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
    ''' Loads the nine rows from a text file the user picks. The dialog starts in a "tpl" folder
    ''' beside wherever lds3.vlx is found on the support path. When that search fails, it starts at
    ''' the proposed file instead.
    ''' </summary>
    Private Sub cmdRead_Click(sender As Object, e As EventArgs) Handles cmdRead.Click

        Dim sFile As String = Me.qGL_FileIn
        Dim stype As String
        Dim FoundFile As String = Nothing

        Dim db As Database = ceDatabase.GetCurDwg

        ' Any failure in FindFile is swallowed, leaving FoundFile as Nothing so the dialog uses
        ' the proposed file.
        Try
            FoundFile = HostApplicationServices.Current.FindFile("lds3.vlx", db, FindFileHint.Default)
        Catch ex As Exception
        End Try

        If FoundFile IsNot Nothing Then
            ' Turns the found file into its full folder path, to which the tpl subfolder is then
            ' appended.
            FoundFile = System.IO.Path.GetFullPath(FoundFile)
            FoundFile = System.IO.Path.GetDirectoryName(FoundFile)

            FoundFile += "\tpl"

        End If

        ' Gutter mode uses .g3d files and the other mode .m3d. A remembered name of the other kind
        ' has its extension swapped, so "road.m3d" becomes "road.g3d" in gutter mode.
        ' String.Contains and Replace are ordinal here, so "ROAD.M3D" stays as it is.
        If qGL_isGutter = 1 Then
            stype = "g3d"

            If sFile.Contains(".m3d") = True Then
                sFile = sFile.Replace(".m3d", ".g3d")
            End If

        Else
            stype = "m3d"
            If sFile.Contains(".g3d") = True Then
                sFile = sFile.Replace(".g3d", ".m3d")
            End If

        End If

        ' With no name, or a name whose file does not exist, the proposal becomes the drawing's
        ' folder plus the drawing name with the mode's extension. For example, "site.dwg" gives
        ' "site.g3d" in gutter mode.
        If sFile = "" Or Not File.Exists(sFile) Then

            sFile = GetSystemVariable("DWGPREFIX").ToString + System.IO.Path.GetFileNameWithoutExtension(GetSystemVariable("DWGNAME").ToString) + "." + stype


        End If


        Using sDlgOpen As New OpenFileDialog

            If FoundFile Is Nothing Then
                sDlgOpen.InitialDirectory = sFile
            Else
                sDlgOpen.InitialDirectory = FoundFile

            End If

            sDlgOpen.FileName = sFile
            ' The first filter entry shows only the current mode's extension and is selected by
            ' FilterIndex 1.
            sDlgOpen.Filter = stype + "  files (*." + stype + ")|*." + stype + "|All files (*.*)|*.*"
            sDlgOpen.FilterIndex = 1
            sDlgOpen.RestoreDirectory = True
            ' Block flags are cleared before reading. Rows whose line has no fifth field, or any
            ' line read outside gutter mode, therefore end up unchecked rather than keeping
            ' earlier values.
            If sDlgOpen.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Me.chkL1B.Checked = False
                Me.chkL2B.Checked = False
                Me.chkL3B.Checked = False
                Me.chkL4B.Checked = False
                Me.chkR1B.Checked = False
                Me.chkR2B.Checked = False
                Me.chkR3B.Checked = False
                Me.chkR4B.Checked = False


                sFile = sDlgOpen.FileName
                If File.Exists(sFile) Then
                    ' The expected layout is nine lines in the order Save writes them, L4, L3, L2,
                    ' L1, CL, R1, R2, R3 and R4, each as "flag,offset,elevation,layer[,block]".
                    ' The indexing below assumes at least nine lines and at least four fields per
                    ' line.
                    Dim sData() As String = File.ReadAllLines(sFile)
                    ' The chosen file becomes the remembered input name, so the next Read proposes
                    ' it and OK sends it.
                    Me.qGL_FileIn = sFile

                    ' Example: "1,2.5,0.3,ROAD,1" on line index 4 checks the centre row and fills
                    ' offset 2.5, elevation 0.3 and layer ROAD. The centre row's fifth field is
                    ' never read.
                    Dim sParse() As String = sData(4).Split(",") 'center

                    ' Only a field of exactly "1" checks the row, and "0", an empty field or
                    ' anything else unchecks it.
                    If sParse(0) = "1" Then
                        Me.chkCL.Checked = True
                    Else
                        Me.chkCL.Checked = False
                    End If

                    Me.txtCLO.Text = sParse(1)
                    Me.txtCLE.Text = sParse(2)
                    Me.txtCLL.Text = sParse(3)


                    sParse = sData(3).Split(",")

                    If sParse(0) = "1" Then
                        Me.chkL1.Checked = True
                    Else
                        Me.chkL1.Checked = False
                    End If

                    Me.txtL1O.Text = sParse(1)
                    Me.txtL1E.Text = sParse(2)
                    Me.txtL1L.Text = sParse(3)

                    If sParse.Length > 4 Then
                        ' The field is converted to Integer implicitly. The block flag is set only
                        ' when gutter mode is on and the value is 1, so "1" read outside gutter
                        ' mode still gives an unchecked box.
                        Me.chkL1B.Checked = Me.qF_IntToBoolIsGutter(sParse(4))
                    End If

                    sParse = sData(2).Split(",")

                    If sParse(0) = "1" Then
                        Me.chkL2.Checked = True
                    Else
                        Me.chkL2.Checked = False
                    End If

                    Me.txtL2O.Text = sParse(1)
                    Me.txtL2E.Text = sParse(2)
                    Me.txtL2L.Text = sParse(3)

                    If sParse.Length > 4 Then
                        Me.chkL2B.Checked = Me.qF_IntToBoolIsGutter(sParse(4))
                    End If

                    sParse = sData(1).Split(",")

                    If sParse(0) = "1" Then
                        Me.chkL3.Checked = True
                    Else
                        Me.chkL3.Checked = False
                    End If

                    Me.txtL3O.Text = sParse(1)
                    Me.txtL3E.Text = sParse(2)
                    Me.txtL3L.Text = sParse(3)

                    If sParse.Length > 4 Then
                        Me.chkL3B.Checked = Me.qF_IntToBoolIsGutter(sParse(4))
                    End If

                    sParse = sData(0).Split(",")

                    If sParse(0) = "1" Then
                        Me.chkL4.Checked = True
                    Else
                        Me.chkL4.Checked = False
                    End If

                    Me.txtL4O.Text = sParse(1)
                    Me.txtL4E.Text = sParse(2)
                    Me.txtL4L.Text = sParse(3)

                    If sParse.Length > 4 Then
                        Me.chkL4B.Checked = Me.qF_IntToBoolIsGutter(sParse(4))
                    End If

                    'R1
                    sParse = sData(5).Split(",")

                    If sParse(0) = "1" Then
                        Me.chkR1.Checked = True
                    Else
                        Me.chkR1.Checked = False
                    End If

                    Me.txtR1O.Text = sParse(1)
                    Me.txtR1E.Text = sParse(2)
                    Me.txtR1L.Text = sParse(3)

                    If sParse.Length > 4 Then
                        Me.chkR1B.Checked = Me.qF_IntToBoolIsGutter(sParse(4))
                    End If

                    'R2
                    sParse = sData(6).Split(",")

                    If sParse(0) = "1" Then
                        Me.chkR2.Checked = True
                    Else
                        Me.chkR2.Checked = False
                    End If

                    Me.txtR2O.Text = sParse(1)
                    Me.txtR2E.Text = sParse(2)
                    Me.txtR2L.Text = sParse(3)

                    If sParse.Length > 4 Then
                        Me.chkR2B.Checked = Me.qF_IntToBoolIsGutter(sParse(4))
                    End If

                    'R3
                    sParse = sData(7).Split(",")

                    If sParse(0) = "1" Then
                        Me.chkR3.Checked = True
                    Else
                        Me.chkR3.Checked = False
                    End If

                    Me.txtR3O.Text = sParse(1)
                    Me.txtR3E.Text = sParse(2)
                    Me.txtR3L.Text = sParse(3)

                    If sParse.Length > 4 Then
                        Me.chkR3B.Checked = Me.qF_IntToBoolIsGutter(sParse(4))
                    End If

                    'R4
                    sParse = sData(8).Split(",")

                    If sParse(0) = "1" Then
                        Me.chkR4.Checked = True
                    Else
                        Me.chkR4.Checked = False
                    End If

                    Me.txtR4O.Text = sParse(1)
                    Me.txtR4E.Text = sParse(2)
                    Me.txtR4L.Text = sParse(3)

                    If sParse.Length > 4 Then
                        Me.chkR4B.Checked = Me.qF_IntToBoolIsGutter(sParse(4))
                    End If


                End If
            End If


        End Using

    End Sub

    ''' <summary>
    ''' Writes the nine rows to a user-chosen file in the order and format Read expects. For
    ''' example, L4 checked with offset 3, elevation 0.2, layer ROAD and its block on in gutter mode
    ''' gives "1,3,0.2,ROAD,1". Outside gutter mode, the last field is always 0.
    ''' </summary>
    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Dim list As List(Of String) = New List(Of String)

        If qGL_isGutter = 1 Then
            qF_Bool1OrO(Me.chkL4B.Checked)
        End If

        Dim tempChk As Integer
        If Me.chkL4.Checked = True Then
            tempChk = 1
        Else
            tempChk = 0
        End If

        list.Add(tempChk.ToString + "," + Me.txtL4O.Text + "," + Me.txtL4E.Text + "," +
            Me.txtL4L.Text + "," +
            Me.qF_Bool1OrOIsGutter(Me.chkL4B.Checked).ToString)


        Dim tempChk2 As Integer
        If Me.chkL3.Checked = True Then
            tempChk2 = 1
        Else
            tempChk2 = 0
        End If

        list.Add(tempChk2.ToString + "," + Me.txtL3O.Text + "," + Me.txtL3E.Text + "," +
                    Me.txtL3L.Text + "," +
                    Me.qF_Bool1OrOIsGutter(Me.chkL3B.Checked).ToString)

        Dim tempChk3 As Integer
        If Me.chkL2.Checked = True Then
            tempChk3 = 1
        Else
            tempChk3 = 0
        End If

        list.Add(tempChk3.ToString + "," + Me.txtL2O.Text + "," + Me.txtL2E.Text + "," +
                    Me.txtL2L.Text + "," +
                    Me.qF_Bool1OrOIsGutter(Me.chkL2B.Checked).ToString)


        Dim tempChk4 As Integer
        If Me.chkL1.Checked = True Then
            tempChk4 = 1
        Else
            tempChk4 = 0
        End If

        list.Add(tempChk4.ToString + "," + Me.txtL1O.Text + "," + Me.txtL1E.Text + "," +
                    Me.txtL1L.Text + "," +
                    Me.qF_Bool1OrOIsGutter(Me.chkL1B.Checked).ToString)


        Dim tempChk5 As Integer
        If Me.chkCL.Checked = True Then
            tempChk5 = 1
        Else
            tempChk5 = 0
        End If

        ' The centre row has no block checkbox, and passing False always yields 0, which keeps
        ' five fields on every line.
        list.Add(tempChk5.ToString + "," + Me.txtCLO.Text + "," + Me.txtCLE.Text +
                    "," + Me.txtCLL.Text + "," + Me.qF_Bool1OrOIsGutter(False).ToString)

        Dim tempChk6 As Integer
        If Me.chkR1.Checked = True Then
            tempChk6 = 1
        Else
            tempChk6 = 0
        End If

        list.Add(tempChk6.ToString + "," + Me.txtR1O.Text + "," + Me.txtR1E.Text +
                    "," + Me.txtR1L.Text + "," + Me.qF_Bool1OrOIsGutter(Me.chkR1B.Checked).ToString)

        Dim tempChk7 As Integer
        If Me.chkR2.Checked = True Then
            tempChk7 = 1
        Else
            tempChk7 = 0
        End If

        list.Add(tempChk7.ToString + "," + Me.txtR2O.Text + "," + Me.txtR2E.Text +
                    "," + Me.txtR2L.Text + "," + Me.qF_Bool1OrOIsGutter(Me.chkR2B.Checked).ToString)

        Dim tempChk8 As Integer
        If Me.chkR3.Checked = True Then
            tempChk8 = 1
        Else
            tempChk8 = 0
        End If

        list.Add(tempChk8.ToString + "," + Me.txtR3O.Text + "," + Me.txtR3E.Text +
                    "," + Me.txtR3L.Text + "," + Me.qF_Bool1OrOIsGutter(Me.chkR3B.Checked).ToString)

        Dim tempChk9 As Integer
        If Me.chkR4.Checked = True Then
            tempChk9 = 1
        Else
            tempChk9 = 0
        End If

        list.Add(tempChk9.ToString + "," + Me.txtR4O.Text + "," + Me.txtR4E.Text +
                    "," + Me.txtR4L.Text + "," + Me.qF_Bool1OrOIsGutter(Me.chkR4B.Checked).ToString)

        Dim stype As String
        Dim sFile As String = Me.qGL_FileOut

        ' Swaps the extension to match the mode, exactly as Read does.
        If qGL_isGutter = 1 Then
            stype = "g3d"
            If sFile.Contains(".m3d") = True Then
                sFile = sFile.Replace(".m3d", ".g3d")
            End If
        Else
            stype = "m3d"
            If sFile.Contains(".g3d") = True Then
                sFile = sFile.Replace(".g3d", ".m3d")
            End If
        End If

        ' An empty name, or one whose folder no longer exists, falls back to the drawing's folder
        ' and name with the mode's extension.
        If sFile = "" Then
            sFile = GetSystemVariable("DWGPREFIX").ToString + System.IO.Path.GetFileNameWithoutExtension(GetSystemVariable("DWGNAME").ToString) + "." + stype
        Else
            Dim f As String = Path.GetDirectoryName(sFile)
            If Directory.Exists(f) = False Then
                sFile = GetSystemVariable("DWGPREFIX").ToString + System.IO.Path.GetFileNameWithoutExtension(GetSystemVariable("DWGNAME").ToString) + "." + stype
            End If
        End If

        Using sDlgSave As New SaveFileDialog
            ' Both InitialDirectory and FileName receive the full proposed path. FilterIndex 2
            ' then selects the "All files" entry, so the dialog starts without the extension
            ' filter.
            sDlgSave.InitialDirectory = sFile
            sDlgSave.FileName = sFile
            sDlgSave.Filter = stype + "  files (*." + stype + ")|*." + stype + "|All files (*.*)|*.*"
            sDlgSave.FilterIndex = 2
            sDlgSave.RestoreDirectory = True
            If sDlgSave.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                sFile = sDlgSave.FileName
                ' qGL_FileOut is updated before writing, so a later Save proposes this path and OK
                ' sends it. File.CreateText replaces any existing file of that name.
                Me.qGL_FileOut = sFile
                ' Create a file to write to.
                Dim sw As TextWriter = File.CreateText(sFile)
                For Each line As String In list
                    sw.WriteLine(line)
                Next
                sw.Flush()
                sw.Close()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' The stored value is cleared first, so a cancelled or failed pick leaves it empty rather than
    ''' keeping an earlier handle. A successful pick stores the entity's handle as hex text, which
    ''' OK passes to the caller.
    ''' </summary>
    Private Sub gbnPickL2_Click(sender As Object, e As EventArgs) Handles gbnPickL2.Click

        Me.qGL_PickLeft2 = ""

        Try
            ' Get the entity
            Dim selectionRes As PromptEntityResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.GetEntity(vbCrLf & "Please select entity : ")
            If selectionRes.Status = PromptStatus.OK Then
                ' Hex gives uppercase digits with no prefix; for example, a handle value of 675 is
                ' stored as "2A3".
                Me.qGL_PickLeft2 = Hex(selectionRes.ObjectId.Handle.Value)
            End If
        Catch ex As Exception
            ' Errors are shown to the user rather than rethrown, and the field stays empty.
            MsgBox(ex.Message.ToString)
        End Try
    End Sub

    Private Sub gbnPickL_Click(sender As Object, e As EventArgs) Handles gbnPickL.Click
        ' Same flow as the other pick buttons: clear, prompt, then store the hex handle on
        ' success.
        Me.qGL_PickLeft1 = ""

        Try
            ' Get the entity
            Dim selectionRes As PromptEntityResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.GetEntity(vbCrLf & "Please select entity : ")
            If selectionRes.Status = PromptStatus.OK Then
                Me.qGL_PickLeft1 = Hex(selectionRes.ObjectId.Handle.Value)

            End If

        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        End Try
    End Sub

    Private Sub gbnPickR_Click(sender As Object, e As EventArgs) Handles gbnPickR.Click

        ' Same flow as the other pick buttons, storing the first right-hand pick.
        Me.qGL_PickRight1 = ""

        Try
            ' Get the entity
            Dim selectionRes As PromptEntityResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.GetEntity(vbCrLf & "Please select entity : ")
            If selectionRes.Status = PromptStatus.OK Then
                Me.qGL_PickRight1 = Hex(selectionRes.ObjectId.Handle.Value)
            End If
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        End Try
    End Sub

    Private Sub gbnPickR2_Click(sender As Object, e As EventArgs) Handles gbnPickR2.Click

        ' Same flow as the other pick buttons, storing the second right-hand pick.
        Me.qGL_PickRight2 = ""

        Try
            ' Get the entity
            Dim selectionRes As PromptEntityResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.GetEntity(vbCrLf & "Please select entity : ")
            If selectionRes.Status = PromptStatus.OK Then
                Me.qGL_PickRight2 = Hex(selectionRes.ObjectId.Handle.Value)
            End If
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        End Try
    End Sub

#Region "Function"
    ''' <summary>
    ''' Maps True to 1 and False to 0, used for the block flags that OK sends.
    ''' </summary>
    Public Function qF_Bool1OrO(q_Bool As Boolean) As Integer
        Dim q_Integer As Integer

        If q_Bool Then
            q_Integer = 1
        Else
            q_Integer = 0
        End If

        qF_Bool1OrO = q_Integer

    End Function

    ''' <summary>
    ''' Same mapping as qF_Bool1OrO but forced to 0 outside gutter mode, so saved files carry real
    ''' block flags only for gutter settings.
    ''' </summary>
    Public Function qF_Bool1OrOIsGutter(q_Bool As Boolean) As Integer
        Dim q_Integer As Integer

        If qGL_isGutter = 1 Then
            q_Integer = qF_Bool1OrO(q_Bool)
        Else
            q_Integer = 0
        End If

        qF_Bool1OrOIsGutter = q_Integer
    End Function

    ''' <summary>
    ''' Counterpart used by Read. It returns True only when gutter mode is on and the saved field is
    ''' 1, so 1 outside gutter mode gives False.
    ''' </summary>
    Public Function qF_IntToBoolIsGutter(q_ch As Integer) As Boolean

        If qGL_isGutter = 1 And q_ch = 1 Then
            qF_IntToBoolIsGutter = True
        Else
            qF_IntToBoolIsGutter = False
        End If

    End Function


#End Region

    ''' <summary>
    ''' Both modes look up Civil3dEssentials.chm on the support path. The non-gutter mode opens the
    ''' Multiple_3d_Polylines.htm topic, while gutter mode opens the file with no topic. Any failure
    ''' in the lookup or the display is ignored.
    ''' </summary>
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click

        If qGL_isGutter = 0 Then
            Dim hstr As String
            Dim db As Database = ceDatabase.GetCurDwg

            Try
                hstr = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", db, FindFileHint.Default)
                Help.ShowHelp(cmdHelp, hstr, "Multiple_3d_Polylines.htm")


            Catch ex As Exception
            End Try
        Else
            Dim hstr As String
            Dim db As Database = ceDatabase.GetCurDwg

            Try
                hstr = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", db, FindFileHint.Default)
                Help.ShowHelp(cmdHelp, hstr, "")


            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Each row's checkbox enables or disables that row's offset, elevation, layer list and block
    ''' checkbox. Disabled values are kept, and OK and Save still send and write them.
    ''' </summary>
    Private Sub chkL1_CheckedChanged(sender As Object, e As EventArgs) Handles chkL1.CheckedChanged
        Me.txtL1E.Enabled = Me.chkL1.Checked
        Me.txtL1O.Enabled = Me.chkL1.Checked
        Me.txtL1L.Enabled = Me.chkL1.Checked
        Me.chkL1B.Enabled = Me.chkL1.Checked
    End Sub

    Private Sub chkL4_CheckedChanged(sender As Object, e As EventArgs) Handles chkL4.CheckedChanged
        Me.txtL4E.Enabled = Me.chkL4.Checked
        Me.txtL4O.Enabled = Me.chkL4.Checked
        Me.txtL4L.Enabled = Me.chkL4.Checked
        Me.chkL4B.Enabled = Me.chkL4.Checked
    End Sub

    Private Sub chkL3_CheckedChanged(sender As Object, e As EventArgs) Handles chkL3.CheckedChanged
        Me.txtL3E.Enabled = Me.chkL3.Checked
        Me.txtL3O.Enabled = Me.chkL3.Checked
        Me.txtL3L.Enabled = Me.chkL3.Checked
        Me.chkL3B.Enabled = Me.chkL3.Checked
    End Sub

    Private Sub chkL2_CheckedChanged(sender As Object, e As EventArgs) Handles chkL2.CheckedChanged
        Me.txtL2E.Enabled = Me.chkL2.Checked
        Me.txtL2O.Enabled = Me.chkL2.Checked
        Me.txtL2L.Enabled = Me.chkL2.Checked
        Me.chkL2B.Enabled = Me.chkL2.Checked
    End Sub

    ''' <summary>
    ''' The centre row toggles only its elevation and layer list. It has no block checkbox, and its
    ''' offset box is not toggled here.
    ''' </summary>
    Private Sub chkCL_CheckedChanged(sender As Object, e As EventArgs) Handles chkCL.CheckedChanged
        Me.txtCLE.Enabled = Me.chkCL.Checked
        Me.txtCLL.Enabled = Me.chkCL.Checked
    End Sub

    Private Sub chkR1_CheckedChanged(sender As Object, e As EventArgs) Handles chkR1.CheckedChanged
        Me.txtR1E.Enabled = Me.chkR1.Checked
        Me.txtR1O.Enabled = Me.chkR1.Checked
        Me.txtR1L.Enabled = Me.chkR1.Checked
        Me.chkR1B.Enabled = Me.chkR1.Checked
    End Sub

    Private Sub chkR2_CheckedChanged(sender As Object, e As EventArgs) Handles chkR2.CheckedChanged
        Me.txtR2E.Enabled = Me.chkR2.Checked
        Me.txtR2O.Enabled = Me.chkR2.Checked
        Me.txtR2L.Enabled = Me.chkR2.Checked
        Me.chkR2B.Enabled = Me.chkR2.Checked
    End Sub

    Private Sub chkR3_CheckedChanged(sender As Object, e As EventArgs) Handles chkR3.CheckedChanged
        Me.txtR3E.Enabled = Me.chkR3.Checked
        Me.txtR3O.Enabled = Me.chkR3.Checked
        Me.txtR3L.Enabled = Me.chkR3.Checked
        Me.chkR3B.Enabled = Me.chkR3.Checked
    End Sub

    Private Sub chkR4_CheckedChanged(sender As Object, e As EventArgs) Handles chkR4.CheckedChanged
        Me.txtR4E.Enabled = Me.chkR4.Checked
        Me.txtR4O.Enabled = Me.chkR4.Checked
        Me.txtR4L.Enabled = Me.chkR4.Checked
        Me.chkR4B.Enabled = Me.chkR4.Checked
    End Sub
End Class
