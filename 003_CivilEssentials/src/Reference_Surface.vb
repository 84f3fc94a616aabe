' Links a plan point to a Civil 3D surface and samples the surface elevation at that X,Y. One
' constructor rebuilds the link from a stored XML node by resolving its HANDLE in the active
' document. The other starts from a surface object and writes a fresh node through
' CreateXMLDefinition. The elevation is read once during construction and cached in dElevation, so
' later surface edits are not reflected until a new instance is made. Failures on the XML path do
' not throw; they set the broken flag and append a reason that ToDescription prints.
Imports Autodesk.AECC.Interop.Land
Imports System.Xml
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AUTOCAD.INTEROP
Imports Autodesk.AUTOCAD.DatabaseServices
Friend Class Reference_Surface

    Private _IsRelationshipBroken As Boolean
    ''' <summary>
    ''' Reasons accumulate, each prefixed with " || ", so that several failures join into one line.
    ''' </summary>
    Private _IsRelationshipBrokenReason As String = ""
    Private XMLDefinition As XmlNode
    Private ReferenceSurface As Autodesk.AECC.Interop.Land.AeccSurface
    Private Handle As String
    Private UpdateX As Double
    Private UpdateY As Double
    Private dElevation As Double

    Public Sub New(ByVal XMLInfo As XmlNode, ByVal X As Double, ByVal Y As Double)
        'Setting private variables
        XMLDefinition = XMLInfo
        UpdateX = X
        UpdateY = Y
        Dim HandleNode As XmlNode = XMLInfo.SelectSingleNode("HANDLE")
        Handle = HandleNode.InnerText

        'Initiating dependend private variables
        Dim acadDoc As AcadDocument = ceApp.AcadCOMApp.ActiveDocument
        Dim TheEntity As Autodesk.AutoCAD.Interop.Common.AcadEntity
        ' A handle that cannot be resolved stops construction here, leaving ReferenceSurface as
        ' Nothing and the elevation at 0.
        Try
            TheEntity = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(Handle)
        Catch
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason &= " || Handle does not point to an entity (" & Handle & ")"
            Exit Sub
        End Try
        ' ObjectName is upper-cased before comparison, so TIN, TIN volume and grid surfaces are
        ' accepted whatever the casing; any other entity marks the link broken.
        If TheEntity.ObjectName.ToUpper = "AECCDBSURFACETIN" Or TheEntity.ObjectName.ToUpper = "AECCDBSURFACETINVOLUME" Or TheEntity.ObjectName.ToUpper = "AECCDBSURFACEGRID" Then
            ReferenceSurface = TheEntity
        Else
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason &= " || Entity is not a surface (" & Handle & ")"
            Exit Sub
        End If
        ' Any exception from sampling is recorded as broken with elevation 0 rather than passed on
        ' to the caller.
        Try
            dElevation = ReferenceSurface.FindElevationAtXY(UpdateX, UpdateY)
        Catch
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason &= " || Cannot get surface elevation at the specified location "
            dElevation = 0
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the XML constructor, nothing here is caught, so a failed elevation lookup propagates
    ''' to the caller, and this path never sets the broken flag.
    ''' </summary>
    Public Sub New(ByVal TheSurface As Autodesk.AECC.Interop.Land.AeccSurface, ByVal X As Double, ByVal Y As Double)
        'Setting private variables
        ReferenceSurface = TheSurface
        Handle = ReferenceSurface.Handle
        UpdateX = X
        UpdateY = Y
        CreateXMLDefinition()
        dElevation = ReferenceSurface.FindElevationAtXY(UpdateX, UpdateY)
    End Sub
    ''' <summary>
    ''' Builds REFERENCE_SURFACE with REFERENCE_ITEM_TYPE SURFACE and HANDLE children in a new
    ''' XmlDocument; the HANDLE child is what the XML constructor later reads back.
    ''' </summary>
    Private Sub CreateXMLDefinition()
        Dim XmlDoc As New XmlDocument
        Dim SurfaceElement As XmlElement = XmlDoc.CreateElement("REFERENCE_SURFACE")
        Dim ReferenceTypeElement As XmlElement = XmlDoc.CreateElement("REFERENCE_ITEM_TYPE")
        ReferenceTypeElement.InnerText = "SURFACE"
        Dim HandleElement As XmlElement = XmlDoc.CreateElement("HANDLE")
        HandleElement.InnerText = ReferenceSurface.Handle

        XmlDoc.AppendChild(SurfaceElement)
        SurfaceElement.AppendChild(ReferenceTypeElement)
        SurfaceElement.AppendChild(HandleElement)

        XMLDefinition = SurfaceElement
    End Sub

    Public ReadOnly Property Elevation() As Double
        Get
            Return dElevation
        End Get
    End Property
    Public ReadOnly Property IsBroken() As Boolean
        Get
            Return _IsRelationshipBroken
        End Get
    End Property

    Public ReadOnly Property XMLNodeDefinition() As XmlNode
        Get
            Return XMLDefinition
        End Get
    End Property
    Public ReadOnly Property ItemHandle() As String
        Get
            Return Handle
        End Get
    End Property
    ''' <summary>
    ''' Every line is prefixed with Spaces(Indent). The name line appears only when the surface
    ''' resolved, and the final handle line has no trailing newline.
    ''' </summary>
    Public Function ToDescription(ByVal Indent As Integer) As String
        Dim DescriptionString As String = ""
        Dim IndentString As String = Spaces(Indent)
        Dim IndentPlus As Integer = Indent + 4

        DescriptionString &= IndentString & "Reference Surface" & vbNewLine
        If _IsRelationshipBroken = True Then DescriptionString &= IndentString & "Item is broken : " & _IsRelationshipBrokenReason & vbNewLine
        If Not ReferenceSurface Is Nothing Then DescriptionString &= IndentString & "Name : " & ReferenceSurface.Name & vbNewLine
        DescriptionString &= IndentString & "Handle : " & Handle
        Return DescriptionString
    End Function
    ''' <summary>
    ''' ReferenceSurface is set only when the handle resolved to a surface; without it the name is
    ''' left empty. ToList does the same.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return "Reference::Surface=" & If(ReferenceSurface Is Nothing, "", ReferenceSurface.Name)
    End Function
    ''' <summary>
    ''' Returns a buffer holding one string entry, labelled reference surface, with the surface
    ''' name.
    ''' </summary>
    Public Function ToList() As ResultBuffer
        Dim ResultList As New ResultBuffer

        ceResultBuffer.AddStringToResult(ResultList, "reference surface", If(ReferenceSurface Is Nothing, "", ReferenceSurface.Name))
        Return ResultList
    End Function
End Class
