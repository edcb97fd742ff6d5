' Adds to the designer-generated frmUI form a private Win32 import that lets the form's code get
' the handle of the window currently in the foreground.
Imports System.Media
Imports System.ComponentModel
Imports System.Threading
Imports IWshRuntimeLibrary 'used for making windows shortcuts.
Imports System.Management
Imports ObraVia_Broadcast
Imports LaunchPad.Audio_Playout_Engine
Imports NewTek.NDI
Imports System.Net.Sockets
Imports Newtonsoft.Json
Imports System.Windows.Forms
Imports System.Media.SoundPlayer
Imports System.Collections.Generic
Imports LaunchPad.Overlay

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmUI
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Binds to user32's GetForegroundWindow and returns its handle as IntPtr. Being Private, it is
    ''' callable only inside frmUI. The result can be IntPtr.Zero, for example while activation is
    ''' changing.
    ''' </summary>
    Private Declare Function GetForegroundWindow Lib "user32.dll" Alias "GetForegroundWindow" () As IntPtr

End Class
