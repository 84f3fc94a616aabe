' Gives the program one place to reach the AutoCAD and Civil 3D COM application objects and to
' track a current site and alignment. The shared properties resolve the Civil 3D land, pipe and
' roadway application objects through AutoCAD's GetInterfaceObject, using the fixed ProgID
' strings. The instance properties pick the first site of the active document and then the first
' alignment of that site, unless the caller has assigned one. ActiveAlignment depends on
' ActiveSite, so a site with no alignments leaves the alignment Nothing.
Imports Autodesk

Public Class ceApp
    '----------------------------------------------------------------------------------------------------
#Region "Private Variables"
    Private _ActiveSite As ceSite = Nothing
    Private _ActiveAlignment As ceAlignment = Nothing
    Private Shared m_oAcadApp As AutoCAD.Interop.AcadApplication = Nothing
    Private Shared m_oAeccCOMApp As AECC.Interop.UiLand.IAeccApplication = Nothing

    ''' <summary>
    ''' These ProgIDs are passed unchanged to GetInterfaceObject, so they must match the installed
    ''' Civil 3D release. Each one is a public shared field, so changing it affects every later
    ''' lookup.
    ''' </summary>
    Public Shared AeccAppProgId As String = "AeccXUiLand.AeccApplication.13.0"
    Public Shared PipeAppProgId As String = "AeccXUiPipe.AeccPipeApplication.13.0"
    Public Shared RoadAppProgId As String = "AeccXUiRoadway.AeccRoadwayApplication.13.0"
    Public Shared SurveyAppProgId As String = "AeccXUiSurvey.AeccSurveyApplication.13.0"
    Public Shared AutocadAppProgID As String = "Autocad.Application.23"

#End Region
    '----------------------------------------------------------------------------------------------------
#Region "Properties"
    Public Shared ReadOnly Property AcadCOMApp As AutoCAD.Interop.AcadApplication
        Get
            If m_oAcadApp Is Nothing Then
                m_oAcadApp = AutoCAD.ApplicationServices.Application.AcadApplication
            End If
            Return m_oAcadApp
        End Get
    End Property

    ''' <summary>
    ''' The land application object is cached in a shared field after the first lookup, so all
    ''' instances and the corridor functions share one object.
    ''' </summary>
    Public Shared ReadOnly Property AeccCOMApp As AECC.Interop.UiLand.IAeccApplication
        Get
            If m_oAeccCOMApp Is Nothing Then
                m_oAeccCOMApp = AcadCOMApp.GetInterfaceObject(AeccAppProgId)
            End If
            Return m_oAeccCOMApp
        End Get
    End Property

    ''' <summary>
    ''' Unlike AeccCOMApp, this property and RoadCOMApp are not cached, so each read calls
    ''' GetInterfaceObject again.
    ''' </summary>
    Public Shared ReadOnly Property PipeCOMApp As AECC.Interop.UiPipe.IAeccPipeApplication
        Get
            Return AcadCOMApp.GetInterfaceObject(PipeAppProgId)
        End Get
    End Property

    Public Shared ReadOnly Property RoadCOMApp As AECC.Interop.UiRoadway.IAeccRoadwayApplication
        Get
            Return AcadCOMApp.GetInterfaceObject(RoadAppProgId)
        End Get
    End Property

    Public Property ActiveSite As ceSite
        Get
            ' When no document has sites, nothing is cached and the next read queries the document
            ' again.
            If _ActiveSite Is Nothing Then
                Dim currentCivilDoc As AECC.Interop.UiLand.AeccDocument = AeccCOMApp.ActiveDocument
                Dim currentsites As AECC.Interop.Land.AeccSites = currentCivilDoc.Sites
                If currentsites.Count > 0 Then
                    ' The site at index 0 is taken, with no choice by name.
                    _ActiveSite = New ceSite(currentsites.Item(0))
                End If
            End If
            Return _ActiveSite
        End Get
        Set(ByVal value As ceSite)
            ' An assigned site is kept as is. ActiveAlignment is not cleared, so it can still
            ' belong to the previous site.
            _ActiveSite = value
        End Set
    End Property

    Public Property ActiveAlignment As ceAlignment
        Get
            If _ActiveAlignment Is Nothing Then
                ' Reads ActiveSite, so the first site is picked when none has been read or
                ' assigned yet.
                Dim thealignments As ArrayList = ActiveSite.Alignments
                ' The alignment at index 0 is taken. When the list is empty, the field stays
                ' Nothing and the lookup repeats on the next read.
                If thealignments.Count <> 0 Then _ActiveAlignment = thealignments.Item(0)
            End If
            Return _ActiveAlignment
        End Get
        Set(ByVal value As ceAlignment)
            _ActiveAlignment = value
        End Set
    End Property

#End Region
    '----------------------------------------------------------------------------------------------------
#Region "New"
    Public Sub New()

    End Sub

#End Region
    '----------------------------------------------------------------------------------------------------
End Class
