' Links one single-line AutoCAD text entity to an XML record so its position and elevation can be
' read and written as X, Y and Z. The elevation is either the insertion point's Z or the number
' written in the text, selected by ELEVATION_METHOD ("Z" or "TEXT"). As with Block_XYZ, an item is
' either loaded from a TEXTXYZ node or created from a live entity. A loaded node is resolved by
' handle and flagged broken on failure; a live entity gets a generated node and is marked dirty.
' Moves of text that is not left-aligned go through its alignment point.
Imports System.Xml
Imports Microsoft.Office.Interop
Imports System.Math
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.ApplicationServices

Friend Class Text_XYZ

    Private _IsRelationshipBroken As Boolean
    Private _IsRelationshipBrokenReason As String = ""
    Private XMLDefinition As XmlNode
    Private Elevation_Method As String
    Private Handle As String
    ''' <summary>
    ''' Nothing when the XML constructor flags the item broken; the coordinate members, Text, Angle,
    ''' ToString and Delete then cannot be used.
    ''' </summary>
    Private TextEntity As Autodesk.AutoCAD.Interop.Common.AcadText
    Private _IsDirty As Boolean

    ''' <summary>
    ''' Needs ELEVATION_METHOD and HANDLE children. The handle is resolved through the active
    ''' document of ceApp.AeccCOMApp. A failed lookup or an entity other than AcDbText sets the
    ''' broken flag and its reason instead of throwing.
    ''' </summary>
    Public Sub New(ByVal XMLInfo As XmlNode)

        'Store Definition
        XMLDefinition = XMLInfo

        'Get Elevation Method
        Dim tmp As XmlNode = XMLDefinition.SelectSingleNode("ELEVATION_METHOD")
        Elevation_Method = tmp.InnerText

        'Get Text Handle
        tmp = XMLDefinition.SelectSingleNode("HANDLE")
        Dim nHandle As String = tmp.InnerText
        Handle = tmp.InnerText

        'Check If Entity is Valid
        Dim currACAPP As AcadApplication = ceApp.AcadCOMApp
        Dim currACDOC As AcadDocument = currACAPP.ActiveDocument
        Dim currACEnt As Autodesk.AutoCAD.Interop.Common.AcadEntity
        Try
            currACEnt = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(nHandle)
        Catch
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason &= " || Handle does not point to an entity (" & Handle & ")"
            Exit Sub
        End Try
        If currACEnt.ObjectName = "AcDbText" Then
            TextEntity = currACEnt
        Else
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason &= " || Entity is not a AcDbText (" & Handle & ")"
        End If

    End Sub

    Public Sub New(ByVal TextItem As Autodesk.AutoCAD.Interop.Common.AcadText, ByVal NewElevationMethod As String)

        ' The method is checked case-insensitively and stored upper-cased, so "text" becomes
        ' "TEXT". Any other value throws before the entity is stored.
        If NewElevationMethod.ToUpper <> "TEXT" And NewElevationMethod.ToUpper <> "Z" Then
            Throw New ArgumentException("Invalid Elevation Method")
        End If

        TextEntity = TextItem
        Elevation_Method = NewElevationMethod.ToUpper

        CreateXMLDefinition()

        'Grab Handle
        Dim tmp As XmlNode = XMLDefinition.SelectSingleNode("HANDLE")
        Handle = tmp.InnerText
        _IsDirty = True

    End Sub

    ''' <summary>
    ''' Produces TEXTXYZ holding HANDLE and ELEVATION_METHOD in a fresh XmlDocument without
    ''' attaching it; TextEntity and Elevation_Method must be set first.
    ''' </summary>
    Private Sub CreateXMLDefinition()
        Dim TmpXMLDOC As XmlDocument

        'New node for entity
        TmpXMLDOC = New XmlDocument
        Dim EntNameElement As XmlElement = TmpXMLDOC.CreateElement("HANDLE")
        Dim ElevationMethodElement As XmlElement = TmpXMLDOC.CreateElement("ELEVATION_METHOD")

        EntNameElement.InnerText = TextEntity.Handle
        ElevationMethodElement.InnerText = Elevation_Method

        XMLDefinition = TmpXMLDOC.CreateElement("TEXTXYZ")
        XMLDefinition.AppendChild(EntNameElement)
        XMLDefinition.AppendChild(ElevationMethodElement)

    End Sub

    Public ReadOnly Property IsDirty As Boolean
        Get
            Return _IsDirty
        End Get
    End Property
    Public Property X As Double
        Get
            Return TextEntity.InsertionPoint(0)
        End Get
        Set(value As Double)
            ' Text that is not left-aligned is moved from its alignment point to a point that
            ' differs only in X. Left-aligned text takes the changed insertion point directly. The
            ' getter still reports the insertion point.
            If TextEntity.Alignment <> Autodesk.AutoCAD.Interop.Common.AcAlignment.acAlignmentLeft Then
                TextEntity.Move(TextEntity.TextAlignmentPoint, New Double() {value, TextEntity.TextAlignmentPoint(1), TextEntity.TextAlignmentPoint(2)})
            Else
                Dim pt As Double() = TextEntity.InsertionPoint
                pt(0) = value
                TextEntity.InsertionPoint = pt
            End If
        End Set
    End Property
    Public Property Y As Double
        Get
            Return TextEntity.InsertionPoint(1)
        End Get
        Set(value As Double)
            If TextEntity.Alignment <> Autodesk.AutoCAD.Interop.Common.AcAlignment.acAlignmentLeft Then
                TextEntity.Move(TextEntity.TextAlignmentPoint, New Double() {TextEntity.TextAlignmentPoint(0), value, TextEntity.TextAlignmentPoint(2)})
            Else
                Dim pt As Double() = TextEntity.InsertionPoint
                pt(1) = value
                TextEntity.InsertionPoint = pt
            End If
        End Set
    End Property
    Public Property Z As Double
        Get
            Select Case Elevation_Method.ToUpper
                Case "TEXT"
                    Dim tmp As Double
                    Try
                        ' The text is converted to Double, so "105.25" gives 105.25, while text
                        ' that is not a number, such as "N/A", yields 0 instead of an error.
                        tmp = TextEntity.TextString
                    Catch
                        tmp = 0
                    End Try
                    Return tmp
                Case "Z"
                    Return TextEntity.InsertionPoint(2)
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select
        End Get
        Set(value As Double)
            Select Case Elevation_Method.ToUpper
                Case "TEXT"
                    ' Rounds before formatting with ElevationPrecision decimals and a leading
                    ' zero. Round rounds halves to even, so with a precision of 2 the value 0.125
                    ' becomes 0.12 and is written as "0.12".
                    value = Round(value, CEUtil.ElevationPrecision)
                    TextEntity.TextString = FormatNumber(value, CEUtil.ElevationPrecision, TriState.True, TriState.UseDefault, TriState.UseDefault)
                Case "Z"
                    ' Moves the entity by its alignment point (the insertion point for left-aligned
                    ' text) so that X and Y stay unchanged and only Z changes.
                    Dim basePt As Double() = TextEntity.TextAlignmentPoint
                    If TextEntity.Alignment = Autodesk.AutoCAD.Interop.Common.AcAlignment.acAlignmentLeft Then basePt = TextEntity.InsertionPoint
                    TextEntity.Move(basePt, New Double() {basePt(0), basePt(1), value})
                Case Else
                    Throw New ArgumentException("Invalid XML Definition")
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Raw text access; in TEXT mode, setting it also changes the value that Z reports.
    ''' </summary>
    Public Property Text As String
        Get
            Return TextEntity.TextString
        End Get
        Set(value As String)
            TextEntity.TextString = value
        End Set
    End Property
    Public Property Angle As Double
        Get
            Return TextEntity.Rotation
        End Get
        Set(value As Double)
            TextEntity.Rotation = value
        End Set
    End Property
    Public ReadOnly Property IsBroken As Boolean
        Get
            Return _IsRelationshipBroken
        End Get
    End Property
    Public ReadOnly Property XMLNodeDefinition As XmlNode
        Get
            Return XMLDefinition
        End Get
    End Property
    ''' <summary>
    ''' Handle plus method, such as "1F3-TEXT"; the same entity linked under both methods yields two
    ''' different keys.
    ''' </summary>
    Public ReadOnly Property Key As String
        Get
            Return Handle & "-" & Elevation_Method
        End Get
    End Property
    Public ReadOnly Property ItemHandle As String
        Get
            Return Handle
        End Get
    End Property
    ''' <summary>
    ''' Shows the current text only when the entity is resolved; a broken item is still described,
    ''' together with its reason.
    ''' </summary>
    Public Function ToDescription(ByVal Indent As Integer) As String

        Dim ReturnString As String = ""
        Dim spc As String = Relationship_Global_Functions.Spaces(Indent)
        Dim newindent As Integer = Indent + 4

        'Description
        ReturnString &= spc & "Text Item, "
        If Not TextEntity Is Nothing Then
            ReturnString &= "Current Text " & TextEntity.TextString & vbCrLf
        Else
            ReturnString &= vbCrLf
        End If
        If _IsRelationshipBroken Then ReturnString &= spc & "Item is broken : " & _IsRelationshipBrokenReason & vbCrLf
        ReturnString &= spc & "Elevation Method: " & Elevation_Method & vbCrLf
        ReturnString &= spc & "Handle: " & Handle

        Return ReturnString

    End Function
    ''' <summary>
    ''' Puts the elevation method after the "Attribute" label. TextEntity is read without a Nothing
    ''' check, so this needs a resolved entity.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return "TEXT::" & TextEntity.TextString & "::Attribute::" & Elevation_Method
    End Function
    ''' <summary>
    ''' Only the elevation method and the handle are returned.
    ''' </summary>
    Public Function ToList() As ResultBuffer

        Dim ReturnValue As New ResultBuffer()
        ceResultBuffer.AddStringToResult(ReturnValue, "Elevation Method", Elevation_Method)
        ceResultBuffer.AddStringToResult(ReturnValue, "Handle", Handle)

        Return ReturnValue

    End Function
    ''' <summary>
    ''' Erases the text entity from the drawing, not only the link.
    ''' </summary>
    Public Sub Delete()

        TextEntity.Delete()

    End Sub

End Class
