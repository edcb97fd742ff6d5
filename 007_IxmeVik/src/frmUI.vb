' Partial Windows Forms form class that pairs with the form's other partial code to release
' designer-managed components on disposal and to declare its controls, menu items and interaction
' state. Disposal frees the component container before the base form cleans up its own resources.
Imports System.Net.Sockets
Imports System.Threading
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally ensures the base form is still disposed even if releasing the component
        ' container throws.
        Try
            ' Managed components are released only on an explicit Dispose call, not from
            ' finalization, where disposing is False.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents allows Handles clauses elsewhere in the class to attach to these controls'
    ''' events.
    ''' </summary>
    Friend WithEvents UcButtonScheduler1 As ucButtonScheduler
    Friend WithEvents tsScheduleButton As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsCreateExternalCommand As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsCreateExt_NetworkCommand As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsCreateExt_Process As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsEditStartProcess As System.Windows.Forms.ToolStripMenuItem

    Private iMaxButtonIndex As Integer
    Private bCntrlPressd As Boolean

#Region "  Mouse Position Coordinates  "
    Public bMouseDown As Boolean
#End Region

    ''' <summary>
    ''' Win32 call that returns the handle of the current foreground window, or IntPtr.Zero when
    ''' there is none.
    ''' </summary>
    Private Declare Function GetForegroundWindow Lib "user32.dll" () As IntPtr

    Public lastClick As DateTime
    Public ucPlayCntrl() As uc_PlayCntrl
    Private myContentFolders As List(Of String)


#Region "  Licenc Unlock  "
#End Region

#Region "mm: Preloading Variables"

#End Region
End Class
