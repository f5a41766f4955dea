' Part of the main form holding the command line, a menu item and the Win32 call that reports when
' the user last gave input.
Imports System.Data.SqlClient
Imports System.Data.Sql
Imports System.Runtime.InteropServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Public CommandLine As String
#Region "Update User Idle"
    Private TimeOutSeconds As Integer

    <StructLayout(LayoutKind.Sequential)>
    Public Structure LASTINPUTINFO
        ''' <summary>
        ''' Set to the structure size before calling GetLastInputInfo, or the call fails.
        ''' </summary>
        Public cbSize As Integer
        ''' <summary>
        ''' Receives the tick count of the last input event.
        ''' </summary>
        Public dwTime As Integer
    End Structure

    <DllImport("user32.dll")> _
    Public Shared Function GetLastInputInfo(ByRef plii As LASTINPUTINFO) As Boolean
    End Function 'GetLastInputInfo

#End Region

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents msMainMenu_Admin_Xronodiagramma As System.Windows.Forms.ToolStripMenuItem

End Class
