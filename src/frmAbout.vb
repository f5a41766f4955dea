''' <summary>
''' Fills the About dialog's caption and labels from the assembly's information when it loads, and
''' closes the dialog on OK.
''' </summary>
Public Class frmAbout

    Private Sub FrmAbout_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim ApplicationTitle As String
        ' An empty Title falls back to the assembly name without its extension. That same title
        ' also stands in for an empty ProductName.
        If My.Application.Info.Title <> "" Then
            ApplicationTitle = My.Application.Info.Title
        Else
            ApplicationTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        Me.Text = "Σχετικά με " & ApplicationTitle
        lblProductName.Text = If(My.Application.Info.ProductName <> "", My.Application.Info.ProductName, ApplicationTitle)
        lblVersion.Text = "Έκδοση " & My.Application.Info.Version.ToString
        lblCopyright.Text = My.Application.Info.Copyright
        lblCompanyName.Text = My.Application.Info.CompanyName
        txtDescription.Text = My.Application.Info.Description
    End Sub

    Private Sub CmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

End Class
