Imports System.Threading

Public Class ScalerCallTests

    ' A play control whose surface has an external scaler sends it back to its default preset
    ' through ScalerControl.exe (beside the program), against the scaler stand-in on 127.0.0.1.
    <Fact>
    Public Sub ReturnToDefaultPreset_PutsTheScalerWindowBackWhereThePresetHoldsIt()
        Dim scaler As New CorioScaler.CorioScaler(10001, 80, "admin", "adminpw")
        scaler.AddWindow("Window1", 960, 540, 1920, 1080)
        scaler.Start()
        Try
            ' Window1 is put elsewhere after start, so the assertion can only pass once the preset
            ' call has moved it back.
            scaler.AddWindow("Window1", 100, 100, 320, 180)
            Dim lay As New IxmeVik.cls3DDisplayLayout With {.SurfaceName = "Main", .sScalerDefaultPresetNumber = "1",
                .sScalerCom = "{""ip"":""127.0.0.1"",""pset"":""1"",""screen"":""1"",""sUsername"":""admin"",""sPassword"":""adminpw""}"}
            ' The layout container is set by reflection, and the play control's 3D index 0 picks
            ' this single layout.
            tGlob.GetField("tmpLOCntnr").SetValue(Nothing, New IxmeVik.cls3DLayoutContainer With {.Layouts = {lay}})
            Dim pc As New IxmeVik.uc_PlayCntrl_2 With {._3DIndex = 0, .ExternalScalerPreset = "1"}
            pc.ReturnExternalScalerToDefaultPreset()
            Dim t0 As Date = Now
            ' The call returns before the scaler has moved, so the place is polled every 100 ms
            ' for up to 20 seconds.
            While scaler.WindowPlace("Window1") <> "960,540,1920,1080" AndAlso (Now - t0).TotalSeconds < 20
                Thread.Sleep(100)
            End While
            Assert.Equal("960,540,1920,1080", scaler.WindowPlace("Window1"))
        Finally
            scaler.Stop()
        End Try
    End Sub

End Class
