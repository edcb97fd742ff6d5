''' <summary>
''' Program-output window: frmUI places it on the output display (DVI, SDI and NDI outputs) and
''' hands its window handle to the video engine, which renders the program into it.
''' </summary>
Public Class frmProgramWindow

End Class
