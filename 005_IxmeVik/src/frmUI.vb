' Declares the fields of a designer-generated Windows Forms window: input-state flags, an array of
' playback user controls, a folder list, event-bound menu, trash and external-data controls, and a
' native call that reports the foreground window.
Imports Microsoft.Win32
Imports Display_Settings
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

    Private iMaxButtonIndex As Integer
    Private bCntrlPressd As Boolean
    Public bMouseDown As Boolean
    ''' <summary>
    ''' Holds DateTime.MinValue until first assigned, so any elapsed-time comparison against it
    ''' starts out very large.
    ''' </summary>
    Public lastClick As DateTime

#Region "Render Destinations"

#End Region

    ''' <summary>
    ''' Declared without a size, so it stays Nothing until the array is allocated.
    ''' </summary>
    Public ucPlayCntrl() As uc_PlayCntrl_2

    ''' <summary>
    ''' Stays Nothing until a list is assigned.
    ''' </summary>
    Private myContentFolders As List(Of String)

#Region "Properties"

#End Region

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods attach to these controls' events through Handles clauses.
    ''' </summary>
    Friend WithEvents UcStopAll1 As ucStopAll
    Friend WithEvents NDIOutputsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents tsExistingPlaylists_Video As ToolStripMenuItem
    Friend WithEvents tsExistingPlaylists_Templates As ToolStripMenuItem
    Friend WithEvents tsExistingPlaylists_Audio As ToolStripMenuItem
    Friend WithEvents SearchToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents gbxTrash As myGroupbox
    Friend WithEvents chkTrashPermanent As CheckBox
    Friend WithEvents picTrash As PictureBox
    Friend WithEvents CheckForUpdateToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents UcExternalData3 As ucExternalData
    Friend WithEvents UcExternalData4 As ucExternalData

    ''' <summary>
    ''' Calls the Win32 user32 function, which can return IntPtr.Zero when no window is in the
    ''' foreground.
    ''' </summary>
    Private Declare Ansi Function GetForegroundWindow Lib "user32.dll" () As IntPtr

End Class
