' Declares entry points into the native LMGR11.DLL license library, along with the flag and
' host-id code values that callers pass to it. The LP_ functions share one Integer handle, lpH,
' which is passed by reference to LP_CHECKOUT, LP_HEARTBEAT, LP_ERRSTRING and LP_CHECKIN. Text
' results come back through ByVal String buffers, each paired with a ByRef Short length.
Option Strict Off
Option Explicit On
Module LM_CLIEN
	
	Public Declare Function LC_CRYPTSTR Lib "LMGR11.DLL" (ByVal ins As String, ByVal ReturnString As String, ByRef return_length As Short, ByVal b As String, ByRef errorlength As Short, ByVal vendor5 As Integer) As Short
	
	'	lm_client.h - FLEXlm constants and structures for inclusion into
	'		client application binary.
	
	' Internet daemon Flags
	Public Const LM_RETRY_RESTRICTIVE As Short = 512 ' restrictive search for files - call commuter dir $CDIR
	''' <summary>
	''' The flag values 256, 512 and 2048 are distinct single bits, so they can be combined with Or.
	''' </summary>
	Public Const LM_MANUAL_HEARTBEAT As Short = 256 ' pre-v6.0 heartbeat for user-based licensing
	Public Const LM_CHECK_BADDATE As Short = 2048 ' Check for incorrect system date
	''' <summary>
	''' These four policy values are consecutive numbers rather than bits, so only one can be passed
	''' at a time.
	''' </summary>
	Public Const LM_RESTRICTIVE As Short = 1
	Public Const LM_QUEUE As Short = 2
	Public Const LM_FAILSAFE As Short = 3
	Public Const LM_LENIENT As Short = 4
	''' <summary>
	''' The LM_CRYPT_ values 1, 2 and 4 are separate bits, so they can be Or-ed together.
	''' </summary>
	Public Const LM_CRYPT_ONLY As Short = 1
	Public Const LM_CRYPT_FORCE As Short = 2
	Public Const LM_CRYPT_IGNORE_FEATNAME_ERRS As Short = 4
	
	' Codes for hostids
	Public Const HOSTID_ETHER As Short = 2
	Public Const HOSTID_USER As Short = 4
	Public Const HOSTID_DISPLAY As Short = 5
	Public Const HOSTID_HOSTNAME As Short = 6
	Public Const HOSTID_FLEXID1_KEY As Short = 10
	Public Const HOSTID_DISK_SERIAL_NUM As Short = 11
	Public Const HOSTID_INTERNET As Short = 12
	Public Const HOSTID_FLEXID2_KEY As Short = 14
	
	''' <summary>
	''' The Alias maps the lower-case name used in VB to the upper-case name that the DLL exports.
	''' </summary>
	Public Declare Function lc_hostid Lib "LMGR11.DLL" Alias "LC_HOSTID" (ByVal ins As Integer, ByVal ReturnString As String, ByRef retlen As Short) As Short
	
	Public Declare Function LP_HEARTBEAT Lib "LMGR11.DLL" (ByRef lpH As Integer, ByRef reconn As Integer, ByRef minutes As Integer) As Short
	
	Public Declare Function LP_SETUP Lib "LMGR11.DLL" (ByVal Name As String, ByRef VendorCode1 As Integer, ByRef VendorCode2 As Integer, ByRef VendorCode3 As Integer, ByRef VendorCode4 As Integer, ByRef XorValue1 As Integer, ByRef XorValue2 As Integer) As Short
	''' <summary>
	''' Policy is declared as Integer, so the Short constants above are widened when they are passed
	''' here.
	''' </summary>
	Public Declare Function LP_CHECKOUT Lib "LMGR11.DLL" (ByVal Policy As Integer, ByVal FeatureName As String, ByVal Version As String, ByVal nlic As Integer, ByVal LicensePath As String, ByRef lpH As Integer) As Short
	Public Declare Function LP_CHECKIN Lib "LMGR11.DLL" (ByRef lpH As Integer) As Short
	Public Declare Function LP_ERRSTRING Lib "LMGR11.DLL" (ByRef lpH As Integer, ByVal ErrString As String, ByRef ErrStringLenght As Short) As Short
	
	''' <summary>
	''' Unlike LP_ERRSTRING, this call takes no handle and returns its message directly as a String.
	''' </summary>
	Public Declare Function VB_ERRSTRING Lib "lmgr11.dll" Alias "lt_errstring" () As String
End Module
