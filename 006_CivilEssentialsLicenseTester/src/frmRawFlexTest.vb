Imports System.IO

Friend Class frmRawFlexTest
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' This holds the handle from the most recent checkout, and Heartbeat_Click uses it.
    ''' </summary>
    Dim lp As Integer
    Dim ListLicenses() As Integer
    Dim NumLicenses As Integer
    Private Sub Checkin_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Checkin.Click
        Dim lic As String
        Dim ilicense As Integer
        If List1.SelectedItem Is Nothing Then Exit Sub
        lic = List1.SelectedItem.ToString
        If lic >= 0 Then
            ilicense = CInt(lic)
            LM_CLIEN.LP_CHECKIN(ilicense)
            List1.Items.RemoveAt(List1.SelectedIndex)
            Text1.Text = "Checked In a License"
        End If
    End Sub
    Private Sub Checkout_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Checkout_1.Click
        Dim lpret As Integer
        Dim lplen As Integer
        Dim errstring As String
        Dim errcode As Integer
        Dim ChkDir As String
        Dim lic As String
        Dim ver As String
        ChkDir = txtLicenseLocation.Text 'The client is told where to first look for Licenses. The License file can reside in any directory, this is just for convenience
        lic = Trim(cboLicense.Text) 'The name of the client
        ' Removing all spaces turns indented entries like "    PipeTools" into "PipeTools" and
        ' "Road Tools" into "RoadTools".
        lic = Replace(lic, " ", "")
        ver = txtVersion.Text
        errstring = Space(513) 'Make room for the error string that might be returned.
        lpret = LM_CLIEN.LP_CHECKOUT(&H301, lic, ver, 1, ChkDir, lp)  '...0 - Success
        If lpret = 0 Then
            Text1.Text = "Checked Out a License"
        Else
            errcode = LM_CLIEN.LP_ERRSTRING(lp, errstring, 512)
            errstring = RTrim(errstring)

            Text1.Text = "Error :" & lpret & " : " & errstring
        End If


        Dim MaxAllow As Integer
        ' Handles live at indices 1 to NumLicenses, and index 0 is never used. When the count
        ' reaches the upper bound, the array grows by 100. For example, the 100th checkout finds
        ' NumLicenses = 100 >= 100 and resizes to 0..200 before storing.
        MaxAllow = UBound(ListLicenses)
        NumLicenses = NumLicenses + 1
        If NumLicenses >= MaxAllow Then
            MaxAllow = MaxAllow + 100
            ReDim Preserve ListLicenses(MaxAllow)
        End If
        ListLicenses(NumLicenses) = lp
        List1.Items.Add(CStr(lp))
    End Sub
    Private Sub cmdCheckinAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCheckinAll.Click
        Dim i As Integer
        Dim ilicense As Integer

        ' The loop starts at 1 because slot 0 never holds a handle.
        For i = 1 To NumLicenses
            ilicense = ListLicenses(i)
            LM_CLIEN.LP_CHECKIN(ilicense)
        Next
        Text1.Text = "Checked In all Licenses"
        List1.Items.Clear()
    End Sub
    Private Sub Crypt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Crypt.Click
        Dim lpret As Integer
        Dim afeature As String
        Dim lic As String
        Dim code As Integer
        Dim licstr As Short
        Dim aolen As Short
        Dim cryptcode As Integer
        lic = Space(2048)
        afeature = "FEATURE f1 demo 1.00 permanent 0 0 HOSTID=ANY"
        lpret = LM_CLIEN.LC_CRYPTSTR(afeature, lic, 2047, "", 0, 186015179)  '... 0 - Success
        ' This strips the unused space padding left from the 2048-character buffer.
        lic = RTrim(lic)
        If lpret = 0 Then
            Text1.Text = "Encrypted License file"
            MsgBox(lic, MsgBoxStyle.OkOnly, "Lmcrypt")
            ' OpenMode.Output replaces any existing license.dat in the current working directory.
            FileOpen(1, "license.dat", OpenMode.Output)
            PrintLine(1, lic)
            FileClose(1)
        Else
            Text1.Text = "Error :" & lpret & " : " & lpret
        End If
    End Sub
    Private Sub Exit_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exit_Renamed.Click
        ' Closing checks in every recorded handle before the form is hidden.
        Call cmdCheckinAll_Click(cmdCheckinAll, New System.EventArgs())
        Me.Hide()
    End Sub
    Private Sub frmRawFlexTest_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Text1.Text = "Unitialized"
        NumLicenses = 0
        ' This creates indices 0..100, and Checkout_Click reads UBound of this array, so it must
        ' be allocated before the first checkout.
        ReDim ListLicenses(100)
    End Sub
    Private Sub Heartbeat_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Heartbeat.Click
        Dim lpret As Short
        Dim reconn As Integer
        Dim minutes As Integer
        minutes = 5
        reconn = 1
        lpret = LM_CLIEN.LP_HEARTBEAT(lp, reconn, minutes)
        Text1.Text = "status:" & Str(lpret) & " Reconn:" & Str(reconn) & " Minutes:" & Str(minutes)
    End Sub
    Private Sub Hostid_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Hostid.Click
        Dim var As String
        Dim varcode As Short
        Dim hostlen As Short
        Dim hostcode As Short
        var = Space(12)
        hostlen = 12
        hostcode = 2

        varcode = LM_CLIEN.lc_hostid(hostcode, var, hostlen)

        Text1.Text = var
        If varcode = 0 Then
            Text1.Text = "HOSTID Successful."
        Else
            Text1.Text = "HOSTID Failed: " & Str(varcode)
        End If
    End Sub
    Private Sub Init_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Init_0.Click
        Dim lpret As Short
        Dim customer As String
        Dim dCode1 As Integer
        Dim dCode2 As Integer
        Dim dCode3 As Integer
        Dim dCode4 As Integer
        Dim builddate As String
        Dim fname As String

        dCode1 = 0
        dCode2 = 0
        dCode3 = 0
        dCode4 = 0

        customer = "seldador"

        fname = Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase
        fname = fname.Substring(8)

        builddate = File.GetLastWriteTime(fname)

        Dim scramble0 As Integer
        Dim scramble1 As Integer

        scramble0 = 0
        scramble1 = 0
        lpret = LM_CLIEN.LP_SETUP(customer, dCode1, dCode2, dCode3, dCode4, scramble0, scramble1)   '...0 - Success
        If lpret = 0 Then
            Text1.Text = "Initialized"
        Else
            Text1.Text = "Error :" & lpret & " : " & lpret
        End If
    End Sub
End Class
