Imports System.DirectoryServices
Imports System.Data.SqlClient


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frmoffense
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents llblOffence_Assign As System.Windows.Forms.LinkLabel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents rtbContactDetails As System.Windows.Forms.RichTextBox

    Private tblExtraDuties_ As DataTable   ' Holds the duties table when the input has more than 5 students so the system is unable to do the auto-assign

    '                             or it should wait for the user to perform action to allow auto assignment

    ''' <summary>
    ''' Both lists start as Nothing and must be assigned before any code adds to them or reads them.
    ''' </summary>
    Public OffenceIDsToPrint As List(Of String)
    Public StudentIDsToPrint As List(Of Integer)

    Private orario(,) As String
    Private NoOfPer As Integer

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form releases its window handle and child controls
        ' even if disposing the component list throws.
        Try
            ' Managed components are released only when called through Dispose, not from the
            ' finalizer. The list stays Nothing if the designer created no components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
