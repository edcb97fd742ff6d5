' Adds to the form's partial class the delegate signatures for its remote clip commands and
' channel playback, plus an enum of preload outcomes. None of these declarations use the imported
' data or socket namespaces.
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports WebSocketSharp
Imports System.Data.Common

Partial Public Class frmUI
    Inherits Form

    Public Delegate Sub DelegateUCEvent(ByVal ChannelNumber As Integer, ByVal ClipPath As String, ByVal FileExtention As String, ByVal bByPassPreview As Boolean, ByVal sLoop As Boolean, ByVal bTempHideBug As Boolean)
    ''' <summary>
    ''' Each delegate from here to the end of the list takes one clsRemoteClipOption. The exceptions
    ''' are PassButtonClick2Preview_delegate, which takes an integer tag, and StopAudio_Delegate,
    ''' which takes nothing.
    ''' </summary>
    Public Delegate Sub PassAudio_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Delegate Sub PassButtonClick2Preview_delegate(ByVal iTag As Integer)
    Public Delegate Sub PassMedia_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Delegate Sub PauseMedia_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Delegate Sub PlayPreloaded_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Delegate Sub Play_AudioPL_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Delegate Sub Play_BugPL_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Delegate Sub Play_VidPL_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Delegate Sub SetLiveVideoCommand_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Delegate Sub StopAudio_Delegate()
    Public Delegate Sub StopBug_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Delegate Sub StopMedia_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)

    Public Enum _PreloadResult
        Preloading = 0
        Ok = 1
        NotRequired = 2
        Ignore = 3
        ''' <summary>
        ''' Every failure outcome has a negative value, so a result below zero covers Err through
        ''' TimedOut. Zero and above are Preloading, Ok, NotRequired and Ignore.
        ''' </summary>
        Err = -1
        NotSupported = -2
        NotImplemented = -3
        FileNotFound = -4
        TimedOut = -5
    End Enum
End Class
