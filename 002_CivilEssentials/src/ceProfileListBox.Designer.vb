Partial Class ceProfileListBox
    Inherits System.Windows.Forms.ListBox

End Class
