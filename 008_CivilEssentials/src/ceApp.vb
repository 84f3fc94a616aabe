' Gives shared access to the AutoCAD and Civil COM application objects and tracks a per-instance
' active site. The AutoCAD and land application objects are created once and cached in shared
' fields. The pipe and roadway application objects are built and initialised anew on every
' property read. ActiveSite falls back to the first site of the active land document when none has
' been set.
Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiPipe
Imports Autodesk.AutoCAD.ApplicationServices
Public Class ceApp
    Private _ActiveSite As ceSite = Nothing
    Private _ActiveAlignment As ceAlignment = Nothing

    Public Shared ReadOnly Property AcadCOMApp As Autodesk.AutoCAD.Interop.IAcadApplication
        Get
            ' Cached on first read, so later reads return the same object.
            If m_oAcadApp Is Nothing Then
                m_oAcadApp = Application.AcadApplication
            End If
            Return m_oAcadApp
        End Get
    End Property
    Private Shared m_oAcadApp As Autodesk.AutoCAD.Interop.AcadApplication

    Public Shared ReadOnly Property AeccCOMApp As Autodesk.AECC.Interop.UiLand.IAeccApplication
        Get
            ' Created and initialised against the running AutoCAD application only once; all later
            ' callers share this instance and its ActiveDocument.
            If m_oAeccCOMApp Is Nothing Then
                Dim oAcadApp As Autodesk.AutoCAD.Interop.IAcadApplication = Application.AcadApplication
                m_oAeccCOMApp = New Autodesk.AECC.Interop.UiLand.AeccApplicationClass
                m_oAeccCOMApp.Init(oAcadApp)
            End If
            Return m_oAeccCOMApp
        End Get
    End Property
    Private Shared m_oAeccCOMApp As Autodesk.AECC.Interop.UiLand.IAeccApplication
    Public Shared ReadOnly Property PipeCOMApp As Autodesk.AECC.Interop.UiPipe.IAeccPipeApplication
        Get
            ' Not cached: each read builds a new pipe application and calls Init, so two reads
            ' give two separate objects.
            Dim oAcadApp As Autodesk.AutoCAD.Interop.IAcadApplication
            oAcadApp = Application.AcadApplication
            Dim m_oAeccCOMPipeApp = New Autodesk.AECC.Interop.UiPipe.AeccPipeApplicationClass
            m_oAeccCOMPipeApp.Init(oAcadApp)
            Return m_oAeccCOMPipeApp
        End Get
    End Property
    Public Shared ReadOnly Property RoadCOMApp As Autodesk.AECC.Interop.UiRoadway.IAeccRoadwayApplication
        Get
            Dim oAcadApp As Autodesk.AutoCAD.Interop.IAcadApplication
            oAcadApp = Application.AcadApplication
            Dim mRoadCOMApp = New Autodesk.AECC.Interop.UiRoadway.AeccRoadwayApplicationClass
            mRoadCOMApp.Init(oAcadApp)
            Return mRoadCOMApp
        End Get
    End Property

    Public Sub New()

    End Sub

    Public Property ActiveSite As ceSite
        Get
            ' The cache is filled only while it is empty. With no sites it stays Nothing and the
            ' lookup runs again on the next read, while a site set through the setter is returned
            ' as is.
            If _ActiveSite Is Nothing Then
                Dim siteObject As AeccSites = AeccCOMApp.ActiveDocument.Sites
                If siteObject.Count > 0 Then
                    _ActiveSite = New ceSite(siteObject.Item(0))
                End If
            End If
            Return _ActiveSite
        End Get
        Set(value As ceSite)
            _ActiveSite = value
        End Set
    End Property
End Class
