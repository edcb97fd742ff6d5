' Declares thirteen public delegate signatures on the form. Ten of them share one shape, taking a
' single ucExternalCntrl_TCP.clsRemoteClipOption, so one handler signature fits each of those clip
' commands. DelegateUCEvent instead carries a channel number, clip path, file extension and three
' Boolean flags. PassButtonClick2Preview_delegate takes only an integer tag, and
' StopAudio_Delegate takes no arguments at all.
Partial Class frmUI
    Inherits System.Windows.Forms.Form

    Public Delegate Sub DelegateUCEvent(ChannelNumber As Integer, ClipPath As String, FileExtention As String, bByPassPreview As Boolean, sLoop As Boolean, bTempHideBug As Boolean)
    Public Delegate Sub PassAudio_Delegate(cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Delegate Sub PassButtonClick2Preview_delegate(iTag As Integer)
    Public Delegate Sub PassExtCMD_Delegate(cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Delegate Sub PauseMedia_Delegate(cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Delegate Sub PlayPreloaded_Delegate(cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Delegate Sub Play_AudioPL_Delegate(cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Delegate Sub Play_BugPL_Delegate(cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Delegate Sub Play_VidPL_Delegate(cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Delegate Sub SetLiveVideoCommand_Delegate(cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Delegate Sub StopAudio_Delegate()
    Public Delegate Sub StopBug_Delegate(cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Delegate Sub StopMedia_Delegate(cls As ucExternalCntrl_TCP.clsRemoteClipOption)
End Class
