''' <summary>
''' List box of alignment names, filled either from a Civil 3D COM collection or from a bound list.
''' </summary>
Public Class ceAlignmentListBox
    Inherits ListBox

    Public Property Alignments() As Autodesk.AECC.Interop.Land.AeccAlignments
        Get
            Return _Alignments
        End Get
        Set(ByVal value As Autodesk.AECC.Interop.Land.AeccAlignments)
            ' Names from any earlier assignment are removed first, so the list holds only these.
            Me._Alignments = value
            If Me.DataSource Is Nothing Then Me.Items.Clear()
            If Not Me._Alignments Is Nothing Then
                If Me._Alignments.Count <> 0 Then
                    For Each _CivilDocumentAlignment As Autodesk.AECC.Interop.Land.AeccAlignment In Me._Alignments
                        Me.Items.Add(_CivilDocumentAlignment.Name)
                    Next
                End If
            End If
        End Set
    End Property 'Alignments

    Public Property AlignmentCollection As ArrayList
        Get
            Return _AlignmentCollection
        End Get
        Set(value As ArrayList)
            ' A null list is ignored, and any earlier binding stays in place; an empty list unbinds.
            If Not value Is Nothing Then
                _AlignmentCollection = value
                If value.Count = 0 Then
                    Me.DataSource = Nothing
                Else
                    Me.DataSource = _AlignmentCollection
                    ' The elements must expose Name and COMAlignment properties, or the binding
                    ' fails.
                    Me.DisplayMember = "Name"
                    Me.ValueMember = "COMAlignment"

                End If
            End If
        End Set
    End Property

    Private _Alignments As Autodesk.AECC.Interop.Land.AeccAlignments

    Private _AlignmentCollection As ArrayList


End Class
