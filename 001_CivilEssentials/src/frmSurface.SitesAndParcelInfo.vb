' Fills a combo box or list box with site or parcel names, keeping them in sorted order. It also
' finds where two 2D lines or segments meet, measures the plane distance between two points, and
' reacts to a parcel list selection by splitting its text. LoadSites reads the sites from
' gDocument.Sites and the parcels from Pcs. Intersection2D returns (-99999, -99999) when there is
' no intersection point. ParcelInfo and attsTable only hold public fields.
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AECC.Interop.Land
Partial Public Class frmSurface
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The control's type picks the source: a ComboBox gets site names, a ListBox gets parcel
    ''' names, and any other control is left alone. Each name goes in before the first existing item
    ''' that sorts after it, so a list that starts sorted stays sorted. A duplicate name lands after
    ''' its equal entries; for example, "B" goes in at index 1 of "A","C".
    ''' </summary>
    Public Sub LoadSites(control1 As Object)
        Dim sts As AeccSites
        sts = gDocument.Sites

        Dim itm As AeccSite
        Dim pcl As AeccParcel
        Dim inserted As Boolean
        Dim i As Int64
        If TypeOf control1 Is ComboBox Then
            Dim Control As ComboBox
            Control = control1
            For Each itm In sts
                inserted = False
                i = 0
                Do While inserted = False And i < Control.Items.Count
                    If itm.Name < Control.Items(i) Then
                        Control.Items.Insert(CInt(i), itm.Name)
                        inserted = True
                    End If
                    i += 1
                Loop
                If inserted = False Then
                    Control.Items.Add(itm.Name)
                End If
            Next
        ElseIf TypeOf control1 Is ListBox Then
            Dim Control As ListBox
            Control = control1
            For Each pcl In Pcs
                inserted = False
                i = 0
                Do While inserted = False And i < Control.Items.Count
                    If pcl.Name < Control.Items(i) Then
                        Control.Items.Insert(CInt(i), pcl.Name)
                        inserted = True
                    End If
                    i += 1
                Loop
                If inserted = False Then
                    Control.Items.Add(pcl.Name)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Uses the slope-intercept form of each line and handles vertical lines on their own. For
    ''' example, A (0,0)-(2,2) and B (0,2)-(2,0) have slopes 1 and -1 and intercepts 0 and 2, which
    ''' gives x = 2/2 = 1 and y = 1.
    ''' </summary>
    Private Function Intersection2D(ptA1 As Double(), ptA2 As Double(),
     ptB1 As Double(), ptB2 As Double(), Extend As Boolean) As Double()
        Dim DirA1 As Double, DirA2 As Double
        Dim DirB1 As Double, DirB2 As Double
        Dim xintr As Double, YINTR As Double
        Dim ix As Integer, iy As Integer
        Dim xmin As Double, xmax As Double, ymin As Double, ymax As Double
        Dim xminb As Double, xmaxb As Double, yminb As Double, ymaxb As Double
        Dim pktemp(1) As Double
        ix = 0 : iy = 1
        ' When both lines are vertical they are parallel or collinear, so there is no single point
        ' to return.
        If ptA2(ix) = ptA1(ix) And ptB2(ix) = ptB1(ix) Then
            pktemp(0) = -99999
            pktemp(1) = -99999
            Return pktemp
        ElseIf ptA2(ix) = ptA1(ix) Then
            xintr = ptA1(ix)
            ' Line A is vertical, so the point is line B evaluated at A's x.
            YINTR = (((ptB2(iy) - ptB1(iy)) * (xintr - ptB1(ix)))) / ((ptB2(ix) - ptB1(ix))) + ptB1(iy)
        ElseIf ptB2(ix) = ptB1(ix) Then
            xintr = ptB1(ix)
            YINTR = (((ptA2(iy) - ptA1(iy)) * (xintr - ptA1(ix)))) / ((ptA2(ix) - ptA1(ix))) + ptA1(iy)
        Else
            DirA2 = (ptA2(iy) - ptA1(iy)) / (ptA2(ix) - ptA1(ix))
            DirB2 = (ptB2(iy) - ptB1(iy)) / (ptB2(ix) - ptB1(ix))
            DirA1 = ptA1(iy) - DirA2 * ptA1(ix)
            DirB1 = ptB1(iy) - DirB2 * ptB1(ix)
            ' Slopes are compared exactly, so parallel and collinear lines both return the marker.
            If DirA2 = DirB2 Then
                pktemp(0) = -99999
                pktemp(1) = -99999
                Return pktemp
            Else
                xintr = -(DirA1 - DirB1) / (DirA2 - DirB2)
                YINTR = DirA1 + DirA2 * xintr
            End If
        End If
        ' With Extend, the meeting point of the infinite lines is returned even when it lies past
        ' the segment ends.
        If Extend = True Then
            pktemp(0) = xintr
            pktemp(1) = YINTR
            Return pktemp
        Else
            If ptA1(ix) < ptA2(ix) Then
                xmin = ptA1(ix)
                xmax = ptA2(ix)
            Else
                xmin = ptA2(ix)
                xmax = ptA1(ix)
            End If
            If ptA1(iy) < ptA2(iy) Then
                ymin = ptA1(iy)
                ymax = ptA2(iy)
            Else
                ymin = ptA2(iy)
                ymax = ptA1(iy)
            End If
            If ptB1(ix) < ptB2(ix) Then
                xminb = ptB1(ix)
                xmaxb = ptB2(ix)
            Else
                xminb = ptB2(ix)
                xmaxb = ptB1(ix)
            End If
            If ptB1(iy) < ptB2(iy) Then
                yminb = ptB1(iy)
                ymaxb = ptB2(iy)
            Else
                yminb = ptB2(iy)
                ymaxb = ptB1(iy)
            End If
            ' The point already lies on both lines, so being inside both bounding boxes means it
            ' lies on both segments. The bounds are inclusive, so touching at an endpoint counts.
            If xmin <= xintr And xmax >= xintr And _
                ymin <= YINTR And ymax >= YINTR And _
                xminb <= xintr And xmaxb >= xintr And _
                yminb <= YINTR And ymaxb >= YINTR Then
                pktemp(0) = xintr
                pktemp(1) = YINTR
                Return pktemp
            Else
                pktemp(0) = -99999
                pktemp(1) = -99999
                Return pktemp
            End If
        End If
    End Function
    ''' <summary>
    ''' Uses only the first two coordinates; for example, (0,0) and (3,4) give 5.
    ''' </summary>
    Function GetDistPts(pt1 As Object, pt2 As Object) As Double
        Dim dx, dy As Double
        dx = pt1(0) - pt2(0)
        dy = pt1(1) - pt2(1)
        GetDistPts = Math.Sqrt(dx * dx + dy * dy)
    End Function
    Private Sub txtDepth_TextChanged(sender As Object, e As EventArgs)
    End Sub

    Private Sub lstParcel_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstParcel.SelectedIndexChanged
        Dim key, v As String, val
        ' When nothing is selected, SelectedIndex is -1, the read throws, and the handler does
        ' nothing.
        Try
            val = lstParcel.Items(lstParcel.SelectedIndex)
        Catch ex As Exception
            Exit Sub
        End Try

        ' The name is the text before the first "|" and the depth the text after it.
        v = Trim(Split(val, "|")(0))
        DisplayPopupListbox(cboParcel, v)
        ' InStr finds the first "|", and Mid takes the text after it. With no "|", InStr returns
        ' 0, so the whole text is taken.
        key = Trim(Mid(val, InStr(val, "|") + 1))

        Me.txtDepth.Text = CDbl(key)

    End Sub
End Class
''' <summary>
''' Holds one parcel's point data, depth, name, number and an IsOverlpa flag, which callers set
''' directly.
''' </summary>
Class ParcelInfo
    Public plpt As Object
    Public Depth As Double
    Public Name As String
    Public IsOverlpa As Boolean
    Public Number As String
End Class
''' <summary>
''' Every field is a String, so any numbers stored here are kept as text.
''' </summary>
Class attsTable
    Public DELTA, a, LS, ST, LT As String
    Public sta1, sta2, R, T, L, C, BC, PI, EC As String
End Class
