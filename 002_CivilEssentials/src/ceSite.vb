' Wraps a Civil 3D COM site and exposes its name and its alignments as ceAlignment wrappers. The
' alignment list is built on first read and then cached, so alignments added to the site later do
' not appear in it. ToCollection turns a COM site collection into an ArrayList holding one ceSite
' per site.
Imports Autodesk.AutoCAD.Geometry



Public Class ceSite
    Private _Name As String
    Public ReadOnly Property Name As String
        Get
            Return _Name
        End Get
    End Property

    Private _COMsite As Autodesk.AECC.Interop.Land.AeccSite
    Public ReadOnly Property COMSite As Autodesk.AECC.Interop.Land.AeccSite
        Get
            Return _COMsite
        End Get
    End Property

    Private _Alignments As ArrayList

    Public ReadOnly Property Alignments As ArrayList
        Get
            Dim AECCAlig As Autodesk.AECC.Interop.Land.AeccAlignments
            If _Alignments Is Nothing Then
                If _COMsite Is Nothing Then Throw New ArgumentException("")
                _Alignments = New ArrayList
                AECCAlig = _COMsite.Alignments
                ' A site with no alignments yields an empty, cached list rather than Nothing.
                If AECCAlig.Count = 0 Then Return _Alignments

                For Each TheAlig As Autodesk.AECC.Interop.Land.AeccAlignment In AECCAlig
                    Dim MyceAlig As New CivilEssentials.ceAlignment(TheAlig)
                    _Alignments.Add(MyceAlig)
                Next
            End If
            Return _Alignments
        End Get
    End Property
    Public Sub New(ByVal mySite As Autodesk.AECC.Interop.Land.AeccSite)
        _COMsite = mySite
        ' The name is copied once here, so a later rename of the COM site does not change Name.
        _Name = _COMsite.Name

    End Sub

    Public Shared Function ToCollection(ByVal mySites As Autodesk.AECC.Interop.Land.AeccSites) As ArrayList
        ' Create a list of all sites from a collection of AeccSites

        Dim coll As New ArrayList

        ' An empty collection returns an empty list, never Nothing.
        If mySites.Count <= 0 Then
            Return coll
        End If

        For Each TheAeCCSite As Autodesk.AECC.Interop.Land.AeccSite In mySites
            Dim MyCESite As New CivilEssentials.ceSite(TheAeCCSite)
            coll.Add(MyCESite)
        Next

        Return coll
    End Function


End Class
