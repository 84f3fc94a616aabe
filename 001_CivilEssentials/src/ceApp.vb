' Gives access to the Civil 3D COM application objects and tracks a current site and alignment.
' The AutoCAD and land application objects are created on first read and kept in shared fields for
' the whole process. The pipe and roadway objects are built and initialized anew on every read,
' and ceCorridor takes its active document from RoadCOMApp. ActiveSite and ActiveAlignment belong
' to each instance. They default lazily to the first site of the active document and to that
' site's first alignment, and their setters replace those defaults.
Imports Autodesk

Public Class ceApp

    Public Shared ReadOnly Property AcadCOMApp As Autodesk.AutoCAD.Interop.IAcadApplication
        Get
            If m_oAcadApp Is Nothing Then
                m_oAcadApp = CType(Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication, Autodesk.AutoCAD.Interop.IAcadApplication)
            End If
            Return m_oAcadApp
        End Get
    End Property

    Public Shared ReadOnly Property AeccCOMApp As AECC.Interop.UiLand.IAeccApplication
        Get
            If m_oAeccCOMApp Is Nothing Then
                Dim oAcadApp As Autodesk.AutoCAD.Interop.IAcadApplication
                oAcadApp = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
                ' The land application object is initialized with the running AutoCAD application
                ' before its ActiveDocument is read by ActiveSite.
                m_oAeccCOMApp = New AECC.Interop.UiLand.AeccApplicationClass()
                m_oAeccCOMApp.Init(oAcadApp)
            End If
            Return m_oAeccCOMApp
        End Get
    End Property

    Public Shared ReadOnly Property PipeCOMApp As AECC.Interop.UiPipe.IAeccPipeApplication
        Get
            Dim acCivil3DApp As Autodesk.AutoCAD.Interop.IAcadApplication
            acCivil3DApp = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
            Dim AeccPipeApp As New AECC.Interop.UiPipe.AeccPipeApplicationClass
            AeccPipeApp.Init(acCivil3DApp)
            Return AeccPipeApp
        End Get
    End Property

    Public Shared ReadOnly Property RoadCOMApp As AECC.Interop.UiRoadway.IAeccRoadwayApplication
        Get
            Dim aApp As Autodesk.AutoCAD.Interop.IAcadApplication
            aApp = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
            Dim aRoadApp As New AECC.Interop.UiRoadway.AeccRoadwayApplicationClass
            aRoadApp.Init(aApp)
            Return aRoadApp
        End Get
    End Property

    Public Sub New()
    End Sub

    Public Property ActiveSite As ceSite
        Get
            If _ActiveSite Is Nothing Then
                Dim AeccSites As AECC.Interop.Land.AeccSites = (DirectCast(AeccCOMApp.ActiveDocument, AECC.Interop.UiLand.AeccDocument)).Sites
                If AeccSites.Count > 0 Then
                    ' With no sites the field stays Nothing, so the lookup runs again on the next
                    ' read instead of caching an empty result.
                    _ActiveSite = New ceSite(AeccSites.Item(0))
                End If
            End If
            Return _ActiveSite
        End Get

        Set(ByVal value As ceSite)
            _ActiveSite = value
        End Set
    End Property


    Public Property ActiveAlignment As ceAlignment
        Get
            If _ActiveAlignment Is Nothing Then
                ' Reads ActiveSite, so the first site is picked when none has been read or
                ' assigned yet.
                Dim AlnmtCollection As ArrayList = ActiveSite.Alignments
                If AlnmtCollection.Count <> 0 Then
                    ' Takes the first entry of the site's alignment list; an empty list leaves the
                    ' field Nothing and the next read tries again.
                    _ActiveAlignment = AlnmtCollection(0)
                End If
            End If
            Return _ActiveAlignment
        End Get

        Set(ByVal value As ceAlignment)
            _ActiveAlignment = value
        End Set
    End Property


    Private _ActiveSite As CivilEssentials.ceSite = Nothing
    Private _ActiveAlignment As CivilEssentials.ceAlignment = Nothing

    Private Shared m_oAcadApp As Autodesk.AutoCAD.Interop.AcadApplication
    Private Shared m_oAeccCOMApp As AECC.Interop.UiLand.IAeccApplication

End Class
