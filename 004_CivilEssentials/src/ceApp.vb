' Gives access to the AutoCAD and Civil 3D COM application objects and tracks a current site and
' alignment for the active document. The AutoCAD and land applications are held in shared fields
' and created once per process. The pipe and roadway applications are built and initialized anew
' on every read. ActiveSite and ActiveAlignment are per instance and default lazily to the first
' site and to that site's first alignment, with ActiveAlignment reading ActiveSite to get there.
Option Explicit On
Option Infer Off

Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AECC.Interop
Imports AeccLand = Autodesk.AECC.Interop.Land

Public Class ceApp
    Private Shared m_oAcadApp As AcadApplication
    Private Shared m_oAeccCOMApp As UiLand.IAeccApplication
    Private _ActiveSite As ceSite = Nothing
    Private _ActiveAlignment As ceAlignment = Nothing
#Region "COM-Interfaces"
    Public Shared ReadOnly Property AcadCOMApp() As IAcadApplication
        Get
            If m_oAcadApp Is Nothing Then
                m_oAcadApp = Application.AcadApplication
            End If
            Return m_oAcadApp
        End Get
    End Property
    Public Shared ReadOnly Property AeccCOMApp() As UiLand.IAeccApplication
        Get
            If m_oAeccCOMApp Is Nothing Then
                Dim oAcadApp As IAcadApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
                ' The land application has to be initialized with the AutoCAD COM application
                ' before use; Init runs only on the first read because the result is kept in the
                ' shared field.
                m_oAeccCOMApp = New UiLand.AeccApplication
                m_oAeccCOMApp.Init(oAcadApp)
            End If
            Return m_oAeccCOMApp
        End Get
    End Property
    Public Shared ReadOnly Property PipeCOMApp() As UiPipe.IAeccPipeApplication
        Get
            Dim oAcadApp As IAcadApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
            ' Nothing is cached here, so each read creates and initializes a separate pipe
            ' application.
            Dim oPipeApp = New UiPipe.AeccPipeApplication
            oPipeApp.Init(oAcadApp)
            Return oPipeApp
        End Get
    End Property
    Public Shared ReadOnly Property RoadCOMApp() As UiRoadway.IAeccRoadwayApplication
        Get
            Dim oAcadApp As IAcadApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
            ' Like PipeCOMApp, this creates and initializes a new roadway application on every
            ' read; each ceCorridor function pays that cost once per call.
            Dim oRoadApp = New UiRoadway.AeccRoadwayApplication
            oRoadApp.Init(oAcadApp)
            Return oRoadApp
        End Get
    End Property

#End Region
#Region "Properties"
    Public Property ActiveSite() As ceSite
        Get
            If _ActiveSite Is Nothing Then
                Dim oComSites As AeccLand.AeccSites
                oComSites = CType(ceApp.AeccCOMApp.ActiveDocument, UiLand.AeccDocument).Sites
                ' With no sites, _ActiveSite stays Nothing and the next read searches again.
                If oComSites.Count > 0 Then
                    _ActiveSite = New ceSite(oComSites.Item(0))
                End If
            End If
            Return _ActiveSite
        End Get
        Set(value As ceSite)
            _ActiveSite = value
        End Set
    End Property
    Public Property ActiveAlignment() As ceAlignment
        Get
            If _ActiveAlignment Is Nothing Then
                ' Reads ActiveSite, so the first site is picked when none has been read or
                ' assigned yet.
                Dim actsitealignments As ArrayList = ActiveSite.Alignments
                ' This path needs at least one site, because ActiveSite's result is used without a
                ' Nothing check. A nonzero Count picks the first element, which is then assigned
                ' as a ceAlignment.
                If actsitealignments.Count Then
                    _ActiveAlignment = actsitealignments.Item(0)
                End If
            End If
            Return _ActiveAlignment
        End Get
        Set(value As ceAlignment)
            _ActiveAlignment = value
        End Set
    End Property
#End Region
    Public Sub New()
    End Sub

End Class
