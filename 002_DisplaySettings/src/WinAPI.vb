' Declares the Win32 interop used to query and change display modes, plus a few shell icon and
' debug-output imports. EnumDisplayDevices fills a DISPLAY_DEVICE for each adapter index,
' EnumDisplaySettings fills a DEVMODE for a mode index or an Enum_DisplaySettings_Mode value, and
' ChangeDisplaySettingsEx applies a DEVMODE under DeviceFlags. The structures cross into native
' code by reference, so their field order and marshaled sizes must match the native layouts.
Imports System.Runtime.InteropServices

Public Class WinAPI
	Public Structure POINTL
		<MarshalAs(UnmanagedType.I4)>
		Public x As Integer
		<MarshalAs(UnmanagedType.I4)>
		Public y As Integer
	End Structure

	''' <summary>
	''' Bits for dmFields that name which DEVMODE members hold values; combine them with Or, for
	''' example DM_PELSWIDTH Or DM_PELSHEIGHT gives &amp;H180000.
	''' </summary>
	Public Enum DEVMODE_Flags As Integer
		DM_POSITION = &H20
		DM_BITSPERPEL = &H40000
		DM_PELSWIDTH = &H80000
		DM_PELSHEIGHT = &H100000
		DM_DISPLAYFLAGS = &H200000
		DM_DISPLAYFREQUENCY = &H400000
	End Enum

	''' <summary>
	''' Passed as modeNum to EnumDisplaySettings instead of a zero-based index, to read the active
	''' mode or the one saved in the registry.
	''' </summary>
	Public Enum Enum_DisplaySettings_Mode As Integer
		ENUM_CURRENT_SETTINGS = -1
		ENUM_REGISTRY_SETTINGS = -2
	End Enum

	''' <summary>
	''' Result codes of ChangeDisplaySettingsEx: zero means the change was applied, one means a
	''' restart is needed, and negative values mean failure.
	''' </summary>
	Public Enum DisplaySetting_Results As Integer
		DISP_CHANGE_SUCCESSFUL = 0
		DISP_CHANGE_RESTART = 1
		DISP_CHANGE_BADFLAGS = -4
		DISP_CHANGE_BADMODE = -2
		DISP_CHANGE_BADPARAM = -5
		DISP_CHANGE_FAILED = -1
		DISP_CHANGE_NOTUPDATED = -3
	End Enum

	''' <summary>
	''' dwflags bits for ChangeDisplaySettingsEx; CDS_TEST only checks whether the mode would work,
	''' without applying it.
	''' </summary>
	Public Enum DeviceFlags As Integer
		CDS_UPDATEREGISTRY = &H1
		CDS_TEST = &H2
		CDS_FULLSCREEN = &H4
		CDS_GLOBAL = &H8
		CDS_SET_PRIMARY = &H10
		CDS_VIDEOPARAMETERS = &H20
		CDS_RESET = &H40000000
		CDS_NORESET = &H10000000
	End Enum

	Public Enum Display_Device_Stateflags As Integer
		DISPLAY_DEVICE_ATTACHED_TO_DESKTOP = &H1
		DISPLAY_DEVICE_MULTI_DRIVER = &H2
		DISPLAY_DEVICE_PRIMARY_DEVICE = &H4
		DISPLAY_DEVICE_MIRRORING_DRIVER = &H8
		DISPLAY_DEVICE_VGA_COMPATIBLE = &H10
		DISPLAY_DEVICE_MODESPRUNED = &H8000000
	End Enum

	''' <summary>
	''' Inline character counts of the DEVMODE name buffers; changing them shifts every later field.
	''' </summary>
	Public Const CCHDEVICENAME As Integer = 32
	Public Const CCHFORMNAME As Integer = 32
	Public Const WM_DISPLAYCHANGE As Integer = &H7E

	Public Declare Ansi Function EnumDisplayDevices Lib "user32.dll" Alias "EnumDisplayDevicesA" (
		<MarshalAs(UnmanagedType.LPStr)> ByVal lpDevice As String,
		ByVal iDevNum As Integer,
		ByRef lpDisplayDevice As DISPLAY_DEVICE,
		ByVal dwFlags As Integer) As DisplaySetting_Results

	''' <summary>
	''' Returns nonzero while modeNum names an existing mode, so enumeration runs from zero until it
	''' returns zero.
	''' </summary>
	<DllImport("user32.dll", EntryPoint:="EnumDisplaySettings")>
	Public Shared Function EnumDisplaySettings(
		ByVal deviceName As String,
		ByVal modeNum As Integer,
		ByRef devMode As DEVMODE) As Integer
	End Function

	''' <summary>
	''' dmSize and dmFields of lpDevMode must be set; hwnd and lParam are zero for display changes.
	''' </summary>
	Public Declare Ansi Function ChangeDisplaySettingsEx Lib "user32.dll" Alias "ChangeDisplaySettingsExA" (
		<MarshalAs(UnmanagedType.LPStr)> ByVal lpszDeviceName As String,
		ByRef lpDevMode As DEVMODE,
		ByVal hwnd As Integer,
		ByVal dwflags As DeviceFlags,
		ByVal lParam As Integer) As Integer

	Public Declare Ansi Sub OutputDebugString Lib "kernel32.dll" Alias "OutputDebugStringA" (
		<MarshalAs(UnmanagedType.LPStr)> ByVal lpOutputString As String)

	''' <summary>
	''' Appends CRLF so each message appears on its own line in a debugger's output.
	''' </summary>
	Public Shared Sub OutputDebugStringEx(ByVal lpOutputString As String)
		OutputDebugString(lpOutputString & vbCrLf)
	End Sub

	''' <summary>
	''' Imported by ordinal 62, since the alias gives no name.
	''' </summary>
	Public Declare Unicode Function PickIconDlg Lib "shell32.dll" Alias "#62" (
		ByVal hwndOwner As IntPtr,
		ByRef lpstrFile As String,
		ByVal nMaxFile As Integer,
		ByRef lpdwIconIndex As Integer) As Integer

	Public Declare Ansi Function ExtractIcon Lib "shell32.dll" Alias "ExtractIconA" (
		ByVal hInst As IntPtr,
		ByRef lpszExeFileName As String,
		ByVal nIconIndex As Integer) As Integer

	Public Declare Ansi Function DestroyIcon Lib "user32.dll" (ByVal hIcon As Integer) As Integer

	''' <summary>
	''' Uses the display arm of the native union (dmPosition, orientation, fixed output), which
	''' keeps the layout the same size as the printer arm.
	''' </summary>
	Public Structure DEVMODE
		<MarshalAs(UnmanagedType.ByValTStr, SizeConst:=CCHDEVICENAME)>
		Public dmDeviceName As String
		<MarshalAs(UnmanagedType.U2)>
		Public dmSpecVersion As UShort
		<MarshalAs(UnmanagedType.U2)>
		Public dmDriverVersion As UShort
		<MarshalAs(UnmanagedType.U2)>
		Public dmSize As UShort
		<MarshalAs(UnmanagedType.U2)>
		Public dmDriverExtra As UShort
		<MarshalAs(UnmanagedType.U4)>
		Public dmFields As DEVMODE_Flags
		Public dmPosition As POINTL
		<MarshalAs(UnmanagedType.U4)>
		Public dmDisplayOrientation As UInteger
		<MarshalAs(UnmanagedType.U4)>
		Public dmDisplayFixedOutput As UInteger
		<MarshalAs(UnmanagedType.I2)>
		Public dmColor As Short
		<MarshalAs(UnmanagedType.I2)>
		Public dmDuplex As Short
		<MarshalAs(UnmanagedType.I2)>
		Public dmYResolution As Short
		<MarshalAs(UnmanagedType.I2)>
		Public dmTTOption As Short
		<MarshalAs(UnmanagedType.I2)>
		Public dmCollate As Short
		<MarshalAs(UnmanagedType.ByValTStr, SizeConst:=CCHFORMNAME)>
		Public dmFormName As String
		<MarshalAs(UnmanagedType.U2)>
		Public dmLogPixels As UShort
		<MarshalAs(UnmanagedType.U4)>
		Public dmBitsPerPel As UInteger
		<MarshalAs(UnmanagedType.U4)>
		Public dmPelsWidth As UInteger
		<MarshalAs(UnmanagedType.U4)>
		Public dmPelsHeight As UInteger
		<MarshalAs(UnmanagedType.U4)>
		Public dmDisplayFlags As UInteger
		<MarshalAs(UnmanagedType.U4)>
		Public dmDisplayFrequency As UInteger
		<MarshalAs(UnmanagedType.U4)>
		Public dmICMMethod As UInteger
		<MarshalAs(UnmanagedType.U4)>
		Public dmICMIntent As UInteger
		<MarshalAs(UnmanagedType.U4)>
		Public dmMediaType As UInteger
		<MarshalAs(UnmanagedType.U4)>
		Public dmDitherType As UInteger
		<MarshalAs(UnmanagedType.U4)>
		Public dmReserved1 As UInteger
		<MarshalAs(UnmanagedType.U4)>
		Public dmReserved2 As UInteger
		<MarshalAs(UnmanagedType.U4)>
		Public dmPanningWidth As UInteger
		<MarshalAs(UnmanagedType.U4)>
		Public dmPanningHeight As UInteger

		''' <summary>
		''' Formats as, for example, 1920 x 1080, 32 bits 60htz.
		''' </summary>
		Public Overrides Function ToString() As String
			Return String.Format("{0} x {1}, {2} bits {3}htz", dmPelsWidth, dmPelsHeight, dmBitsPerPel, dmDisplayFrequency)
		End Function
	End Structure

	''' <summary>
	''' cb must hold the marshaled size before the call: 4+32+128+4+128+128 = 424 bytes, because the
	''' default Ansi layout stores one byte per character.
	''' </summary>
	Public Structure DISPLAY_DEVICE
		Public cb As Integer
		<MarshalAs(UnmanagedType.ByValTStr, SizeConst:=32), VBFixedString(32)>
		Public DeviceName As String
		<MarshalAs(UnmanagedType.ByValTStr, SizeConst:=128), VBFixedString(128)>
		Public DeviceString As String
		Public StateFlags As Display_Device_Stateflags
		<MarshalAs(UnmanagedType.ByValTStr, SizeConst:=128), VBFixedString(128)>
		Public DeviceID As String
		<MarshalAs(UnmanagedType.ByValTStr, SizeConst:=128), VBFixedString(128)>
		Public DeviceKey As String
	End Structure
End Class
