Partial Public Class FrmExcusePermit
    Inherits System.Windows.Forms.Form

End Class
