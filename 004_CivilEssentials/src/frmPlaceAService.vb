' Collects the settings for placing a service, as either a label or a COGO point, and trades them
' with the caller as a ResultBuffer of named string groups. The constructor fills the label style
' list from the drawing's general line label styles. Setting Arguments pre-fills the controls from
' an earlier buffer, and reading it packs the current control text back out. Clicking OK records
' "OK" and hides the form so the caller can read Arguments afterwards; closing the form any other
' way leaves the code as "CANCEL".
Option Compare Text
Option Explicit On

Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Public Class frmPlaceAService
    ''' <summary>
    ''' Stays "CANCEL" unless OK is clicked; the getter reports it under "returncode".
    ''' </summary>
    Dim _ReturnCode As String = "CANCEL"
    Public Sub New()
        InitializeComponent()
        ' Must run after InitializeComponent, because the combo box it fills has to exist first.
        LoadLineStyles()
    End Sub
    Public Property Arguments As ResultBuffer
        Get
            ' A new buffer is built on each read, so it always reflects the controls as they are
            ' now, with every value sent as text.
            Arguments = New ResultBuffer
            ceResultBuffer.AddStringToResult(Arguments, "returncode", _ReturnCode)
            ceResultBuffer.AddStringToResult(Arguments, "grade", Me.txtGrade.Text)
            ceResultBuffer.AddStringToResult(Arguments, "connectionpoint", Me.cboConnectionPointOnPipe.Text)
            ceResultBuffer.AddStringToResult(Arguments, "invertincrease", Me.txtInvertIncreaseatPipe.Text)
            If rbLabel.Checked Then
                ceResultBuffer.AddStringToResult(Arguments, "whattoplace", "label")
            Else
                ceResultBuffer.AddStringToResult(Arguments, "whattoplace", "cogo")
            End If
            ceResultBuffer.AddStringToResult(Arguments, "labelstyle", Me.cboLabelStyle.Text)
            ceResultBuffer.AddStringToResult(Arguments, "extendintolot", Me.txtExtendIntoLot.Text)
        End Get
        Set(ByVal value As ResultBuffer)
            ' Each group is optional: a missing group leaves that control unchanged. Only the
            ' first value in a group is used.
            Dim rb As ResultBuffer = ceResultBuffer.GetGroup(value, "grade")
            If rb IsNot Nothing Then txtGrade.Text = rb.AsArray(0).Value

            rb = ceResultBuffer.GetGroup(value, "connectionpoint")
            If rb IsNot Nothing Then Me.cboConnectionPointOnPipe.Text = rb.AsArray(0).Value

            rb = ceResultBuffer.GetGroup(value, "invertincrease")
            If rb IsNot Nothing Then txtInvertIncreaseatPipe.Text = rb.AsArray(0).Value

            rb = ceResultBuffer.GetGroup(value, "whattoplace")
            If rb IsNot Nothing Then
                ' Any value other than "label", in any letter case, selects COGO point; for
                ' example, "cogo" or an unknown word both check rbCogoPoint.
                If CStr(rb.AsArray(0).Value).ToUpper = "LABEL" Then
                    Me.rbLabel.Checked = True
                Else
                    Me.rbCogoPoint.Checked = True
                End If
            End If

            rb = ceResultBuffer.GetGroup(value, "labelstyle")
            If rb IsNot Nothing Then Me.cboLabelStyle.Text = rb.AsArray(0).Value

            rb = ceResultBuffer.GetGroup(value, "extendintolot")
            If rb IsNot Nothing Then Me.txtExtendIntoLot.Text = rb.AsArray(0).Value
        End Set
    End Property

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        _ReturnCode = "OK"
        ' Hiding ends the modal dialog without closing the form, so its controls can still be read
        ' through Arguments.
        Me.Hide()
    End Sub
    Private Sub LoadLineStyles()
        Dim civDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim customName As String

        Me.cboLabelStyle.Items.Clear()
        civDoc.Settings.GetSettings(Of Autodesk.Civil.Settings.SettingsCmdAddSegmentLabel)()
        ' Each style id is opened read-only just to read its name, and the commit ends the
        ' transaction without any edits.
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            For Each labelStyleId As ObjectId In civDoc.Styles.LabelStyles.GeneralLineLabelStyles
                Dim labelStyle = CType(tr.GetObject(labelStyleId, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Styles.LabelStyle)
                customName = labelStyle.Name
                Me.cboLabelStyle.Items.Add(customName)
            Next labelStyleId
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' A label style only matters when placing a label, so the combo box is disabled when COGO
    ''' point is chosen.
    ''' </summary>
    Private Sub rbLabel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbLabel.CheckedChanged
        If rbLabel.Checked Then
            Me.cboLabelStyle.Enabled = True
        Else
            Me.cboLabelStyle.Enabled = False
        End If
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdHelp.Click
        Dim db As Database = ceDatabase.GetCurDwg
        ' If the help file is not found or cannot be shown, the exception is swallowed and the
        ' button does nothing.
        Try
            Dim HelpFile As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", db, FindFileHint.Default)
            Help.ShowHelp(cmdHelp, HelpFile, "Select_Points.htm")
        Catch ex As Exception
        End Try
    End Sub
End Class
