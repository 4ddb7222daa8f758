' Holds the controls and shared working state of a Windows Forms window. The constructor builds
' the controls, and the WithEvents fields let handlers declared with Handles follow whichever
' control each field holds. Dispose tears the component container down before the base form. The
' arrays, counters, flags, ODBC connections and JSON settings are instance fields, so every method
' of the class sees the same values for the life of one window.
Imports System.Data.Odbc
Imports Newtonsoft.Json
Imports System.Data.SqlClient
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmImportMaster_Ledger_Day
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents means that assigning a new control to any of these fields moves the Handles-bound
    ''' event handlers to it and detaches them from the old one.
    ''' </summary>
    Friend WithEvents cmdBrowse2 As System.Windows.Forms.Button
    Friend WithEvents TxtMaster As SelviNo.TxtBox
    Friend WithEvents L2 As System.Windows.Forms.Label
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents TxtPath As SelviNo.TxtBox
    Friend WithEvents TxtPath1 As SelviNo.TxtBox
    Friend WithEvents L1 As System.Windows.Forms.Label
    Friend WithEvents cmdBrowse1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pBottom As System.Windows.Forms.Panel
    Friend WithEvents CmdOk As System.Windows.Forms.Button
    Friend WithEvents CmdCancel As System.Windows.Forms.Button
    Friend WithEvents L5 As System.Windows.Forms.Label
    Friend WithEvents OFD As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Pb1 As System.Windows.Forms.ProgressBar
    Friend WithEvents PB2 As System.Windows.Forms.ProgressBar
    Friend WithEvents PB3 As System.Windows.Forms.ProgressBar
    Friend WithEvents cmdBrowse3 As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PB4 As System.Windows.Forms.ProgressBar
    Friend WithEvents LB11 As System.Windows.Forms.Label
    Friend WithEvents PB11 As System.Windows.Forms.ProgressBar
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Pic1 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic2 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic3 As System.Windows.Forms.PictureBox
    Friend WithEvents Pic4 As System.Windows.Forms.PictureBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents DGV1 As System.Windows.Forms.DataGridView
    Friend WithEvents DGV2 As System.Windows.Forms.DataGridView
    Friend WithEvents CmdCloseBalance As System.Windows.Forms.Button
    Friend WithEvents DGV5 As System.Windows.Forms.DataGridView
    Friend WithEvents DGV4 As System.Windows.Forms.DataGridView
    Friend WithEvents TxtPath2 As SelviNo.TxtBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Opt1 As System.Windows.Forms.RadioButton
    Friend WithEvents Opt2 As System.Windows.Forms.RadioButton
    Friend WithEvents Opt3 As System.Windows.Forms.RadioButton
    Friend WithEvents DGV6 As System.Windows.Forms.DataGridView
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Opt4 As System.Windows.Forms.RadioButton
    Friend WithEvents Opt5 As System.Windows.Forms.RadioButton
    Friend WithEvents LblTot As System.Windows.Forms.Label
    Friend WithEvents Opt6 As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' In Visual Basic the bound 10000 is the upper index, so each array holds 10001 slots, indexed
    ''' 0 to 10000, and all start as Nothing.
    ''' </summary>
    Dim TAcc() As String = New String(10000) {}
    Dim TAccPos() As String = New String(10000) {}
    Public FImpTy As String
    ''' <summary>
    ''' Starts at 0 for each new window, and the Byte field below can only hold 0 to 255.
    ''' </summary>
    Dim LPos As Integer = 0
    Dim FUpdt As Byte = 0
    ''' <summary>
    ''' Both connections are created with the form but not opened, and they carry no connection
    ''' string until one is assigned.
    ''' </summary>
    Public CnnMDB As New OdbcConnection
    Public CnnTemp As New OdbcConnection
    ''' <summary>
    ''' Stays Nothing until assigned.
    ''' </summary>
    Public JSONSs As JsonSerializerSettings
    Dim FilDBFlg As Boolean = False

    ''' <summary>
    ''' InitializeComponent has to run first, because until then every WithEvents control field is
    ''' Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components is Nothing when the designer added nothing that needs the container, so
        ' AndAlso skips the call. When disposing is False, as from the finalizer, managed objects
        ' are left alone.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs in both cases so the form's own handle and controls are still
        ' released.
        MyBase.Dispose(disposing)
    End Sub

End Class
