Option Explicit On

Imports System.Runtime.InteropServices.ComTypes
Imports System.Security.Cryptography.X509Certificates
Imports System.Threading
Imports System.Windows.Automation.Peers
Imports Newtonsoft.Json
Imports System.Runtime.InteropServices
Imports System.Security.Permissions

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class uc_PlayCntrl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes the base Dispose run even if disposing the designer components throws,
        ' so the control's window handle is still released.
        Try
            ' When disposing is False the call comes from the finalizer, and other managed objects
            ' may already be finalized, so components are only touched on an explicit Dispose.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer

    'preload-items are stored in this var when CueItem is called

    'playing items are stored in this var

    'preload items are stored here
    'playing items are stored here
    ''' <summary>
    ''' Queued and live states are kept apart, so cueing a new bug does not change what is on air
    ''' until it is taken live.
    ''' </summary>
    Private QueuedBugState As BugOverlayStates
    Private LiveBugState As BugOverlayStates

    Private OverlaySize As System.Drawing.Size
    Private OverlayLocation As System.Drawing.Point

    Private bDrawingFGOverlay As Boolean
    Private bDrawingBGOverlay As Boolean
    Private QueuedLooping As Boolean
    Private LiveLooping As Boolean

    Private Pnl_Prev_AxB_Is_Queue As Boolean

    Private myGFXelemntAr() As clsGFXElement
    Private FrontControl As String

    ''' <summary>
    ''' This stays DateTime.MinValue until the first click is stored, so the first time difference
    ''' taken from it is very large.
    ''' </summary>
    Private LastClickTime As DateTime

    Private bProcessing As Boolean

#Region "PlayList and Transitions"

    Private NBVCurrentPlayLstItem As Integer ' This variable tracks the current PlayList item in BVPlayout5 playback
    Private BVCurrentPlayLstItem As Integer  ' This variable tracks the current PlayList item in BVPlayout9 playback
    Private BugCurrentPlayLstItem As Integer ' This variable tracks the current PlayList item in for BUG playback
    Public NBVPlaylistCancel As Boolean      ' If True; this will cancel the NBVPlayList playback during playback (code 'hshould detect and process; then reset value to false)
    Public BVPlaylistCancel As Boolean       ' If True; this will cancel the BVPlayList playback during playback (code 'hshould detect and process; then reset value to false)
    Public BugPlaylistCancel As Boolean      ' If True; this will cancel the BugPlayList playback during playback (code 'hshould detect and process; then reset value to false)
    Public NBVRunningInPlayListMode As Boolean  ' Used in PlayCntrl event "Case On_PlayListItemChanged" to determine if playlist is active in BVPlayout5"
    Public BVRunningInPlayListMode As Boolean   ' Used in PlayCntrl event "Case On_PlayListItemChanged" to determine if playlist is active in BVPlayout9"
    Public BugRunningInPlayListMode As Boolean  ' Used in PlayCntrl event "Case On_PlayListItemChanged" to determine if playlist is active in BugOverlay"

#End Region

    Private myScalerChromaState As Boolean


    'public class used to create keep track of all Background-Video playlist info

    'public class used to create keep track of all Foreground-Video playlist info

    'workers to prevent threads from colliding

    ''' <summary>
    ''' This bitmap and the Graphics below wrap GDI+ resources and are not in components, so the
    ''' Dispose override above does not release them.
    ''' </summary>
    Private myBGOverlayBMP As System.Drawing.Bitmap
    Private gfxBG As System.Drawing.Graphics

    ''' <summary>
    ''' Releases a GDI object handle such as an HBITMAP. A handle obtained from Bitmap.GetHbitmap is
    ''' not freed with the Bitmap and stays allocated until it is passed here.
    ''' </summary>
    Public Declare Function DeleteObject Lib "gdi32.dll" (ByVal hObject As IntPtr) As Boolean
End Class
