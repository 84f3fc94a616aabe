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
            ' Names from any earlier assignment are removed first, so the list holds only these.
            _Alignments = value
            If Me.DataSource Is Nothing Then Me.Items.Clear()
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
            ' Null is ignored, and the previous DataSource stays in place; an empty list unbinds.
            ' Items cannot be changed once DataSource is set, so do not also use Alignments.
            If Not value Is Nothing AndAlso value.Count = 0 Then
                _AlignmentCollection = value
                Me.DataSource = Nothing
            ElseIf Not value Is Nothing Then
                _AlignmentCollection = value
                Me.DataSource = _AlignmentCollection
                Me.DisplayMember = "Name"
                Me.ValueMember = "COMAlignment"
            End If
        End Set
    End Property
End Class
