' Partial designer form class that declares four controls, a two-dimensional string array, a
' period count and display flags, and disposes its component container before base disposal.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmAbsence
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' May be Nothing, which is why Dispose checks it before use.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TextBox88 As System.Windows.Forms.TextBox
    Friend WithEvents pbInstruction As System.Windows.Forms.PictureBox
    Friend WithEvents lblInstruction As System.Windows.Forms.Label
    Friend WithEvents LinkLabel111 As System.Windows.Forms.LinkLabel

    Dim orario(,) As String
    Dim NoOfPer As Integer
    Public AutoSelect As Boolean = False : Dim ShowExcusePermit As Boolean = False : Dim ShowUniform As Boolean = False
    ''' <summary>
    ''' StartPeriod starts at 1, while every Boolean flag here starts False.
    ''' </summary>
    Dim ShowDisturb As Boolean = False : Dim ShowGoneToActivity As Boolean = False : Dim StartPeriod As Integer = 1

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only when disposing is True.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Inside Finally, so base disposal still runs if releasing components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
