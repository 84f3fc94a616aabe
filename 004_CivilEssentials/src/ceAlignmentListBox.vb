Imports Autodesk.AECC.Interop.Land

Public Class ceAlignmentListBox
    Inherits System.Windows.Forms.ListBox

    Private _Alignments As AeccAlignments
    Private _AlignmentCollection As ArrayList

    Public Property Alignments As AeccAlignments
        Get
            Return _Alignments
        End Get
        Set(ByVal value As AeccAlignments)
            ' Names are appended without clearing Items, so assigning twice lists each name twice.
            ' Null or empty leaves the items unchanged.
            _Alignments = value
            If Not _Alignments Is Nothing AndAlso _Alignments.Count <> 0 Then
                For Each a As AeccAlignment In _Alignments
                    Me.Items.Add(a.Name)
                Next
            End If
        End Set
    End Property

    Public Property AlignmentCollection As ArrayList
        Get
            Return _AlignmentCollection
        End Get
        Set(ByVal value As ArrayList)
            ' Null or empty is ignored, and the previous DataSource stays in place. Items cannot
            ' be changed once DataSource is set, so do not also use Alignments.
            If Not value Is Nothing AndAlso value.Count <> 0 Then
                _AlignmentCollection = value
                Me.DataSource = _AlignmentCollection
                Me.DisplayMember = "Name"
                Me.ValueMember = "COMAlignment"
            End If
        End Set
    End Property
End Class
