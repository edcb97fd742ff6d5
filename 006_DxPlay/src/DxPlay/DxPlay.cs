// The clip player that formPlayback, mrFrameExtractor and the importer use. The Windows media
// framework it was built on is not here: FFMpegCore with ffprobe/ffmpeg probes the clip and grabs
// the frame at a position, and playback shows those frames in the control as time runs.
using System;
using System.Diagnostics;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;
using FFMpegCore;

namespace DxPlay
{
    /// <summary>
    /// Plays a video clip without a media graph: ffprobe reads its duration, frame size and frame
    /// rate once, and while running a background loop asks ffmpeg for the frame at the current
    /// position and puts it into the control. The position is m_position plus the stopwatch's
    /// elapsed time, capped at the duration. Start restarts the clock, and halt folds the elapsed
    /// time into m_position and resets it. Each run takes a number from m_run, and a loop exits
    /// once that counter moves on. That makes Pause, Stop, Dispose and reaching the end each retire
    /// the running loop. m_lock guards the position, clock and counter shared by the caller's
    /// thread and the loop.
    /// </summary>
    public class DxPlay : IDisposable
    {
        public enum GraphState { Uninitialized, Stopped, Paused, Running, Exiting, Loading, GraphStateUnknown }

        public delegate void DxPlayEvent(object sender);
        public delegate void DxStateEvent(object sender, GraphState state);
        public event DxPlayEvent StopPlay;
        public event DxStateEvent StateChanged;

        public bool preserveAlpha = false;
        Control m_control;
        bool m_showVideo;
        string m_fileName, m_path;
        GraphState m_state = GraphState.Uninitialized;
        /// <summary>
        /// m_position is the position in seconds at the last halt or seek; while playing, the
        /// clock's elapsed time is added on top of it.
        /// </summary>
        double m_duration, m_timePerFrame, m_position;
        Size m_videoSize;
        Stopwatch m_clock = new Stopwatch();
        /// <summary>
        /// This is the run counter: every start, halt, end and dispose increments it, so any loop
        /// still holding an older number stops.
        /// </summary>
        int m_run = 0;
        /// <summary>
        /// This is the frame the control shows now; it is disposed only when the next frame
        /// replaces it.
        /// </summary>
        Bitmap m_shown = null;
        readonly object m_lock = new object();

        public DxPlay(string fileName) : this(null, fileName, false) { }

        public DxPlay(Control control, string fileName) : this(control, fileName, true) { }

        /// <summary>
        /// Probes the file; throws a COMException when it holds no video that ffprobe can read.
        /// </summary>
        public DxPlay(Control control, string fileName, bool showVideo)
        {
            m_control = control;
            m_fileName = fileName;
            // The media framework took either separator; ffprobe and ffmpeg take the path as written.
            m_path = fileName.Replace('\\', Path.DirectorySeparatorChar);
            m_showVideo = showVideo;
            m_state = GraphState.Loading;
            IMediaAnalysis info;
            try { info = FFProbe.Analyse(m_path); }
            catch (Exception ex) { throw new COMException("Cannot render " + fileName + ": " + ex.Message); }
            if (info.PrimaryVideoStream == null)
                throw new COMException("No video stream in " + fileName);
            m_duration = info.Duration.TotalSeconds;
            m_videoSize = new Size(info.PrimaryVideoStream.Width.GetValueOrDefault(), info.PrimaryVideoStream.Height.GetValueOrDefault());
            // A rate of 0 or below leaves m_timePerFrame at 0 rather than dividing by it.
            if (info.PrimaryVideoStream.AverageFrameRate > 0)
                m_timePerFrame = 1 / info.PrimaryVideoStream.AverageFrameRate;
            m_state = GraphState.Stopped;
        }

        public string FileName { get { return m_fileName; } }

        public GraphState getState() { return m_state; }

        /// <summary>Seconds.</summary>
        public double getDuration() { return m_duration; }

        public Size getVideoSize() { return m_videoSize; }

        /// <summary>Seconds per frame: 0.04 at 25 fps, 0 when the rate is unknown.</summary>
        public double getAvgTimePerFrame() { return m_timePerFrame; }

        void setState(GraphState state)
        {
            m_state = state;
            // Handlers run on the thread that changed the state, which is the loop's background
            // thread when the clip ends.
            if (StateChanged != null)
                StateChanged(this, state);
        }

        public void Start()
        {
            int run;
            lock (m_lock)
            {
                // A Start while running returns without a second loop; otherwise the clock
                // restarts at zero and playback resumes from m_position.
                if (m_state == GraphState.Running) return;
                m_clock.Restart();
                run = ++m_run;
            }
            setState(GraphState.Running);
            Thread t = new Thread(playLoop);
            t.IsBackground = true;
            t.Start(run);
        }

        /// <summary>
        /// Shows the frame at the current position until the run ends; at the end of the clip the
        /// player stops and fires StopPlay.
        /// </summary>
        void playLoop(object run)
        {
            // The loop ends when the state leaves Running or m_run moves past this run's number.
            while (m_state == GraphState.Running && (int)run == m_run)
            {
                double pos = GetCurrentPosition();
                if (pos >= m_duration)
                {
                    lock (m_lock)
                    {
                        // If a halt or Dispose moved m_run meanwhile, this run is already over and
                        // fires no StopPlay.
                        if ((int)run != m_run) return;
                        // Pinning the position at the end with the clock reset keeps
                        // GetCurrentPosition at the duration.
                        m_position = m_duration;
                        m_clock.Reset();
                        m_run++;
                    }
                    setState(GraphState.Stopped);
                    if (StopPlay != null)
                        StopPlay(this);
                    return;
                }
                try
                {
                    // Each frame is a full ffmpeg run, so extraction time sets the pace; without
                    // video the loop only polls every 40 ms, and a failed grab waits 40 ms and
                    // retries.
                    if (m_showVideo) showFrame(grabFrame(pos));
                    else Thread.Sleep(40);
                }
                catch (Exception) { Thread.Sleep(40); }
            }
        }

        void halt(GraphState state)
        {
            lock (m_lock)
            {
                // The elapsed time is folded in before the reset, e.g. 2 s stored plus 3.5 s
                // elapsed leaves 5.5 s.
                m_position = GetCurrentPosition();
                m_clock.Reset();
                m_run++;
            }
            setState(state);
        }

        public void Pause() { halt(GraphState.Paused); }

        public void Stop() { halt(GraphState.Stopped); }

        public void Rewind() { SetCurrentPosition(0); }

        /// <summary>Seconds; false when the position lies outside the clip.</summary>
        public bool SetCurrentPosition(double position)
        {
            if (position < 0 || position > m_duration)
                return false;
            lock (m_lock)
            {
                m_position = position;
                // While the clock runs it restarts, so elapsed time counts from the new position.
                if (m_clock.IsRunning) m_clock.Restart();
            }
            // When not running, the new frame is grabbed at once on the caller's thread; while
            // running, the loop picks up the new position.
            if (m_state != GraphState.Running && m_showVideo)
                showFrame(grabFrame(position));
            return true;
        }

        public double GetCurrentPosition()
        {
            lock (m_lock)
                return Math.Min(m_position + m_clock.Elapsed.TotalSeconds, m_duration);
        }

        public Bitmap getSnapShotFrame() { return grabFrame(GetCurrentPosition()); }

        /// <summary>ffmpeg writes the frame at the position to a PNG, kept with alpha when preserveAlpha.</summary>
        Bitmap grabFrame(double position)
        {
            string png = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".png");
            try
            {
                // Position text uses the invariant culture and at most three decimals, e.g.
                // 1.23456 gives "1.235".
                FFMpegArguments.FromFileInput(m_path, false, o => o.WithCustomArgument("-ss " + position.ToString("0.###", CultureInfo.InvariantCulture)))
                    .OutputToFile(png, true, o => o.WithCustomArgument("-frames:v 1 -pix_fmt " + (preserveAlpha ? "rgba" : "rgb24")))
                    .ProcessSynchronously();
                // The bytes are copied into memory first, so the Bitmap does not keep the temp
                // file open and it can be deleted.
                return new Bitmap(new MemoryStream(File.ReadAllBytes(png)));
            }
            finally
            {
                File.Delete(png);
            }
        }

        void showFrame(Bitmap frame)
        {
            if (!m_showVideo || m_control == null)
                return;
            // The previous frame is disposed on the UI thread only after the control already
            // points at the new one.
            MethodInvoker show = delegate
            {
                PictureBox box = m_control as PictureBox;
                if (box != null)
                    box.Image = frame;
                else
                    m_control.BackgroundImage = frame;
                if (m_shown != null) m_shown.Dispose();
                m_shown = frame;
            };
            // Once the control has a handle, the update is posted to its thread; before that it
            // runs directly on the caller.
            if (m_control.IsHandleCreated)
                m_control.BeginInvoke(show);
            else
                show();
        }

        public void Dispose()
        {
            // Incrementing m_run makes a running play loop exit at its next check.
            lock (m_lock) m_run++;
            setState(GraphState.Exiting);
        }
    }
}
