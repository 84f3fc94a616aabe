''' <summary>
''' Resolves a Civil 3D surface and keeps its elevation at one fixed X, Y point, its handle, and an
''' XML definition that records that handle. One constructor rebuilds from saved XML: it looks the
''' handle up in the active document and checks the entity type. The other takes a live surface and
''' writes the XML itself. Both constructors read the elevation once, at construction. On the XML
''' path, lookup and elevation failures do not throw; they set the broken flag and append a reason,
''' and the description and list methods then report whatever is still known.
''' </summary>
Friend Class Reference_Surface
    '==== Private Members
    Private _IsRelationshipBroken As Boolean
    ''' <summary>
    ''' Reasons accumulate, each starting with " || ", so one string can carry several causes.
    ''' </summary>
    Private _IsRelationshipBrokenReason As String = ""
    Private XMLDefinition As System.Xml.XmlNode
    Private ReferenceSurface As Autodesk.AECC.Interop.Land.AeccSurface
    Private Handle As String
    Private UpdateX As Double
    Private UpdateY As Double
    Private dElevation As Double
    Sub New(ByVal XMLInfo As System.Xml.XmlNode, ByVal X As Double, ByVal Y As Double)
        XMLDefinition = XMLInfo
        UpdateX = X
        UpdateY = Y
        Dim m_doc As Autodesk.AutoCAD.Interop.AcadDocument
        Dim HandleNode As System.Xml.XmlNode = XMLInfo.SelectSingleNode("HANDLE")
        Handle = HandleNode.InnerText
        Dim m_app As Autodesk.AutoCAD.Interop.AcadApplication
        m_app = ceApp.AcadCOMApp
        m_doc = m_app.ActiveDocument
        Dim AcadSurface As Autodesk.AutoCAD.Interop.Common.AcadEntity
        Try
            ' A handle that no longer resolves leaves ReferenceSurface as Nothing and the
            ' elevation at its default of 0.
            AcadSurface = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(Handle)
        Catch
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason &= " || Handle does not point to an entity (" & Handle & ")"
            Exit Sub
        End Try
        ' Only TIN, TIN volume and grid surfaces are accepted. The object name is upper-cased
        ' before comparing, so its case does not matter.
        If AcadSurface.ObjectName.ToUpper = "AECCDBSURFACETIN" _
            Or AcadSurface.ObjectName.ToUpper = "AECCDBSURFACETINVOLUME" _
            Or AcadSurface.ObjectName.ToUpper = "AECCDBSURFACEGRID" Then
            ReferenceSurface = AcadSurface
        Else
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason &= " || Entity is not a surface (" & Handle & ")"
            Exit Sub
        End If
        Try
            ' If the elevation query fails, the link is marked broken and the elevation is set to
            ' 0. The surface stays set, so its name still appears in ToDescription and ToString.
            dElevation = ReferenceSurface.FindElevationAtXY(UpdateX, UpdateY)
        Catch ex As Exception
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason &= " || Cannot get surface elevation at the specified location "
            dElevation = 0
        End Try
    End Sub
    ''' <summary>
    ''' This path has no Try, so a failed handle read or elevation query raises to the caller
    ''' instead of marking the link broken.
    ''' </summary>
    Sub New(ByVal TheSurface As Autodesk.AECC.Interop.Land.AeccSurface, ByVal X As Double, ByVal Y As Double)
        ReferenceSurface = TheSurface
        Handle = ReferenceSurface.Handle
        UpdateX = X
        UpdateY = Y
        CreateXMLDefinition()
        dElevation = ReferenceSurface.FindElevationAtXY(UpdateX, UpdateY)
    End Sub
    ''' <summary>
    ''' Writes REFERENCE_SURFACE with REFERENCE_ITEM_TYPE set to SURFACE and a HANDLE child; HANDLE
    ''' is the child that the XML constructor reads back.
    ''' </summary>
    Private Sub CreateXMLDefinition()
        Dim Doc As New System.Xml.XmlDocument
        Dim xRoot As System.Xml.XmlElement = Doc.CreateElement("REFERENCE_SURFACE")
        Dim xRITX As System.Xml.XmlElement = Doc.CreateElement("REFERENCE_ITEM_TYPE")
        xRITX.InnerText = "SURFACE"
        Dim xHandle As System.Xml.XmlElement = Doc.CreateElement("HANDLE")
        xHandle.InnerText = ReferenceSurface.Handle
        Doc.AppendChild(xRoot)
        xRoot.AppendChild(xRITX)
        xRoot.AppendChild(xHandle)
        XMLDefinition = xRoot
    End Sub
    ReadOnly Property Elevation() As Double
        Get
            Return dElevation
        End Get
    End Property
    ReadOnly Property IsBroken() As Boolean
        Get
            Return _IsRelationshipBroken
        End Get
    End Property
    ReadOnly Property XMLNodeDefinition() As System.Xml.XmlNode
        Get
            Return XMLDefinition
        End Get
    End Property
    ReadOnly Property ItemHandle() As String
        Get
            Return Handle
        End Get
    End Property
    ''' <summary>
    ''' Shows the broken reason when set, and the name only when a surface was resolved. The handle
    ''' is always shown because both constructors assign it before any step that can mark the link
    ''' broken.
    ''' </summary>
    Public Function ToDescription(ByVal Indent As Integer) As String
        Dim OutString As String = ""
        Dim Spaces As String = Relationship_Global_Functions.Spaces(Indent)
        Dim NewIndent As Integer = Indent + 4
        OutString &= Spaces & "Reference Surface" & vbNewLine
        If _IsRelationshipBroken Then OutString &= Spaces & "Item is broken : " & _IsRelationshipBrokenReason & vbNewLine
        If ReferenceSurface IsNot Nothing Then OutString &= Spaces & "Name : " & ReferenceSurface.Name & vbNewLine
        OutString &= Spaces & "Handle : " & Handle
        Return OutString
    End Function
    ''' <summary>
    ''' ToString and ToList read the surface name when the surface is resolved. A link broken
    ''' while reading XML has none, so the name is left empty.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim SurfaceName As String = ""
        If ReferenceSurface IsNot Nothing Then SurfaceName = ReferenceSurface.Name
        Return "Reference::Surface=" & SurfaceName
    End Function
    Public Function ToList() As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim OutputResBuf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim SurfaceName As String = ""
        If ReferenceSurface IsNot Nothing Then SurfaceName = ReferenceSurface.Name
        ceResultBuffer.AddStringToResult(OutputResBuf, "reference surface", SurfaceName)
        Return OutputResBuf
    End Function
End Class
