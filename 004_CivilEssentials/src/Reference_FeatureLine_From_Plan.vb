' Projects a stored plan location onto a Civil 3D feature line once, at construction, and caches
' the results for the read-only overrides of the shared reference base class. The feature line is
' either resolved from the HANDLE of a stored XML node or passed in live, in which case a
' REFERENCE_PROFILE node is generated. The projection uses the managed AutoCAD database: the hex
' handle is turned into an ObjectId, the curve is opened in a transaction, and the closest point
' is found in plan. Failures set the broken flag and add a reason instead of throwing.
Option Compare Text

Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Land
Imports System.Xml
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Internal
''' <summary>
''' Gives station, offset and elevation on a feature line at a plan location. Both constructors
''' compute them.
''' </summary>
Class Reference_FeatureLine_From_Plan
    Inherits Reference_Line_From_Plan_Abstract

    Private _IsRelationshipBroken As Boolean
    Private _IsRelationshipBrokenReason As String = ""
    Private XMLDefinition As XmlNode

    Private ReferenceFeatureline As AeccLandFeatureLine
    Private _Handle As String
    ''' <summary>
    ''' Plan location passed to the constructor; no Z is stored for it.
    ''' </summary>
    Private UpdateX As Double
    Private UpdateY As Double
    ''' <summary>
    ''' Cached results: they are computed once and do not follow later edits to the feature line.
    ''' </summary>
    Private dStation As Double
    Private dOffset As Double
    Private dElevation As Double

    Public Sub New(ByVal XMLInfo As XmlNode, ByVal X As Double, ByVal Y As Double)
        XMLDefinition = XMLInfo
        UpdateX = X
        UpdateY = Y

        ' HANDLE must be present, since InnerText is read without a null check.
        Dim theAttrib As XmlNode = XMLInfo.SelectSingleNode("HANDLE")
        _Handle = theAttrib.InnerText

        Dim DwgDoc As Autodesk.AutoCAD.Interop.AcadDocument = ceApp.AcadCOMApp.ActiveDocument
        Dim theObject As Autodesk.AutoCAD.Interop.Common.AcadEntity
        Try
            ' An unknown handle throws here and is recorded as a broken link.
            theObject = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(_Handle)
        Catch ex As Exception
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Handle does not point to an entity (" & _Handle & ")"
            Exit Sub
        End Try

        ' ToUpper together with Option Compare Text makes this type test ignore case.
        If theObject.ObjectName.ToUpper = "AECCDBFEATURELINE" Then
            ReferenceFeatureline = theObject
        Else
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Entity is not a featureline (" & _Handle & ")"
            ' Leaving here skips the calculation, so station, offset and elevation stay 0.
            Exit Sub
        End If

        CaclulateStationOffsetElevation()

    End Sub

    Public Sub New(ByVal TheFeatureLine As AeccLandFeatureLine, ByVal X As Double, ByVal Y As Double)
        ReferenceFeatureline = TheFeatureLine
        _Handle = ReferenceFeatureline.Handle
        UpdateX = X
        UpdateY = Y
        ' The XML node is built before the calculation, so it exists even if the calculation
        ' fails.
        CreateXMLDefinition()
        CaclulateStationOffsetElevation()
    End Sub

    ''' <summary>
    ''' Unlike the wrapper classes, the REFERENCE_PROFILE element becomes the root of its own
    ''' XmlDocument. It carries the item type FEATURELINE and the HANDLE that the XML constructor
    ''' reads.
    ''' </summary>
    Private Sub CreateXMLDefinition()
        Dim doc As XmlDocument = New XmlDocument()
        Dim elemProfile As XmlElement = doc.CreateElement("REFERENCE_PROFILE")
        Dim elemItemtype As XmlElement = doc.CreateElement("REFERENCE_ITEM_TYPE")
        elemItemtype.InnerText = "FEATURELINE"
        Dim elemHandle As XmlElement = doc.CreateElement("HANDLE")
        elemHandle.InnerText = ReferenceFeatureline.Handle
        doc.AppendChild(elemProfile)
        elemProfile.AppendChild(elemItemtype)
        elemProfile.AppendChild(elemHandle)
        XMLDefinition = elemProfile
    End Sub

    ''' <summary>
    ''' Any failure leaves the values as set before it, 0 by default, and marks the link broken.
    ''' </summary>
    Private Sub CaclulateStationOffsetElevation()
        Try
            Dim myPoint(2) As Double
            myPoint(0) = UpdateX
            myPoint(1) = UpdateY
            myPoint(2) = 0.0
            ' This first station, taken at the raw plan point, only remains if a later step
            ' throws; on success it is replaced by the station of the projected point.
            dStation = ReferenceFeatureline.Get2dDistanceAtPoint(myPoint)

            Dim DB As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Dim TheCurve As Curve
            Dim TM As Autodesk.AutoCAD.DatabaseServices.TransactionManager
            ' The handle string is hexadecimal, so "2A3" becomes 675, which is wrapped in a
            ' managed Handle and looked up as an ObjectId.
            Dim HandleLong As Int64 = Convert.ToInt64(_Handle, 16)
            Dim h As Autodesk.AutoCAD.DatabaseServices.Handle = New Autodesk.AutoCAD.DatabaseServices.Handle(HandleLong)
            Dim idC As ObjectId = DB.GetObjectId(False, h, 0)
            TM = DB.TransactionManager
            Using myT As Transaction = TM.StartTransaction()
            ' The entity is cast to Curve so GetClosestPointTo can be used; if it is not a Curve,
            ' the cast throws into the catch below.
            TheCurve = TM.GetObject(idC, OpenMode.ForRead)

            Dim PointOnFeatureLine As Point3d
            Dim ClosestPoint As New Point3d(UpdateX, UpdateY, 0.0)
            ' The closest point is found in plan, looking along Z. Passing False keeps the result
            ' on the curve between its ends rather than on its extension.
            PointOnFeatureLine = TheCurve.GetClosestPointTo(ClosestPoint, Vector3d.ZAxis, False)

            ' Dropping Z makes the offset a plan distance.
            Dim PointForOffset As New Point3d(PointOnFeatureLine.X, PointOnFeatureLine.Y, 0.0)
            ' Station is the plan length along the curve from its start to that point.
            dStation = ReferenceFeatureline.Get2dDistanceAtPoint(New Double() {PointOnFeatureLine.X, PointOnFeatureLine.Y, 0.0})
            ' The offset is unsigned and records no side: an input of (10, 5) projected to (10, 2,
            ' 7.5) gives an offset of 3 and an elevation of 7.5.
            dOffset = PointForOffset.DistanceTo(ClosestPoint)
            dElevation = PointOnFeatureLine.Z
            ' Nothing was opened for write, so committing only closes the transaction.
            myT.Commit()
            End Using

        Catch ex As Exception
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Station, offset and elevation could not be calculated (" & ex.Message & ")"
        End Try

    End Sub
    Public Overrides ReadOnly Property Station As Double
        Get
            Station = dStation
        End Get
    End Property
    Public Overrides ReadOnly Property Offset As Double
        Get
            Offset = dOffset
        End Get
    End Property
    Public Overrides ReadOnly Property Elevation As Double
        Get
            Elevation = dElevation
        End Get
    End Property
    Public Overrides ReadOnly Property XMLNodeDefinition As XmlNode
        Get
            XMLNodeDefinition = XMLDefinition
        End Get
    End Property
    Public Overrides ReadOnly Property Handle As String
        Get
            Handle = _Handle
        End Get
    End Property
    Public Overrides ReadOnly Property IsBroken As Boolean
        Get
            IsBroken = _IsRelationshipBroken
        End Get
    End Property
    ''' <summary>
    ''' Station is rounded to 2 places, elevation is shown unrounded, and offset is not listed.
    ''' </summary>
    Public Overrides Function ToDescription(ByVal Indent As Integer) As String
        Dim Desc As String = ""
        Dim SpaceString As String = Relationship_Global_Functions.Spaces(Indent)
        Dim Indent4 As Integer = Indent + 4
        Desc = Desc & SpaceString & "Reference is a Featureline" & vbCrLf

        If _IsRelationshipBroken Then
            Desc = Desc & SpaceString & "Item is broken : " & _IsRelationshipBrokenReason & vbCrLf
        End If

        If Not (ReferenceFeatureline Is Nothing) Then
            Desc = Desc & SpaceString & "Featureline Name: " & ReferenceFeatureline.DisplayName & vbCrLf
            Desc = Desc & SpaceString & "Station: " & Math.Round(dStation, 2).ToString & vbCrLf
            Desc = Desc & SpaceString & "Elevation At Station: " & dElevation.ToString & vbCrLf
        End If

        Desc = Desc & SpaceString & "Handle: " & _Handle

        ToDescription = Desc

    End Function

    Public Overrides Function ToString() As String
        ' Both numbers are rounded to 2 places, so a station of 12.3456 shows as 12.35.
        ToString = "Reference=Profile::FeaturelineName=" & If(ReferenceFeatureline Is Nothing, "", ReferenceFeatureline.DisplayName) & ",Station=" & Math.Round(dStation, 2).ToString & ",Elevation=" & Math.Round(dElevation, 2).ToString
    End Function

    ''' <summary>
    ''' Adds the feature line name, station, elevation and offset, in that order, under the labels
    ''' shown.
    ''' </summary>
    Public Overrides Function ToList() As ResultBuffer
        Dim TheList As New ResultBuffer()
        ceResultBuffer.AddStringToResult(TheList, "reference featureline", If(ReferenceFeatureline Is Nothing, "", ReferenceFeatureline.DisplayName))
        ceResultBuffer.AddDecimalToResult(TheList, "reference station", dStation)
        ceResultBuffer.AddDecimalToResult(TheList, "reference alignment", dElevation)
        ceResultBuffer.AddDecimalToResult(TheList, "reference distance", dOffset)
        ToList = TheList
    End Function

End Class
