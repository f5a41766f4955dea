Partial Class frmRegistration_RegisterStudent
    Inherits System.Windows.Forms.Form

End Class
