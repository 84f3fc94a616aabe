Partial Class cePointGroupListBox
    Inherits System.Windows.Forms.ListBox

End Class
