Option Explicit On
Imports Autodesk.AutoCAD.DatabaseServices
Public Class netPhotoGPS

    Private _cstransform As OSGeo.MapGuide.MgCoordinateSystemTransform = Nothing

    Public Sub PhotoBlocks()
        Dim acadAppDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acadEditor As Autodesk.AutoCAD.EditorInput.Editor = acadAppDoc.Editor
        Dim acadDb As Autodesk.AutoCAD.DatabaseServices.Database = acadAppDoc.Database

        ' This is declared outside the file loop, so the block name is asked for on the first
        ' photo (again while the answer is empty) and reused for every later photo.
        Dim _blockname As String = Nothing

        'prompt for pictures to use for placement on the planviews
        Dim ofd As New System.Windows.Forms.OpenFileDialog()
        ' Each selected photo gets its own block reference.
        ofd.Multiselect = True
        ofd.InitialDirectory = "C:\"
        Dim canvas As Autodesk.AutoCAD.Geometry.Point3d
        If ofd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            For Each filename As String In ofd.FileNames

                Dim originalImage As Drawing.Image = New Drawing.Bitmap(filename)
                Dim propIds As Drawing.Imaging.PropertyItem() = originalImage.PropertyItems
                originalImage.Dispose()
                Dim pi As System.Drawing.Imaging.PropertyItem
                Dim ascii As New System.Text.ASCIIEncoding()
                Dim lon As Double = 0.0
                Dim lat As Double = 0.0
                Dim northsouth As String = Nothing
                Dim eastwest As String = Nothing
                Dim gpsFound As Boolean = False

                'convert the image tag info to usable Convertedcoordinates
                For Each pi In propIds

                    ' These are the EXIF GPS tag ids: 1 and 3 are the latitude and longitude refs,
                    ' and 2 and 4 are the latitude and longitude values. Each value holds three
                    ' rationals of 8 bytes, numerator first.
                    If pi.Id = CDbl("2") Then 'latitude = 2
                        ' for pi.Id = 2
                        ' unit is degrees
                        lat = RationalDegrees(pi.Value)
                    End If

                    If pi.Id = CDbl("4") Then ' longitude = 4
                        ' for pi.Id = 4
                        lon = RationalDegrees(pi.Value)
                    End If

                    If pi.Id = CDbl("1") Then 'lat ref = 1
                        'for pi.Id = 1
                        northsouth = ascii.GetString(pi.Value)
                    End If

                    If pi.Id = CDbl("3") Then 'lon ref = 3
                        ' for pi.Id = 3
                        eastwest = ascii.GetString(pi.Value)
                    End If


                    ' This check runs after every tag. Once all four tags are seen, the point is
                    ' built and the rest of the tags are skipped. If a tag is missing, no block is
                    ' placed for the photo.
                    If lon > 0.0 And lat > 0.0 And northsouth IsNot Nothing And eastwest IsNot Nothing Then
                        ' This reduces the ref to "W" or "S" only when that letter appears. Any
                        ' other ref leaves the coordinate unflipped.
                        Dim ch As Array = eastwest.ToCharArray
                        Dim c1 As Char = "W"c
                        For Each c As Char In ch
                            If c = c1 Then
                                eastwest = CStr(c)
                            End If
                        Next
                        Dim ch2 As Array = northsouth.ToCharArray
                        Dim c2 As Char = "S"c
                        For Each c As Char In ch2
                            If c = c2 Then
                                northsouth = CStr(c)
                            End If
                        Next

                        If northsouth = "S" Then
                            lat = -lat
                        End If
                        If eastwest = "W" Then
                            lon = -lon
                        End If

                        canvas = New Autodesk.AutoCAD.Geometry.Point3d(lon, lat, 0)
                        gpsFound = True
                        Exit For
                    End If

                Next pi

                If Not gpsFound Then
                    acadEditor.WriteMessage(vbLf & "No GPS position in " & filename)
                    Continue For
                End If

                ' Each photo gets its own transaction, so a failure only drops that photo's block
                ' and the loop goes on to the next file.
                Using tr As Transaction = acadDb.TransactionManager.StartTransaction
                    Try
                        Dim coll As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
                        Dim activespace As String = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("ctab").ToString
                        If String.IsNullOrEmpty(_blockname) Then
                            _blockname = acadEditor.GetString("Enter block name: ").StringResult
                        End If


                        ' Open the Block table record Model space for write
                        Dim acBlkTbl As BlockTable
                        acBlkTbl = tr.GetObject(acadDb.BlockTableId, OpenMode.ForRead)
                        Dim acBlkTblRec As BlockTableRecord
                        acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                        ' The indexer throws if no block with this name is defined. The catch
                        ' below reports the error and aborts.
                        Dim pcBlockId As ObjectId = acBlkTbl(_blockname)


                        ' canvas holds longitude as X and latitude as Y in LL84. It is transformed
                        ' into the drawing's coordinate system.
                        Dim blockcenter As Autodesk.AutoCAD.Geometry.Point3d = ConvertPointCoordinate(canvas)


                        Dim oRef As New Autodesk.AutoCAD.DatabaseServices.BlockReference(blockcenter, pcBlockId)

                        acBlkTblRec.AppendEntity(oRef)
                        tr.AddNewlyCreatedDBObject(oRef, True)
                        tr.Commit()
                    Catch ex As Exception
                        MsgBox(ex.ToString)
                        tr.Abort()
                    End Try


                End Using
            Next filename
        End If
    End Sub

    ''' <summary>
    ''' Reads an EXIF GPS latitude or longitude value, three 8-byte rationals (degrees, minutes,
    ''' seconds) each stored as numerator then denominator, as decimal degrees.
    ''' </summary>
    Private Shared Function RationalDegrees(value As Byte()) As Double
        ' Minutes are sixtieths and seconds 3600ths of a degree.
        Return BitConverter.ToUInt32(value, 0) / BitConverter.ToUInt32(value, 4) + BitConverter.ToUInt32(value, 8) / BitConverter.ToUInt32(value, 12) / 60.0 + BitConverter.ToUInt32(value, 16) / BitConverter.ToUInt32(value, 20) / 3600.0
    End Function

    Public Function ConvertPointCoordinate(ll84pnt As Autodesk.AutoCAD.Geometry.Point3d) As Autodesk.AutoCAD.Geometry.Point3d
        Dim resultCoord As OSGeo.MapGuide.MgCoordinate = Nothing

        ' PhotoBlocks always passes Z as 0, so its points take the 3D overload.
        If Not CSTransform Is Nothing And Not Double.IsNaN(ll84pnt.Z) Then
            resultCoord = CSTransform.Transform(ll84pnt.X, ll84pnt.Y, ll84pnt.Z)
        Else
            resultCoord = CSTransform.Transform(ll84pnt.X, ll84pnt.Y)
        End If

        Return New Autodesk.AutoCAD.Geometry.Point3d(resultCoord.X, resultCoord.Y, resultCoord.Z)

    End Function

    ''' <summary>
    ''' The transform is built on first use and cached for the life of this instance. Assignments
    ''' are discarded.
    ''' </summary>
    Private Property CSTransform As OSGeo.MapGuide.MgCoordinateSystemTransform
        Get
            If Not _cstransform Is Nothing Then
                Return _cstransform
            Else
                Dim ctd = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
                Dim picCode As String = ctd.Settings.DrawingSettings.UnitZoneSettings.CoordinateSystemCode
                Dim _csManager As New OSGeo.MapGuide.MgCoordinateSystemFactory
                Dim _civilCs As OSGeo.MapGuide.MgCoordinateSystem = _csManager.CreateFromCode(picCode)
                Dim _destinationCs As OSGeo.MapGuide.MgCoordinateSystem = _csManager.Create("LL84")
                ' LL84 is the source and the drawing's system is the target, so inputs are
                ' longitude and latitude.
                _cstransform = _csManager.GetTransform(_destinationCs, _civilCs)
                Return _cstransform
            End If
        End Get
        Set(value As OSGeo.MapGuide.MgCoordinateSystemTransform)

        End Set
    End Property

End Class
