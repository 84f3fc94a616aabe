' Wraps a Civil 3D COM point group so the add-in can read its name and turn its members into
' cePoint objects. It can also find a group by name in the active document. The name is copied
' once in the constructor. COMPointCollection asks the COM group for its point numbers on each
' read and builds a fresh cePoint for each number. IsExisted is how the cePoint point-adding
' routines find out whether to create a group.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Land
Imports System.ComponentModel
Imports System.Runtime.InteropServices


Public Class cePointGroup

    Private _Name As String
    Private _COMPointGroup As Autodesk.AECC.Interop.Land.AeccPointGroup

    Public ReadOnly Property Name() As String
        Get
            Return (_Name)
        End Get
    End Property
    Public ReadOnly Property COMPointGroup() As Autodesk.AECC.Interop.Land.AeccPointGroup
        Get
            Return (_COMPointGroup)
        End Get
    End Property

    ''' <summary>
    ''' Each read builds a new ArrayList with one cePoint per number from the group. The
    ''' cePoint(Integer) constructor looks each number up in the active document's points. It throws
    ''' ArgumentException when no group is wrapped and an InvalidInput exception when the group has
    ''' no points, so callers never receive an empty list.
    ''' </summary>
    Public ReadOnly Property COMPointCollection() As System.Collections.ArrayList
        ' add and return a collection of cePoint into arraylist
        Get
            If _COMPointGroup Is Nothing Then
                Throw New ArgumentException("cePointGroup.COMPointCollection._COMPointGroup")
            Else
                Dim PointS() As Integer
                PointS = _COMPointGroup.Points()
                If PointS.Length = 0 Then
                    Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput, "cePointGroup.COMPointCollection.Points empty")
                Else
                    Dim NewCePoints As New System.Collections.ArrayList

                    Dim intPoint As Integer
                    Dim newCePoint As cePoint
                    For Each intPoint In PointS
                        newCePoint = New cePoint(intPoint)
                        NewCePoints.Add(newCePoint)
                    Next
                    ' Assigning to the property's own name sets the value the Get returns.
                    COMPointCollection = NewCePoints
                End If
            End If
        End Get
    End Property
    Public Sub New(ByVal myPointGroup As Autodesk.AECC.Interop.Land.AeccPointGroup)
        _COMPointGroup = myPointGroup
        _Name = _COMPointGroup.Name
    End Sub

    ''' <summary>
    ''' Returns the first group whose Name equals the argument, or Nothing when none matches. The
    ''' cePoint add routines treat Nothing as the signal to create the group.
    ''' </summary>
    Public Shared Function IsExisted(ByVal comPointGroupName As String) As Autodesk.AECC.Interop.Land.AeccPointGroup
        ' check for existing point group
        Dim doc = CType(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AECC.Interop.UiLand.AeccDocument)
        Dim PointGroups As Autodesk.AECC.Interop.Land.AeccPointGroups
        Dim PointGroup As Autodesk.AECC.Interop.Land.AeccPointGroup
        PointGroups = doc.PointGroups
        ' With no groups the loop would also fall through to Nothing, so this check only returns
        ' early.
        If PointGroups.Count = 0 Then
            Return Nothing
        Else
            For Each PointGroup In PointGroups
                If PointGroup.Name = comPointGroupName Then
                    Return PointGroup
                End If
            Next
            doc = Nothing
            PointGroups = Nothing
            Return Nothing
        End If
    End Function


End Class
