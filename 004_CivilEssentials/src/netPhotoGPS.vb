Option Compare Text
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Text
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports OSGeo.MapGuide
Imports Autodesk.Civil.ApplicationServices

''' <summary>
''' Places one block reference per selected photo at the GPS position read from the photo's EXIF
''' data, converted to the drawing's coordinate system.
''' </summary>
Public Class netPhotoGPS
    ''' <summary>
    ''' Built on first use by CSTransform and then reused for every later photo.
    ''' </summary>
    Dim _cstransform As MgCoordinateSystemTransform = Nothing

    Public Sub PhotoBlocks()
        Dim ThisDbDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim objEd As Editor = ThisDbDoc.Editor
        Dim ThisDb As Database = ThisDbDoc.Database
        ' Asked for on the first photo (again while the answer is empty) and reused for all the
        ' other files.
        Dim photoBlockName As String = Nothing

        'here will be designation of photoGPS block reference legend entity and ltype
        Dim ofdPhotos As New System.Windows.Forms.OpenFileDialog
        ofdPhotos.Multiselect = True
        ofdPhotos.InitialDirectory = "C:\"

        If ofdPhotos.ShowDialog = Windows.Forms.DialogResult.OK Then
            For Each photofile As String In ofdPhotos.FileNames
                Dim bm As New Bitmap(photofile)
                Dim propertyItems As PropertyItem() = bm.PropertyItems
                bm.Dispose()

                Dim E As New System.Text.ASCIIEncoding()
                Dim latitude As Double = 0.0
                Dim longitude As Double = 0.0
                Dim NorS As String = Nothing
                Dim EorW As String = Nothing
                Dim ptMove As Autodesk.AutoCAD.Geometry.Point3d
                Dim gpsFound As Boolean = False
                For Each p As System.Drawing.Imaging.PropertyItem In propertyItems
                    ' The value holds three 8-byte rationals (degrees, minutes, seconds), each
                    ' numerator over denominator.
                    If p.Id = "2" Then
                        longitude = RationalDegrees(p.Value)
                    End If

                    If p.Id = "4" Then
                        latitude = RationalDegrees(p.Value)
                    End If

                    ' The ASCII text may hold more than the letter. The loops below reduce it to a
                    ' single "W" or "S" when that letter is present.
                    If p.Id = "1" Then
                        NorS = E.GetString(p.Value)
                    End If
                    If p.Id = "3" Then
                        EorW = E.GetString(p.Value)
                    End If

                    ' Checked after every property item. The loop stops once all four values are
                    ' found. If any is missing or zero, no block is placed for the photo.
                    If latitude > 0.0 And longitude > 0.0 And NorS IsNot Nothing And EorW IsNot Nothing Then
                        Dim ca As Char() = EorW.ToCharArray()
                        Dim temp As Char = "W"
                        For Each c In ca
                            If c = temp Then EorW = c.ToString
                        Next

                        Dim ca1 As Char() = NorS.ToCharArray()
                        Dim temp1 As Char = "S"

                        For Each c In ca1
                            If c = temp1 Then NorS = c.ToString
                        Next


                        If NorS = "S" Then longitude = -longitude
                        If EorW = "W" Then latitude = -latitude

                        ptMove = New Autodesk.AutoCAD.Geometry.Point3d(latitude, longitude, 0.0)
                        gpsFound = True

                        Exit For
                    End If
                Next

                If Not gpsFound Then
                    objEd.WriteMessage(vbLf & "No GPS position in " & photofile)
                    Continue For
                End If

                ' One transaction per photo, so a failure rolls back only that photo's block.
                ' Blocks already committed stay.
                Using ts As Transaction = ThisDb.TransactionManager.StartTransaction
                    Try
                        Dim objIds As New ObjectIdCollection

                        'read the active layout tab
                        Dim activetab As String = (Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("ctab")).ToString()

                        If String.IsNullOrEmpty(photoBlockName) Then
                            photoBlockName = objEd.GetString("Enter block name: ").StringResult
                        End If

                        'get bt and modelspace btr for placement
                        Dim bt As BlockTable = CType(ts.GetObject(ThisDb.BlockTableId, OpenMode.ForRead), BlockTable)
                        Dim btr As BlockTableRecord
                        ' Blocks always go to model space, whatever layout is active.
                        btr = ts.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                        'get photo block reference for placement
                        Dim str As ObjectId = bt(photoBlockName)
                        ' Converts the LL84 point into the drawing's coordinate system.
                        Dim oPP As Point3d = ConvertPointCoordinate(ptMove)
                        Dim pt_bref As New BlockReference(oPP, str)

                        'create and add the block reference to the database
                        btr.AppendEntity(pt_bref)
                        ts.AddNewlyCreatedDBObject(pt_bref, True)
                        ts.Commit()
                    Catch ex As Exception
                        ' The error is shown and the loop goes on to the next file.
                        MsgBox(ex.ToString)
                        ts.Abort()
                    End Try
                End Using
            Next
        End If
    End Sub
    ''' <summary>
    ''' Reads an EXIF GPS latitude or longitude value, three 8-byte rationals (degrees, minutes,
    ''' seconds) each stored as numerator then denominator, as decimal degrees.
    ''' </summary>
    Private Shared Function RationalDegrees(value As Byte()) As Double
        ' Minutes are sixtieths and seconds 3600ths of a degree.
        Return System.BitConverter.ToUInt32(value, 0) / System.BitConverter.ToUInt32(value, 4) + System.BitConverter.ToUInt32(value, 8) / System.BitConverter.ToUInt32(value, 12) / 60 + System.BitConverter.ToUInt32(value, 16) / System.BitConverter.ToUInt32(value, 20) / 3600
    End Function
    ''' <summary>
    ''' Uses the 3D transform unless Z is NaN. PhotoBlocks always passes Z = 0.
    ''' </summary>
    Function ConvertPointCoordinate(ll84pnt As Point3d) As Point3d
        Dim Xtfrm As OSGeo.MapGuide.MgCoordinate = Nothing
        If CSTransform IsNot Nothing And Double.IsNaN(ll84pnt.Z) = False Then
            Xtfrm = CSTransform.Transform(ll84pnt.X, ll84pnt.Y, ll84pnt.Z)
        Else
            Xtfrm = CSTransform.Transform(ll84pnt.X, ll84pnt.Y)
        End If
        Return New Point3d(Xtfrm.X, Xtfrm.Y, Xtfrm.Z)
    End Function

    ''' <summary>
    ''' Cached for the life of this instance. A later change to the drawing's coordinate system is
    ''' not picked up.
    ''' </summary>
    Private Property CSTransform As MgCoordinateSystemTransform
        Get
            If _cstransform IsNot Nothing Then
                Return _cstransform
            Else
                ' Create Map Coordinate System Conversion
                Dim userCoordinateSystem As String = CivilApplication.ActiveDocument.Settings.DrawingSettings.UnitZoneSettings.CoordinateSystemCode
                Dim xtfrmFactory As New MgCoordinateSystemFactory
                Dim fromCS As MgCoordinateSystem = xtfrmFactory.CreateFromCode(userCoordinateSystem)

                Dim toCs As MgCoordinateSystem = xtfrmFactory.Create("LL84")
                ' Source is LL84 and target is the drawing's system.
                _cstransform = xtfrmFactory.GetTransform(toCs, fromCS)
                Return _cstransform
            End If
        End Get
        Set(value As MgCoordinateSystemTransform)
            'not implemented
        End Set
    End Property

End Class
