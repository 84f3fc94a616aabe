' Wraps a Civil 3D COM site, reading its name once at construction and exposing the underlying COM
' object. Alignments builds its list of ceAlignment wrappers lazily on first read. ToCollection
' turns a COM sites collection into an ArrayList of ceSite wrappers, one per site, and returns an
' empty list when there are none.
Imports Autodesk
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Public Class ceSite
    Private _Name As String
    Private _COMsite As AECC.Interop.Land.AeccSite
    Public ReadOnly Property Name() As String
        Get
            Return _Name
        End Get
    End Property
    Public ReadOnly Property COMSite() As AECC.Interop.Land.AeccSite
        Get
            Return _COMsite
        End Get
    End Property
    Private _Alignments As ArrayList
    Public ReadOnly Property Alignments As ArrayList
        Get
            ' The list is built once and then reused, so alignments added to the COM site after
            ' the first read do not appear in it. Without a COM site, the first read throws
            ' ArgumentException with an empty message.
            If _Alignments Is Nothing Then
                If _COMsite Is Nothing Then
                    Throw New ArgumentException("")
                End If
                _Alignments = New ArrayList
                ' With zero alignments the cached list stays empty rather than Nothing, so later
                ' reads do not rebuild it.
                Dim MyAlignments As AECC.Interop.Land.AeccAlignments = _COMsite.Alignments
                If MyAlignments.Count <> 0 Then
                    For Each item As AECC.Interop.Land.AeccAlignment In MyAlignments
                        Dim MySite As New ceAlignment(item)
                        _Alignments.Add(MySite)
                    Next
                End If
            End If
            Return _Alignments
        End Get
    End Property
    Public Sub New(mySite As AECC.Interop.Land.AeccSite)
        _COMsite = mySite
        _Name = _COMsite.Name
    End Sub
    Public Shared Function ToCollection(mySites As AECC.Interop.Land.AeccSites) As ArrayList
        Dim str As AECC.Interop.Land.AeccSite
        Dim wkarraylist As New ArrayList
        Dim SiteCount As Integer

        SiteCount = mySites.Count
        If SiteCount > 0 Then
            For Each str In mySites
                Dim MySite As New ceSite(str)
                wkarraylist.Add(MySite)
            Next
        End If
        Return wkarraylist
    End Function


End Class
