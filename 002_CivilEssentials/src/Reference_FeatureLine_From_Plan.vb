' Links a plan point to a Civil 3D feature line and saves the link as a REFERENCE_PROFILE XML node
' tagged FEATURELINE with the line's handle. Both constructors record the point and the feature
' line, one by resolving the saved handle and one from a live object, and then run the calculation
' once. From then on, station, offset and elevation are fixed and served through the base class's
' read-only overrides. The calculation reaches the same entity two ways: through the COM object
' for plan distances and through the managed database for the 3D curve. Resolution or calculation
' failures mark the link broken with a reason, and the values stay as last assigned, or zero if
' never set.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AECC.Interop
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports System.Xml
''' <summary>
''' Links a plan point to a feature line. The station is the plan distance along the curve to the
''' closest point in plan, the offset is the plan distance to that point, and the elevation is that point's Z.
''' </summary>
Friend Class Reference_FeatureLine_From_Plan
    Inherits Reference_Line_From_Plan_Abstract

    ''' <summary>
    ''' Set on any resolution or calculation failure and never cleared.
    ''' </summary>
    Private _IsRelationshipBroken As Boolean
    Private _IsRelationshipBrokenReason As String = ""

    Private XMLDefinition As XmlNode
    Private ReferenceFeatureline As Land.AeccLandFeatureLine
    Private _Handle As String

    ''' <summary>
    ''' The plan point kept for the calculation; no Z is taken, as the search runs in plan.
    ''' </summary>
    Private UpdateX As Double
    Private UpdateY As Double

    ''' <summary>
    ''' Results of the calculation, left at zero when the constructor returns before it runs.
    ''' </summary>
    Private dStation As Double
    Private dOffset As Double
    Private dElevation As Double

    Sub New(ByVal XMLInfo As XmlNode, ByVal X As Double, ByVal Y As Double)
        XMLDefinition = XMLInfo

        UpdateX = X
        UpdateY = Y

        ' The saved XML must hold a HANDLE child; without one the InnerText read throws before any
        ' broken flag is set.
        Dim HandleNode As XmlNode = XMLInfo.SelectSingleNode("HANDLE")

        _Handle = HandleNode.InnerText
        Dim AcadApp As AcadApplication = ceApp.AcadCOMApp
        Dim AcadDoc As AcadDocument = AcadApp.ActiveDocument

        Dim TheHandleEntity As AcadEntity

        ' A handle missing from the drawing makes HandleToObject throw; the constructor then
        ' returns with no feature line and no calculation.
        Try
            TheHandleEntity = ceApp.AeccCOMApp.ActiveDocument.HandleToObject(_Handle)
        Catch
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Handle does not point to an entity (" & _Handle & ")"
            Exit Sub
        End Try

        ' The object name is compared in upper case, so any letter case of the feature line's type
        ' name matches.
        If TheHandleEntity.ObjectName.ToUpper = "AECCDBFEATURELINE" Then
            ReferenceFeatureline = TheHandleEntity
        Else
            _IsRelationshipBroken = True
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Entity is not a featureline (" & _Handle & ")"
            Exit Sub
        End If

        CaclulateStationOffsetElevation()

    End Sub

    Sub New(ByVal TheFeatureLine As Land.AeccLandFeatureLine, ByVal X As Double, ByVal Y As Double)
        ReferenceFeatureline = TheFeatureLine
        _Handle = ReferenceFeatureline.Handle
        UpdateX = X
        UpdateY = Y
        ' The XML is built from the live line's handle before the calculation, so it exists even
        ' if the calculation marks the link broken.
        CreateXMLDefinition()
        CaclulateStationOffsetElevation()
    End Sub

    Private Sub CreateXMLDefinition()
        '<REFERENCE_PROFILE>
        '    <REFERENCE_ITEM_TYPE>FEATURELINE</REFERENCE_ITEM_TYPE>
        '    <HANDLE>206B</HANDLE>
        '</REFERENCE_PROFILE>

        Dim XmlDoc As New XmlDocument

        Dim ProfileRoot As XmlElement = XmlDoc.CreateElement("REFERENCE_PROFILE")
        Dim ReferenceType As XmlElement = XmlDoc.CreateElement("REFERENCE_ITEM_TYPE")
        ReferenceType.InnerText = "FEATURELINE"
        Dim ReferenceHandle As XmlElement = XmlDoc.CreateElement("HANDLE")
        ReferenceHandle.InnerText = ReferenceFeatureline.Handle

        ' The root is added as the document element, so the returned node sits inside its owner
        ' document.
        XmlDoc.AppendChild(ProfileRoot)
        ProfileRoot.AppendChild(ReferenceType)
        ProfileRoot.AppendChild(ReferenceHandle)

        XMLDefinition = ProfileRoot

    End Sub

    ''' <summary>
    ''' Any failure in here marks the link broken. Station, offset and elevation keep whatever
    ''' values were assigned before the failure.
    ''' </summary>
    Private Sub CaclulateStationOffsetElevation()

        Try

            Dim PointArray(2) As Double
            PointArray(0) = UpdateX
            PointArray(1) = UpdateY
            PointArray(2) = 0.0

            ' A first station from the raw point; the closest-point station below replaces it once
            ' the curve steps succeed.
            dStation = ReferenceFeatureline.Get2dDistanceAtPoint(PointArray)

            Dim ItemCurve As Autodesk.AutoCAD.DatabaseServices.Curve
            Dim CurrentDB As Autodesk.AutoCAD.DatabaseServices.Database
            Dim DatabaseTransactionManager As Autodesk.AutoCAD.DatabaseServices.TransactionManager

            CurrentDB = Autodesk.AutoCAD.ApplicationServices.
                        Core.Application.DocumentManager.MdiActiveDocument.Database

            ' The handle text is hexadecimal, so "206B" converts to 8299 before it becomes a
            ' database Handle; text that is not hexadecimal throws and is caught below.
            Dim longValue As Long = Convert.ToInt64(_Handle, 16)
            Dim itemHandle As New Autodesk.AutoCAD.DatabaseServices.Handle(longValue)
            Dim itemObjectID As Autodesk.AutoCAD.DatabaseServices.ObjectId = CurrentDB.GetObjectId(False, itemHandle, 0)

            DatabaseTransactionManager = CurrentDB.TransactionManager
            ' The Using block disposes the transaction even when a step throws; nothing is
            ' modified, so the commit only ends the read.
            Using currentTransaction As Autodesk.AutoCAD.DatabaseServices.Transaction = DatabaseTransactionManager.StartTransaction

            ' The entity is read as a Curve; if it cannot be cast, the exception is caught below
            ' and the link is marked broken.
            ItemCurve = DatabaseTransactionManager.GetObject(itemObjectID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

            Dim SreachPoint As New Autodesk.AutoCAD.Geometry.Point3d(UpdateX, UpdateY, 0.0)

            ' The closest point is found in plan, looking along Z. With extend False it stays on
            ' the real curve, so a point beyond either end maps onto that end.
            Dim LineIntersecitonPoint As Autodesk.AutoCAD.Geometry.Point3d = ItemCurve.GetClosestPointTo(SreachPoint, Autodesk.AutoCAD.Geometry.Vector3d.ZAxis, False)
            Dim LineIntersecitonPoint2d As New Autodesk.AutoCAD.Geometry.Point3d(LineIntersecitonPoint.X, LineIntersecitonPoint.Y, 0.0)

            ' The station is the plan distance along the curve from its start.
            dStation = ReferenceFeatureline.Get2dDistanceAtPoint(New Double() {LineIntersecitonPoint.X, LineIntersecitonPoint.Y, 0.0})
            ' The offset is an unsigned plan distance, so points on either side give the same
            ' value; for a line from (0,0,10) to (100,0,20) and the point (40,5), the closest
            ' point is (40,0,14), giving station 40, offset 5 and elevation 14.
            dOffset = LineIntersecitonPoint2d.DistanceTo(SreachPoint)
            ' The elevation comes from the 3D curve at the closest point, not from the plan point.
            dElevation = LineIntersecitonPoint.Z

            currentTransaction.Commit()
            End Using

        Catch ex As System.Exception
            _IsRelationshipBroken = True
            ' The exception message is kept in the reason so ToDescription can show the cause.
            _IsRelationshipBrokenReason = _IsRelationshipBrokenReason & " || Station, offset and elevation could not be calculated (" & ex.Message & ")"
        End Try

    End Sub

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

    Public Overrides ReadOnly Property XMLNodeDefinition As XmlNode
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

    Overrides Function ToDescription(Indent As Integer) As String
        Dim ReturnData As String = ""
        Dim Spaces As String = Relationship_Global_Functions.Spaces(Indent)
        Dim NextIndent As Integer = Indent + 4

        ReturnData = ReturnData & Spaces & "Reference is a Featureline" & vbCrLf

        If _IsRelationshipBroken = True Then
            ReturnData = ReturnData & Spaces & "Item is broken : " & _IsRelationshipBrokenReason & vbCrLf
        End If

        If Not ReferenceFeatureline Is Nothing Then
            ReturnData = ReturnData & Spaces & "Featureline Name: " & ReferenceFeatureline.DisplayName & vbCrLf
            ' Station is rounded to two places here, while the elevation is printed unrounded.
            ReturnData = ReturnData & Spaces & "Station: " & Math.Round(dStation, 2).ToString & vbCrLf
            ReturnData = ReturnData & Spaces & "Elevation At Station: " & dElevation.ToString & vbCrLf
        End If

        ReturnData = ReturnData & Spaces & "Handle: " & _Handle

        Return ReturnData
    End Function

    Overrides Function ToString() As String
        ' A missing feature line gives an empty name, while station and elevation still print, as
        ' zero if never calculated.
        Return "Reference=Profile::FeaturelineName=" & If(ReferenceFeatureline Is Nothing, "", ReferenceFeatureline.DisplayName) & ",Station=" & Math.Round(dStation, 2).ToString & ",Elevation=" & Math.Round(dElevation, 2).ToString
    End Function

    Public Overrides Function ToList() As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim ReturnList As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer

        ' A buffer is always returned, with an empty name and the stored values when no feature
        ' line was resolved.
        ceResultBuffer.AddStringToResult(ReturnList, "reference featureline", If(ReferenceFeatureline Is Nothing, "", ReferenceFeatureline.DisplayName))
        ceResultBuffer.AddDecimalToResult(ReturnList, "reference station", dStation)
        ceResultBuffer.AddDecimalToResult(ReturnList, "reference alignment", dElevation)
        ceResultBuffer.AddDecimalToResult(ReturnList, "reference distance", dOffset)

        Return ReturnList
    End Function

End Class
