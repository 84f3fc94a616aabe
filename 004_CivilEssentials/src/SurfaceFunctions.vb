' Wraps the Civil 3D COM land API for surface work in the active drawing: building TIN and volume
' surfaces, copying or pasting one surface's data into another, returning triangle vertices to
' LISP, and attaching contours or breaklines passed in from LISP. Each routine reaches the
' document through ceApp.AeccCOMApp. Several routines find a surface by scanning the whole
' collection with a case-insensitive name match, so a later duplicate wins and a missing name
' leaves the variable Nothing. Triangle data from OutputTriangles comes as one flat Double array
' of X, Y, Z triples, so vertices shared by neighbouring triangles repeat. The LISP entry points
' check each TypedValue's type code and return Nothing on the first mismatch.
Option Compare Text
Option Explicit On


Imports System.Collections.Generic
Imports System.Linq
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports System.Security.Cryptography
Imports System.Data.OleDb
Imports Autodesk.AECC.Interop
Imports AeccLand = Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Windows
Imports CivilEssentials.ceApp
Module SurfaceFunctions

    ''' <summary>
    ''' Database of the active Civil 3D document, reassigned at the start of most routines here.
    ''' </summary>
    Dim m_oAeccDb As AeccLand.IAeccDatabase

    ''' <summary>
    ''' One X, Y, Z coordinate triple.
    ''' </summary>
    Structure MyPoint
        Dim X As Double
        Dim Y As Double
        Dim Z As Double
    End Structure

    ''' <summary>
    ''' Creates a TIN surface from the given names, layers and style, then uses the same polyline
    ''' twice: as the outer boundary and as a standard breakline.
    ''' </summary>
    Public Sub AddTinSurface(ByVal BaseLayer As String, ByVal Description As String, ByVal Layer As String, ByVal Name As String, ByVal Style As String,
                             ByVal BoundaryPline As AcadEntity)

        Dim MySurfacecreationdata As AeccLand.AeccTinCreationData
        Dim newsurface As AeccLand.AeccTinSurface

        'Set the Database Connection
        m_oAeccDb = ceApp.AeccCOMApp.ActiveDocument.Database

        'Create the TIN Surface Creation Data
        MySurfacecreationdata = New AeccLand.AeccTinCreationData
        MySurfacecreationdata.BaseLayer = BaseLayer
        MySurfacecreationdata.Name = Name
        MySurfacecreationdata.Description = Description
        MySurfacecreationdata.Layer = Layer
        MySurfacecreationdata.Style = Style

        'Create the TIN Surface
        newsurface = ceApp.AeccCOMApp.ActiveDocument.Surfaces.AddTinSurface(MySurfacecreationdata)

        'Set Boundary and Breakline
        newsurface.Boundaries.Add(BoundaryPline, "Surface Boundary", AeccLand.AeccBoundaryType.aeccBoundaryOuter, True, 1)
        ' AddStandardBreakline takes an array of entities, so the single polyline is wrapped in a
        ' one-element array.
        Dim BoundaryBrk(0) As AcadEntity
        BoundaryBrk(0) = BoundaryPline
        newsurface.Breaklines.AddStandardBreakline(BoundaryBrk, "Surface Breakline", 1)

    End Sub

    ''' <summary>
    ''' Builds a TIN volume surface comparing SurfaceOne (base) with SurfaceTwo (comparison) and
    ''' returns the new surface's Name property.
    ''' </summary>
    Public Function Create3dVolumeSurface(ByVal SurfaceOne As String, ByVal SurfaceTwo As String) As String
        'Set the Database Connection
        m_oAeccDb = ceApp.AeccCOMApp.ActiveDocument.Database

        Dim AeccDoc As UiLand.IAeccDocument
        AeccDoc = ceApp.AeccCOMApp.ActiveDocument

        Dim MySurfaces As AeccLand.AeccSurfaces

        MySurfaces = AeccDoc.Surfaces

        Dim MySurfOne As AeccLand.AeccSurface
        Dim MySurfTwo As AeccLand.AeccSurface

        ' Item looks the surfaces up by name directly, unlike the scanning loops used elsewhere in
        ' this module.
        MySurfOne = MySurfaces.Item(SurfaceOne)
        MySurfTwo = MySurfaces.Item(SurfaceTwo)

        'Create a Volume Surface Creation Data
        Dim MyVolCreateData As AeccLand.AeccTinVolumeCreationData

        MyVolCreateData = New AeccLand.AeccTinVolumeCreationData

        MyVolCreateData.BaseSurface = MySurfOne
        MyVolCreateData.ComparisonSurface = MySurfTwo
        ' Layers, name and description are fixed, so each call requests a surface named tempvol on
        ' layer 0.
        MyVolCreateData.BaseLayer = "0"
        MyVolCreateData.Layer = "0"
        MyVolCreateData.Name = "tempvol"
        ' Takes the document's first surface style, so at least one surface style must exist.
        MyVolCreateData.Style = AeccDoc.SurfaceStyles.Item(0).Name
        MyVolCreateData.Description = "hello"

        Dim retSurf As AeccLand.AeccSurface
        retSurf = MySurfaces.AddTinVolumeSurface(MyVolCreateData)

        Create3dVolumeSurface = retSurf.Name
    End Function

    ''' <summary>
    ''' Collects the distinct vertices of SurfaceOne and adds them as points to SurfaceTwo; always
    ''' returns an empty string.
    ''' </summary>
    Public Function CopyPointsSurfaceToSurface(ByVal SurfaceOne As String, ByVal SurfaceTwo As String) As String

        'Set the Database Connection
        m_oAeccDb = ceApp.AeccCOMApp.ActiveDocument.Database

        Dim MySurfaces As AeccLand.AeccSurfaces
        MySurfaces = ceApp.AeccCOMApp.ActiveDocument.Surfaces

        Dim I As Integer
        Dim MyTempSurface As Autodesk.AECC.Interop.Land.AeccSurface
        Dim MySurfaceTwo As AeccLand.AeccTinSurface
        Dim MyTriangles() As Double
        Dim MyTopBound As Long
        Dim MyTest As Boolean
        Dim MyModd As Long
        For I = 0 To MySurfaces.Count - 1
            If MySurfaces.Item(I).Name.ToLower = SurfaceOne.ToLower Then
                MyTempSurface = MySurfaces.Item(I)
            End If
        Next

        For I = 0 To MySurfaces.Count - 1
            If MySurfaces.Item(I).Name.ToLower = SurfaceTwo.ToLower Then
                MySurfaceTwo = MySurfaces.Item(I)
            End If
        Next

        'Get the Triangles of the First Surface
        MyTriangles = CObj(MyTempSurface).OutputTriangles
        MyTopBound = UBound(MyTriangles)

        'Bring all distinct Points into a single array
        Dim MyCPointArray(UBound(MyTriangles)) As Double
        Dim P As Long
        Dim X As Long

        X = 0
        P = 0
        ' Keeps only exactly equal triples once, comparing each vertex with every stored one. For
        ' data 0,0,0, 1,0,0, 0,1,0, 1,0,0 the second 1,0,0 at I = 9 matches the stored triple at X
        ' = 3, so P stays 9.
        For I = 0 To UBound(MyTriangles) Step 3
            MyTest = False

            'Check the Point against each Point kept so far
            For X = 0 To P - 3 Step 3
                If MyCPointArray(X) = MyTriangles(I) And
                   MyCPointArray(X + 1) = MyTriangles(I + 1) And
                   MyCPointArray(X + 2) = MyTriangles(I + 2) Then
                    MyTest = True
                End If
            Next
            'Add the Point if it passed all the tests
            If MyTest = False Then
                MyCPointArray(P) = MyTriangles(I)
                MyCPointArray(P + 1) = MyTriangles(I + 1)
                MyCPointArray(P + 2) = MyTriangles(I + 2)
                P = P + 3
            End If

            If MyTopBound > 60000 Then
                Math.DivRem(I, 5000, MyModd)
                If MyModd = 0 Then
                    Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & "Processing Points from " & SurfaceOne & " to " & SurfaceTwo & vbCr & "Processed " & I & " of " & MyTopBound)
                    Autodesk.AutoCAD.ApplicationServices.Core.Application.UpdateScreen()
                End If
            End If
        Next
        ' Cuts the array to the P values actually written, which is P / 3 points.
        ReDim Preserve MyCPointArray(P - 1)

        'Push Points to Second Surface
        MySurfaceTwo.AddPointMultiple(MyCPointArray)

        Return ""

    End Function

    ''' <summary>
    ''' Resolves both surfaces by case-insensitive name and pastes SurfaceTwo into SurfaceOne;
    ''' always returns an empty string.
    ''' </summary>
    Public Function PasteSurface(ByVal SurfaceOne As String, ByVal SurfaceTwo As String) As String
        'Set the Database Connection
        m_oAeccDb = ceApp.AeccCOMApp.ActiveDocument.Database

        Dim MySurfaces As AeccLand.AeccSurfaces
        MySurfaces = ceApp.AeccCOMApp.ActiveDocument.Surfaces

        Dim I As Integer
        Dim MySurfaceOne As AeccLand.AeccTinSurface
        Dim MySurfaceTwo As AeccLand.AeccTinSurface

        For I = 0 To MySurfaces.Count - 1
            If MySurfaces.Item(I).Name.ToLower = SurfaceOne.ToLower Then
                MySurfaceOne = MySurfaces.Item(I)
            End If
        Next

        For I = 0 To MySurfaces.Count - 1
            If MySurfaces.Item(I).Name.ToLower = SurfaceTwo.ToLower Then
                MySurfaceTwo = MySurfaces.Item(I)
            End If
        Next

        MySurfaceOne.PasteSurface(MySurfaceTwo)
        Return ""

    End Function

    ''' <summary>
    ''' Returns a ResultBuffer holding one LISP list of three doubles per vertex, so each triangle
    ''' yields three consecutive lists.
    ''' </summary>
    Public Function GetTriangles(ByVal SurfaceOne As String) As ResultBuffer
        'Set the Database Connection
        m_oAeccDb = ceApp.AeccCOMApp.ActiveDocument.Database

        Dim MySurfaces As AeccLand.AeccSurfaces
        MySurfaces = ceApp.AeccCOMApp.ActiveDocument.Surfaces

        Dim I As Integer
        Dim MySurfaceOne As AeccLand.AeccTinSurface

        For I = 0 To MySurfaces.Count - 1
            If MySurfaces.Item(I).Name.ToLower = SurfaceOne.ToLower Then
                MySurfaceOne = MySurfaces.Item(I)
            End If
        Next

        Dim tempArr() As Double
        tempArr = MySurfaceOne.OutputTriangles

        Dim RetVal As ResultBuffer = New ResultBuffer
        ' Stepping to UBound - 2 keeps I + 2 in range. An array of 9 values (UBound 8) gives I =
        ' 0, 3, 6, which is three point lists.
        For I = 0 To UBound(tempArr) - 2 Step 3
            RetVal.Add(New TypedValue(LispDataType.ListBegin, -1))
            RetVal.Add(New TypedValue(LispDataType.Double, tempArr(I)))
            RetVal.Add(New TypedValue(LispDataType.Double, tempArr(I + 1)))
            RetVal.Add(New TypedValue(LispDataType.Double, tempArr(I + 2)))
            RetVal.Add(New TypedValue(LispDataType.ListEnd, -1))
        Next

        Return RetVal
    End Function

    ''' <summary>
    ''' Reads the triangles of the original surface by name and gathers its distinct vertices into a
    ''' list of three-element arrays.
    ''' </summary>
    Public Function SurfaceDifference(ByVal OriginalSurfaceName As String, ByVal SecondSurfaceName As String, ByVal TargetSurfaceName As String)
        'Set the Database Connection
        m_oAeccDb = ceApp.AeccCOMApp.ActiveDocument.Database

        Dim MySurfaces As AeccLand.AeccSurfaces
        MySurfaces = ceApp.AeccCOMApp.ActiveDocument.Surfaces

        Dim tempOriginalSurface As AeccLand.AeccTinSurface = MySurfaces(OriginalSurfaceName)
        'Get Points from First Surface.
        Dim OriginalPointArr() As Double = tempOriginalSurface.OutputTriangles
        'Build An Array of Points

        Dim tempPt() As Double = {0.0, 0.0, 0.0}
        Dim tempPointList As New List(Of Double())
        Dim N As Integer
        For N = 0 To UBound(OriginalPointArr) - 2 Step 3
            ' A fresh array on each pass matters because the list stores references; reusing one
            ' array would make every stored entry the same last point.
            tempPt = New Double() {0.0, 0.0, 0.0}
            tempPt(0) = OriginalPointArr(N)
            tempPt(1) = OriginalPointArr(N + 1)
            tempPt(2) = OriginalPointArr(N + 2)

            ' SequenceEqual compares the coordinates element by element; plain array equality
            ' would compare references and never find a duplicate.
            If Not tempPointList.Any(Function(q) q.SequenceEqual(tempPt)) Then
                tempPointList.Add(tempPt)
            End If

        Next

        N = tempPointList.Count()

        N = N + 3

    End Function

    ''' <summary>
    ''' Expects Args as surface ObjectId, ListBegin, contour ObjectIds, then a closing element that
    ''' the loop skips, so at least four elements are required.
    ''' </summary>
    Public Function AddContour(Args As ResultBuffer)
        ''Purpose: A lisp function to add contours to a surface given the surface's ObjectId and a list of contour ObjectIds.
        ''Return: Nil
        If Args Is Nothing Then
            Return Nothing
        End If
        'Not Enough Args
        If UBound(Args.AsArray()) < 3 Then
            Return Nothing
        End If

        Dim I As TypedValue

        'Second Arg must begin a list
        I = Args.AsArray()(1)
        If I.Value Is Nothing Then
            Return Nothing
        End If
        ' 5016 is LispDataType.ListBegin.
        If I.TypeCode <> 5016 Then
            Return Nothing
        End If

        'First Arg must be the ObjectId of the Surface
        I = Args.AsArray()(0)
        If I.Value Is Nothing Then
            Return Nothing
        End If
        ' 5006 is LispDataType.ObjectId.
        If I.TypeCode <> 5006 Then
            Return Nothing
        End If

        Dim MyOidPt As Int64
        ' Converts the managed ObjectId to the integer id that the COM ObjectIdToObject call
        ' accepts.
        MyOidPt = I.Value.OldIdPtr

        Dim MySurfaceObj As Object
        MySurfaceObj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(MyOidPt)
        ' Only TIN surfaces continue; any other object returns Nothing without changing the
        ' drawing.
        If Not TypeOf (MySurfaceObj) Is AeccLand.AeccTinSurface Then
            Return Nothing
        End If

        Dim MySurface As AeccLand.AeccTinSurface
        MySurface = MySurfaceObj

        'Start gathering Para-lists now!
        Dim DrawingItr As Integer
        ' Holds one slot per item between the list start and the last element. For surfaceId,
        ' ListBegin, id1, id2, ListEnd, UBound is 4, so two slots are filled at DrawingItr 2 and
        ' 3.
        Dim ContourList(UBound(Args.AsArray()) - 3) As AcadObject

        For DrawingItr = 2 To UBound(Args.AsArray()) - 1


            I = Args.AsArray()(DrawingItr)

            If I.Value Is Nothing Then
                Return Nothing
            End If
            If I.TypeCode <> 5006 Then
                Return Nothing
            End If

            'Get the Polyline From the Database
            Dim myBData As ObjectId = I.Value

            ' Each entity opens in its own transaction. A failure prints the message and leaves
            ' that slot Nothing, and the loop goes on with the next id.
            Try
                Using trans As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction()
                    Dim vEntity As Entity = TryCast(trans.GetObject(myBData, OpenMode.ForRead, False), Entity)

                    ' AcadObject gives the COM wrapper of the managed entity, which the COM
                    ' Contours collection requires.
                    ContourList(DrawingItr - 2) = vEntity.AcadObject
                    trans.Commit()

                End Using
            Catch ex As System.Exception
                Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & ex.Message)
            End Try
        Next

        ' All gathered entities go in as one contour entry; Update then refreshes the surface so
        ' the added data takes effect.
        MySurface.Contours.Add(ContourList, MySurface.Name, 0, 0, 100, 1)
        MySurface.Update()
    End Function

    ''' <summary>
    ''' Uses the same argument layout as AddContour but adds each entity as its own breakline. Its
    ''' minimum-length check is looser, so surfaceId, ListBegin, ListEnd gives a loop from 2 to 1
    ''' that adds nothing.
    ''' </summary>
    Public Function AddBreakline(Args As ResultBuffer)
        'Function: Adds Breaklines to a Surface given the surface's ObjectId and a list of breakline ObjectIds.
        'This is for aeccTinsurface. Not sure if it works for other things
        If Args Is Nothing Then
            Return Nothing
        End If

        'Not Enough Args
        If UBound(Args.AsArray()) < 1 Then
            Return Nothing
        End If


        Dim I As TypedValue

        'First Arg must be the ObjectId of the Surface
        I = Args.AsArray()(0)
        If I.Value Is Nothing Then
            Return Nothing
        End If

        If I.TypeCode <> 5006 Then
            Return Nothing
        End If

        'Second Arg must begin a list
        I = Args.AsArray()(1)
        If I.Value Is Nothing Then
            Return Nothing
        End If

        If I.TypeCode <> 5016 Then
            Return Nothing
        End If

        'Read the Surface's ObjectId again
        I = Args.AsArray()(0)

        'Get the New Surface First Off
        Dim MyOidPt As Int64 = I.Value.OldIdPtr
        Dim MySurfaceObj As Object
        MySurfaceObj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(MyOidPt)
        If Not TypeOf (MySurfaceObj) Is AeccLand.AeccTinSurface Then
            Return Nothing
        End If

        Dim MySurface As AeccLand.AeccTinSurface
        MySurface = MySurfaceObj

        'Start gathering Para-lists now!
        Dim DrawingItr As Integer
        ' Loops over every element between the list start and the last element, treating each as
        ' one breakline entity id.
        For DrawingItr = 2 To UBound(Args.AsArray()) - 1

            I = Args.AsArray()(DrawingItr)

            If I.Value Is Nothing Then
                Return Nothing
            End If
            If I.TypeCode <> 5006 Then
                Return Nothing
            End If
            MyOidPt = I.Value.OldIdPtr

            'Get the Polyline From the Database
            Dim myBData As ObjectId = I.Value
            ' Reassigning MySurfaceObj leaves MySurface unchanged, because MySurface already holds
            ' the surface reference.
            MySurfaceObj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(MyOidPt)

            Try
                Using trans As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction()
                    Dim vEntity As Entity = TryCast(trans.GetObject(myBData, OpenMode.ForRead, False), Entity)

                    Dim myBrkLine(0) As AcadObject
                    myBrkLine(0) = vEntity.AcadObject

                    ' The surface is updated after every breakline inside that breakline's
                    ' transaction, so one entity failing does not undo the breaklines already
                    ' added.
                    MySurface.Breaklines.AddStandardBreakline(myBrkLine, MySurface.Name, 1)
                    MySurface.Update()
                    trans.Commit()
                End Using
            Catch ex As System.Exception
                Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & ex.Message)
            End Try


        Next
    End Function

End Module
