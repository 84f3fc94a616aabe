' Ties a Civil 3D surface to one XY location and holds the surface elevation sampled there,
' sampling once during construction. The XML constructor resolves the saved HANDLE through the
' active document, checks that the object is a TIN, TIN-volume or grid surface, then samples. Each
' failure sets the broken flag, appends a reason, and returns rather than throwing. The
' live-surface constructor takes the surface directly and builds a matching XML definition, so a
' saved definition can later feed the XML constructor. No handlers are used on that path, so a
' failing elevation lookup propagates to the caller.
Imports System.Xml
Imports Autodesk.AECC.Interop.Land

Friend Class Reference_Surface

    'NOTES: Use this class to calculate the saved elevation.  It assumes that the X and Y 
    '   will be updated with the actual X and Y of the point.

    Private _IsRelationshipBroken As Boolean
    ''' <summary>
    ''' Reasons are appended as " || ..." segments, so several failures read in order in one string.
    ''' </summary>
    Private _IsRelationshipBrokenReason As String = ""

    Private XMLDefinition As XmlNode

    Private ReferenceSurface As AeccSurface
    Private Handle As String
    ''' <summary>
    ''' These hold the XY where the surface is sampled; per the notes above, callers pass the
    ''' point's actual location.
    ''' </summary>
    Private UpdateX, UpdateY As Double
    Private dElevation As Double

    Public Sub New(ByVal XMLInfo As XmlNode, ByVal X As Double, ByVal Y As Double)
        XMLDefinition = XMLInfo
        UpdateX = X
        UpdateY = Y

        'Node type checked before calling.  
        Dim xmlHandle As XmlNode = XMLInfo.SelectSingleNode("HANDLE")
        Handle = xmlHandle.InnerText

        Dim AcadDoc As Autodesk.AutoCAD.Interop.IAcadDocument = ceApp.AcadCOMApp.ActiveDocument
        Dim TheAcadEnt As Autodesk.AutoCAD.Interop.Common.AcadEntity
        Try
            ' HandleToObject throws when no object has that handle. The catch marks the reference
            ' broken and returns, leaving ReferenceSurface Nothing and dElevation at its default
            ' 0.
            TheAcadEnt = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(Handle)
        Catch
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Handle does not point to an entity (" & Handle & ")"
            Exit Sub
        End Try

        ' The object name is upper-cased before comparing, so only these three surface kinds are
        ' accepted; any other entity marks the reference broken.
        If TheAcadEnt.ObjectName.ToUpper = "AECCDBSURFACETIN" Or TheAcadEnt.ObjectName.ToUpper = "AECCDBSURFACETINVOLUME" Or TheAcadEnt.ObjectName.ToUpper = "AECCDBSURFACEGRID" Then
            ReferenceSurface = TheAcadEnt
        Else
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Entity is not a surface (" & Handle & ")"
            Exit Sub
        End If

        Try
            ' If the sample fails, for example because the XY has no surface data, the reference
            ' is marked broken and the elevation is forced to 0.
            dElevation = ReferenceSurface.FindElevationAtXY(UpdateX, UpdateY)
        Catch
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Cannot get surface elevation at the specified location "
            dElevation = 0
        End Try
    End Sub

    Public Sub New(ByVal TheSurface As Autodesk.AECC.Interop.Land.AeccSurface, ByVal X As Double, ByVal Y As Double)
        Me.ReferenceSurface = TheSurface
        ' The handle is read from the live surface so the XML definition written next can find it
        ' again.
        Me.Handle = Me.ReferenceSurface.Handle
        Me.UpdateX = X
        Me.UpdateY = Y

        CreateXMLDefinition()

        Me.dElevation = Me.ReferenceSurface.FindElevationAtXY(UpdateX, UpdateY)

    End Sub

    ''' <summary>
    ''' Builds a REFERENCE_SURFACE element holding REFERENCE_ITEM_TYPE "SURFACE" and HANDLE. It is
    ''' the same HANDLE child the XML constructor reads, so a definition saved from here
    ''' round-trips.
    ''' </summary>
    Private Sub CreateXMLDefinition()
        Dim XMLDoc As New XmlDocument
        Dim XML_Reference_Point As XmlElement = XMLDoc.CreateElement("REFERENCE_SURFACE")
        Dim XML_Item_Type As XmlElement = XMLDoc.CreateElement("REFERENCE_ITEM_TYPE")
        XML_Item_Type.InnerText = "SURFACE"
        Dim XML_Handle As XmlElement = XMLDoc.CreateElement("HANDLE")
        XML_Handle.InnerText = Me.ReferenceSurface.Handle

        ' The root is attached to its own new document, and that element becomes the stored
        ' definition.
        XMLDoc.AppendChild(XML_Reference_Point)
        XML_Reference_Point.AppendChild(XML_Item_Type)
        XML_Reference_Point.AppendChild(XML_Handle)
        XMLDefinition = XML_Reference_Point
    End Sub

    Public ReadOnly Property Elevation As Double
        Get
            Return dElevation
        End Get
    End Property

    Public ReadOnly Property IsBroken() As Boolean
        Get
            Return _IsRelationshipBroken
        End Get
    End Property

    Public ReadOnly Property XMLNodeDefinition As XmlNode
        Get
            Return XMLDefinition
        End Get
    End Property

    Public ReadOnly Property ItemHandle As String
        Get
            Return Me.Handle
        End Get
    End Property

    Public Function ToDescription(ByVal Indent As Integer) As String
        Dim OutString As String = ""

        Dim Spaces As String = Relationship_Global_Functions.Spaces(Indent)
        Dim IndentNum As Integer = Indent + 4

        OutString = OutString & Spaces & "Reference Surface" & vbNewLine
        ' Because each reason begins with " || ", a single failure prints as "Item is broken :  ||
        ' Entity is not a surface (...)".
        If _IsRelationshipBroken Then OutString = OutString & Spaces & "Item is broken : " & _IsRelationshipBrokenReason & vbNewLine

        If Me.ReferenceSurface IsNot Nothing Then
            OutString = OutString & Spaces & "Name : " & Me.ReferenceSurface.Name & vbNewLine
        End If

        ' The handle line ends without a newline, so callers joining descriptions add their own
        ' line break.
        OutString = OutString & Spaces & "Handle : " & Handle

        Return OutString
    End Function

    ''' <summary>
    ''' ReferenceSurface is Nothing when the XML constructor failed at the handle or type step;
    ''' ToString, ToList and ToDescription then leave the name out.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return "Reference::Surface=" & If(Me.ReferenceSurface Is Nothing, "", Me.ReferenceSurface.Name)
    End Function

    Public Function ToList() As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim OutList As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer

        ' A reference without a resolved surface still yields one "reference surface" entry,
        ' holding an empty name.
        ceResultBuffer.AddStringToResult(OutList, "reference surface", If(Me.ReferenceSurface Is Nothing, "", Me.ReferenceSurface.Name))

        Return OutList
    End Function

End Class
