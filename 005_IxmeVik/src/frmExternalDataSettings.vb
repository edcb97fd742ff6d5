' Declares the designer half of a partial Windows Forms form for external data settings. It holds
' the form's control fields, a constant connection hint string and a readiness flag. The
' constructor runs InitializeComponent, and Dispose releases the designer's component container
' before disposing the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmExternalDataSettings
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base form's disposal run even if disposing the component container
        ' throws.
        Try
            ' When disposing is False, the call comes from finalization, so the managed container
            ' is left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents chkEnableRTD3 As System.Windows.Forms.CheckBox

    Private _chkEnableRTD As System.Windows.Forms.CheckBox()
    Private _gboxConnSettings As System.Windows.Forms.Control()
    Private _txtRTDConn As System.Windows.Forms.TextBox()
    Private _txtRTDOnConnect As System.Windows.Forms.TextBox()
    Private _lblConnDesc As System.Windows.Forms.Label()
    Private _lblConnOnConnectDesc As System.Windows.Forms.Label()
    Private _lstCOM As System.Windows.Forms.ListBox()
    Private _lblCurrRTDDesc As System.Windows.Forms.Label()
    Private _btnLoadRTDLL As System.Windows.Forms.Button()

    ''' <summary>
    ''' Hint text listing the accepted connection formats: a serial port name, a TCP address and
    ''' port, a UDP port, or a Websocket URL.
    ''' </summary>
    Private Const RTD_CONNECTION_HINT As String = "COM1 or TCP[IPAddress:Port], UDP[Port], or Websocket URL"
    ''' <summary>
    ''' Starts as False until code sets it.
    ''' </summary>
    Private _uiReady As Boolean
End Class
