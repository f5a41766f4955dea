Partial Class FrmExams
    Inherits System.Windows.Forms.Form

End Class
