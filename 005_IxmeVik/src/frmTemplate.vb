Imports System.Collections.Generic
Imports System.Drawing.Image

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmTemplate
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The disposing flag is False when called from the finalizer, and other managed
            ' objects must not be touched then. The container is only created when the designer
            ' adds non-visual components, so it can be Nothing.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This sits in Finally so the base form still releases its window handle and child
            ' controls even if disposing the component container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnResetThumbnail As System.Windows.Forms.Button
    Friend WithEvents lblScalerPresetDesc As System.Windows.Forms.Label
    Friend WithEvents AlignCentersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DistributeVerticallyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblCNTRLMove As System.Windows.Forms.Label
    Friend WithEvents btnSaveAs As System.Windows.Forms.Button

    '
    ' Member variables
    '
    Public myTemplateNameWithExtention As String
    Public myTemplateNameNoExtention As String
    Public iButtonTag As Integer
    'user passed template that contains everything we need to know about the template to render it and save it for later.
    Public myTemplateName As String
    Private _lstGfxObjsWrapper As ListBoxCompatibilityWrapper
    ''' <summary>
    ''' Point and Size are value types, so these start at (0,0) rather than Nothing until the code
    ''' assigns them.
    ''' </summary>
    Private OverlayLocationOffset As Point
    Private OverlaySize As Size
    Private pnl_Child_MouseAction As eMouseActions
    Private pPnl_Child_LastMouseDown As Point
    Private AllowPaint As Boolean

    ''' <summary>
    ''' Declare statements are implicitly Shared, so this can be called without a form instance. In
    ''' user32, only one window can be locked at a time, and passing zero releases the lock. Every
    ''' lock needs a matching release, or the locked window stops repainting.
    ''' </summary>
    Friend Declare Function LockWindowUpdate Lib "user32.dll" (ByVal hWndLock As IntPtr) As Boolean

End Class
