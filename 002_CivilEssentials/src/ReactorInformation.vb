Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports System.Xml.Serialization

''' <summary>
''' Created for use in ReactorTrackerForm
''' </summary>
Public Class ReactorClassification
    ''' <summary>
    ''' One of the AcRxEntSysVar classNames.
    ''' </summary>
    <XmlElement("ClassificationName")>
    Public Property Name As String

    ''' <summary>
    ''' User provided description. No functional purpose other than to remind the user what it does.
    ''' </summary>
    <XmlElement("ClassificationDescription")>
    Public Property Description As String

    ''' <summary>
    ''' Classification is enabled. If false, disables the instantiation of the reactor.
    ''' </summary>
    <XmlElement("IsEnabled")>
    Public Property IsEnabled As Boolean
End Class


''' <summary>
''' The serialized class that contains the reactor enable/disable state, modification date, and version information
''' </summary>
Public Class ReactorInformation
    ''' <summary>
    ''' Version is set in the constructor, and XmlSerializer calls that constructor, so 1 applies
    ''' only when the file has no Version element.
    ''' </summary>
    Public Property Version As Double
    Public Property Classifications As New List(Of ReactorClassification)
    ''' <summary>
    ''' After a read, the tracker overwrites this with the file's write time, and staleness checks
    ''' compare against that value.
    ''' </summary>
    Public Property LastModified As Date

    Public Sub New()
        Version = 1
    End Sub

    ''' <summary>
    ''' Takes the first entry whose name matches exactly and is case-sensitive. When nothing
    ''' matches, reactorClass is left as passed in.
    ''' </summary>
    Public Function TryGetClassification(name As String, ByRef reactorClass As ReactorClassification) As Boolean
        Dim matchingClasses = (From c As ReactorClassification In Classifications Where c.Name = name Select c).ToList

        If Not matchingClasses.Any Then
            Return False
        End If

        reactorClass = matchingClasses.First
        Return True
    End Function

    ''' <summary>
    ''' Returns every entry with that name, including duplicates, or an empty list.
    ''' </summary>
    Public Function TryGetClassifications(name As String) As List(Of ReactorClassification)
        Dim matchingClasses = (From c As ReactorClassification In Classifications Where c.Name = name Select c).ToList
        Return matchingClasses
    End Function

    ''' <summary>
    ''' Gives a tri-state checkbox value: 1 when all are enabled, 0 when none are, 2 when mixed. An
    ''' empty list returns 1, because 0 = 0 is tested first.
    ''' </summary>
    Public Function GetIsEnabledCheckBox() As Integer
        Dim trueCount As Integer = (From c As ReactorClassification In Classifications Where c.IsEnabled Select c).Count

        If trueCount = Classifications.Count Then
            Return 1
        ElseIf trueCount = 0 Then
            Return 0
        Else
            Return 2
        End If

    End Function
End Class
