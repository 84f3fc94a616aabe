Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices

Imports System.Math
Imports OSGeo.MapGuide
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Acad = Autodesk.AutoCAD.ApplicationServices
Imports Db = Autodesk.AutoCAD.DatabaseServices
Imports Ed = Autodesk.AutoCAD.EditorInput
Imports Ge = Autodesk.AutoCAD.Geometry
Imports Strings = Autodesk.AutoCAD.Internal.Utils
Imports AD = Autodesk.AutoCAD
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Text
Imports System.Windows.Forms

''' <summary>
''' Places a user-named block in model space at the GPS position of each chosen photo, converted
''' from LL84 to the drawing's coordinate system.
''' </summary>
Public Class netPhotoGPS
    Public Sub PhotoBlocks()

        Dim acEd As Ed.Editor = Acad.Application.DocumentManager.MdiActiveDocument.Editor
        Dim acDb As Db.Database = Acad.Application.DocumentManager.MdiActiveDocument.Database
        Dim opn As OpenFileDialog
        Dim stationcoord As Ge.Point3d

        Dim response As DialogResult

        Dim blockname As String = Nothing

        opn = New System.Windows.Forms.OpenFileDialog()
        opn.Multiselect = True
        opn.InitialDirectory = "C:\"
        response = opn.ShowDialog()


        If response = System.Windows.Forms.DialogResult.OK Then

            For Each fileName As String In opn.FileNames

                Dim BMP As New Bitmap(fileName)

                Dim propItems() As System.Drawing.Imaging.PropertyItem = BMP.PropertyItems

                Dim asciiEncoding As New ASCIIEncoding()

                Dim lonDD As Double = 0.00
                Dim latDD As Double = 0.00
                Dim lat As String = Nothing
                Dim lon As String = Nothing

                For Each propItem As System.Drawing.Imaging.PropertyItem In propItems

                    ' EXIF GPS tags: 1 and 3 are the latitude and longitude references, 2 and 4
                    ' the values. Each value is three rationals of two UInt32 (numerator,
                    ' denominator), so offsets 0 and 8 are the first two numerators.
                    If propItem.Id = "2" Then
                        Dim degach As UInt32 = BitConverter.ToUInt32(propItem.Value, 0)
                        Dim degahc As UInt32 = BitConverter.ToUInt32(propItem.Value, 8)
                        Dim minach As UInt32 = BitConverter.ToUInt32(propItem.Value, 16)
                        Dim minahc As UInt32 = BitConverter.ToUInt32(propItem.Value, 20)
                        ' Example: degach 45 and degahc 3456 give 34.56, latM "34", latS 336 and
                        ' the text "45.34336". Values below 10 get a leading zero, and "G10"
                        ' rounds away float noise such as 336.0000000000001.
                        Dim latDM As Double = degahc / 100
                        Dim latD As Int32 = Truncate(latDM)
                        Dim latM As String = latD.ToString("G10")
                        If latD < 10 Then latM = "0" + latD.ToString("G10")
                        Dim latS As Double = ((latDM - latD) * 60) * 10
                        Dim latstring As String = degach.ToString("G10") & "." & latM & latS.ToString("G10")
                        latDD = latstring
                    End If

                    If propItem.Id = "4" Then
                        Dim degach As UInt32 = BitConverter.ToUInt32(propItem.Value, 0)
                        Dim degahc As UInt32 = BitConverter.ToUInt32(propItem.Value, 8)
                        Dim lonDM As Double = degahc / 100
                        Dim lonD As Int32 = Truncate(lonDM)
                        Dim lonM As String = lonD.ToString("G10")
                        If lonD < 10 Then lonM = "0" + lonD.ToString()
                        Dim lonS As Double = ((lonDM - lonD) * 60) * 10
                        Dim lonstring As String = degach.ToString("G10") & "." & lonM & lonS.ToString("G10")
                        lonDD = lonstring
                    End If

                    ' The reference text is ASCII with a trailing null, so as read it never equals
                    ' "S" or "W".
                    If propItem.Id = "1" Then lat = asciiEncoding.GetString(propItem.Value)
                    If propItem.Id = "3" Then lon = asciiEncoding.GetString(propItem.Value)

                    ' This check runs after every tag and passes only once all four are read; a
                    ' zero value counts as not yet read. If a photo lacks any of them,
                    ' stationcoord keeps the value it already had.
                    If lonDD > 0 And latDD > 0 And lat IsNot Nothing And lon IsNot Nothing Then

                        Dim characters() As Char = lon.ToCharArray

                        ' Reduces the reference to the bare letter so the comparisons below can
                        ' match; N and E stay as read and keep a positive sign.
                        For Each c As Char In characters
                            If c = "W"c Then lon = c.ToString
                        Next

                        Dim characters2() As Char = lat.ToCharArray

                        For Each c As Char In characters2
                            If c = "S"c Then lat = c.ToString
                        Next

                        ' South and west are negative in LL84.
                        If lat = "S" Then latDD = -latDD
                        If lon = "W" Then lonDD = -lonDD
                        ' LL84 order is X = longitude, Y = latitude.
                        stationcoord = New Autodesk.AutoCAD.Geometry.Point3d(lonDD, latDD, 0)

                        ' Leaving here applies the sign only once.
                        Exit For

                    End If

                Next

                ' One transaction per photo, so a failure loses only that photo's block.
                Using lclTrans As Transaction = acDb.TransactionManager.StartTransaction()
                    Try
                        Dim colObjectIDs As New ObjectIdCollection()
                        Dim Space As String = AcApp.GetSystemVariable("ctab").ToString()
                        ' Asked on the first photo only and reused for the rest.
                        If blockname Is Nothing Then
                            blockname = acEd.GetString("Enter block name: ").StringResult
                        End If
                        Dim oBlockTable As BlockTable = lclTrans.GetObject(acDb.BlockTableId, OpenMode.ForRead)
                        ' Always model space, whatever layout ctab names.
                        Dim oPsBlockTableRecord As BlockTableRecord = lclTrans.GetObject(oBlockTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                        ' A name missing from the block table throws; the Catch reports it and the
                        ' loop goes on with the next photo.
                        Dim blockID As ObjectId = oBlockTable(blockname)
                        Dim myBlockRef As New BlockReference(ConvertPointCoordinate(stationcoord), blockID)
                        oPsBlockTableRecord.AppendEntity(myBlockRef)
                        lclTrans.AddNewlyCreatedDBObject(myBlockRef, True)
                        lclTrans.Commit()
                    Catch ex As Exception
                        MsgBox(ex.ToString)
                        lclTrans.Abort()
                    End Try
                End Using

            Next

        End If

    End Sub

    ''' <summary>
    ''' Converts an LL84 longitude/latitude point to the drawing's coordinate system; a NaN Z uses
    ''' the 2D transform.
    ''' </summary>
    Function ConvertPointCoordinate(ll84pnt As Autodesk.AutoCAD.Geometry.Point3d) As Autodesk.AutoCAD.Geometry.Point3d
        Dim transform As MgCoordinate = Nothing
        Dim point As Autodesk.AutoCAD.Geometry.Point3d

        If CSTransform IsNot Nothing And Not Double.IsNaN(ll84pnt.Z) Then
            transform = CSTransform.Transform(ll84pnt.X, ll84pnt.Y, ll84pnt.Z)
        Else
            transform = CSTransform.Transform(ll84pnt.X, ll84pnt.Y)
        End If

        point = New Autodesk.AutoCAD.Geometry.Point3d(transform.X, transform.Y, transform.Z)
        Return point
    End Function

    Private _cstransform As MgCoordinateSystemTransform = Nothing
    ''' <summary>
    ''' Built on first use and cached, so this instance does not see later changes to the drawing's
    ''' coordinate system.
    ''' </summary>
    Private Property CSTransform() As MgCoordinateSystemTransform
        Get
            If _cstransform IsNot Nothing Then Return _cstransform

            Dim acDoc As CivilDocument = CivilApplication.ActiveDocument
            Dim csCode As String = acDoc.Settings.DrawingSettings.UnitZoneSettings.CoordinateSystemCode
            Dim mgcf As MgCoordinateSystemFactory
            Dim csTarget As MgCoordinateSystem
            Dim csLL84 As MgCoordinateSystem

            mgcf = New MgCoordinateSystemFactory
            csTarget = mgcf.CreateFromCode(csCode)
            ' LL84 is WGS84 longitude/latitude, the system the GPS tags use.
            csLL84 = mgcf.Create("LL84")

            _cstransform = mgcf.GetTransform(csLL84, csTarget)

            Return _cstransform

        End Get
        Set(value As MgCoordinateSystemTransform)

        End Set
    End Property
End Class
