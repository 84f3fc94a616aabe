' Shows a dialog for picking a point group, point label style, surface and layer, plus two flags
' and an elevation delta, and hands the choices back as a ResultBuffer. The constructor fills the
' combo boxes with sorted names read from the active Civil 3D document and from the AutoCAD layer
' table, and it preselects the current layer. The Arguments setter can then preload saved choices.
' After the dialog is shown, the Arguments getter packs the controls into tagged groups. Its
' "returncode" entry tells the caller whether OK was accepted.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports System.Windows.Forms

Public Class frmEBlock

#Region "Properties"

    ''' <summary>
    ''' Stays "CANCEL" unless cmdOk_Click accepts the input, so closing the dialog any other way
    ''' reports "CANCEL" through Arguments.
    ''' </summary>
    Private _ReturnCode As String = "CANCEL"

#End Region

#Region "Constructors"

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()

        Dim doc As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        ' One list is reused for each name source and sorted before copying, so every combo box
        ' shows its names in alphabetical order.
        Dim ArrayList As New ArrayList

        'Process Point Groups
        For Each oPointsGroup As Autodesk.AECC.Interop.Land.AeccPointGroup In doc.PointGroups
            ArrayList.Add(oPointsGroup.Name)
        Next
        ArrayList.Sort()
        For Each key As String In ArrayList
            Me.cboPointGroup.Items.Add(key)
        Next
        ' Clearing here keeps point group names out of the label style list built next.
        ArrayList.Clear()

        'Process Point Label Stryles
        For Each oLabelStyle As Autodesk.AECC.Interop.Land.AeccLabelStyle In doc.PointLabelStyles
            ArrayList.Add(oLabelStyle.Name)
        Next
        ArrayList.Sort()
        For Each key As String In ArrayList
            Me.cboLabelStyle.Items.Add(key)
        Next
        ArrayList.Clear()

        'Process Surfaces
        For Each oSurface As Autodesk.AECC.Interop.Land.AeccSurface In doc.Surfaces
            ArrayList.Add(oSurface.Name)
        Next
        ArrayList.Sort()
        For Each key As String In ArrayList
            Me.cboSurface.Items.Add(key)
        Next

        'Process Layers
        ArrayList = LayersToList()
        For Each key As String In ArrayList
            Me.cboLayer.Items.Add(key)
        Next
        ' The current layer is the default pick; a later Arguments assignment can overwrite it.
        Me.cboLayer.Text = hzGetCurrentLayer()


    End Sub

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' The getter writes one tagged group per control. The setter looks up each tag with GetGroup
    ''' and uses the first value of that group. A missing tag leaves the control at its constructor
    ''' default.
    ''' </summary>
    Public Property Arguments() As ResultBuffer
        Get
            Dim rb As ResultBuffer

            rb = New ResultBuffer
            AddStringToResult(rb, "returncode", _ReturnCode)
            AddStringToResult(rb, "pointgroup", Me.cboPointGroup.Text)
            AddStringToResult(rb, "labelstyle", Me.cboLabelStyle.Text)
            AddStringToResult(rb, "surface", Me.cboSurface.Text)
            AddStringToResult(rb, "layer", Me.cboLayer.Text)
            AddBooleanToResult(rb, "descriptor", Me.chkDescriptor.Checked)
            AddBooleanToResult(rb, "delta", Me.chkDelta.Checked)
            ' Non-numeric text becomes 0; for example, "abc" is sent as 0D. A value is sent even
            ' when chkDelta is unchecked.
            AddDecimalToResult(rb, "elevation delta", If(IsNumeric(Me.txtElevationDelta.Text), CDec(Me.txtElevationDelta.Text), 0D))
            Return rb
        End Get
        Set(ByVal Value As ResultBuffer)
            Dim rb As ResultBuffer
            rb = GetGroup(Value, "pointgroup")
            If Not rb Is Nothing Then Me.cboPointGroup.Text = rb.AsArray(0).Value
            rb = GetGroup(Value, "labelstyle")
            If Not rb Is Nothing Then Me.cboLabelStyle.Text = rb.AsArray(0).Value
            rb = GetGroup(Value, "surface")
            If Not rb Is Nothing Then Me.cboSurface.Text = rb.AsArray(0).Value
            rb = GetGroup(Value, "layer")
            If Not rb Is Nothing Then Me.cboLayer.Text = rb.AsArray(0).Value
            rb = GetGroup(Value, "delta")
            ' The stored value is assigned straight to Checked, relying on Visual Basic's implicit
            ' conversion to Boolean.
            If Not rb Is Nothing Then Me.chkDelta.Checked = rb.AsArray(0).Value
            rb = GetGroup(Value, "descriptor")
            If Not rb Is Nothing Then Me.chkDescriptor.Checked = rb.AsArray(0).Value
            rb = GetGroup(Value, "elevation delta")
            If Not rb Is Nothing Then Me.txtElevationDelta.Text = rb.AsArray(0).Value

        End Set
    End Property

#End Region

#Region "Private Methods"
    Private Sub cmdOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOk.Click
        ' The number check applies only while the delta box is ticked. Ticked with "1.5", the
        ' dialog is accepted; ticked with "x", a message appears and the dialog stays open.
        If Me.chkDelta.Checked And Not IsNumeric(Me.txtElevationDelta.Text) Then
            MsgBox("Delta must be a number")
        Else
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            _ReturnCode = "OK"
            ' Hiding rather than closing keeps the controls alive, so the caller can still read
            ' Arguments afterwards.
            Me.Hide()
        End If

    End Sub

    ''' <summary>
    ''' Walks every record in the drawing's layer table inside an open-close transaction and returns
    ''' the layer names sorted.
    ''' </summary>
    Private Function LayersToList() As ArrayList
        Dim ArrayList As New ArrayList

        ' Get the current document and database
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        ' Start a transaction
        Using acTrans As Transaction = acCurDb.TransactionManager.StartOpenCloseTransaction()

            ' Open the Layer table for read
            Dim acLyrTbl As LayerTable
            acLyrTbl = TryCast(acTrans.GetObject(acCurDb.LayerTableId, OpenMode.ForRead), LayerTable)

            Dim acLyrTblRec As LayerTableRecord
            For Each acObjId As ObjectId In acLyrTbl

            acLyrTblRec = TryCast(acTrans.GetObject(acObjId, OpenMode.ForWrite), LayerTableRecord)

                ArrayList.Add(acLyrTblRec.Name)

            Next

        End Using
        ArrayList.Sort()
        Return ArrayList
    End Function

    ''' <summary>
    ''' Returns the name of the layer record that the database's Clayer id refers to.
    ''' </summary>
    Private Function hzGetCurrentLayer() As String
        Dim CurrentLayer As String

        ' Get the current document and database
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        ' Start a transaction
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            ' Open the current layer for read
            Dim acLyrTblRec As LayerTableRecord
            acLyrTblRec = acTrans.GetObject(acCurDb.Clayer,
                                            OpenMode.ForRead)

            CurrentLayer = acLyrTblRec.Name

            acTrans.Dispose()

        End Using
        Return CurrentLayer
    End Function

    Private Sub cmdHelp_Click(sender As Object, e As System.EventArgs) Handles cmdHelp.Click
        Dim db As Database = ceDatabase.GetCurDwg
        Try
            ' FindFile searches the host's support paths. If it throws an AutoCAD runtime
            ' exception, the catch below swallows it and the button does nothing.
            Dim strHelp As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", db, FindFileHint.Default)
            Help.ShowHelp(Me.cmdHelp, strHelp, "Select_Points.htm")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Sub

    Private Sub chkDelta_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkDelta.CheckedChanged
        ' Keeps the delta text editable only while the box is ticked, matching the check in
        ' cmdOk_Click.
        Me.txtElevationDelta.Enabled = Me.chkDelta.Checked
    End Sub

#End Region
End Class
