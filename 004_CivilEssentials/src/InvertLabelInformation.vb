' Stores the settings that control how an invert label is worded and placed, and converts them to
' and from an XML string with XmlSerializer. Text produced by ToString can be read back by
' GetInvertLabelInfo.
Imports System.IO
Imports System.Xml.Serialization

Public Class InvertLabelInformation
    Public Property RotationAngle As Double
    Public Property DirectionAdjustment As Double
    Public Property UsePipeDirectionAsSuffix As Boolean
    Public Property UseIncludePipeSize As Boolean
    Public Property IncludeSpaces As Boolean
    Public Property IsLabelInPlan As Boolean
    Public Property IsLabelInProfile As Boolean
    Public Property SuffixText As String

    Public Shared Function GetInvertLabelInfo(invertLblInfo As String) As InvertLabelInformation
        Try
            Dim serializer As New XmlSerializer(GetType(InvertLabelInformation))
            Using reader As New StringReader(invertLblInfo)
                Return TryCast(serializer.Deserialize(reader), InvertLabelInformation)
            End Using
        Catch ex As Exception
            ' Any failure, such as malformed XML or a Nothing input, gives a default instance:
            ' zero angles, every flag False and SuffixText Nothing.
            Return New InvertLabelInformation
        End Try
    End Function

    Public Overrides Function ToString() As String
        Dim xmlSerializer As New XmlSerializer(GetType(InvertLabelInformation))
        Dim builder As New Text.StringBuilder
        Using writer As New StringWriter(builder)
            xmlSerializer.Serialize(writer, Me)
        End Using
        Return builder.ToString()
    End Function
End Class
