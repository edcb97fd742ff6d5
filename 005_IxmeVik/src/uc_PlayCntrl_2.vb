Option Explicit On
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.ServiceProcess
Imports System.Threading
Imports MySql.Data.MySqlClient
Imports System.Collections.Concurrent

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uc_PlayCntrl_2
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are only disposed on an explicit Dispose. Finalizer calls pass disposing
            ' False and must not touch other managed objects.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This sits in Finally so the base control is still disposed, and its window handle
            ' released, even if disposing the component list throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tmrDraw_FGOverlay As System.Windows.Forms.Timer
    Friend WithEvents lblLoopNBV As System.Windows.Forms.Label
    Friend WithEvents lblClipPositionNBV As System.Windows.Forms.Label
    Friend WithEvents tmrBGClipProperties As System.Windows.Forms.Timer
    Friend WithEvents gbox_BV As myGroupbox
    Friend WithEvents gbox_NBV As myGroupbox
    Friend WithEvents gbox_FGBug As myGroupbox
    Friend WithEvents gbox_Live As myGroupbox
    Friend WithEvents gbox_BGBug As myGroupbox
    Friend WithEvents pic_liveLED As System.Windows.Forms.PictureBox
    Friend WithEvents lblLiveSrcDesc As System.Windows.Forms.Label
    Friend WithEvents pnl_BVprogram As clsPreviewPNL
    Friend WithEvents pnl_NBVprogram As clsPreviewPNL
    Friend WithEvents pic_BVIcon As System.Windows.Forms.PictureBox
    Friend WithEvents pic_NBVIcon As System.Windows.Forms.PictureBox
    Friend WithEvents picLock As System.Windows.Forms.PictureBox
    Friend WithEvents tmrFGClipProperties As System.Windows.Forms.Timer
    Friend WithEvents tmrTOD_Date_VBLs As System.Windows.Forms.Timer
    Friend WithEvents cLblMBtn_PlayPauseBV As IxmeVik.cLblMediaButton
    Friend WithEvents cLblMBtn_PlayPauseNBV As IxmeVik.cLblMediaButton
    Friend WithEvents cLblMBtn_StopBV As IxmeVik.cLblMediaButton
    Friend WithEvents cLblMBtn_StopNBV As IxmeVik.cLblMediaButton
    Friend WithEvents cLblMBtn_Stop_FGBug As IxmeVik.cLblMediaButton
    Friend WithEvents lblClipNameBV As IxmeVik.cSmoothLabel
    Friend WithEvents lblClipNameNBV As IxmeVik.cSmoothLabel
    Friend WithEvents tmrDraw_BGOverlay As System.Windows.Forms.Timer
    Friend WithEvents cLblMBtn_Stop_BGBug As IxmeVik.cLblMediaButton
    Friend WithEvents picLive_1 As System.Windows.Forms.PictureBox
    Friend WithEvents picLive_2 As System.Windows.Forms.PictureBox
    Friend WithEvents picLive_3 As System.Windows.Forms.PictureBox
    Friend WithEvents picLive_4 As System.Windows.Forms.PictureBox
    Friend WithEvents picLive_PGM As System.Windows.Forms.PictureBox

    Private my3DIndex As Short
    Private WithEvents LEDLive As Bulb.LedBulb
    'key variable to track the current type of media playing
    Private CurrentMediaType As MediaType

    Private QueuedSrcPath As String '*PLS300 segments must be off-loaded to magnetic disk before being queued on the Media server
    Private LiveSrcPath As String

    Private bThisIsANewBGBug As Boolean
    Private bThisIsANewFGBug As Boolean

    '*Need Cancellation Tokens for FG & BG Bug image loading
    Private _fgLoadCts As CancellationTokenSource = Nothing
    Private _bgLoadCts As CancellationTokenSource = Nothing

    '*Get a handle to the 2 Bugs Taking transitions
    Private sLastUsedBGBugTransition As String '*used for querying the DIP Global Settings TBL
    Private sLastUsedFGBugTransition As String '*used for querying the DIP Global Settings TBL

    '*log of recent media plays. Time may conflict with the actual time of daemon processing in the database 
    '*need to track these variables, because DIP only offers a callback on End / Stop of clips,
    '*and NOT on play commands.
    Private POP_BGVMedia_Start As Date
    Private POP_BGVMedia_Src As String
    Private POP_FGVMedia_Start As Date
    Private POP_FGVMedia_Src As String
    ''' <summary>
    ''' Until assigned, these Date fields hold Date.MinValue rather than an empty value. In VB,
    ''' comparing a Date with Nothing tests for that same value.
    ''' </summary>
    Private POP_Bug_Start As Date
    Private POP_Bug_End As Date

    '*adding instance of DB Logging
    Private myDB As clsDBLogger

    Dim mySwitcherMode As Boolean
    Dim myLocked As Boolean
    Dim my_Display_Name As String
    Dim myID_Color As Integer
    Dim myOffsetX As Integer
    Dim myVideoResizeMethod As VideoResizeOptions
    Dim myOverlayResizeMethod As OverlayResizeOptions
    Dim myOverlayVisible As Boolean
    Dim myScalerIP As String

    Dim TVOne As clsTVOne
    Dim AnalogWayPLS300 As clsAnalogWay

    Dim _BGStop2Level As StopClipMethod
    Dim _FGStop2Level As StopClipMethod

    Dim _LiveSource As Live_Sources

    '********SWITCHER EXPERIMENTAL****************
    '*****Each PC gets 2 slots for animation ******
    Dim BGVPlaylist As clsPlaylist
    Dim BGVTransitionName As String
    Dim BGVTransitionCurve As String
    Dim BGVTransitionDuration As Double
    ''' <summary>
    ''' Assigning a new countdown timer here rewires its Handles-clause handlers in the same way.
    ''' Any timer instance still running after it is replaced no longer reaches this control.
    ''' </summary>
    Friend WithEvents _PlayListCountdown_BGVideo As clsCountdownTimer


    Friend WithEvents _PlayListCountdown_BGBug As clsCountdownTimer
    Friend WithEvents _PlayListCountdown_FGBug As clsCountdownTimer
    Friend WithEvents _PlayListCountdown_FGVideo As clsCountdownTimer
    Dim WithEvents _PlayListCountdown_Audio As clsCountdownTimer 'Similar treatment to BG

    'Need a new timer for imposing a pause in the Video Overlay play looop.
    'Pause will be set to 30 seconds, and the timer must be RE_ARMED with
    'every call to the Video FG play command (if the clip is 'SE').
    'This class will need an override for setting the Value. Let's see if
    '30 seconds is enough of a PAUSE.
    Dim _DefaultPauseTimeMS As Double
    Dim FGVPlaylist As clsPlaylist
    Dim FGVTransitionName As String
    Dim FGVTransitionCurve As String
    Dim FGVTransitionDuration As Double

    'Current FG & BG Channels are tccupied with nothing but VIDEO. 
    'FG bug is the ONLY Foreground media type sharing the same channel (The top one, source 4)
    Dim BG_BugPlaylist As clsPlaylist
    Dim BG_BugTransitionName As String
    Dim BG_BugTransitionCurve As String
    Dim BG_BugTransitionDuration As Double

    Dim FG_BugPlaylist As clsPlaylist
    Dim FG_BugTransitionName As String
    Dim FG_BugTransitionCurve As String
    Dim FG_BugTransitionDuration As Double

    Public _BackgroundRunningName As String

    Public _ForegroundRunningName As String

    Public _ForegroundGfxTemplate As clsGFXTemplate
    Public _BackgroundGfxTemplate As clsGFXTemplate

    Public bBusyDrawingFG As Boolean

    '* THREAD-SAFE buffer for the 'next' frame
    Private _cachedFGBitmap As System.Drawing.Bitmap

    Public bBusyDrawingBG As Boolean
    '* THREAD-SAFE buffer for the 'next' frame
    Private _cachedBGBitmap As System.Drawing.Bitmap

    ''' <summary>
    ''' GDI handles are unmanaged and are not freed by the garbage collector. Each handle obtained,
    ''' for example from Bitmap.GetHbitmap, must be passed here once, or the process leaks GDI
    ''' objects until it hits the per-process limit.
    ''' </summary>
    Public Declare Function DeleteObject Lib "gdi32.dll" (ByVal hObject As IntPtr) As Boolean


End Class
