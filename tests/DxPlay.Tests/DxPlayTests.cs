/*
 * Exercises the playback wrapper, the frame extractor and the playback form against one short clip
 * that ffmpeg writes to the temp folder when the class is first used. Loading, extraction and
 * playback complete while Windows messages are pumped, so the tests poll with WaitFor. WaitFor
 * calls Application.DoEvents until its condition holds or 20 seconds pass. At the deadline it
 * returns quietly, and the asserts that follow fail instead. The form tests find controls by name
 * and press buttons with PerformClick.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using ObraVia;
using Xunit;

namespace DxPlay.Tests
{
    public class DxPlayTests
    {
        // A 2 s, 160x120, 25 fps clip that ffmpeg makes once for all tests.
        static readonly string Clip = MakeClip();

        static string MakeClip()
        {
            string path = Path.Combine(Path.GetTempPath(), "dxplay_test_clip.mp4");
            // This needs ffmpeg on the PATH. The lavfi testsrc input makes a synthetic picture,
            // and -y overwrites any clip left by an earlier run.
            Process p = Process.Start(new ProcessStartInfo("ffmpeg",
                "-v error -y -f lavfi -i testsrc=duration=2:size=160x120:rate=25 -pix_fmt yuv420p \"" + path + "\"") { UseShellExecute = false });
            p.WaitForExit();
            return path;
        }

        static void WaitFor(Func<bool> done)
        {
            DateTime end = DateTime.Now.AddSeconds(20);
            while (!done() && DateTime.Now < end)
                Application.DoEvents();
        }

        [Fact]
        public void ProbesClipAsTheImporterDoes()
        {
            global::DxPlay.DxPlay playback = new global::DxPlay.DxPlay(Clip);
            // Size, frame time and duration are read only after the state stops reading Loading.
            WaitFor(() => playback.getState() != global::DxPlay.DxPlay.GraphState.Loading);
            Assert.Equal(new System.Drawing.Size(160, 120), playback.getVideoSize());
            // The average frame time is given in seconds, so 1 / 0.04 gives back 25.
            Assert.Equal(25, Math.Round(1 / playback.getAvgTimePerFrame()));
            Assert.Equal(2.0, playback.getDuration(), 1);
            playback.Dispose();
        }

        // The media framework took either separator, so the program joins clip paths with backslashes.
        [Fact]
        public void PathWrittenWithBackslashes_IsProbedAndAFrameGrabbed()
        {
            global::DxPlay.DxPlay playback = new global::DxPlay.DxPlay(Clip.Replace('/', '\\'));
            // Unlike the probe above, this asserts straight after construction without waiting on
            // the state.
            Assert.Equal(new System.Drawing.Size(160, 120), playback.getVideoSize());
            Assert.Equal(new System.Drawing.Size(160, 120), playback.getSnapShotFrame().Size);
            playback.Dispose();
        }

        [Fact]
        public void ExtractsThumbnailsAndOneFrameAtAPercentage()
        {
            mrFrameExtractor extractor = new mrFrameExtractor();
            List<double> marks = new List<double>();
            bool finished = false;
            extractor.FrameExtracted += (s, index, position, duration) => marks.Add(position);
            extractor.FrameExtractionFinished += s => finished = true;
            // Frames wider than 80 are scaled down with their aspect ratio kept, so 160x120
            // becomes 80x60.
            extractor.setFrameMaxWidth(80);
            Assert.True(extractor.ExtractFrames(Clip, 5));
            WaitFor(() => finished);
            Assert.Equal(5, extractor.getFrameCount());
            Assert.Equal(new System.Drawing.Size(80, 60), extractor.getFrame(4).Size);
            // Five marks over the 2 s clip step by 0.5 s, so index 1 sits at 0.5. The last mark is
            // expected at 1.92, short of the 2.0 end.
            Assert.Equal(0.5, marks[1], 3);
            Assert.Equal(1.92, marks[4], 3);

            finished = false;
            marks.Clear();
            // The second argument is a percentage, so 50 of a 2 s clip is the 1.0 s mark checked
            // below.
            Assert.True(extractor.ExtractFrame(Clip, 50));
            WaitFor(() => finished);
            Assert.Equal(1, extractor.getFrameCount());
            Assert.Equal(1.0, marks[0], 3);
        }

        // The extractor clears busy before FrameExtractionFinished, so that a handler may start the next run.
        [Fact]
        public void AFinishedHandlerStartsTheNextExtraction()
        {
            mrFrameExtractor extractor = new mrFrameExtractor();
            int finished = 0;
            // Only the first finish starts another run, so exactly two runs end and the chain
            // stops there.
            extractor.FrameExtractionFinished += s => { if (++finished == 1) extractor.ExtractFrame(Clip, 50); };
            Assert.True(extractor.ExtractFrame(Clip, 10));
            WaitFor(() => finished == 2);
            Assert.Equal(2, finished);
            // One frame remains, so the second run's result replaced the first run's frames rather
            // than adding to them.
            Assert.Equal(1, extractor.getFrameCount());
        }

        [Fact]
        public void ExtractorReportsAFileThatIsNotAVideo()
        {
            string text = Path.GetTempFileName();
            File.WriteAllText(text, "not a video");
            mrFrameExtractor extractor = new mrFrameExtractor();
            string error = null;
            bool finished = false;
            // Finished still fires after an error, and the wait below relies on that.
            extractor.FrameExtractionError += (s, index, message) => error = message;
            extractor.FrameExtractionFinished += s => finished = true;
            extractor.ExtractFrame(text, 50);
            WaitFor(() => finished);
            Assert.Contains("Cannot render", error);
            Assert.Equal(0, extractor.getFrameCount());
        }

        static T Find<T>(Form form, string name) where T : Control
        {
            // Searches child controls at every depth. A name that is not found gives an empty
            // array, so the [0] index throws.
            return (T)form.Controls.Find(name, true)[0];
        }

        [Fact]
        public void PlaysPausesSeeksAndStopsInFormPlayback()
        {
            formPlayback form = new formPlayback();
            form.Show();
            Button start = Find<Button>(form, "btnStart"), pause = Find<Button>(form, "btnPause");
            PictureBox preview = Find<PictureBox>(form, "pictureBoxPreview");
            TrackBar track = Find<TrackBar>(form, "trackClipPosition");
            Find<TextBox>(form, "editFileName").Text = Clip;

            // The first click only loads the file and fills in duration and size. The second click
            // starts playback and turns the button into Stop.
            start.PerformClick();
            Assert.Equal("2.00", Find<Label>(form, "txtClipDuration").Text);
            Assert.Equal("160 x 120", Find<Label>(form, "txtVideoSize").Text);
            start.PerformClick();
            Assert.Equal("Stop", start.Text);
            WaitFor(() => preview.Image != null);
            Assert.NotNull(preview.Image);

            pause.PerformClick();
            Assert.Equal("Play", pause.Text);
            // The track counts milliseconds, so 1500 shows as 1.500 s.
            track.Value = 1500;
            // Setting Value does not raise Scroll, so the protected OnScroll is called through
            // reflection, as a user drag would call it.
            typeof(TrackBar).GetMethod("OnScroll", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(track, new object[] { EventArgs.Empty });
            Assert.Equal("00:00:01.500", Find<Label>(form, "txtClipPosition").Text);

            // Resuming lets the 2 s clip play out. At the end the pause button is disabled and the
            // start button reads Start again.
            pause.PerformClick();
            Assert.Equal("Pause", pause.Text);
            WaitFor(() => !pause.Enabled);
            Assert.Equal("Start", start.Text);
            form.Close();
        }

        [Fact]
        public void StartWhilePausedWithAFileThatCannotBeOpened_ShowsTheErrorAndKeepsTheForm()
        {
            string text = Path.GetTempFileName();
            File.WriteAllText(text, "not a video");
            formPlayback form = new formPlayback();
            form.Show();
            Button start = Find<Button>(form, "btnStart"), pause = Find<Button>(form, "btnPause");
            Find<TextBox>(form, "editFileName").Text = Clip;
            start.PerformClick();
            start.PerformClick();
            pause.PerformClick();
            Assert.Equal("Play", pause.Text);

            Find<TextBox>(form, "editFileName").Text = text;
            List<string> errors = new List<string>();
            // A Windows Forms timer still ticks inside a modal dialog's message loop, so it can
            // close the error box that the next click waits on.
            Timer answer = new Timer { Interval = 200 };
            answer.Tick += (s, e) =>
            {
                // OpenForms is copied first, because closing a form changes that collection in the
                // middle of the loop.
                foreach (Form f in new List<Form>(Application.OpenForms.Cast<Form>()))
                    if (f != form && f.Modal) { errors.Add(f.Text); f.Close(); }
            };
            answer.Start();
            start.PerformClick();
            answer.Stop();
            // Exactly one modal window, titled Open Error, was shown and then closed.
            Assert.Equal(new[] { "Open Error" }, errors);
            // The form stays open and stopped, with pause disabled.
            Assert.False(pause.Enabled);
            Assert.Equal("Start", start.Text);
            form.Close();
        }
    }
}
