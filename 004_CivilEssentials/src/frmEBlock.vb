' A dialog for choosing a Civil 3D point group, point label style, surface and layer, two option
' flags, and an optional elevation delta. The constructor fills the pick lists from the active
' Civil document and the drawing's layer table, and preselects the current layer. A caller can
' seed the controls through the Arguments setter after construction, then read the choices back
' through the getter as a keyed ResultBuffer. The returncode entry reads "CANCEL" unless OK was
' clicked with valid input.
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmEBlock

    ''' <summary>
    ''' Set to "OK" only in cmdOk_Click, so a form dismissed any other way reports CANCEL through
    ''' the getter.
    ''' </summary>
    Dim _ReturnCode As String = "CANCEL"

    Public Property Arguments() As ResultBuffer
        Get
            Dim rb As New ResultBuffer

            ' Each key written here must match the one the setter looks up with GetGroup, spaces
            ' included, as in "elevation delta". Only returncode has no setter counterpart.
            ceResultBuffer.AddStringToResult(rb, "returncode", _ReturnCode)

            ceResultBuffer.AddStringToResult(rb, "pointgroup", cboPointGroup.Text)

            ceResultBuffer.AddStringToResult(rb, "labelstyle", cboLabelStyle.Text)

            ceResultBuffer.AddStringToResult(rb, "surface", cboSurface.Text)

            ceResultBuffer.AddStringToResult(rb, "layer", cboLayer.Text)

            ceResultBuffer.AddBooleanToResult(rb, "descriptor", chkDescriptor.Checked)

            ceResultBuffer.AddBooleanToResult(rb, "delta", chkDelta.Checked)

            ' Text that is not a number, such as an empty box while Delta is unticked, is sent as 0.
            ceResultBuffer.AddDecimalToResult(rb, "elevation delta", If(IsNumeric(txtElevationDelta.Text), CDec(txtElevationDelta.Text), 0D))

            Return rb

        End Get
        Set(ByVal value As ResultBuffer)

            Dim rb As ResultBuffer

            ' Every key is optional. When GetGroup returns Nothing, the control keeps what the
            ' constructor gave it; for example, cboLayer stays on the current layer. Only the
            ' first value of a group is used.
            rb = ceResultBuffer.GetGroup(value, "pointgroup")
            If Not rb Is Nothing Then
                cboPointGroup.Text = CStr(rb.AsArray(0).Value)
            End If

            rb = ceResultBuffer.GetGroup(value, "labelstyle")
            If Not rb Is Nothing Then
                cboLabelStyle.Text = CStr(rb.AsArray(0).Value)
            End If

            rb = ceResultBuffer.GetGroup(value, "surface")
            If Not rb Is Nothing Then
                cboSurface.Text = CStr(rb.AsArray(0).Value)
            End If

            rb = ceResultBuffer.GetGroup(value, "layer")
            If Not rb Is Nothing Then
                cboLayer.Text = CStr(rb.AsArray(0).Value)
            End If

            rb = ceResultBuffer.GetGroup(value, "delta")
            If Not rb Is Nothing Then
                ' A change to Checked raises chkDelta_CheckedChanged, so the enabled state of
                ' txtElevationDelta follows the restored flag.
                chkDelta.Checked = CBool(rb.AsArray(0).Value)
            End If

            rb = ceResultBuffer.GetGroup(value, "descriptor")
            If Not rb Is Nothing Then
                chkDescriptor.Checked = CBool(rb.AsArray(0).Value)
            End If

            rb = ceResultBuffer.GetGroup(value, "elevation delta")
            If Not rb Is Nothing Then
                txtElevationDelta.Text = CStr(rb.AsArray(0).Value)
            End If

        End Set
    End Property

    Public Sub New()

        InitializeComponent()

        ' no error trapping. C3D should see a document when autocad starts

        Dim thisCivilDoc As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        ' One list is reused for each collection: filled with names, sorted, copied into its combo
        ' box, then cleared. Each combo box therefore lists its names alphabetically.
        Dim aryList As New ArrayList()

        ' get all point groups in document
        For Each Group As Autodesk.AECC.Interop.Land.AeccPointGroup In thisCivilDoc.PointGroups
            aryList.Add(Group.Name)
        Next
        aryList.Sort()
        For Each g As String In aryList
            cboPointGroup.Items.Add(g)
        Next

        aryList.Clear()

        ' get all the Label styles
        For Each Lstyle As Autodesk.AECC.Interop.Land.AeccLabelStyle In thisCivilDoc.PointLabelStyles
            aryList.Add(Lstyle.Name)
        Next
        aryList.Sort()
        For Each Lstyle As String In aryList
            cboLabelStyle.Items.Add(Lstyle)
        Next

        aryList.Clear()

        ' get all the surfaces
        For Each Srf As Autodesk.AECC.Interop.Land.AeccSurface In thisCivilDoc.Surfaces
            aryList.Add(Srf.Name)
        Next
        aryList.Sort()
        For Each Srf As String In aryList
            cboSurface.Items.Add(Srf)
        Next

        ' LayersToList returns a new list that is already sorted, so no Clear or Sort is needed
        ' here.
        aryList = LayersToList()
        For Each Srf As String In aryList
            cboLayer.Items.Add(Srf)
        Next
        ' The setter runs after the constructor, so a "layer" value passed in Arguments replaces
        ' this default.
        cboLayer.Text = hzGetCurrentLayer()

    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click

        ' The delta is validated only while Delta is ticked. With "abc" and Delta ticked, the
        ' message is shown and the form stays open; with Delta unticked, the getter sends 0
        ' instead.
        If chkDelta.Checked And Not IsNumeric(txtElevationDelta.Text) Then

            MsgBox("Delta must be a number")
            Exit Sub
        End If

        DialogResult = Windows.Forms.DialogResult.OK
        _ReturnCode = "OK"
        ' The form is hidden rather than closed, so the caller can still read Arguments from its
        ' controls.
        Me.Hide()

    End Sub

    Private Function LayersToList() As ArrayList

        Dim aryList As New ArrayList()

        Dim acCurDb As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

        'Get the Layer Table from the Drawing.
        Dim acLyrTbl As LayerTable

        ' The layer records are only read for their names, and this single transaction covers the
        ' whole loop.
        Using acTrans As Transaction = acCurDb.TransactionManager.StartOpenCloseTransaction()

            acLyrTbl = TryCast(acTrans.GetObject(acCurDb.LayerTableId, OpenMode.ForRead), LayerTable)

            ' Iterate through the Layer Table and collect their names.
            For Each aLayer As ObjectId In acLyrTbl

                Dim acLyrTblRec As LayerTableRecord
                acLyrTblRec = TryCast(acTrans.GetObject(aLayer, OpenMode.ForWrite), LayerTableRecord)

                aryList.Add(acLyrTblRec.Name)

            Next
        End Using
        aryList.Sort()
        Return aryList

    End Function

    Private Function hzGetCurrentLayer() As String

        Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

        Using tr As Transaction = db.TransactionManager.StartTransaction()

            ' Clayer holds the ObjectId of the drawing's current layer, so its record's name is
            ' the active layer name.
            Dim ltr As LayerTableRecord = tr.GetObject(db.Clayer, OpenMode.ForRead)
            hzGetCurrentLayer = ltr.Name
            tr.Dispose()

        End Using

    End Function

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click

        Dim db As Database = ceDatabase.GetCurDwg

        Try

            ' Get the full path to the HelpFile
            Dim helpThis As String = HostApplicationServices.Current.FindFile( _
            "Civil3dEssentials.chm", db, FindFileHint.Default)

            ' Display the Help file
            System.Windows.Forms.Help.ShowHelp(Me.cmdHelp, helpThis, "Select_Points.htm")


        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Sub

    Private Sub chkDelta_CheckedChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles chkDelta.CheckedChanged
        ' The delta box can only be edited while Delta is ticked. This matches the OK check, which
        ' ignores the box's text when Delta is unticked.
        Me.txtElevationDelta.Enabled = Me.chkDelta.Checked
    End Sub

End Class
