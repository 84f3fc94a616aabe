' Provides a dialog for choosing how a service is placed: grade, connection point on the pipe,
' invert increase, extension into the lot, and whether to place a label (with a label style) or a
' COGO point. The constructor fills the label style list from the active Civil document's general
' line label styles. Callers read and write the choices through the Arguments property as a
' ResultBuffer of named string groups. Clicking OK records the "OK" return code and hides the
' form, so the caller can still read Arguments afterwards.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.Settings

Public Class frmPlaceAService

#Region "Public Properties"

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        LoadLineStyles()
    End Sub

    ''' <summary>
    ''' Getter packs every control value as a named string group. Setter restores controls from such
    ''' a buffer.
    ''' </summary>
    Public Property Arguments() As ResultBuffer
        Get


            Dim resbuff As New ResultBuffer
            ' Holds "CANCEL" unless OK was clicked, so the caller can tell whether to act on the
            ' other values.
            ceResultBuffer.AddStringToResult(resbuff, "returncode", _ReturnCode)
            ceResultBuffer.AddStringToResult(resbuff, "grade", txtGrade.Text)
            ceResultBuffer.AddStringToResult(resbuff, "connectionpoint", cboConnectionPointOnPipe.Text)
            ceResultBuffer.AddStringToResult(resbuff, "invertincrease", txtInvertIncreaseatPipe.Text)
            ' Only two values are written here: "label" when the label option is checked,
            ' otherwise "cogo".
            If rbLabel.Checked Then
                ceResultBuffer.AddStringToResult(resbuff, "whattoplace", "label")
            Else
                ceResultBuffer.AddStringToResult(resbuff, "whattoplace", "cogo")
            End If
            ceResultBuffer.AddStringToResult(resbuff, "labelstyle", cboLabelStyle.Text)
            ceResultBuffer.AddStringToResult(resbuff, "extendintolot", txtExtendIntoLot.Text)


            Return resbuff
        End Get
        Set(ByVal value As ResultBuffer)

            ' Each group is optional. A missing key leaves its control unchanged, and only the
            ' first value in a group is used.
            Dim val As ResultBuffer = ceResultBuffer.GetGroup(value, "grade")
            If val IsNot Nothing Then txtGrade.Text = CStr(val.AsArray(0).Value)

            val = ceResultBuffer.GetGroup(value, "connectionpoint")
            If val IsNot Nothing Then cboConnectionPointOnPipe.Text = CStr(val.AsArray(0).Value)
            val = ceResultBuffer.GetGroup(value, "invertincrease")
            If val IsNot Nothing Then txtInvertIncreaseatPipe.Text = CStr(val.AsArray(0).Value)
            val = ceResultBuffer.GetGroup(value, "whattoplace")
            If val IsNot Nothing Then
                ' The comparison ignores case, so "label" or "Label" checks rbLabel. Any other
                ' value, such as "cogo", checks the COGO point option.
                If CStr(val.AsArray(0).Value).ToUpper() = "LABEL" Then
                    rbLabel.Checked = True
                Else
                    rbCogoPoint.Checked = True
                End If
            End If
            val = ceResultBuffer.GetGroup(value, "labelstyle")
            If val IsNot Nothing Then cboLabelStyle.Text = CStr(val.AsArray(0).Value)
            val = ceResultBuffer.GetGroup(value, "extendintolot")
            If val IsNot Nothing Then txtExtendIntoLot.Text = CStr(val.AsArray(0).Value)
        End Set
    End Property



#End Region 'Public Properties

#Region "Form Events"

#Region "Main form events"
#End Region 'Main form events

#Region "Button events"
    ''' <summary>
    ''' Starts as "CANCEL" and changes only in cmdOK_Click, so closing the dialog any other way
    ''' reports a cancel.
    ''' </summary>
    Private _ReturnCode As String = "CANCEL"
    Private Sub cmdOK_Click(sender As Object, e As System.EventArgs) Handles cmdOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        _ReturnCode = "OK"

        ' Hiding ends the modal dialog but keeps the form's controls readable through Arguments.
        Me.Hide()
    End Sub


#End Region 'Button events
    ''' <summary>
    ''' Clears the combo box, then opens each general line label style read-only inside one
    ''' transaction and adds its name.
    ''' </summary>
    Private Sub LoadLineStyles()
        Dim acCivDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database

        cboLabelStyle.Items.Clear()
        Dim settings As SettingsCmdAddSegmentLabel = acCivDoc.Settings.GetSettings(Of SettingsCmdAddSegmentLabel)()
        Dim sStyle As String
        Dim lblStyle As LabelStyle


        Using acTrans As Transaction = db.TransactionManager.StartTransaction()

            For Each styleid As ObjectId In acCivDoc.Styles.LabelStyles.GeneralLineLabelStyles
                lblStyle = CType(acTrans.GetObject(styleid, OpenMode.ForRead), LabelStyle)
                sStyle = lblStyle.Name()
                cboLabelStyle.Items.Add(sStyle)
            Next

            acTrans.Commit()

        End Using
    End Sub

    Private Sub rbLabel_CheckedChanged(sender As Object, e As EventArgs) Handles rbLabel.CheckedChanged
        ' A label style matters only when placing a label, so the combo box is disabled while the
        ' COGO point option is selected.
        If rbLabel.Checked Then
            cboLabelStyle.Enabled = True
        Else
            cboLabelStyle.Enabled = False
        End If
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Dim db As Database = ceDatabase.GetCurDwg()
        Try
            Const chmFileName As String = "Civil3dEssentials.chm"
            ' FindFile searches the host's support paths for the help file. Any exception from the
            ' lookup or from ShowHelp is swallowed, so the button then does nothing.
            Dim fileName As String = HostApplicationServices.Current.FindFile(chmFileName, db, FindFileHint.Default)
            Help.ShowHelp(cmdHelp, fileName, "Select_Points.htm")

        Catch ex As Exception
            'ignore the exception
        End Try
    End Sub
#End Region 'Form Events
End Class
