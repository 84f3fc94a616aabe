Partial Class ceAlignmentListBox
    Inherits System.Windows.Forms.ListBox

End Class
