' Wraps one single-line drawing text entity so it can act as a point: its plan position is the
' text's location, and its elevation comes from either the number written in the text ("TEXT") or
' the entity's own Z coordinate ("Z"). One constructor rebuilds the link from a saved XML node
' holding HANDLE and ELEVATION_METHOD, and marks the item broken when the handle no longer
' resolves to text. The other constructor starts from a live entity and builds that XML itself.
' Every coordinate property reads or writes the entity directly, and Z branches on the stored
' method.
Option Compare Text
Imports System
Imports System.Xml
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports AC = Autodesk.AutoCAD.Interop
Imports ACCOMPONENTS = Autodesk.AutoCAD.Interop.Common

Friend Class Text_XYZ
#Region "Class Members"
    ''' <summary>
    ''' Set by the reading constructor when the handle cannot be resolved or resolves to something
    ''' other than text; the reason string gathers each cause, prefixed by " || ".
    ''' </summary>
    Private _IsRelationshipBroken As Boolean
    Private _IsRelationshipBrokenReason As String = ""

    Private XMLDefinition As XmlNode

    Private Elevation_Method As String

    Private Handle As String

    ''' <summary>
    ''' Stays Nothing when the relationship is broken, so callers should check IsBroken before
    ''' reading X, Y, Z, Text or Angle, all of which dereference it.
    ''' </summary>
    Private TextEntity As ACCOMPONENTS.AcadText

    ''' <summary>
    ''' Only the creating constructor sets this, telling the owner that the XML definition is new
    ''' and has to be saved.
    ''' </summary>
    Private _IsDirty As Boolean
#End Region
#Region "Constructors"
    'FOR READING
    Sub New(XMLInfo As XmlNode)
        ' Both ELEVATION_METHOD and HANDLE children must exist, since SelectSingleNode returns
        ' Nothing for a missing node and reading InnerText on it would throw. The method text is
        ' kept as read and not checked here, so an unknown value only fails later, in Z.
        XMLDefinition = XMLInfo

        Dim ElevationMethodItem As XmlNode = XMLDefinition.SelectSingleNode("ELEVATION_METHOD")
        Elevation_Method = ElevationMethodItem.InnerText

        'Get reference item
        Dim HandleItem As XmlNode = XMLDefinition.SelectSingleNode("HANDLE")
        Dim TextHandle As String = HandleItem.InnerText
        Handle = HandleItem.InnerText

        Dim doc As AC.AcadDocument
        doc = CType(ceApp.AcadCOMApp, AC.AcadApplication).ActiveDocument

        Dim TextEnt As ACCOMPONENTS.AcadEntity
        ' A handle that no longer exists in the active document makes HandleToObject throw; the
        ' item is then flagged broken and construction stops with TextEntity left empty.
        Try
            TextEnt = CType(ceApp.AeccCOMApp.ActiveDocument.HandleToObject(TextHandle), ACCOMPONENTS.AcadEntity)
        Catch
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Handle does not point to an entity (" & Me.Handle & ")"
            Exit Sub
        End Try


        ' Only single-line text qualifies; under Option Compare Text this name match ignores case.
        If TextEnt.ObjectName = "AcDbText" Then
            TextEntity = CType(TextEnt, ACCOMPONENTS.AcadText)
        Else
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Entity is not a AcDbText (" & Me.Handle & ")"
            Exit Sub
        End If
    End Sub

    'For CREATING NEW
    Sub New(ByVal TextItem As ACCOMPONENTS.AcadText, NewElevationMethod As String)

        ' The method is compared in upper case, so "text" or "z" are accepted, and it is stored
        ' upper-cased so Key and the XML stay uniform.
        If NewElevationMethod.ToUpper <> "TEXT" And NewElevationMethod.ToUpper <> "Z" Then
            Throw New ArgumentException("Invalid Elevation Method")
        Else
            TextEntity = TextItem
            Elevation_Method = NewElevationMethod.ToUpper

            ' TextEntity and Elevation_Method must be assigned first because the XML is built from
            ' them; Handle is then read back from that XML so it matches what will be saved.
            CreateXMLDefinition()
            Dim HandleItem As XmlNode = XMLDefinition.SelectSingleNode("HANDLE")
            Handle = HandleItem.InnerText
            _IsDirty = True
        End If
    End Sub

    ''' <summary>
    ''' Produces a TEXTXYZ element with HANDLE and ELEVATION_METHOD children, the same shape the
    ''' reading constructor parses.
    ''' </summary>
    Private Sub CreateXMLDefinition()
        Dim XMLDoc As New XmlDocument
        Dim HandleItem As XmlElement = XMLDoc.CreateElement("HANDLE")
        Dim ElevationMethodItem As XmlElement = XMLDoc.CreateElement("ELEVATION_METHOD")
        XMLDefinition = XMLDoc.CreateElement("TEXTXYZ")

        HandleItem.InnerText = TextEntity.Handle
        ElevationMethodItem.InnerText = Elevation_Method

        XMLDefinition.AppendChild(HandleItem)
        XMLDefinition.AppendChild(ElevationMethodItem)
    End Sub

#End Region
#Region "Properties"
    ReadOnly Property IsDirty As Boolean
        Get
            Return _IsDirty
        End Get
    End Property

    Property X() As Double
        Get
            ' X and Y always read the insertion point, even for justified text, whose setters move
            ' the text by its alignment point instead.
            Return TextEntity.InsertionPoint(0)
        End Get
        Set(ByVal Value As Double)
            ' Insertin point is not settable when text is justified.
            ' *** Use the MOVE method instead.
            If TextEntity.Alignment <> 0 Then

                ' Justified text is shifted by moving its alignment point to a point with the new
                ' X; for example, alignment point (5, 7, 0) and value 10 move the text 5 units in
                ' X.
                Dim vCoordinate(2) As Double
                vCoordinate(0) = Value
                vCoordinate(1) = TextEntity.TextAlignmentPoint(1)
                vCoordinate(2) = TextEntity.TextAlignmentPoint(2)
                TextEntity.Move(TextEntity.TextAlignmentPoint, vCoordinate)
            Else
                ' The insertion point comes back as a three-element array; one element is changed
                ' and the whole array is assigned back, since the property is set as a unit.
                Dim InsPoint As Object = TextEntity.InsertionPoint
                InsPoint(0) = Value
                TextEntity.InsertionPoint = InsPoint
            End If
        End Set
    End Property

    Property Y() As Double
        Get
            Return TextEntity.InsertionPoint(1)
        End Get
        Set(ByVal Value As Double)
            ' Insertin point is not settable when text is justified.
            ' *** Use the MOVE method instead.
            If TextEntity.Alignment <> 0 Then

                Dim vCoordinate(2) As Double
                vCoordinate(0) = TextEntity.TextAlignmentPoint(0)
                vCoordinate(1) = Value
                vCoordinate(2) = TextEntity.TextAlignmentPoint(2)
                TextEntity.Move(TextEntity.TextAlignmentPoint, vCoordinate)
            Else
                Dim InsPoint As Object = TextEntity.InsertionPoint
                InsPoint(1) = Value
                TextEntity.InsertionPoint = InsPoint
            End If
        End Set
    End Property

    Property Z() As Double
        Get
            ' The creating constructor already stores the method upper-cased; upper-casing here
            ' also covers values read from XML.
            Select Case Elevation_Method.ToUpper
                Case "TEXT"
                    ' Text that does not convert to a number, such as "N/A", yields 0 rather than
                    ' an error; "12.5" gives 12.5.
                    Try
                        Return CDbl(TextEntity.TextString)
                    Catch
                        Return 0
                    End Try
                Case "Z"
                    Return TextEntity.InsertionPoint(2)
                ' Reached only for an unknown method read from XML, since the creating constructor
                ' rejects anything else.
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select
        End Get
        Set(ByVal value As Double)
            Select Case Elevation_Method.ToUpper
                Case "TEXT"
                    ' The value is rounded and written with a leading zero at the configured
                    ' precision; with precision 2, 123.456 becomes "123.46" and 0.5 becomes
                    ' "0.50". Digit grouping follows the system default.
                    value = Math.Round(value, CEUtil.ElevationPrecision)
                    TextEntity.TextString = FormatNumber(value, CEUtil.ElevationPrecision, TriState.True, , TriState.UseDefault)
                Case "Z"
                    ' The text moves by the difference between its alignment point (its insertion
                    ' point when left-aligned) and the same point at the new Z.
                    Dim vBase As Object = TextEntity.TextAlignmentPoint
                    If TextEntity.Alignment = 0 Then vBase = TextEntity.InsertionPoint
                    Dim vCoordinate(2) As Double
                    vCoordinate(0) = vBase(0)
                    vCoordinate(1) = vBase(1)
                    vCoordinate(2) = value
                    ' For example, base (10, 20, 5) and value 8 move the text 3 units up while
                    ' keeping its plan position.
                    TextEntity.Move(vBase, vCoordinate)
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select

        End Set
    End Property

    Property Text() As String
        Get
            Return TextEntity.TextString
        End Get
        Set(ByVal value As String)
            TextEntity.TextString = value
        End Set
    End Property

    Property Angle() As Double
        Get
            Return TextEntity.Rotation
        End Get
        Set(ByVal value As Double)
            TextEntity.Rotation = value
        End Set
    End Property


    ReadOnly Property IsBroken() As Boolean
        Get
            Return _IsRelationshipBroken
        End Get
    End Property
    ReadOnly Property XMLNodeDefinition() As XmlNode
        Get
            Return XMLDefinition
        End Get
    End Property

    ReadOnly Property Key() As String
        Get
            ' Joins handle and method with "-", so the same text used under both methods yields
            ' two distinct keys.
            Return Handle & "-" & Elevation_Method
        End Get
    End Property

    ReadOnly Property ItemHandle() As String
        Get
            Return Handle
        End Get
    End Property
#End Region
#Region "User Functions"
    Function ToDescription(ByVal Indent As Integer) As String
        Dim result As String = ""
        ' Lines are indented by Spaces(Indent); the current text is shown only when the entity was
        ' resolved, so a broken item can still be described.
        Dim Spaces As String = Relationship_Global_Functions.Spaces(Indent)
        Dim ExtendedIndent As Integer = Indent + 4
        result = result & Spaces & "Text Item, "
        If TextEntity IsNot Nothing Then
            result = result & "Current Text " & TextEntity.TextString & vbCrLf
        Else
            result = result & vbCrLf
        End If
        If _IsRelationshipBroken Then
            result = result & Spaces & "Item is broken : " & _IsRelationshipBrokenReason & vbCrLf
        End If
        result = result & Spaces & "Elevation Method: " & Elevation_Method & vbCrLf
        result = result & Spaces & "Handle: " & Handle
        Return result
    End Function
    Overrides Function ToString() As String
        ' Reads the entity's text string, so it needs a resolved entity.
        Return "TEXT::" & TextEntity.TextString & "::Attribute::" & Elevation_Method
    End Function
    Function ToList() As ResultBuffer

        ' Returns the method and handle as labelled string entries built through ceResultBuffer.
        Dim ReturnValue As New ResultBuffer
        ceResultBuffer.AddStringToResult(ReturnValue, "Elevation Method", Elevation_Method)
        ceResultBuffer.AddStringToResult(ReturnValue, "Handle", Handle)
        Return ReturnValue
    End Function

    Sub Delete()
        ' Erases the text entity from the drawing itself, not only this link.
        TextEntity.Delete()
    End Sub
#End Region
End Class
