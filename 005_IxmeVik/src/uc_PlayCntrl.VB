Imports MvPLay_LIB
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Drawing.Drawing2D
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports System.Drawing
Imports System.ComponentModel

Partial Public Class uc_PlayCntrl
    Inherits System.Windows.Forms.UserControl

    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblLoopBV As System.Windows.Forms.Label
    Friend WithEvents tmrDraw_FGOverlay As System.Windows.Forms.Timer
    Friend WithEvents tmr_FG_ClipPlaylist As System.Windows.Forms.Timer
    Friend WithEvents lblLoopNBV As System.Windows.Forms.Label
    Friend WithEvents lblClipPositionNBV As System.Windows.Forms.Label
    Friend WithEvents tmrBGClipProperties As System.Windows.Forms.Timer
    Friend WithEvents gbox_BV As myGroupbox
    Friend WithEvents gbox_NBV As myGroupbox
    Friend WithEvents gbox_FGBug As myGroupbox
    Friend WithEvents gbox_Live As myGroupbox
    Friend WithEvents gbox_BGBug As myGroupbox
    Friend WithEvents tmr_BG_ClipPlaylist As System.Windows.Forms.Timer
    Friend WithEvents tmr_BG_BugPlaylist As System.Windows.Forms.Timer
    Friend WithEvents pic_liveLED As System.Windows.Forms.PictureBox
    Friend WithEvents lblLiveSrcDesc As System.Windows.Forms.Label
    Friend WithEvents pnl_BVprogram As clsPreviewPNL
    Friend WithEvents pnl_NBVprogram As clsPreviewPNL
    Friend WithEvents pic_BVIcon As System.Windows.Forms.PictureBox
    Friend WithEvents pic_NBVIcon As System.Windows.Forms.PictureBox
    Friend WithEvents picLock As System.Windows.Forms.PictureBox
    Friend WithEvents tmrFGClipProperties As System.Windows.Forms.Timer
    Friend WithEvents tmrTOD_Date_VBLs As System.Windows.Forms.Timer
    Friend WithEvents cLblMBtn_PlayPauseBV As cLblMediaButton
    Friend WithEvents cLblMBtn_PlayPauseNBV As cLblMediaButton
    Friend WithEvents cLblMBtn_StopBV As cLblMediaButton
    Friend WithEvents cLblMBtn_StopNBV As cLblMediaButton
    Friend WithEvents cLblMBtn_Stop_FGBug As cLblMediaButton
    Friend WithEvents lblClipNameBV As cSmoothLabel
    Friend WithEvents lblClipNameNBV As cSmoothLabel
    Friend WithEvents tmrDraw_BGOverlay As System.Windows.Forms.Timer
    Friend WithEvents cLblMBtn_Stop_BGBug As cLblMediaButton
    Friend WithEvents tmr_FG_BugPlaylist As System.Windows.Forms.Timer
    Friend WithEvents picLive_1 As System.Windows.Forms.PictureBox
    Friend WithEvents picLive_2 As System.Windows.Forms.PictureBox
    Friend WithEvents picLive_3 As System.Windows.Forms.PictureBox
    Friend WithEvents picLive_4 As System.Windows.Forms.PictureBox
    Friend WithEvents picLive_PGM As System.Windows.Forms.PictureBox

    ' FIXED VARIABLES FOR EACH UC_PLAYCNT INSTANCE 
    ' PER UC_PLAYCNTRL object


    '  PER UC_PLAYCNTRL object
    Private my3DIndex As Short
    ' FOR VMODE 3D

    Private bThisIsANewBGBug As Boolean
    Private bThisIsANewFGBug As Boolean
    Public Event MasterPlayListUpdate As MasterPlayListUpdateEventHandler
    Private myOverlayVisible As Boolean
    Private myScalerIP As String
    Private TVOne As clsTVOne
    Private AnalogWayPLS300 As clsAnalogWay
    Private BGVTransitionName As String
    Private BGVTransitionCurve As String
    Private BGVTransitionDuration As Double
    Private _cachedFGBitmap As System.Drawing.Bitmap
    Private _cachedBGBitmap As System.Drawing.Bitmap

End Class
