' Names that uc_PlayCntrl_2 uses and no file defines. The values are the engine's layer,
' status and resize numbers, as _3DLayers and the sibling code have them: layers 2/4/6/7 for
' background clip, background bug, foreground bug and foreground clip, 5 for the foreground
' intro video (uc_PlayCntrl.9.vb; PlayIntroVideo_BG uses 3), status 5 for a playing clip, and
' resize 0 (stretch) or 6 (fill) within the parent (1) as in uc_PlayCntrl.3.vb SwitchLiveInput.
Partial Public Class uc_PlayCntrl_2

    Private Enum mvPlayLayer As Short
        _BackgroundVideo = 2
        _BackgroundBug = 4
        _ForegroundBug = 6
        _ForegroundVideo = 7
    End Enum

    Private Enum _MediaFileType As Short
        VideoFile = 5
    End Enum

    Private Enum ClipStatus As Short
        PlayingClip = 5
    End Enum

    Private Class clsMediaView2
        Public Enum Resize_Aspect
            Resize_STRETCH = 0
            Resize_FILL = 6
        End Enum
        Public Enum Resize_Mode
            Resize_WithinParent = 1
        End Enum
    End Class

End Class
