' Ties a plan point, given as X and Y, to a Civil 3D feature line and works out the station,
' offset and elevation of the nearest point on that line. The line is found in one of two ways:
' from a stored XML node's HANDLE, looked up through the COM document and checked to be a feature
' line, or from a live feature line, for which a new XML node is built. Both paths finish with the
' same calculation, which mixes the COM feature line with the managed database. There, the handle
' is turned into an ObjectId and the entity is opened as a Curve inside a transaction. Failures in
' the lookup or the calculation are kept as a broken flag and reason rather than thrown.
Imports CivilEssentials
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports JaldeTia.SharedCOMObjects

Namespace Global.JaldeTia
Friend Class Reference_FeatureLine_From_Plan
    Inherits Reference_Line_From_Plan_Abstract

    ''' <summary>
    ''' X and Y are the plan coordinates to measure from; only the station calculation uses them.
    ''' </summary>
    Sub New(XMLInfo As Xml.XmlNode, X As Double, Y As Double)
        _IsRelationshipBrokenReason = ""

        XMLDefinition = XMLInfo

        UpdateX = X
        UpdateY = Y

        'NOTE: DO NOT Store the OBJECTID, it may change if the file is reopened

        '******** Confirm the definition is a featureline
        Dim AttributeItem As Xml.XmlNode = XMLInfo.SelectSingleNode("HANDLE")
        ' The handle is kept as text, and the calculation later parses it as hexadecimal.
        _Handle = AttributeItem.InnerText

        Dim AeccAcadDoc As Autodesk.AutoCAD.Interop.AcadDocument = CType(ceApp.AcadCOMApp, Autodesk.AutoCAD.Interop.AcadApplication).ActiveDocument
        Dim ReferenceItem As Autodesk.AutoCAD.Interop.Common.AcadEntity
        Try
            ReferenceItem = CType(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AutoCAD.Interop.AcadDocument).HandleToObject(_Handle)
        Catch
            'Item no longer exists 
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason &= " || Handle does not point to an entity (" & _Handle & ")"
            ' Leaving here keeps station, offset and elevation at zero and leaves
            ' ReferenceFeatureline unset.
            Exit Sub 'NO LINE
        End Try

        ' The object-name test ignores letter case, and only a feature line is bound and measured.
        If ReferenceItem.ObjectName.ToUpper = "AECCDBFEATURELINE" Then
            ReferenceFeatureline = ReferenceItem
        Else
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason &= " || Entity is not a featureline (" & _Handle & ")"
            Exit Sub
        End If

        CaclulateStationOffsetElevation()
    End Sub

    Sub New(TheFeatureLine As Autodesk.AECC.Interop.Land.AeccLandFeatureLine, X As Double, Y As Double)
        _IsRelationshipBrokenReason = ""

        ReferenceFeatureline = TheFeatureLine
        _Handle = ReferenceFeatureline.Handle
        UpdateX = X
        UpdateY = Y
        ' Station, offset and elevation are calculated after the XML definition is created.
        CreateXMLDefinition()
        CaclulateStationOffsetElevation()
    End Sub

    ''' <summary>
    ''' Writes a REFERENCE_PROFILE root whose REFERENCE_ITEM_TYPE is FEATURELINE, followed by the
    ''' HANDLE. The XML constructor reads only HANDLE and checks the entity type itself.
    ''' </summary>
    Private Sub CreateXMLDefinition()
        Dim XDocument As Xml.XmlDocument = New Xml.XmlDocument()
        Dim XRoot As Xml.XmlElement = XDocument.CreateElement("REFERENCE_PROFILE")

        Dim XItem As Xml.XmlElement = XDocument.CreateElement("REFERENCE_ITEM_TYPE")
        XItem.InnerText = "FEATURELINE"

        Dim XHandle As Xml.XmlElement = XDocument.CreateElement("HANDLE")
        XHandle.InnerText = ReferenceFeatureline.Handle

        XDocument.AppendChild(XRoot)
        XRoot.AppendChild(XItem)
        XRoot.AppendChild(XHandle)

        XMLDefinition = XRoot
    End Sub

    Private Sub CaclulateStationOffsetElevation()
        ' A failure at any step marks the link broken, and the values set before it remain.
        Try
            ' This first station uses the raw point and is replaced below by the station of the
            ' snapped point. An exception here still ends the calculation with all three values
            ' unchanged.
            Dim SearchPoint(2) As Double
            SearchPoint(0) = UpdateX
            SearchPoint(1) = UpdateY
            SearchPoint(2) = 0.0
            dStation = ReferenceFeatureline.Get2dDistanceAtPoint(SearchPoint)

            Dim ThisDrawing As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim ThisDatabase As Database = ThisDrawing.Database

            'Retrieving the curve from its handle
            Dim Handle As Long = Convert.ToInt64(_Handle, 16)
            Dim FromHandle As New Handle(Handle)
            ' With createIfNotFound set to False, an unknown handle raises an error, which the
            ' catch records as a broken link.
            Dim ThisEntityObjectId As ObjectId = ThisDatabase.GetObjectId(False, FromHandle, 0)
            Dim trans As TransactionManager = ThisDatabase.TransactionManager()
            Using tr As Transaction = trans.StartTransaction()
            ' The cast throws if the entity is not a Curve, and that error is likewise recorded as
            ' a broken link.
            Dim ThisCurve As Curve = CType(trans.GetObject(ThisEntityObjectId, OpenMode.ForRead), Curve)
            Dim SearchPoint3d As New Point3d(UpdateX, UpdateY, 0.0)

            'Finding the station, corresponding offset and corresponding elevation
            Dim PointOnCurve As Point3d = ThisCurve.GetClosestPointTo(SearchPoint3d, Vector3d.ZAxis, False)
            ' Z is dropped so the offset is a plan distance, while the elevation still comes from
            ' the 3D point on the line.
            Dim PointOnCurveXY As Point3d = New Point3d(PointOnCurve.X, PointOnCurve.Y, 0.0)

            ' The station is the plan distance along the curve from its start to the snapped point.
            dStation = ReferenceFeatureline.Get2dDistanceAtPoint(New Double() {PointOnCurve.X, PointOnCurve.Y, 0.0})
            ' The offset is a plain distance with no side sign. For a search point (10,5) snapped
            ' to (10,2,100), the offset is 3 and the elevation is 100.
            dOffset = PointOnCurveXY.DistanceTo(SearchPoint3d)
            dElevation = PointOnCurve.Z

            ' Commit ends the transaction, which only read the curve.
            tr.Commit()
            End Using
        Catch ex As System.Exception
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason &= " || Station, offset and elevation could not be calculated (" & ex.Message & ")"
        End Try
    End Sub

#Region "Properties"
    Private _IsRelationshipBroken As Boolean
    Private _IsRelationshipBrokenReason As String

    Private XMLDefinition As Xml.XmlNode

    Private ReferenceFeatureline As Autodesk.AECC.Interop.Land.AeccLandFeatureLine
    Private _Handle As String
    Private UpdateX As Double
    Private UpdateY As Double

    'Store as double because STR is converted to 1+23.45 which is not usable for math
    Private dStation As Double
    Private dOffset As Double
    Private dElevation As Double

    Public Overrides ReadOnly Property Station As Double
        Get
            Return dStation
        End Get
    End Property
    Public Overrides ReadOnly Property Offset As Double
        Get
            Return dOffset
        End Get
    End Property
    Public Overrides ReadOnly Property Elevation As Double
        Get
            Return dElevation
        End Get
    End Property
    Public Overrides ReadOnly Property XMLNodeDefinition As Xml.XmlNode
        Get
            Return XMLDefinition
        End Get
    End Property
    Public Overrides ReadOnly Property Handle As String
        Get
            Return _Handle
        End Get
    End Property
    Public Overrides ReadOnly Property IsBroken As Boolean
        Get
            Return _IsRelationshipBroken
        End Get
    End Property

    ''' <summary>
    ''' Lists the reference type and any broken reason. When a feature line is bound, it adds the
    ''' name, the station rounded to two places and the unrounded elevation. The handle comes last.
    ''' </summary>
    Public Overrides Function ToDescription(Indent As Integer) As String
        Dim Results As String = ""
        Dim istr As String = Spaces(Indent)
        Dim ExtraSpace As String = Spaces(Indent + 4)

        Results &= istr & "Reference is a Featureline" & vbNewLine

        If _IsRelationshipBroken Then
            Results &= istr & "Item is broken : " & _IsRelationshipBrokenReason & vbCrLf
        End If

        If Not ReferenceFeatureline Is Nothing Then
            Results &= istr & "Featureline Name: " & ReferenceFeatureline.DisplayName & vbNewLine
            Results &= istr & "Station: " & Math.Round(dStation, 2).ToString & vbNewLine
            Results &= istr & "Elevation At Station: " & dElevation.ToString & vbNewLine
        End If

        Results &= istr & "Handle: " & _Handle

        Return Results
    End Function
    Public Overrides Function ToString() As String
        ' Gives text such as
        ' "Reference=Profile::FeaturelineName=FL1,Station=12.35,Elevation=100.2". The name is
        ' empty when no feature line is bound.
        Return "Reference=Profile::FeaturelineName=" & If(ReferenceFeatureline Is Nothing, "", ReferenceFeatureline.DisplayName) & ",Station=" & Math.Round(dStation, 2).ToString & ",Elevation=" & Math.Round(dElevation, 2).ToString
    End Function
    Public Overrides Function ToList() As ResultBuffer
        ' All four pairs are added even without a feature line: name, station, elevation and
        ' offset, each under the label written here.
        Dim Results As New ResultBuffer
        Call AddStringToResult(Results, "reference featureline", If(ReferenceFeatureline Is Nothing, "", ReferenceFeatureline.DisplayName))
        Call AddDecimalToResult(Results, "reference station", dStation)
        Call AddDecimalToResult(Results, "reference alignment", dElevation)
        Call AddDecimalToResult(Results, "reference distance", dOffset)

        Return Results
    End Function
#End Region


End Class
End Namespace
