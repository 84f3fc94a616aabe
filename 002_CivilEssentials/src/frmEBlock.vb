' A dialog for choosing a point group, point label style, surface and layer, plus descriptor and
' elevation-delta options, which it returns to the caller as a ResultBuffer of named groups. The
' constructor fills the combo boxes with sorted names from the active Civil 3D document and its
' layer table, and preselects the current layer. A caller can prefill the controls through the
' Arguments setter, show the dialog, then read Arguments back. Leaving through OK after validation
' hides the form and makes the return code "OK"; any other exit leaves it "CANCEL".
Option Strict On
Imports AcD = Autodesk.AutoCAD.DatabaseServices
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AECC.Interop.Land
Public Class frmEBlock


    ''' <summary>
    ''' Only cmdOk_Click changes this, so closing the dialog any other way reports CANCEL.
    ''' </summary>
    Private _ReturnCode As String = "CANCEL"

    Public Property Arguments() As ResultBuffer
        Get
            ' Each read builds a fresh buffer from the controls' current Text, so a name typed
            ' into a combo box is passed on even if it is not in the list.
            Dim args As New ResultBuffer
            ceResultBuffer.AddStringToResult(args, "returncode", _ReturnCode)
            ceResultBuffer.AddStringToResult(args, "pointgroup", cboPointGroup.Text)
            ceResultBuffer.AddStringToResult(args, "labelstyle", cboLabelStyle.Text)
            ceResultBuffer.AddStringToResult(args, "surface", cboSurface.Text)
            ceResultBuffer.AddStringToResult(args, "layer", cboLayer.Text)
            ceResultBuffer.AddBooleanToResult(args, "descriptor", chkDescriptor.Checked)
            ceResultBuffer.AddBooleanToResult(args, "delta", chkDelta.Checked)
            ' Text that is not a number, such as an empty box while Delta is unticked, is sent as 0.
            ceResultBuffer.AddDecimalToResult(args, "elevation delta", If(IsNumeric(txtElevationDelta.Text), CDec(txtElevationDelta.Text), 0D))

            Return args
        End Get
        Set(ByVal args As ResultBuffer)

            ' Each key is looked up on its own: a missing group leaves that control as it was, and
            ' a present one uses the value of the group's first element.
            Dim filter As ResultBuffer = ceResultBuffer.GetGroup(args, "pointgroup")
            If filter IsNot Nothing Then
                cboPointGroup.Text = CStr(filter.AsArray()(0).Value)
            End If

            filter = ceResultBuffer.GetGroup(args, "labelstyle")
            If filter IsNot Nothing Then
                cboLabelStyle.Text = CStr(filter.AsArray()(0).Value)
            End If

            filter = ceResultBuffer.GetGroup(args, "surface")
            If filter IsNot Nothing Then
                cboSurface.Text = CStr(filter.AsArray()(0).Value)
            End If

            filter = ceResultBuffer.GetGroup(args, "layer")
            If filter IsNot Nothing Then
                cboLayer.Text = CStr(filter.AsArray()(0).Value)
            End If

            filter = ceResultBuffer.GetGroup(args, "delta")
            If filter IsNot Nothing Then
                ' Changing Checked here raises chkDelta_CheckedChanged, so the delta text box is
                ' enabled or disabled to match.
                chkDelta.Checked = CBool(filter.AsArray()(0).Value)
            End If


            filter = ceResultBuffer.GetGroup(args, "descriptor")
            If filter IsNot Nothing Then
                chkDescriptor.Checked = CBool(filter.AsArray()(0).Value)
            End If


            filter = ceResultBuffer.GetGroup(args, "elevation delta")
            If filter IsNot Nothing Then
                ' The delta is sent as a decimal by the getter and comes back here in string form,
                ' e.g. 1.5 becomes "1.5".
                txtElevationDelta.Text = CStr(filter.AsArray()(0).Value)
            End If

        End Set
    End Property

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim acadDoc As AeccDocument = CType(ceApp.AeccCOMApp.ActiveDocument, AeccDocument)
        ' One list is reused for point groups, label styles and surfaces, cleared between uses,
        ' and sorted with the default comparer so each combo box lists names alphabetically.
        Dim pointgrouplist As New ArrayList
        For Each pointgroup As AeccPointGroup In acadDoc.PointGroups
            pointgrouplist.Add(pointgroup.Name)
        Next
        pointgrouplist.Sort()
        For Each name As String In pointgrouplist
            cboPointGroup.Items.Add(name)
        Next

        pointgrouplist.Clear()
        For Each label As AeccLabelStyle In acadDoc.PointLabelStyles
            pointgrouplist.Add(label.Name)
        Next
        pointgrouplist.Sort()
        For Each name As String In pointgrouplist
            cboLabelStyle.Items.Add(name)
        Next

        pointgrouplist.Clear()
        For Each surface As AeccSurface In acadDoc.Surfaces
            pointgrouplist.Add(surface.Name)
        Next
        pointgrouplist.Sort()
        For Each name As String In pointgrouplist
            cboSurface.Items.Add(name)

        Next

        ' The list is replaced by the layer names, which LayersToList has already sorted.
        pointgrouplist = LayersToList()
        For Each layerName As String In pointgrouplist
            cboLayer.Items.Add(layerName)
        Next
        ' The current layer is only a default; a later Arguments set with a "layer" group
        ' overrides it.
        cboLayer.Text = hzGetCurrentLayer()
    End Sub



    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ' The delta is checked only while Delta is ticked; otherwise any text passes and the
        ' getter sends 0.
        If chkDelta.Checked = True And Not IsNumeric(txtElevationDelta.Text) Then
            MsgBox("Delta must be a number")

        Else
            Me.DialogResult = DialogResult.OK
            _ReturnCode = "OK"

            Me.Hide()

        End If
    End Sub

    Private Function LayersToList() As ArrayList

        Dim AcList As New ArrayList
        Dim dwg As Autodesk.AutoCAD.ApplicationServices.Document = AcApp.DocumentManager.MdiActiveDocument
        Dim db As Database = dwg.Database
        ' The layer table is opened only to read each record's name.
        Using trans As Transaction = db.TransactionManager.StartOpenCloseTransaction
            ' Get the layer table from the drawing
            Dim lyrtbl As LayerTable = TryCast(trans.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)
            For Each objID As ObjectId In lyrtbl
                Dim lyrtblrcd As LayerTableRecord = TryCast(trans.GetObject(objID, OpenMode.ForWrite), LayerTableRecord)
                AcList.Add(lyrtblrcd.Name)
            Next
        End Using
        AcList.Sort()
        Return AcList
    End Function

    ''' <summary>
    ''' Returns the name of the drawing's current layer, found through db.Clayer.
    ''' </summary>
    Private Function hzGetCurrentLayer() As String
        Dim dwg As Autodesk.AutoCAD.ApplicationServices.Document = AcApp.DocumentManager.MdiActiveDocument
        Dim db As Database = dwg.Database
        Dim lyrtblrcd As LayerTableRecord
        Using trans As Transaction = db.TransactionManager.StartTransaction

            lyrtblrcd = CType(trans.GetObject(db.Clayer, OpenMode.ForRead), LayerTableRecord)


            hzGetCurrentLayer = lyrtblrcd.Name
            trans.Dispose()

        End Using
    End Function

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim database As Database = ceDatabase.GetCurDwg
        Try
            ' If FindFile raises an AutoCAD runtime exception, the handler below swallows it and
            ' no help is shown.
            Dim path As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", database, FindFileHint.Default)
            Help.ShowHelp(CType(cmdHelp, Control), path, "Select_Points.htm")

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

    End Sub

    Private Sub chkDelta_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDelta.CheckedChanged
        ' Keeps the delta box editable only while Delta is ticked, matching the validation in
        ' cmdOk_Click.
        txtElevationDelta.Enabled = chkDelta.Checked
    End Sub


End Class
