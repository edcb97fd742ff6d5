' Plain stand-in for the outside PC_VolumeControl library: the system volume is a device that is not
' here, so this only keeps the volume that was last set. VolumeControl works in 0..65000 and
' CoreAudioVolumeControl in 0..1; both read and write the same level.
Public Class VolumeControl
    Friend Shared Level As Single = 1.0F

    Public Shared Function GetVolume() As Integer
        Return CInt(Level * 65000)
    End Function

    Public Shared Sub SetVolume(volume As Integer)
        Level = Math.Max(0, Math.Min(65000, volume)) / 65000.0F
    End Sub
End Class

Public Class CoreAudioVolumeControl
    Public Shared Function GetMasterVolume() As Single
        Return VolumeControl.Level
    End Function

    Public Shared Sub SetMasterVolume(level As Single)
        VolumeControl.Level = Math.Max(0.0F, Math.Min(1.0F, level))
    End Sub
End Class
