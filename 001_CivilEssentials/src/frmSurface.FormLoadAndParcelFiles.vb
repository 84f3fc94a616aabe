' Fills the surface form's controls from the active drawing, keeps a list of parcel names in a
' text file next to the drawing, and samples surface elevations along one parcel border edge. Form
' load sets the shared document, site, alignment, surface and parcel references that the other
' methods read, and form close clears them. LoadParcelBySiteName, when given a combo box, changes
' the shared site and parcel collection; its list box branch then reuses that collection.
' ReadDefaultPF and WriteDefaultPF load and save the list with one name per line. PowerFindPoint
' adds temporary entities to model space, moves an edge end that lies off the surface onto the
' boundary, samples elevations and deletes the entities.
Imports System.Math
Imports Microsoft.VisualBasic
Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common

Partial Public Class frmSurface
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' codsPl1 is a flat x,y coordinate list of a closed border, and Pt_No is the even index of the
    ''' start vertex of the edge being sampled. sfInputPts is the flat coordinate list for the
    ''' boundary polyline. The result is the SampleElevations array for the edge, with a stretch
    ''' along the previous edge placed in front of it when that stretch is needed.
    ''' </summary>
    Private Function PowerFindPoint(ByVal pInfo As CivilEssentials.ParcelInfo, ByRef codsPl1 As Object, ByVal Pt_No As Long, ByVal sfInputPts As Object, ByVal sfInput As AeccTinSurface) As Object
        Dim acadApp As AcadApplication = CType(Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication, AcadApplication)
        Dim acadDoc As AcadDocument = acadApp.ActiveDocument
        Dim El1 As Double, El2 As Double
        Dim Intsecp1, Intsecp2, Intsecp3, clospnt1, clospnt2, clospnt3 As Object
        Dim acadPoly As AcadLWPolyline, acadLn1, acadLn2, acadLn3 As AcadLine
        Dim Ints1, Ints2, Ints3 As Object, sEls1, sEls2 As Object
        Dim isEx2, isEx1 As Boolean

        Dim p1(0 To 2) As Double, p2(0 To 2) As Double, p3(0 To 2) As Double, p4(0 To 2) As Double, p1_new(0 To 2) As Double, p2_new(0 To 2) As Double
        'updated 9/24/2023
        Dim ubnd1 As Long, i, JJ As Long
        ' ubnd1 is the last index, so it is odd. With 4 vertices, ubnd1 = 7 and Pt_No is 0, 2, 4
        ' or 6; p2 is the next vertex, and at Pt_No = 6 it wraps to index 0. p3 is the previous
        ' vertex, and at Pt_No = 0 it wraps to indices 6 and 7.
        ubnd1 = UBound(codsPl1)
        p1(0) = codsPl1(Pt_No) : p1(1) = codsPl1(Pt_No + 1) : p1(2) = 0
        If Pt_No < ubnd1 - 2 Then
            p2(0) = codsPl1(Pt_No + 2) : p2(1) = codsPl1(Pt_No + 3) : p2(2) = 0
        Else
            p2(0) = codsPl1(0) : p2(1) = codsPl1(1) : p2(2) = 0
        End If

        If Pt_No > 0 Then
            p3(0) = codsPl1(Pt_No - 2) : p3(1) = codsPl1(Pt_No - 1) : p3(2) = 0
        Else
            p3(0) = codsPl1(ubnd1 - 1) : p3(1) = codsPl1(ubnd1) : p3(2) = 0
        End If
        ' p4 is the vertex after p2. With ubnd1 = 7, Pt_No 0 and 2 read ahead by four, Pt_No 4
        ' wraps to vertex 0 and Pt_No 6 wraps to vertex 1.
        If Pt_No < ubnd1 - 4 Then
            p4(0) = codsPl1(Pt_No + 4) : p4(1) = codsPl1(Pt_No + 5) : p4(2) = 0
        ElseIf Pt_No < ubnd1 - 2 Then
            p4(0) = codsPl1(0) : p4(1) = codsPl1(1) : p4(2) = 0
        Else
            p4(0) = codsPl1(2) : p4(1) = codsPl1(3) : p4(2) = 0
        End If
        ' Adds the boundary polyline and three lines to model space so that IntersectWith can be
        ' used on them: the current edge p1-p2, the previous edge p1-p3 and the next edge p2-p4.
        With acadDoc.ModelSpace
            'updated 9/24/2023
            acadPoly = .AddLightWeightPolyline(sfInputPts)
            acadLn1 = .AddLine(p1, p2)
            acadLn2 = .AddLine(p1, p3)
            acadLn3 = .AddLine(p2, p4)
        End With
        ' With acExtendNone, only crossings that lie within the segments are returned. IsEmptyA
        ' below tests these results to choose how an off-surface end is moved.
        Ints1 = acadPoly.IntersectWith(acadLn1, AcExtendOption.acExtendNone)
        Ints2 = acadPoly.IntersectWith(acadLn2, AcExtendOption.acExtendNone)
        Ints3 = acadPoly.IntersectWith(acadLn3, AcExtendOption.acExtendNone)
        Err.Clear()
        ' Only the elevation lookups skip a failing call. If FindElevationAtXY fails outside the surface,
        ' El1 and El2 stay at 0, so the point counts as off the surface. So does any real
        ' elevation at or below zero.
        On Error Resume Next
        El1 = sfInput.FindElevationAtXY(p1(0), p1(1))
        On Error GoTo 0
        If El1 <= 0.0 Then
            acadDoc.Utility.Prompt("The border of parcel " & pInfo.Name & " has been moved to Surface extents." & vbCrLf)

            ' If neither edge that touches p1 crosses the boundary, p1 snaps to the nearest
            ' boundary point. Otherwise it moves to the nearest crossing on whichever edge does
            ' cross.
            If IsEmptyA(Ints1) And IsEmptyA(Ints2) Then
                Intsecp2 = FindClosestPoint(sfInputPts, p1, 0)
                p1(0) = Intsecp2(0) : p1(1) = Intsecp2(1) : p1(2) = Intsecp2(2)
            ElseIf IsEmptyA(Ints1) Then
                clospnt2 = FindClosestPoint(Ints2, p1, 1)
                p1(0) = clospnt2(0) : p1(1) = clospnt2(1) : p1(2) = clospnt2(2)
            ElseIf IsEmptyA(Ints2) Then
                clospnt2 = FindClosestPoint(Ints1, p1, 1)
                p1(0) = clospnt2(0) : p1(1) = clospnt2(1) : p1(2) = clospnt2(2)
            Else
                ' When both edges cross, p1 moves to the current edge's crossing. p2_new becomes
                ' the previous edge's crossing nearest to that new p1, so the boundary stretch
                ' between them is sampled as well. This order matters because p2_new is measured
                ' from the already moved p1.
                isEx1 = True
                clospnt2 = FindClosestPoint(Ints1, p1, 1)
                p1(0) = clospnt2(0) : p1(1) = clospnt2(1) : p1(2) = clospnt2(2)
                Intsecp2 = FindClosestPoint(Ints2, p1, 1)
                p2_new(0) = Intsecp2(0) : p2_new(1) = Intsecp2(1) : p2_new(2) = Intsecp2(2)
            End If

        End If
        On Error Resume Next
        ' p2 is still the original next vertex here, while p1 may already have moved. The edge
        ' p2-p4 takes the role that p1-p3 had above.
        El2 = sfInput.FindElevationAtXY(p2(0), p2(1))
        On Error GoTo 0
        If El2 <= 0.0 Then
            If IsEmptyA(Ints1) And IsEmptyA(Ints3) Then
                Intsecp2 = FindClosestPoint(sfInputPts, p2, 0)
                p2(0) = Intsecp2(0) : p2(1) = Intsecp2(1) : p2(2) = Intsecp2(2)
            ElseIf IsEmptyA(Ints1) Then
                clospnt2 = FindClosestPoint(Ints3, p2, 1)
                p2(0) = clospnt2(0) : p2(1) = clospnt2(1) : p2(2) = clospnt2(2)
            ElseIf IsEmptyA(Ints3) Then
                clospnt2 = FindClosestPoint(Ints1, p2, 1)
                p2(0) = clospnt2(0) : p2(1) = clospnt2(1) : p2(2) = clospnt2(2)
            Else
                ' When both edges cross at p2, only the current edge's crossing is used, and no
                ' extra stretch is added.
                clospnt2 = FindClosestPoint(Ints1, p2, 1)
                p2(0) = clospnt2(0) : p2(1) = clospnt2(1) : p2(2) = clospnt2(2)
            End If

        End If

        'Return the elevations
        If isEx1 Then
            ' Samples run from p2_new to p1 so the extra stretch ends where the main edge starts.
            sEls1 = sfInput.SampleElevations(p2_new(0), p2_new(1), p1(0), p1(1))
        End If
        sEls2 = sfInput.SampleElevations(p1(0), p1(1), p2(0), p2(1))
        If isEx1 Then
            ' Appends sEls2 after sEls1. For example, indices 0..5 and 0..8 give ind1 = 13 and a
            ' 15-slot array. The first loop fills 0..5 and leaves i = 6, and the second loop fills
            ' 6..14.
            Dim ind1 As Long = UBound(sEls1) - LBound(sEls1) + UBound(sEls2) - LBound(sEls2) : Dim sEls As Long, sElsm(ind1 + 1) As Double
            For i = LBound(sEls1) To UBound(sEls1)
                sElsm(i) = sEls1(i)
            Next i
            sEls = i
            For i = LBound(sEls2) To UBound(sEls2)
                sElsm(i + sEls) = sEls2(i)
            Next i
            sEls2 = sElsm
        End If


        ' Writes the vertex index, whether an extra stretch was added, and the final end points to
        ' the command line.
        acadDoc.Utility.Prompt(vbCrLf & "n:" & Pt_No & ",ismorept:" & isEx1)
        If isEx1 Then acadDoc.Utility.Prompt(vbCrLf & p2_new(0) & "," & p2_new(1) & "," & p2_new(2))
        acadDoc.Utility.Prompt(vbCrLf & p1(0) & "," & p1(1) & "," & p1(2))
        acadDoc.Utility.Prompt(vbCrLf & p2(0) & "," & p2(1) & "," & p2(2))

        ' The result is set first, then the four temporary entities added above are deleted.
        PowerFindPoint = sEls2
        acadPoly.Delete() : acadLn1.Delete() : acadLn2.Delete() : acadLn3.Delete()
    End Function
    ''' <summary>
    ''' Releases the shared references set up during load.
    ''' </summary>
    Private Sub frmSurface_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        AeccApp = Nothing
        AeccApp = Nothing
        Aln = Nothing
        Alns = Nothing
        Alns = Nothing
        gDocument = Nothing
        gSite = Nothing
        gSite = Nothing
        Pcs = Nothing

        rnAln = Nothing

        Sfs = Nothing
        Sfs = Nothing

    End Sub
    ''' <summary>
    ''' The shared references are set before the combo boxes are filled, with the first site and
    ''' each list's first entry chosen by default.
    ''' </summary>
    Private Sub frmSurface_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim acadApp As AcadApplication = CType(Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication, AcadApplication)
        Dim acadDoc As AcadDocument = acadApp.ActiveDocument
        AeccApp = CType(ceApp.AeccCOMApp, AeccApplication)
        gDocument = CType(AeccApp.ActiveDocument, AeccDocument)
        gSite = gDocument.Sites.Item(0)
        Alns = gSite.Alignments
        Sfs = gDocument.Surfaces
        Pcs = gSite.Parcels
        LoadSurface(cboSurf, 0)
        cboSurf.SelectedIndex = 0
        LoadParcel(cboParcel)
        cboParcel.SelectedIndex = 0
        LoadSites(cboSite)
        cboSite.SelectedIndex = 0
        LoadSites(cboOverallSite)
        cboOverallSite.SelectedIndex = 0
        txtDepth.Text = 0.0#
        chkKeepPL.Checked = True
        'Path to default parcel pointfile 
        Dim initPoFileName As String = gDocument.Path + "\ManyArea.srf"
        ' The default list file is ManyArea.srf in the drawing's own folder.
        ParcelSurfFileName = initPoFileName
        Dim i As Integer
        cboSurfaceStyle.Items.Clear()
        For i = 0 To CType(gDocument.SurfaceStyles.Count() - 1, Integer)
            Me.cboSurfaceStyle.Items.Add(gDocument.SurfaceStyles.Item(i).Name)
        Next
        cboSurfaceStyle.SelectedIndex = 0
        ' Fills lstParcel from the file if it exists; otherwise the list keeps its current items.
        ReadDefaultPF(ParcelSurfFileName, lstParcel)
        Enable_Del_Change()
        txtOutputSurf.Text = "pregrade"
    End Sub
    ''' <summary>
    ''' Inserts each parcel name in front of the first item that compares greater, which keeps the
    ''' control sorted. For example, adding B to [A, C] inserts it at index 1. A name equal to an
    ''' existing item goes after that item.
    ''' </summary>
    Public Sub LoadParcelBySiteName(ByVal control1 As Object, ByVal SiteName As String)
        Dim controlLb As ListBox
        Dim Pc As AeccParcel
        Dim inserted As Boolean
        Dim i As Long
        If TypeOf control1 Is System.Windows.Forms.ComboBox Then
            Dim control As ComboBox = CType(control1, ComboBox)
            control.Items.Clear()
            gSite = gDocument.Sites.Item(SiteName)
            Pcs = gSite.Parcels
            For Each Pc In Pcs
                inserted = False
                i = 0
                Do While inserted = False And (i < control.Items.Count())
                    If Pc.Name < control.Items(i) Then
                        control.Items.Insert(CInt(i), Pc.Name)
                        inserted = True
                    End If
                    i = i + 1
                Loop
                If inserted = False Then
                    control.Items.Add(Pc.Name)
                End If
            Next

        ElseIf TypeOf control1 Is System.Windows.Forms.ListBox Then
            ' Unlike the combo box branch, this branch neither clears the list nor switches site.
            ' It uses whatever Pcs was set last.
            controlLb = CType(control1, ListBox)
            For Each Pc In Pcs
                inserted = False
                i = 0
                Do While inserted = False And (i < controlLb.Items.Count())
                    If Pc.Name < controlLb.Items(i) Then
                        controlLb.Items.Insert(CInt(i), Pc.Name)
                        inserted = True
                    End If
                    i = i + 1
                Loop

                If inserted = False Then
                    controlLb.Items.Add(Pc.Name)
                End If

            Next
        End If
    End Sub
    Public Sub ReadDefaultPF(ByVal FileName As String, ByRef lstParcel As System.Windows.Forms.ListBox)
        Dim TextLine As String
        Dim reader As System.IO.TextReader
        If System.IO.File.Exists(FileName) Then
            lstParcel.Items.Clear()

            reader = New System.IO.StreamReader(FileName)
            ' Each line becomes one item, blank lines included, until Peek reports the end of the
            ' stream.
            Do While reader.Peek() >= 0
                TextLine = reader.ReadLine
                lstParcel.Items.Add(TextLine)
            Loop
            reader.Close() : reader.Dispose()

            If lstParcel.Items.Count > 0 Then
                lstParcel.SelectedIndex = 0
            End If
        End If
    End Sub
    ''' <summary>
    ''' FileMode.Create replaces any existing file. lstParcel is late-bound and only needs an Items
    ''' collection.
    ''' </summary>
    Public Sub WriteDefaultPF(ByVal FileName As String, ByRef lstParcel As Object)
        Dim line As Object
        ' Create a new file  
        Dim fs As New System.IO.FileStream(FileName, System.IO.FileMode.Create)
        ' Write data to the file  
        Dim writer As New System.IO.StreamWriter(fs)
        For Each line In lstParcel.Items
            ' Empty entries are skipped, so blank lines read in by ReadDefaultPF are not written
            ' back.
            If line.ToString() <> "" Then
                writer.WriteLine(line.ToString())
            End If
        Next

        ' Close the file   
        writer.Close()
        ' Clean up  
        fs.Dispose()
    End Sub
End Class
