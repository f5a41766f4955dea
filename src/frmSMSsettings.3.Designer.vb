Partial Class frmSMSsettings
    Inherits System.Windows.Forms.Form

End Class
