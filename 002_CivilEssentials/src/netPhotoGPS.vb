' Reads GPS positions from the EXIF data of photos the user picks and inserts a block reference at
' each photo's location in model space. Each photo's latitude and longitude tags become signed
' decimal degrees. ConvertPointCoordinate then projects that point from LL84 into the drawing's
' coordinate system, using a transform that CSTransform builds once and caches. The block name is
' asked for at the first placement and reused after that. Each insertion runs in its own
' transaction, so a failure on one photo shows a message box and does not undo the blocks already
' placed.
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
                ' The property items are read before Dispose releases the image file, and the loop
                ' below uses only this array.
                BMP.Dispose()

                Dim asciiEncoding As New ASCIIEncoding()

                Dim lonDD As Double = 0.00
                Dim latDD As Double = 0.00
                Dim lat As String = Nothing
                Dim lon As String = Nothing
                Dim gpsFound As Boolean = False

                For Each propItem As System.Drawing.Imaging.PropertyItem In propItems

                    ' EXIF GPS tags 2 and 4 hold latitude and longitude as degree, minute and
                    ' second rationals. Tags 1 and 3 hold the N/S and E/W reference letters as
                    ' ASCII.
                    If propItem.Id = "2" Then
                        latDD = RationalDegrees(propItem.Value)
                    End If

                    If propItem.Id = "4" Then
                        lonDD = RationalDegrees(propItem.Value)
                    End If

                    If propItem.Id = "1" Then lat = asciiEncoding.GetString(propItem.Value)
                    If propItem.Id = "3" Then lon = asciiEncoding.GetString(propItem.Value)

                    ' This check runs after every tag and passes only once all four are read; a
                    ' zero value counts as not yet read. If a photo lacks any of them,
                    ' no block is placed for it.
                    If lonDD > 0 And latDD > 0 And lat IsNot Nothing And lon IsNot Nothing Then

                        ' The reference text is scanned for W or S and, if found, reduced to that
                        ' single letter. Any other letter leaves the coordinate positive. For
                        ' example, a W reference with 1.5 degrees gives a longitude of -1.5.
                        Dim characters() As Char = lon.ToCharArray

                        For Each c As Char In characters
                            If c = "W"c Then lon = c.ToString
                        Next

                        Dim characters2() As Char = lat.ToCharArray

                        For Each c As Char In characters2
                            If c = "S"c Then lat = c.ToString
                        Next

                        If lat = "S" Then latDD = -latDD
                        If lon = "W" Then lonDD = -lonDD
                        ' X carries longitude and Y latitude, the axis order LL84 uses, with Z at
                        ' 0.
                        stationcoord = New Autodesk.AutoCAD.Geometry.Point3d(lonDD, latDD, 0)

                        gpsFound = True
                        Exit For

                    End If

                Next

                ' A photo without all four tags is reported and skipped, and no transaction is
                ' opened for it.
                If Not gpsFound Then
                    acEd.WriteMessage(vbLf & "No GPS position in " & fileName)
                    Continue For
                End If

                Using lclTrans As Transaction = acDb.TransactionManager.StartTransaction()
                    Try
                        Dim colObjectIDs As New ObjectIdCollection()
                        Dim Space As String = AcApp.GetSystemVariable("ctab").ToString()
                        ' Asked on the first photo (again while the answer is empty) and reused
                        ' for the rest.
                        If String.IsNullOrEmpty(blockname) Then
                            blockname = acEd.GetString("Enter block name: ").StringResult
                        End If
                        Dim oBlockTable As BlockTable = lclTrans.GetObject(acDb.BlockTableId, OpenMode.ForRead)
                        ' The block always goes into model space, whatever layout is current.
                        Dim oPsBlockTableRecord As BlockTableRecord = lclTrans.GetObject(oBlockTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                        ' A name that is not in the block table makes this lookup throw, and the
                        ' Catch below reports it.
                        Dim blockID As ObjectId = oBlockTable(blockname)
                        ' The insertion point is the photo position projected from LL84 degrees
                        ' into drawing units.
                        Dim myBlockRef As New BlockReference(ConvertPointCoordinate(stationcoord), blockID)
                        oPsBlockTableRecord.AppendEntity(myBlockRef)
                        lclTrans.AddNewlyCreatedDBObject(myBlockRef, True)
                        lclTrans.Commit()
                    Catch ex As Exception
                        MsgBox(ex.ToString)
                        ' Aborting rolls back this photo's insertion only; earlier photos were
                        ' committed in their own transactions.
                        lclTrans.Abort()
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
        Return BitConverter.ToUInt32(value, 0) / BitConverter.ToUInt32(value, 4) + BitConverter.ToUInt32(value, 8) / BitConverter.ToUInt32(value, 12) / 60 + BitConverter.ToUInt32(value, 16) / BitConverter.ToUInt32(value, 20) / 3600
    End Function

    ''' <summary>
    ''' Projects a longitude/latitude point through CSTransform and returns drawing coordinates.
    ''' When Z is a real number, the three-coordinate transform is used; otherwise only X and Y are
    ''' passed. The result's Z is taken from the transformed coordinate.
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

    ''' <summary>
    ''' Holds the transform after its first build, so later photos reuse it instead of creating the
    ''' coordinate systems again.
    ''' </summary>
    Private _cstransform As MgCoordinateSystemTransform = Nothing
    Private Property CSTransform() As MgCoordinateSystemTransform
        Get
            ' Once cached, the transform is kept for the life of this instance, so a later change
            ' to the drawing's coordinate system is not picked up here.
            If _cstransform IsNot Nothing Then Return _cstransform

            Dim acDoc As CivilDocument = CivilApplication.ActiveDocument
            ' The target system is the one set in the Civil drawing's unit and zone settings.
            Dim csCode As String = acDoc.Settings.DrawingSettings.UnitZoneSettings.CoordinateSystemCode
            Dim mgcf As MgCoordinateSystemFactory
            Dim csTarget As MgCoordinateSystem
            Dim csLL84 As MgCoordinateSystem

            mgcf = New MgCoordinateSystemFactory
            csTarget = mgcf.CreateFromCode(csCode)
            ' LL84 is the latitude/longitude system on the WGS84 datum, the frame in which the
            ' EXIF degrees are read.
            csLL84 = mgcf.Create("LL84")

            ' The transform maps from LL84 into the drawing's system, the direction
            ' ConvertPointCoordinate relies on.
            _cstransform = mgcf.GetTransform(csLL84, csTarget)

            Return _cstransform

        End Get
        Set(value As MgCoordinateSystemTransform)

        End Set
    End Property
End Class
