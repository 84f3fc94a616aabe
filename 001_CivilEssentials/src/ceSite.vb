' Wraps an AeccSite COM object. The site's name is read once at construction, and ceAlignment
' wrappers are built on first access to Alignments. ToCollection turns a COM sites collection into
' an ArrayList of ceSite wrappers.
Imports Autodesk.AECC.Interop.Land
Imports Microsoft.Office.Interop
Public Class ceSite

    Private _Name As String

    Public ReadOnly Property Name() As String
        Get
            Return _Name
        End Get
    End Property

    Private _COMsite As AeccSite
    Public ReadOnly Property COMSite() As AeccSite
        Get
            Return _COMsite
        End Get
    End Property


    Private _Alignments As ArrayList

    Public ReadOnly Property Alignments As ArrayList
        Get
            ' The list is built once and cached, so alignments added to the site later are not
            ' picked up.
            If _Alignments Is Nothing Then

                If _COMsite Is Nothing Then Throw New ArgumentException("")

                _Alignments = New ArrayList

                Dim _colAlignments As AeccAlignments = DirectCast(_COMsite, IAeccSite).Alignments

                ' With zero alignments the list stays empty rather than Nothing, so later reads
                ' still use the cache.
                If DirectCast(_colAlignments, IAeccAlignments).Count <> 0 Then

                    For Each _COMAlignment As AeccAlignment In DirectCast(_colAlignments, IAeccAlignments)
                        Dim obj As ceAlignment = New ceAlignment(_COMAlignment)
                        _Alignments.Add(obj)
                    Next

                End If

            End If
            Return _Alignments
        End Get

    End Property
    Public Sub New(ByVal mySite As AeccSite)
        _COMsite = mySite
        ' Stored here, so renaming the site afterwards leaves Name unchanged.
        _Name = DirectCast(_COMsite, IAeccSite).Name
    End Sub

    Public Shared Function ToCollection(ByVal mySites As AeccSites) As ArrayList
        ToCollection = New ArrayList
        ' An empty sites collection yields an empty ArrayList, never Nothing.
        If DirectCast(mySites, IAeccSites).Count > 0 Then
            For Each MyCOMSite As AeccSite In DirectCast(mySites, IAeccSites)
                ToCollection.Add(New ceSite(MyCOMSite))
            Next
        End If

    End Function


End Class
