Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmTemplate
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form still releases its own resources even if disposing the
        ' component container throws.
        Try
            ' When disposing is False the call comes from the finalizer, where other managed
            ' objects may already be finalized, so the container is only disposed on an explicit
            ' Dispose. The container stays Nothing when no components were added.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This must run last and on every path; skipping it would leave the window handle and
            ' child controls undisposed.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer

    ''' <summary>
    ''' Win32 allows only one window to be locked at a time, so a second lock fails while the first
    ''' is held. Drawing to the locked window is held back until the lock is released by passing
    ''' zero.
    ''' </summary>
    Friend Shared Function LockWindowUpdate(ByVal hWndLock As Long) As Boolean
        Return NativeLockWindowUpdate(New IntPtr(hWndLock))
    End Function

    Private Declare Function NativeLockWindowUpdate Lib "user32.dll" Alias "LockWindowUpdate" (ByVal hWndLock As IntPtr) As Boolean

    'user passed template that contains everything we need to know about the template to render it and save it for later.
    Public myTemplateName As String

End Class
