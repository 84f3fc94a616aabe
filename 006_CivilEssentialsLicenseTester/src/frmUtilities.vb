' Provides network and license-server diagnostics by opening console windows that run ipconfig,
' ping or lmutil lmstat. On Load, the license server location is read from the registry into
' strLicFile. The ping and lmstat handlers then read strLicFile whenever the server option is
' selected. Ping needs a bare host name, while lmstat takes an "@"-prefixed address, so each
' handler normalizes the leading "@" in the opposite direction.
Option Strict Off
Option Explicit On

Friend Class frmUtilities
	Inherits System.Windows.Forms.Form
	
	Public strLicFile As String
	Public Sub LoadINISettings()
		Dim UserName As String
		Dim strKey As String
		Dim FlexRoot As String
		Dim strTemp As Object
		
		UserName = Space(128)
		
		strLicFile = Space(256)
		
        FlexRoot = RegistryFunctions.GetFlexLMRootLocation
        strKey = "Software\FLEXlm License Manager"
        ' Because strTemp is an Object, the assignment below depends on Option Strict Off to
        ' convert it to a String.
        strTemp = RegistryFunctions.GetRegistryString(FlexRoot, strKey, "SELDADOR_LICENSE_FILE")
        strLicFile = strTemp
	End Sub
	
	Private Function QuoteArgument(ByVal value As String) As String
		' Embedded quotes are removed before the value is wrapped, so ab"c becomes "abc" and the
		' argument cannot break out of its quotes.
		Return """" & Replace(value, """", "") & """"
	End Function
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		Me.Hide()
	End Sub
	
	Private Sub cmdIpconfig_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdIpconfig.Click
		
		Dim X As Double
		
		If rbAll.Checked = True Then
			' The /K switch keeps the console open after the command finishes, so the output stays
			' readable.
			X = Shell(Environ("comspec") & " /K ipconfig /all ", AppWinStyle.NormalFocus)
		Else
			X = Shell(Environ("comspec") & " /K ipconfig ", AppWinStyle.NormalFocus)
		End If
		
	End Sub
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		
		Dim X As Double
		Dim tempAddress As String
		
		If rbPingServer.Checked = True Then
			' The first character is dropped so ping gets a bare host, e.g. "@licsrv" becomes
			' "licsrv".
			tempAddress = Mid(strLicFile, 2)
		ElseIf Mid(txtAddress.Text, 1, 1) = "@" Then 
			tempAddress = Mid(txtAddress.Text, 2)
		Else
			tempAddress = txtAddress.Text
		End If
		X = Shell(Environ("comspec") & " /K ping " & QuoteArgument(tempAddress), AppWinStyle.NormalFocus)
	End Sub
	
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		
		Dim X As Double
		Dim tempAddress As String
		
		If rbPingServer.Checked = True Then
			tempAddress = strLicFile
		ElseIf Mid(txtAddress.Text, 1, 1) = "@" Then 
			tempAddress = txtAddress.Text
		Else
			' A prefix is added so that "host" and "@host" both reach lmstat as "@host".
			tempAddress = "@" & txtAddress.Text
		End If
		
		' Any nonzero CheckState counts as True here, which includes Indeterminate.
		If chkAllServers.CheckState Then
			X = Shell(Environ("comspec") & " /K lmutil lmstat -a -c " & QuoteArgument(tempAddress), AppWinStyle.NormalFocus)
		Else
			' The -S switch limits the report to the vendor daemon named seldador.
			X = Shell(Environ("comspec") & " /K lmutil lmstat -S seldador -c " & QuoteArgument(tempAddress), AppWinStyle.NormalFocus)
		End If
		
	End Sub
	
	Private Sub frmUtilities_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		
		LoadINISettings()
		rbPingServer.Text = "FlexLM Server : " & strLicFile
		
	End Sub
	
End Class
