' Shows a dialog that collects point-placement settings: grade, connection point on the pipe,
' invert increase, label or COGO point, label style and an extend-into-lot value. It passes these
' to and from the caller as a ResultBuffer of named string groups. The caller sets Arguments to
' prefill the controls, shows the form, then reads Arguments back. The "returncode" entry is
' "CANCEL" unless OK was clicked. The label style list is filled from the active drawing when the
' form is constructed, so a Civil document must be active at that point.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.Settings
Imports Autodesk.Civil.DatabaseServices.Styles

Public Class frmPlaceAService
    ''' <summary>
    ''' Only cmdOK_Click changes this to "OK", so closing the form any other way is reported to the
    ''' caller as a cancel.
    ''' </summary>
    Private _ReturnCode As String = "CANCEL"

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        LoadLineStyles()

    End Sub

    ''' <summary>
    ''' Get builds a new buffer from the current control text on every read. Set only overwrites
    ''' controls whose group is present in the buffer, so the other controls keep their current
    ''' values.
    ''' </summary>
    Public Property Arguments() As Autodesk.AutoCAD.DatabaseServices.ResultBuffer

        Get
            Dim rb As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
            ceResultBuffer.AddStringToResult(rb, "returncode", _ReturnCode)
            ceResultBuffer.AddStringToResult(rb, "grade", txtGrade.Text)
            ceResultBuffer.AddStringToResult(rb, "connectionpoint", cboConnectionPointOnPipe.Text)
            ceResultBuffer.AddStringToResult(rb, "invertincrease", txtInvertIncreaseatPipe.Text)
            ' Any state other than rbLabel being checked is reported as "cogo".
            If rbLabel.Checked = True Then
                ceResultBuffer.AddStringToResult(rb, "whattoplace", "label")
            Else
                ceResultBuffer.AddStringToResult(rb, "whattoplace", "cogo")
            End If
            ceResultBuffer.AddStringToResult(rb, "labelstyle", cboLabelStyle.Text)
            ceResultBuffer.AddStringToResult(rb, "extendintolot", txtExtendIntoLot.Text)
            Return rb
        End Get

        Set(ByVal value As Autodesk.AutoCAD.DatabaseServices.ResultBuffer)
            'Stores the arguments in the controls on the form.

            Dim g As Autodesk.AutoCAD.DatabaseServices.ResultBuffer

            ' Only the first value of each group is used, converted with CStr.
            g = ceResultBuffer.GetGroup(value, "grade")
            If IsNothing(g) = False Then
                txtGrade.Text = CStr(g.AsArray()(0).Value)
            End If

            g = ceResultBuffer.GetGroup(value, "connectionpoint")
            If IsNothing(g) = False Then
                cboConnectionPointOnPipe.Text = CStr(g.AsArray()(0).Value)
            End If

            g = ceResultBuffer.GetGroup(value, "invertincrease")
            If IsNothing(g) = False Then
                txtInvertIncreaseatPipe.Text = CStr(g.AsArray()(0).Value)
            End If

            g = ceResultBuffer.GetGroup(value, "whattoplace")
            If IsNothing(g) = False Then
                ' The comparison ignores case. Any value other than "label", for example "cogo",
                ' selects the COGO point option.
                If CStr(g.AsArray()(0).Value).ToUpper = "LABEL" Then
                    rbLabel.Checked = True
                Else
                    rbCogoPoint.Checked = True
                End If
            End If

            g = ceResultBuffer.GetGroup(value, "labelstyle")
            If IsNothing(g) = False Then
                cboLabelStyle.Text = CStr(g.AsArray()(0).Value)
            End If

            g = ceResultBuffer.GetGroup(value, "extendintolot")
            If IsNothing(g) = False Then
                txtExtendIntoLot.Text = CStr(g.AsArray()(0).Value)
            End If

        End Set
    End Property

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        'Close form
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        _ReturnCode = "OK"
        ' Hiding instead of closing keeps the form and its controls alive, so Arguments can still
        ' be read after the dialog returns.
        Me.Hide()
    End Sub

    Private Sub LoadLineStyles()
        Dim doc As CivilDocument = CivilApplication.ActiveDocument
        Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim style As String

        cboLabelStyle.Items.Clear()

        Dim laborstyles As SettingsCmdAddSegmentLabel
        laborstyles = doc.Settings.GetSettings(Of SettingsCmdAddSegmentLabel)

        ' Label style objects are opened read-only inside a transaction to read their names.
        ' Committing only ends the transaction and makes no changes.
        Using tr As Transaction = db.TransactionManager.StartTransaction
            For Each elementId As ObjectId In doc.Styles.LabelStyles.GeneralLineLabelStyles
                style = CType(tr.GetObject(elementId, OpenMode.ForRead), LabelStyle).Name
                cboLabelStyle.Items.Add(style)
            Next
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' The label style only applies when a label is placed, so the combo box is disabled when COGO
    ''' points are chosen.
    ''' </summary>
    Private Sub rbLabel_CheckedChanged(sender As Object, e As EventArgs) Handles rbLabel.CheckedChanged
        If rbLabel.Checked = True Then
            cboLabelStyle.Enabled = True
        Else
            cboLabelStyle.Enabled = False
        End If
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Dim db As Database = ceDatabase.GetCurDwg()
        ' Any exception from finding or showing the help file is caught and ignored, so Help then
        ' does nothing visible.
        Try
            Dim HelpFile As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm",
                                                                              db, FindFileHint.Default)
            Help.ShowHelp(cmdHelp, HelpFile, "Select_Points.htm")
        Catch ex As System.Exception
        End Try
    End Sub
End Class
