' Holds one drawing object's name, DXF class name, display label and ObjectId for use as a list
' entry. It also maps known Civil 3D DXF names to plain English labels, and ToString joins the
' name and the display label for showing in a list.
Option Compare Text
Imports System.Runtime.CompilerServices

''' <summary>
''' Used in creating lists of Entries in a Drawing for Harvesting etc
''' </summary>
Public Class NameInDrawing

	Private _Name As String
	Private _DxfName As String
	Private _HumanName As String 'e.g. "Profile" etc
	Private _ObjId As Autodesk.AutoCAD.DatabaseServices.ObjectId

	Public Property Name() As String
		Get
			Return _Name
		End Get
		Set(ByVal Value As String)
			_Name = Value
		End Set
	End Property

	Public Property DxfName() As String
		Get
			Return _DxfName
		End Get
		Set(ByVal Value As String)
			_DxfName = Value
		End Set
	End Property

	Public Property HumanName() As String
		Get
			Return _HumanName
		End Get
		Set(ByVal Value As String)
			_HumanName = Value
		End Set
	End Property

	Public Property ObjId() As Autodesk.AutoCAD.DatabaseServices.ObjectId
		Get
			Return _ObjId
		End Get
		Set(ByVal Value As Autodesk.AutoCAD.DatabaseServices.ObjectId)
			_ObjId = Value
		End Set
	End Property
	''' <summary>
	''' More user-friendly name, in English, to replace the dxfname
	''' </summary>
	Public Function GetHumanName() As String
		' Returns the English label for the listed DXF names and the DXF name itself for any other
		' value. It only returns the text and never stores it in HumanName, so callers must assign
		' that property themselves. A Nothing DxfName makes ToLower throw.
		Dim NameOut As String
		NameOut = Me.DxfName

		Select Case Me.DxfName.ToLower
			Case "aecc_alignment"
				NameOut = "Alignment"
			Case "aecc_profile"
				NameOut = "Profile"
			Case "aecc_tin_surface"
				NameOut = "Surface"
			Case "insert"
				NameOut = "Block"
			Case "aecc_profile_view"
				NameOut = "Profile View"
			Case "aecc_parcel"
				NameOut = "Parcel"
			Case "aecc_network"
				NameOut = "Pipe Network"
			Case "aecc_graph_profile_network_part"
				NameOut = "Profile View Part"
			Case "aecc_pipe"
				NameOut = "Pipe"
			Case "aecc_structure"
				NameOut = "Structure"
			Case Else
				NameOut = Me.DxfName
		End Select

		Return NameOut
	End Function
	''' <summary>
	''' Shows the name with HumanName in braces, e.g. Name "Road1" and HumanName "Alignment" give
	''' "Road1  {Alignment}". A HumanName that was never set adds nothing between the braces.
	''' </summary>
	Public Overrides Function ToString() As String
		Return Name & "  {" & HumanName & "}"
	End Function

End Class
