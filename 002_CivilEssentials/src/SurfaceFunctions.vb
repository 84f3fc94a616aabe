Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

''' <summary>
''' Surface commands for Civil 3D through its COM API. Each routine attaches to the running AutoCAD
''' and works on the surfaces of the active document at call time.
''' </summary>
Module SurfaceFunctions
	Structure MyPoint
		Dim X As Double
		Dim Y As Double
		Dim Z As Double
	End Structure

	Private m_oAcadApp As Autodesk.AutoCAD.Interop.IAcadApplication
	Private m_oAeccApp As Autodesk.AECC.Interop.UiLand.IAeccApplication
	Private m_oAeccDb As Autodesk.AECC.Interop.Land.IAeccDatabase
	Private m_sAcadProdID As String
	Private m_sAeccAppProgId As String

	Public Sub AddTinSurface(ByVal BaseLayer As String, ByVal Description As String, ByVal Layer As String, ByVal Name As String, ByVal Style As String, ByVal BoundaryPline As Autodesk.AutoCAD.Interop.Common.AcadEntity)
		m_sAcadProdID = "AutoCAD.Application"
		m_sAeccAppProgId = ceApp.AeccAppProgId

		Try
			' The application object is cached in the module and looked up only while unset. Any
			' error from the lookup is swallowed here.
			If IsNothing(m_oAcadApp) Then
				m_oAcadApp = ceApp.AcadCOMApp
			End If
		Catch ex As Exception
			Dim message As String
			message = ex.Message.ToString
		End Try
		m_oAeccApp = m_oAcadApp.GetInterfaceObject(m_sAeccAppProgId)
		m_oAeccDb = m_oAeccApp.ActiveDocument.Database

		Dim m_oAeccTopoCreation As Autodesk.AECC.Interop.Land.AeccTinCreationData
		m_oAeccTopoCreation = New Autodesk.AECC.Interop.Land.AeccTinCreationData
		m_oAeccTopoCreation.BaseLayer = BaseLayer
		m_oAeccTopoCreation.Name = Name
		m_oAeccTopoCreation.Description = Description
		m_oAeccTopoCreation.Layer = Layer
		m_oAeccTopoCreation.Style = Style

		Dim m_oAeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument
		m_oAeccDoc = m_oAeccApp.ActiveDocument
		Dim oAeccSurfs As Autodesk.AECC.Interop.Land.AeccSurfaces
		oAeccSurfs = m_oAeccDoc.Surfaces
		Dim oAeccSurf As Autodesk.AECC.Interop.Land.AeccTinSurface
		oAeccSurf = oAeccSurfs.AddTinSurface(m_oAeccTopoCreation)
		' The same polyline serves as the outer boundary and as a standard breakline, so the
		' surface edge follows it.
		Call oAeccSurf.Boundaries.Add(BoundaryPline, "Surface Boundary", Autodesk.AECC.Interop.Land.AeccBoundaryType.aeccBoundaryOuter, True, 1)
		Dim oBoundaryBrk(0) As Autodesk.AutoCAD.Interop.Common.AcadEntity
		oBoundaryBrk(0) = BoundaryPline
		Call oAeccSurf.Breaklines.AddStandardBreakline(oBoundaryBrk, "Surface Breakline", 1)
	End Sub

	Function Create3dVolumeSurface(ByVal SurfaceOne As String, ByVal SurfaceTwo As String) As String
		m_sAcadProdID = ceApp.AutocadAppProgID
		m_sAeccAppProgId = ceApp.AeccAppProgId

		Try
			If IsNothing(m_oAcadApp) Then
				m_oAcadApp = ceApp.AcadCOMApp
			End If
		Catch ex As Exception
			Dim message As String
			message = ex.Message.ToString
		End Try
		m_oAeccApp = m_oAcadApp.GetInterfaceObject(m_sAeccAppProgId)
		m_oAeccDb = m_oAeccApp.ActiveDocument.Database

		Dim oDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument
		oDoc = m_oAeccApp.ActiveDocument
		Dim oAeccSurfaces As Autodesk.AECC.Interop.Land.AeccSurfaces
		oAeccSurfaces = oDoc.Surfaces
		Dim oAeccSurfaceOne As Autodesk.AECC.Interop.Land.AeccSurface
		oAeccSurfaceOne = oAeccSurfaces.Item(SurfaceOne)
		Dim oAeccSurfaceTwo As Autodesk.AECC.Interop.Land.AeccSurface
		oAeccSurfaceTwo = oAeccSurfaces.Item(SurfaceTwo)
		Dim oAeccSurfaceVolCriData As Autodesk.AECC.Interop.Land.AeccTinVolumeCreationData
		oAeccSurfaceVolCriData = New Autodesk.AECC.Interop.Land.AeccTinVolumeCreationData
		' The base and comparison surfaces are passed in argument order; swapping them swaps which
		' surface the volume is measured from.
		oAeccSurfaceVolCriData.BaseSurface = oAeccSurfaceOne
		oAeccSurfaceVolCriData.ComparisonSurface = oAeccSurfaceTwo
		oAeccSurfaceVolCriData.BaseLayer = "0"
		oAeccSurfaceVolCriData.Layer = "0"
		oAeccSurfaceVolCriData.Name = "tempvol"
		' Uses the first style in the document's collection, so at least one surface style must
		' exist.
		oAeccSurfaceVolCriData.Style = oDoc.SurfaceStyles.Item(0).Name
		oAeccSurfaceVolCriData.Description = "hello"

		Dim oAeccSurfaceVol As Autodesk.AECC.Interop.Land.AeccSurface
		oAeccSurfaceVol = oAeccSurfaces.AddTinVolumeSurface(oAeccSurfaceVolCriData)
		' Returns the name of the created surface so callers can find it again; it is requested as
		' "tempvol".
		Return oAeccSurfaceVol.Name

	End Function

	Public Function CopyPointsSurfaceToSurface(ByVal SurfaceOne As String, ByVal SurfaceTwo As String) As String
		m_sAcadProdID = "AutoCAD.Application"
		m_sAeccAppProgId = ceApp.AeccAppProgId

		Try
			If IsNothing(m_oAcadApp) Then
				m_oAcadApp = ceApp.AcadCOMApp
			End If
		Catch ex As Exception
			Dim message As String
			message = ex.Message.ToString
		End Try
		m_oAeccApp = m_oAcadApp.GetInterfaceObject(m_sAeccAppProgId)
		m_oAeccDb = m_oAeccApp.ActiveDocument.Database

		Dim m_oAeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument
		m_oAeccDoc = m_oAeccApp.ActiveDocument
		Dim oAeccSurfs As Autodesk.AECC.Interop.Land.AeccSurfaces
		oAeccSurfs = m_oAeccDoc.Surfaces
		Dim oAeccSurfOne As Autodesk.AECC.Interop.Land.AeccSurface
		For i = 0 To oAeccSurfs.Count - 1
			' Names are matched ignoring case. If several surfaces match, the last one wins; if
			' none match, the variable stays Nothing.
			If oAeccSurfs.Item(i).Name.ToLower = SurfaceOne.ToLower Then
				oAeccSurfOne = oAeccSurfs.Item(i)
			End If
		Next

		Dim oAeccTinSurfTwo As Autodesk.AECC.Interop.Land.AeccTinSurface
		For i = 0 To oAeccSurfs.Count - 1
			If oAeccSurfs.Item(i).Name.ToLower = SurfaceTwo.ToLower Then
				oAeccTinSurfTwo = oAeccSurfs.Item(i)
			End If
		Next

		Dim out As Double()
		out = oAeccSurfOne.OutputTriangles

		Dim t As Long
		t = UBound(out)

		' Sized to the full input because the unique vertices can never exceed it; c counts the
		' doubles filled so far and is always a multiple of 3.
		Dim outpts(UBound(out)) As Double
		Dim seen As New HashSet(Of Tuple(Of Double, Double, Double))
		Dim c As Long = 0
		' OutputTriangles is a flat array of x, y, z doubles, three vertices per triangle, so
		' shared vertices repeat; each vertex is kept only once before being added to the target.
		For j = 0 To UBound(out) Step 3
			If seen.Add(Tuple.Create(out(j), out(j + 1), out(j + 2))) Then
				outpts(c) = out(j)
				outpts(c + 1) = out(j + 1)
				outpts(c + 2) = out(j + 2)
				c = c + 3
			End If

			' Progress is shown only for arrays of more than 60000 doubles. Since j steps by 3, it
			' is a multiple of 5000 only every 15000, so messages appear at j = 0, 15000, 30000
			' and so on.
			If t > 60000 Then
				Dim result As Long
				Math.DivRem(j, 5000, result)
				If (result = 0) Then
					Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & "Processing Points from " + SurfaceOne + " to " + SurfaceTwo + vbCr + "Processed " & j & " of " & t)
					Autodesk.AutoCAD.ApplicationServices.Core.Application.UpdateScreen()
				End If
			End If
		Next

		' Trims the buffer to the c doubles actually filled, so AddPointMultiple receives only the
		' unique vertices.
		ReDim Preserve outpts(c - 1)

		oAeccTinSurfTwo.AddPointMultiple(outpts)

		Return ""
	End Function

	Function PasteSurface(ByVal SurfaceOne As String, ByVal SurfaceTwo As String) As String
		m_sAcadProdID = "AutoCAD.Application"
		m_sAeccAppProgId = ceApp.AeccAppProgId

		Try
			If IsNothing(m_oAcadApp) Then
				m_oAcadApp = ceApp.AcadCOMApp
			End If
		Catch ex As Exception
			Dim message As String
			message = ex.Message.ToString
		End Try
		m_oAeccApp = m_oAcadApp.GetInterfaceObject(m_sAeccAppProgId)
		m_oAeccDb = m_oAeccApp.ActiveDocument.Database

		Dim m_oAeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument
		m_oAeccDoc = m_oAeccApp.ActiveDocument
		Dim oAeccSurfs As Autodesk.AECC.Interop.Land.AeccSurfaces
		oAeccSurfs = m_oAeccDoc.Surfaces

		Dim oAeccTinSurfOne As Autodesk.AECC.Interop.Land.AeccTinSurface
		For i = 0 To oAeccSurfs.Count - 1
			If oAeccSurfs.Item(i).Name.ToLower = SurfaceOne.ToLower Then
				oAeccTinSurfOne = oAeccSurfs.Item(i)
			End If
		Next

		Dim oAeccTinSurfTwo As Autodesk.AECC.Interop.Land.AeccTinSurface
		For i = 0 To oAeccSurfs.Count - 1
			If oAeccSurfs.Item(i).Name.ToLower = SurfaceTwo.ToLower Then
				oAeccTinSurfTwo = oAeccSurfs.Item(i)
			End If
		Next


		' The second surface is pasted into the first; the first is the one that changes.
		oAeccTinSurfOne.PasteSurface(oAeccTinSurfTwo)
		Return ""
	End Function

	Public Function GetTriangles(ByVal SurfaceOne As String) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
		m_sAcadProdID = "AutoCAD.Application"
		m_sAeccAppProgId = ceApp.AeccAppProgId

		Try
			If IsNothing(m_oAcadApp) Then
				m_oAcadApp = ceApp.AcadCOMApp
			End If
		Catch ex As Exception
			Dim message As String
			message = ex.Message.ToString
		End Try
		m_oAeccApp = m_oAcadApp.GetInterfaceObject(m_sAeccAppProgId)
		m_oAeccDb = m_oAeccApp.ActiveDocument.Database

		Dim m_oAeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument
		m_oAeccDoc = m_oAeccApp.ActiveDocument
		Dim oAeccSurfs As Autodesk.AECC.Interop.Land.AeccSurfaces
		oAeccSurfs = m_oAeccDoc.Surfaces

		Dim oAeccTinSurfOne As Autodesk.AECC.Interop.Land.AeccTinSurface
		For i = 0 To oAeccSurfs.Count - 1
			If oAeccSurfs.Item(i).Name.ToLower = SurfaceOne.ToLower Then
				oAeccTinSurfOne = oAeccSurfs.Item(i)
			End If
		Next

		Dim out As Double()
		out = oAeccTinSurfOne.OutputTriangles

		Dim newRb As ResultBuffer
		newRb = New ResultBuffer()

		Dim j As Integer = 0
		Dim t As Integer
		t = UBound(out)
		Dim RawCode As TypedValue = New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin, -1)
		Dim RawCode2 As TypedValue = New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd, -1)
		' Each vertex becomes its own (x y z) list, and triangles are consecutive runs of three
		' lists. With 9 doubles, t = 8 and j takes 0, 3 and 6, giving 3 lists; a trailing group of
		' fewer than 3 doubles is dropped.
		Do Until (j + 2) > t
			newRb.Add(RawCode)
			newRb.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Double, out(j)))
			newRb.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Double, out(j + 1)))
			newRb.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Double, out(j + 2)))
			newRb.Add(RawCode2)
			j = j + 3
		Loop
		Return newRb
	End Function

	Function SurfaceDifference(ByVal OriginalSurfaceName As String, ByVal SecondSurfaceName As String, ByVal TargetSurfaceName As String)
		m_sAcadProdID = "AutoCAD.Application"
		m_sAeccAppProgId = ceApp.AeccAppProgId

		Try
			If IsNothing(m_oAcadApp) Then
				m_oAcadApp = ceApp.AcadCOMApp
			End If
		Catch ex As Exception
			Dim message As String
			message = ex.Message.ToString
		End Try
		m_oAeccApp = m_oAcadApp.GetInterfaceObject(m_sAeccAppProgId)
		m_oAeccDb = m_oAeccApp.ActiveDocument.Database

		Dim m_oAeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument
		m_oAeccDoc = m_oAeccApp.ActiveDocument
		Dim oAeccSurfs As Autodesk.AECC.Interop.Land.AeccSurfaces
		oAeccSurfs = m_oAeccDoc.Surfaces

		Dim oAeccBaseTinSurf As Autodesk.AECC.Interop.Land.AeccTinSurface
		oAeccBaseTinSurf = oAeccSurfs.Item(OriginalSurfaceName)

		Dim out As Double()
		out = oAeccBaseTinSurf.OutputTriangles

		Dim pt As Double() = New Double(2) {}
		Dim j As Integer = 0
		Dim t As Integer

		Dim vertList As New List(Of Double())
		Dim seen As New HashSet(Of Tuple(Of Double, Double, Double))

		t = UBound(out)
		Do Until (j + 2) >= t
			pt = New Double(2) {}
			pt(0) = out(j)
			pt(1) = out(j + 1)
			pt(2) = out(j + 2)
			If seen.Add(Tuple.Create(pt(0), pt(1), pt(2))) Then
				vertList.Add(pt)
			End If
			j = j + 3
		Loop

		Dim k As Integer
		k = vertList.Count

		k += 3

	End Function

	Function AddContour(ByVal Args As ResultBuffer)
		If Args Is Nothing Then
			Return Nothing
		End If

		' At least four elements are required, so the contour array below has at least one slot.
		If UBound(Args.AsArray()) < 3 Then
			Return Nothing
		End If

		Dim rb As New TypedValue()

		rb = Args.AsArray()(1)
		If rb.Value Is Nothing Then
			Return Nothing
		End If

		If rb.TypeCode <> 5016 Then
			Return Nothing
		End If

		rb = Args.AsArray()(0)
		If rb.Value Is Nothing Then
			Return Nothing
		End If

		If rb.TypeCode <> 5006 Then
			Return Nothing
		End If

		Dim oID As Long
		Dim obj
		' The COM ObjectIdToObject call takes the old integer id, not the managed ObjectId.
		oID = rb.Value.OldIdPtr

		obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(oID)

		If Not TypeOf obj Is Autodesk.AECC.Interop.Land.AeccTinSurface Then
			Return Nothing
		End If

		Dim TSurface As Autodesk.AECC.Interop.Land.AeccTinSurface
		TSurface = obj

		Dim i As Integer
		' Element 0 is the surface, element 1 is checked at 318, and the last element is never
		' read, so there is one slot per element from 2 to UBound - 1. With 5 elements (UBound 4)
		' the slots are 0 and 1, filled from elements 2 and 3.
		Dim acObjArray(UBound(Args.AsArray()) - 3) As Autodesk.AutoCAD.Interop.Common.AcadObject
		For i = 2 To UBound(Args.AsArray()) - 1
			rb = Args.AsArray()(i)
			If rb.Value Is Nothing Then
				Return Nothing
			End If
			If rb.TypeCode <> 5006 Then
				Return Nothing
			End If
			Dim id As ObjectId = rb.Value
			Try
				Using trs As Autodesk.AutoCAD.DatabaseServices.Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction()
					Dim entity2 As Entity = TryCast(trs.GetObject(id, OpenMode.ForRead, False), Entity)
					acObjArray(i - 2) = entity2.AcadObject
					trs.Commit()
				End Using
			Catch ex As System.Exception
				Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
				ed.WriteMessage(vbLf & ex.Message)
			End Try

		Next

		' All collected entities are added as one contour group named after the surface, and the
		' surface is then rebuilt.
		TSurface.Contours.Add(acObjArray, TSurface.Name, 0, 0, 100, 1)
		TSurface.Update()

	End Function

	Function AddBreakline(ByVal Args As ResultBuffer)

		If Args Is Nothing Then
			Return Nothing
		End If

		If UBound(Args.AsArray()) < 1 Then
			Return Nothing
		End If

		Dim rb As New TypedValue()
		Dim id As ObjectId

		rb = Args.AsArray()(0)
		If rb.Value Is Nothing Then
			Return Nothing
		End If

		If rb.TypeCode <> 5006 Then
			Return Nothing
		End If

		rb = Args.AsArray()(1)
		If rb.Value Is Nothing Then
			Return Nothing
		End If

		If rb.TypeCode <> 5016 Then
			Return Nothing
		End If

		' rb was overwritten by the check of element 1, so the surface id is read again from
		' element 0.
		rb = Args.AsArray()(0)

		Dim oID As Long
		Dim obj
		oID = rb.Value.OldIdPtr

		obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(oID)

		If Not TypeOf obj Is Autodesk.AECC.Interop.Land.AeccTinSurface Then
			Return Nothing
		End If

		Dim TSurface As Autodesk.AECC.Interop.Land.AeccTinSurface
		TSurface = obj

		Dim i As Integer
		' Each entity is added as its own breakline and the surface is rebuilt after each one.
		' With only two elements the loop body never runs.
		For i = 2 To UBound(Args.AsArray()) - 1
			rb = Args.AsArray()(i)
			If rb.Value Is Nothing Then
				Return Nothing
			End If

			If rb.TypeCode <> 5006 Then
				Return Nothing
			End If
			oID = rb.Value.OldIdPtr
			id = rb.Value

			obj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(oID)

			Try
				Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction()
					Dim entity2 As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead, False), Entity)
					Dim acBoundPoly(0) As Autodesk.AutoCAD.Interop.Common.AcadObject
					acBoundPoly(0) = entity2.AcadObject
					TSurface.Breaklines.AddStandardBreakline(acBoundPoly, TSurface.Name, 1)
					TSurface.Update()
					tr.Commit()
				End Using
			Catch ex As System.Exception
				Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
				ed.WriteMessage(vbLf & ex.Message)
			End Try
		Next

	End Function

End Module
