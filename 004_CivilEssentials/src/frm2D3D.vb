Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Windows


Public Class frm2D3D
    ''' <summary>
    ''' Set by the caller before the dialog opens; each entry is looked up by its control name on
    ''' Load.
    ''' </summary>
    Public qGL_Data() As TypedValue
    ''' <summary>
    ''' Holds the dialog result; Cancel closes without adding to it, leaving only the null marker
    ''' added on Load.
    ''' </summary>
    Public qGL_RetVal As New ResultBuffer
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Any failure locating or showing the help file is ignored and the dialog stays open.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim aCurDWG As Database = GetCurDwg()
        Try
            Dim strHelpPath As String = HostApplicationServices.Current.FindFile("Civil3dEssentials.chm", aCurDWG, 0)
            Help.ShowHelp(cmdHelp, strHelpPath, "3d_from_2D_poly_.htm")
        Catch ex As System.Exception
        End Try

    End Sub

    ''' <summary>
    ''' A key that is absent or holds Nothing keeps the designer default. A tolerance outside
    ''' -1,000,000,000 to 1,000,000,000 makes NumericUpDown throw.
    ''' </summary>
    Private Sub frm2D3D_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'this will indicate that the result can be null.
        qGL_RetVal.Add(New TypedValue(5019))
        'make sure the global variable list is empty.
        Dim qLO_Values As New ArrayList
        'clear any values from it.
        qLO_Values.Clear()
        'if the data list was used, get the items it contains.
        qLO_Values = solleRen_CleanAssoc(qGL_Data, "txtTolerance")
        '------------------
        If qLO_Values.Count > 0 Then
            'if there is a value, check to see if it is NULL.
            If IsNothing(qLO_Values(0)) = False Then
                'if not null, then set the dialog to this value.
                txtTolerance.Value = qLO_Values(0)
            End If
        End If
        '------------------
        qLO_Values.Clear()
        ' The stored value is converted to Boolean when assigned to the checkbox.
        qLO_Values = solleRen_CleanAssoc(qGL_Data, "chkErasePt")
        If qLO_Values.Count > 0 Then
            If IsNothing(qLO_Values(0)) = False Then
                chkErasePt.Checked = qLO_Values(0)
            End If
        End If
        '------------------
        qLO_Values.Clear()
        qLO_Values = solleRen_CleanAssoc(qGL_Data, "chkMovePlPt")
        If qLO_Values.Count > 0 Then
            If IsNothing(qLO_Values(0)) = False Then
                chkMovePlPt.Checked = qLO_Values(0)
            End If
        End If
        '------------------
        qLO_Values.Clear()
        qLO_Values = solleRen_CleanAssoc(qGL_Data, "chkDelOrg")
        If qLO_Values.Count > 0 Then
            If IsNothing(qLO_Values(0)) = False Then
                chkDelOrg.Checked = qLO_Values(0)
            End If
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        qGL_RetVal.Dispose()
        qGL_RetVal = New ResultBuffer
        ' Builds a list of (name value) sublists whose names must match the keys Load looks up, or
        ' the settings are not restored next time.
        qGL_RetVal.Add(New TypedValue(5016, -1))                            'add the start of the list.
        qGL_RetVal.Add(New TypedValue(5016, -1))                            'add the start of the sublist.
        qGL_RetVal.Add(New TypedValue(5005, "txtTolerance"))                'add the name of the sublist
        ' The Decimal tolerance is stored under the 5001 type code.
        qGL_RetVal.Add(New TypedValue(5001, txtTolerance.Value))            'add the value.
        qGL_RetVal.Add(New TypedValue(5017, -1))                            'end the sublist.
        qGL_RetVal.Add(New TypedValue(5016, -1))                            'add the start of the sublist.
        qGL_RetVal.Add(New TypedValue(5005, "chkErasePt"))                  'add the name of the sublist
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkErasePt.Checked)))     'add the value.
        qGL_RetVal.Add(New TypedValue(5017, -1))                            'end the sublist.
        qGL_RetVal.Add(New TypedValue(5016, -1))                            'add the start of the sublist.
        qGL_RetVal.Add(New TypedValue(5005, "chkMovePlPt"))                 'add the name of the sublist
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkMovePlPt.Checked)))    'add the value.
        qGL_RetVal.Add(New TypedValue(5017, -1))                            'end the sublist.
        qGL_RetVal.Add(New TypedValue(5016, -1))                            'add the start of the sublist.
        qGL_RetVal.Add(New TypedValue(5005, "chkDelOrg"))                   'add the name of the sublist
        qGL_RetVal.Add(New TypedValue(solleRen_DxfBool(chkDelOrg.Checked)))      'add the value.
        qGL_RetVal.Add(New TypedValue(5017, -1))                            'end the sublist.
        qGL_RetVal.Add(New TypedValue(5017, -1))                            'add the end of the list.
        Me.Close()
    End Sub
End Class
