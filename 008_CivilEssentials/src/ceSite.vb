' Wraps a land site, keeping the site object and reading its name once when built. ToCollection
' wraps each site of a collection and returns an empty list when the collection has none.
Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Land
Public Class ceSite

    Public ReadOnly Property Name As String
    Public ReadOnly Property COMSite As AeccSite
    Private _Alignments As ArrayList

    Public Sub New(mySite As AeccSite)
        _COMsite = mySite
        _Name = _COMsite.Name
    End Sub

    Public Shared Function ToCollection(mySites As AeccSites) As ArrayList
        Dim allCESites As New ArrayList()
        If mySites.Count > 0 Then
            For Each mycogosite As AeccSite In mySites
                Dim myCESite As New ceSite(mycogosite)
                allCESites.Add(myCESite)
            Next
        End If

        ToCollection = allCESites
    End Function
End Class
