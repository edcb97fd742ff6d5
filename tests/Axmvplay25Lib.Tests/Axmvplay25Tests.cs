/*
 * Drives the playback control through one clip's whole life on a sign and layer, and checks that a
 * missing file is reported. NewControl builds the control and takes the engine behind it. It then
 * replaces the engine's clock with a closure over the test's now field, so clip positions come
 * from time the test moves by hand instead of from the wall clock.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Windows.Forms;
using Axmvplay25Lib;
using mvplay25Engine;
using Xunit;

namespace Axmvplay25Lib.Tests
{
    public class Axmvplay25Tests
    {
        /// <summary>
        /// The control's clip methods take the layer as a short, so the enum member is cast once
        /// here and reused by every call.
        /// </summary>
        const short BG = (short)Axmvplay25.E3DLayers.BG_ClipLayer;
        DateTime now = new DateTime(2026, 1, 1, 12, 0, 0);

        // Made as frmUI's designer makes mvp, with one sign of the eight layers as frmUI's start adds them.
        Axmvplay25 NewControl(out Mvplay25Engine engine)
        {
            var mvp = new Axmvplay25();
            ((ISupportInitialize)mvp).BeginInit();
            mvp.Name = "mvp";
            mvp.OcxState = null;
            mvp.Visible = false;
            new Form().Controls.Add(mvp);
            ((ISupportInitialize)mvp).EndInit();
            engine = (Mvplay25Engine)mvp.GetOcx();
            // The lambda reads the field each time it runs, so any later assignment to now also
            // moves the engine's clock.
            engine.Clock = () => now;
            engine.ClipSeconds = 10;
            // Every test addresses this sign as 0, so the first sign added must be numbered 0.
            short sign = mvp.AddSign(1920, 1080);
            mvp.setSignName(sign, "Main");
            foreach (var name in Enum.GetNames(typeof(Axmvplay25.E3DLayers)))
                mvp.AddLayer(sign, name);
            return mvp;
        }

        static string NewClip()
        {
            var path = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".mp4");
            // An empty file is enough, because the tests need the path to exist and not to hold
            // any video.
            File.WriteAllBytes(path, new byte[0]);
            return path;
        }

        [Fact]
        public void OpenPlayPauseStopClose_OnSignAndLayer_ReportsStateAndPosition()
        {
            var mvp = NewControl(out var engine);
            var clip = NewClip();
            mvp.setNextClipOptions(0, BG, true, 0, false, false, false);
            Assert.True(mvp.openClip(0, BG, clip));
            Assert.Equal((short)ClipState.Ready, mvp.getNextClipStatus(0, BG));
            Assert.Equal(clip, mvp.getNextClipFileName(0, BG));
            Assert.True(mvp.playNextClip(0, BG));
            Assert.Equal((short)ClipState.Running, mvp.getCurrentClipStatus(0, BG));
            Assert.Equal(clip, mvp.getClipFileName(0, BG));
            // Playback began at the old value of now, so four seconds later the position reads 4
            // to three decimal places.
            now = now.AddSeconds(4);
            Assert.Equal(4, mvp.getClipPosition(0, BG, true), 3);
            Assert.True(mvp.pauseClip(0, BG));
            Assert.Equal((short)ClipState.Paused, mvp.getCurrentClipStatus(0, BG));
            Assert.True(mvp.stopClip(0, BG));
            Assert.True(mvp.closeClip(0, BG));
            Assert.Equal("", mvp.getClipFileName(0, BG));
            Assert.Equal((short)ClipState.None, mvp.getCurrentClipStatus(0, BG));
            // The engine records where each open landed, which shows that the sign and layer
            // reached it unchanged.
            Assert.Equal(new short[] { 0, BG }, new[] { engine.Opened[0].Sign, engine.Opened[0].Layer });
            File.Delete(clip);
        }

        [Fact]
        public void OpenClip_FileNotThere_ReturnsFalseAndNextClipError()
        {
            var mvp = NewControl(out _);
            Assert.False(mvp.openClip(0, BG, Path.Combine(Path.GetTempPath(), "no-such-clip.mp4")));
            Assert.Equal((short)ClipState.Error, mvp.getNextClipStatus(0, BG));
            Assert.False(mvp.playNextClip(0, BG));
        }
    }
}
