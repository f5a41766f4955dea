Partial Public Class frmClubs
    Inherits System.Windows.Forms.Form
End Class
