' The nested enums and the event delegate that uc_PlayCntrl uses unqualified, taken from
' 007_IxmeVik/src/UC_PlayCntrl.9.vb (lines 8-51), which stays out of the build. The event is
' raised with the layer's surface name (uc_PlayCntrl.6.vb), so Layer is a String here.
' Below them, the members that uc_PlayCntrl calls and no file defines: aborting() and the
' render work items of Draw (uc_PlayCntrl.9.vb), written after uc_PlayCntrl_2.9.vb.
Partial Public Class uc_PlayCntrl

    Public Enum MediaType
        None = 0
        Video = 1
        Picture = 2
    End Enum

    Public Enum BugOverlayStates
        NA = 0
        Hidden = 1
        Visible = 2
        TemporarilyHidden = 3
    End Enum

    Public Enum VideoResizeOptions
        StretchToFit = 0
        TileToBestFit = 1
        TileToNumber = 2
        NoResize = 3
    End Enum

    Public Enum OverlayResizeOptions
        StretchToFit = 0
        BestFit = 1
        Tile = 2
        NoResize = 3
    End Enum

    Public Enum StopClipMethod
        Cut = 0
        FadeToTransparent = 1
        FadeToBlack = 2
    End Enum

    Public Enum Live_Sources
        PGM = 0
        Input1
        Input2
        Input3
        Input4
    End Enum

    Public Delegate Sub MasterPlayListUpdateEventHandler(ByVal CalledBy As Short, ByVal Layer As String, ByVal PlayThisItem As Integer)

    Private Function aborting() As Boolean
        Return frmUI.aborting()
    End Function

    Private Class RenderResultState
        Public SavedElementIds As System.Collections.Concurrent.ConcurrentBag(Of Integer)
    End Class

    Private Class RenderBatchState
        Public Results As RenderResultState
        Public Countdown As System.Threading.CountdownEvent
    End Class

    Private Class RenderWorkItem
        Public Batch As RenderBatchState
        Public RenderInfo As ElementRenderInfo

        Public Sub Run(ByVal state As Object)
            Try
                Batch.Results.SavedElementIds.Add(System.Threading.Thread.CurrentThread.ManagedThreadId)
            Finally
                ' Draw waits on the countdown, so every item signals once even when it fails.
                Batch.Countdown.Signal()
            End Try
        End Sub
    End Class

End Class
