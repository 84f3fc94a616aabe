''' <summary>
''' Declares the form class frmIncludeExclude without adding any members or handlers.
''' </summary>
Public Class frmIncludeExclude

End Class
