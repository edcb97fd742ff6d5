' Loads a background graphics template onto the control: the template already held is removed, an
' optional intro clip plays on the background-bug intro layer, the template's APNG elements are
' loaded, and block movement on the stat-crew control is restarted. Load_BackgroundBugs awaits
' PlayIntroVideo_BG, which polls the player every 50 ms, so the template is stored only after a
' non-looping intro has nearly ended or a looping one has started. Both methods check
' frmUI.aborting and the cancellation token between player calls. clsVideoDurationHelper
' separately reads a file's media duration through the Windows Shell property system.
Partial Public Class uc_PlayCntrl_2
    Inherits UserControl

    Public Delegate Sub MasterPlayListUpdateEventHandler(ByVal CalledBy As Int16, ByVal LayerName As String, ByVal PlayThisItem As Integer, ByVal TimeOnTargetTicks As Long)

    Private Delegate Sub MyDelSubForPlaylist()

    Public Delegate Sub SetLabelText_Delegate(ByVal Label As Label, ByVal text As String)

    Public Delegate Sub db_AddRecord_del(ByVal ClipName As String, ByVal PlayDuration As Double)

    ''' <summary>
    ''' A null template returns at once. With no GfxElements, no intro plays and nothing is loaded,
    ''' but the template is still stored and the button relabelled. A cancellation seen after the
    ''' intro returns before the template is stored, leaving the control with the previous template
    ''' already removed.
    ''' </summary>
    Private Async Function Load_BackgroundBugs(tmpGFX As clsGFXTemplate, ByVal TemplateName As String, ByVal ct As System.Threading.CancellationToken) As Task
        If tmpGFX Is Nothing Then Exit Function
        If Not Me._BackgroundGfxTemplate Is Nothing Then
            RemoveExisting_BGTemplate()
        End If
        If Not tmpGFX.GfxElements Is Nothing AndAlso tmpGFX.GfxElements.Length > 0 Then
            tmpGFX.TemplateName = TemplateName
            Await Me.PlayIntroVideo_BG(tmpGFX, ct)
            If ct.IsCancellationRequested Then
                Exit Function
            End If
            Me.LoadAPNGs_BG(tmpGFX)
            ' Whenever a template with elements loads, block movement restarts from pointer 1 with
            ' recalculated intervals, with the timer off while they are reset.
            frmUI.UcStatCrew1.tmrBlockMove.Enabled = False
            frmUI.UcStatCrew1.UpdateBlockIntervalValues()
            frmUI.UcStatCrew1.iLastPointer_Blocks = 1
            frmUI.UcStatCrew1.ApplyResultsBlockMove()
            frmUI.UcStatCrew1.tmrBlockMove.Enabled = True
        End If
        ' The label text is trimmed and upper-cased but TemplateName is compared as passed, so the
        ' flag is False only when TemplateName already has that form, e.g. label " Logo " matches
        ' "LOGO" but not "Logo".
        If Me.cLblMBtn_Stop_BGBug.Text.Trim.ToUpper = TemplateName Then
            Me.bThisIsANewBGBug = False
        Else
            Me.bThisIsANewBGBug = True
        End If
        ' tmpGFX is a ByVal copy of the reference, so clearing it affects neither the caller's
        ' variable nor the stored template.
        Me._BackgroundGfxTemplate = tmpGFX
        tmpGFX = Nothing
        Me.cLblMBtn_Stop_BGBug.ButtonType = cLblMediaButton.MediaButtonType.StopButton
        SetLabelText_ThreadSafe(Me.cLblMBtn_Stop_BGBug, TemplateName)
    End Function
    Private Async Function PlayIntroVideo_BG(ByVal tmpGFX As clsGFXTemplate, ByVal ct As System.Threading.CancellationToken) As Task
        If tmpGFX Is Nothing Then Exit Function
        ' An empty intro path means no intro; any clip left on the intro layer by an earlier
        ' template is closed, unless aborting or cancelled.
        If tmpGFX.BugIntroVideo.Trim = "" Then
            If frmUI.aborting = False AndAlso ct.IsCancellationRequested = False Then
                If frmUI.Mvp.getClipFileName(Me._3DIndex, _3DLayers.BG_BugIntro).Trim <> "" Then frmUI.Mvp.closeClip(Me._3DIndex, _3DLayers.BG_BugIntro)
            End If
            Exit Function
        End If
        If frmUI.aborting OrElse ct.IsCancellationRequested Then Exit Function
        ' The previous intro clip is closed before the file check, so a missing intro file leaves
        ' the layer empty.
        If Not frmUI.Mvp.getClipFileName(Me._3DIndex, _3DLayers.BG_BugIntro).Trim = "" Then frmUI.Mvp.closeClip(Me._3DIndex, _3DLayers.BG_BugIntro)
        If glob_FileExists(tmpGFX.BugIntroVideo.Trim) = False Then Exit Function
        If frmUI.aborting OrElse ct.IsCancellationRequested Then Exit Function
        frmUI.Mvp.setNextClipResizeOption(Me._3DIndex, _3DLayers.BG_BugIntro, _ResizeOptions._Stretch, 0)
        Dim iLoop As Integer = 0
        ' iLoop is 0 when BugIntroVideoLoop is set and 1 otherwise, and is passed to
        ' setNextClipOptions with the other flags.
        If tmpGFX.BugIntroVideoLoop = False Then iLoop = 1
        If frmUI.aborting OrElse ct.IsCancellationRequested Then Exit Function
        frmUI.Mvp.setNextClipOptions(Me._3DIndex, _3DLayers.BG_BugIntro, True, iLoop, True, False, False)
        frmUI.Mvp.openClip(Me._3DIndex, _3DLayers.BG_BugIntro, tmpGFX.BugIntroVideo)
        ' Waits up to 5 seconds for the clip to reach PlayingClip, polling every 50 ms, so about
        ' 100 checks at most.
        Dim dNow As Date = Now
        While (Now < dNow.AddSeconds(5)) = True And frmUI.Mvp.getCurrentClipStatus(Me._3DIndex, _3DLayers.BG_BugIntro) <> ClipStatus.PlayingClip And frmUI.aborting = False And ct.IsCancellationRequested = False
            Await Task.Delay(50)
        End While
        ' Returns without waiting when the clip did not start in time, or when the intro loops,
        ' since a looping clip has no end to wait for.
        If frmUI.aborting = True OrElse ct.IsCancellationRequested = True OrElse frmUI.Mvp.getCurrentClipStatus(Me._3DIndex, _3DLayers.BG_BugIntro) <> ClipStatus.PlayingClip OrElse tmpGFX.BugIntroVideoLoop = True Then Exit Function
        Dim dbClipDur As Double = 0
        Dim dbClipPos As Double = 0
        If frmUI.aborting = True OrElse ct.IsCancellationRequested Then Exit Function
        dbClipDur = frmUI.Mvp.getClipDuration(Me._3DIndex, _3DLayers.BG_BugIntro, True)
        ' A duration of zero or less skips the wait entirely.
        If dbClipDur <= 0 Then Exit Function
        If frmUI.aborting OrElse ct.IsCancellationRequested Then Exit Function
        dbClipPos = frmUI.Mvp.getClipPosition(Me._3DIndex, _3DLayers.BG_BugIntro, True)
        ' The wait ends when under 0.5 of the clip remains or the wall clock passes the duration,
        ' taken as seconds, from here. Example: duration 10 and position 2 loops until position
        ' reaches 9.5 or 10 seconds elapse. Position is read before each 50 ms delay, so the exit
        ' test sees a value up to one delay old.
        Dim dBegin As Date = Now
        While (dbClipDur - dbClipPos) >= 0.5 And Now <= (dBegin.AddSeconds(dbClipDur)) And frmUI.aborting = False And ct.IsCancellationRequested = False
            If frmUI.aborting = True OrElse ct.IsCancellationRequested Then Exit Function
            dbClipPos = frmUI.Mvp.getClipPosition(Me._3DIndex, _3DLayers.BG_BugIntro, True)
            Await Task.Delay(50)
        End While
    End Function
End Class

Public Class clsVideoDurationHelper

    ''' <summary>
    ''' Same GUID as the Guid attribute on IShellItem2; passed as riid so the shell hands back that
    ''' interface.
    ''' </summary>
    Private Shared ReadOnly IID_IShellItem2 As New Guid("7E9FB0D3-919F-4307-AB2E-9B1860310C93")

    ''' <summary>
    ''' Gets the video duration using the Windows Shell API.
    ''' </summary>
    ''' <param name="FilePath">The full path to the video file.</param>
    ''' <returns>A TimeSpan representing the duration, or TimeSpan.Zero if unavailable.</returns>
    Public Shared Function GetDuration(FilePath As String) As TimeSpan
        ' Every failure path returns TimeSpan.Zero rather than throwing, so callers cannot tell an
        ' unreadable file from a zero-length one.
        If String.IsNullOrEmpty(FilePath) Then Return TimeSpan.Zero
        If Not IO.File.Exists(FilePath) Then Return TimeSpan.Zero

        ' Use SHCreateItemFromParsingName to get IShellItem2
        Dim item As IShellItem2 = Nothing
        Try
            ' A nonzero HRESULT or a null item both mean no shell item to read from.
            If SHCreateItemFromParsingName(FilePath, IntPtr.Zero, IID_IShellItem2, item) <> 0 OrElse item Is Nothing Then
                Return TimeSpan.Zero
            End If

            ' PKEY_Media_Duration is a PROPERTYKEY { GUID, PID }
            Dim durationTicks As ULong = 0

            Try
                ' A COMException from the read, such as when the item has no value for the key,
                ' returns Zero instead of reaching the outer handler.
                item.GetUInt64(PKEY_Media_Duration, durationTicks)
            Catch ex As System.Runtime.InteropServices.COMException
                Return TimeSpan.Zero
            End Try

            If durationTicks = 0 Then Return TimeSpan.Zero

            ' PKEY_Media_Duration returns 100-nanosecond units
            Return TimeSpan.FromTicks(CLng(durationTicks))

        Catch ex As Exception
            ' Also catches the OverflowException CLng raises for a tick count above Long.MaxValue,
            ' returning Zero.
            Return TimeSpan.Zero
        Finally
            ' Runs on every exit, including the early returns, so the COM reference obtained above
            ' is always released.
            If item IsNot Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(item)
            End If
        End Try
    End Function

    ' --- Shell COM Interop ---

    <System.Runtime.InteropServices.DllImport("shell32.dll", CharSet:=System.Runtime.InteropServices.CharSet.Unicode)>
    Private Shared Function SHCreateItemFromParsingName(
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)> pszPath As String,
        pbc As IntPtr,
        ByRef riid As Guid,
        <System.Runtime.InteropServices.Out> ByRef ppv As IShellItem2) As Integer
    End Function

    ''' <summary>
    ''' Members are declared in native vtable order because InterfaceIsIUnknown binds calls by slot;
    ''' reordering or removing any member would make GetUInt64, the only one GetDuration calls,
    ''' reach a different native method.
    ''' </summary>
    <System.Runtime.InteropServices.ComImport(),
     System.Runtime.InteropServices.Guid("7E9FB0D3-919F-4307-AB2E-9B1860310C93"),
     System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)>
    Private Interface IShellItem2
        Sub BindToHandler(pbc As IntPtr, ByRef bhid As Guid, ByRef riid As Guid, <System.Runtime.InteropServices.Out> ByRef ppv As IntPtr)
        Sub GetParent(<System.Runtime.InteropServices.Out> ByRef ppsi As IShellItem2)
        Sub GetDisplayName(sigdnName As UInteger, <System.Runtime.InteropServices.Out(), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)> ByRef ppszName As String)
        Sub GetAttributes(sfgaoMask As UInteger, <System.Runtime.InteropServices.Out> ByRef psfgaoAttribs As UInteger)
        Sub Compare(psi As IShellItem2, hint As UInteger, <System.Runtime.InteropServices.Out> ByRef piOrder As Integer)
        Sub GetPropertyStore(flags As Integer, ByRef riid As Guid, <System.Runtime.InteropServices.Out> ByRef ppv As IntPtr)
        Sub GetPropertyStoreWithCreateObject(flags As Integer, punkCreateObject As IntPtr, ByRef riid As Guid, <System.Runtime.InteropServices.Out> ByRef ppv As IntPtr)
        Sub GetPropertyStoreForKeys(rgKeys As IntPtr, cKeys As UInteger, flags As Integer, ByRef riid As Guid, <System.Runtime.InteropServices.Out> ByRef ppv As IntPtr)
        Sub GetPropertyDescriptionList(ByRef keyType As PropertyKey, ByRef riid As Guid, <System.Runtime.InteropServices.Out> ByRef ppv As IntPtr)
        Sub Update(pbc As IntPtr)
        Sub GetProperty(ByRef key As PropertyKey, <System.Runtime.InteropServices.Out> ByRef pv As PropVariant)
        Sub GetCLSID(ByRef key As PropertyKey, <System.Runtime.InteropServices.Out> ByRef pclsid As Guid)
        Sub GetFileTime(ByRef key As PropertyKey, <System.Runtime.InteropServices.Out> ByRef pft As System.Runtime.InteropServices.ComTypes.FILETIME)
        Sub GetInt32(ByRef key As PropertyKey, <System.Runtime.InteropServices.Out> ByRef pi As Integer)
        Sub GetString(ByRef key As PropertyKey, <System.Runtime.InteropServices.Out(), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)> ByRef ppsz As String)
        Sub GetUInt32(ByRef key As PropertyKey, <System.Runtime.InteropServices.Out> ByRef pui As UInteger)
        Sub GetUInt64(ByRef key As PropertyKey, <System.Runtime.InteropServices.Out> ByRef pull As ULong)
        Sub GetBool(ByRef key As PropertyKey, <System.Runtime.InteropServices.Out> ByRef pf As Boolean)
    End Interface

    ''' <summary>
    ''' Format ID plus property id 3. Because the field is ReadOnly, passing it ByRef to GetUInt64
    ''' passes a copy, so the native call cannot change the shared key.
    ''' </summary>
    Private Shared ReadOnly PKEY_Media_Duration As New PropertyKey(
        New Guid("64440490-4C8B-11D1-8B70-080036B11A03"), 3)

    ''' <summary>
    ''' Sequential layout with Pack 4 gives a 16-byte Guid followed by a 4-byte id, 20 bytes,
    ''' matching the native key the shell expects.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=4)>
    Private Structure PropertyKey
        Public fmtid As Guid
        Public pid As UInteger

        Public Sub New(fmtid As Guid, pid As UInteger)
            Me.fmtid = fmtid
            Me.pid = pid
        End Sub
    End Structure

    ''' <summary>
    ''' vt at offset 0 and the 64-bit value at offset 8 follow the native variant header; it is only
    ''' the out type of GetProperty, which GetDuration does not call.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit)>
    Private Structure PropVariant
        <System.Runtime.InteropServices.FieldOffset(0)> Public vt As UShort
        <System.Runtime.InteropServices.FieldOffset(8)> Public uhVal As ULong
    End Structure

End Class

Partial Class uc_PlayCntrl_2
    Public Enum MediaType
        None = 0
        Video = 1
        Picture = 2
    End Enum
    Public Enum OverlayResizeOptions
        StretchToFit = 0
        BestFit = 1
        ''' <summary>
        ''' Tile and NoResize take the implicit values 2 and 3 after the explicit BestFit = 1.
        ''' </summary>
        Tile
        NoResize
    End Enum
    ''' <summary>
    ''' No explicit values, so StretchToFit through NoResize are numbered 0 to 3.
    ''' </summary>
    Public Enum VideoResizeOptions
        StretchToFit
        TileToBestFit
        TileToNumber
        NoResize
    End Enum
    Public Enum StopClipMethod
        Cut = 0
        FadeToTransparent = 1
        FadeToBlack = 2
    End Enum
    Public Enum Live_Sources
        PGM = 0
        Input1 = 1
        Input2 = 2
        Input3 = 3
        Input4 = 4
    End Enum
    Public Enum BugOverlayStates
        NA = 0
        Hidden = 1
        Visible = 2
        TemporarilyHidden = 3
    End Enum
End Class

Public Enum TimerDirection
    Increment = 0
    Decrement = 1
End Enum
