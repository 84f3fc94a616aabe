Imports Autodesk
Public Class ceAlignmentListBox
    'CLASS ceAlignmentListBox
    '   Displays the Alignment Names of an
    '      Alignment Object in a ListBox
    'End CLASS ceAlignmentListBox

#Region "Properties"
    Private _Alignments As AECC.Interop.Land.AeccAlignments
    Private _AlignmentCollection As ArrayList
#End Region 'Properties

#Region "Methods"

    ''' <summary>
    ''' Retrieves or assigns all of the AeccAlignments in the Drawing
    ''' </summary>
    ''' <remarks>Used to Add the Alignment Names to the ListBox when assigned</remarks>
    Public Property Alignments() As AECC.Interop.Land.AeccAlignments
        Get
            Return _Alignments
        End Get
        Set(ByVal Value As AECC.Interop.Land.AeccAlignments)
            Dim objAlign As AECC.Interop.Land.AeccAlignment  'Object Variable to Hold Current Alignment
            _Alignments = Value 'set the internal collection to assigned value
            If Me.DataSource Is Nothing Then Me.Items.Clear() 'remove names from any earlier assignment
            If _Alignments Is Nothing Then Exit Property 'Exit Property if no Assignment is made
            If _Alignments.Count = 0 Then Exit Property 'Exit Property if no Alignments in DWG
            'Add the names of the Alignments to the ListBox
            For Each objAlign In _Alignments
                Me.Items.Add(objAlign.Name)
            Next objAlign
        End Set
    End Property
    Public Property AlignmentCollection() As ArrayList
        Get
            Return _AlignmentCollection
        End Get
        Set(value As ArrayList)
            If value Is Nothing Then Exit Property
            If value.Count = 0 Then
                _AlignmentCollection = value
                Me.DataSource = Nothing
                Exit Property
            End If
            _AlignmentCollection = value
            Me.DataSource = _AlignmentCollection
            Me.DisplayMember = "Name"
            Me.ValueMember = "COMAlignment"
        End Set
    End Property
#End Region 'Methods

End Class
