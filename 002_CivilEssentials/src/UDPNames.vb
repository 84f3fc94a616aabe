' Holds four pipe and four structure property names as plain settable strings, with no logic of
' its own.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Class UDPNames

    Public Property PipeUDPName1 As String
    Public Property PipeUDPName2 As String
    Public Property PipeUDPName3 As String
    Public Property PipeUDPName4 As String

    Public Property StructureUDPName1 As String
    Public Property StructureUDPName2 As String
    Public Property StructureUDPName3 As String
    Public Property StructureUDPName4 As String

End Class
