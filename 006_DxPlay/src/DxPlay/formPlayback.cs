/*
 * Plays a video file in the preview picture box through a DxPlay player and mirrors the player's
 * state in the form's controls. Browse and Start first probe the file with a short-lived DxPlay
 * instance to show its duration and frame size, then build the long-lived m_play bound to the
 * picture box and subscribe to its StopPlay and StateChanged events. State changes are routed to
 * the UI thread and mapped onto button captions and enabled flags. The track bar counts
 * milliseconds and seeks the player in seconds. m_play is disposed and rebuilt before each browse,
 * when Start finds a new path while uninitialized or paused, and on closing.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;

namespace DxPlay
{
    public partial class formPlayback : System.Windows.Forms.Form
    {
        /// <summary>
        /// Null means no player exists; getState reports that as Uninitialized, so callers never
        /// need to test for null before asking for the state.
        /// </summary>
        DxPlay m_play = null;
        /// <summary>
        /// Seconds; -1 marks a file that could not be probed, which also collapses the track bar
        /// range to zero.
        /// </summary>
        double m_clipDuration = -1;
        Size m_videoSize = new Size(0, 0);

        /// <summary>
        /// Signature that Invoke uses to run setControls on the thread that created the form.
        /// </summary>
        private delegate void SetControlsCallback(DxPlay.GraphState state);
        private delegate void SetPicturBoxImageCallback(int index, Bitmap bmp);
        private delegate void SetStatusTextCallback(string text);

        public formPlayback()
        {
            InitializeComponent();
        }

        private void formPlayback_Load(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// A cancelled dialog leaves the current path in the text box untouched.
        /// </summary>
        void BrowseForFile()
        {
            if (openFileDialog1.ShowDialog(this) != DialogResult.OK)
                return;

            editFileName.Text = openFileDialog1.FileName;
        }

        /// <summary>
        /// The cross-thread check is switched off only while the controls are touched, then
        /// switched back on before the player is rewound.
        /// </summary>
        void m_play_StopPlay(object sender)
        {
            CheckForIllegalCrossThreadCalls = false;

            btnPause.Enabled = false;
            editFileName.Enabled = true;
            btnStart.Text = "Start";
            btnPause.Text = "Pause";

            CheckForIllegalCrossThreadCalls = true;

            m_play.Rewind();
        }

        /// <summary>
        /// Invoke blocks the raising thread until setControls has finished on the UI thread, so the
        /// controls never lag behind the state that was reported.
        /// </summary>
        void m_play_StateChanged(object sender, DxPlay.GraphState state)
        {
            // InvokeRequired required compares the thread ID of the
            // calling thread to the thread ID of the creating thread.
            // If these threads are different, it returns true.
            if (this.InvokeRequired)
            {
                SetControlsCallback d = new SetControlsCallback(setControls);
                this.Invoke(d, new object[] { state });
            }
            else
            {
                setControls(state);
            }
        }

        /// <summary>
        /// Running is the only state that turns Start into Stop; Paused turns the pause button into
        /// Play, and Snap is enabled only while Running or Paused.
        /// </summary>
        void setControls(DxPlay.GraphState state)
        {
            switch (state)
            {
                case DxPlay.GraphState.Uninitialized:
                    btnStart.Text = "Start";
                    btnSnap.Enabled = false;
                    btnPause.Enabled = false;
                    editFileName.Enabled = true;
                    btnPause.Text = "Pause";
                    break;

                case DxPlay.GraphState.Running:
                    btnStart.Text = "Stop";
                    btnSnap.Enabled = true;
                    btnPause.Enabled = true;
                    editFileName.Enabled = true;
                    btnPause.Text = "Pause";
                    break;

                case DxPlay.GraphState.Stopped:
                    btnStart.Text = "Start";
                    btnSnap.Enabled = false;
                    btnPause.Enabled = false;
                    btnPause.Text = "Pause";
                    editFileName.Enabled = true;
                    break;

                case DxPlay.GraphState.Paused:
                    btnStart.Text = "Start";
                    btnSnap.Enabled = true;
                    btnPause.Enabled = true;
                    btnPause.Text = "Play";
                    editFileName.Enabled = true;
                    break;

                case DxPlay.GraphState.Exiting:
                    btnStart.Text = "Start";
                    btnSnap.Enabled = false;
                    btnPause.Enabled = false;
                    btnPause.Text = "Pause";
                    editFileName.Enabled = true;
                    break;
            }
        }

        /// <summary>
        /// The labels are refreshed at once because the probe below blocks the normal paint cycle.
        /// For a 12.5 s clip, Maximum becomes 12500, ticks fall every second and the arrow keys
        /// move 100 ms.
        /// </summary>
        void getAndShowClipDuration()
        {
            txtClipDuration.Text = "Opening...";
            txtClipDuration.Refresh();
            txtVideoSize.Text = "";
            txtVideoSize.Refresh();
            getClipDurationAndSize(editFileName.Text, ref m_clipDuration, ref m_videoSize);
            if (m_clipDuration < 0)
            {
                txtClipDuration.Text = "Unsupported.";
            }
            else
            {
                // The "f" format gives two decimals, so 12.5 is shown as "12.50".
                txtClipDuration.Text = String.Format("{0:f}", m_clipDuration);
                txtVideoSize.Text = String.Format("{0:d} x {1:d}", m_videoSize.Width, m_videoSize.Height);
            }
            trackClipPosition.Minimum = 0;
            trackClipPosition.Maximum = m_clipDuration < 0 ? 0 : (int)(m_clipDuration * 1000);
            trackClipPosition.TickFrequency = 1000;
            trackClipPosition.SmallChange = 100;
            trackClipPosition.LargeChange = 1000;
            trackClipPosition.Value = 0;
        }

        /// <summary>
        /// m_play is always null after the first block, so a new player is created and started
        /// every time, even when the dialog is cancelled and the old path is reopened.
        /// </summary>
        private void btnOpen_Click(object sender, EventArgs e)
        {
            if (m_play != null)
            {
                m_play.Dispose();
                m_play = null;
            }

            BrowseForFile();

            if (m_play == null)
            {
                try
                {
                    getAndShowClipDuration();
                    m_play = new DxPlay(pictureBoxPreview, this.editFileName.Text);
                    m_play.StopPlay += new DxPlay.DxPlayEvent(m_play_StopPlay);
                    m_play.StateChanged += new DxPlay.DxStateEvent(m_play_StateChanged);
                    m_play.Start();
                }
                catch (System.Runtime.InteropServices.COMException ex)
                {
                    MessageBox.Show("Failed to open file: " + ex.Message, "Open Error",
                        MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
        }

        /// <summary>
        /// The state is read once, before any rebuild, and the switch below acts on that reading:
        /// Running pauses, while Stopped or Paused starts.
        /// </summary>
        private void btnStart_Click(object sender, EventArgs e)
        {
            DxPlay.GraphState state = getState();

            if (state == DxPlay.GraphState.Uninitialized || state == DxPlay.GraphState.Paused)
            {
                // A path edited while uninitialized or paused throws away the old player so that
                // the new file gets its own graph.
                if (m_play != null && this.editFileName.Text != m_play.FileName)
                {
                    m_play.Dispose();
                    m_play = null;
                    btnSnap.Enabled = false;
                }
            }

            if (m_play == null)
            {
                try
                {
                    getAndShowClipDuration();
                    m_play = new DxPlay(pictureBoxPreview, this.editFileName.Text);
                    m_play.StopPlay += new DxPlay.DxPlayEvent(m_play_StopPlay);
                    m_play.StateChanged += new DxPlay.DxStateEvent(m_play_StateChanged);
                }
                catch (System.Runtime.InteropServices.COMException ex)
                {
                    MessageBox.Show("Failed to open file: " + ex.Message, "Open Error",
                        MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return;
                }
            }

            switch (state)
            {
                case DxPlay.GraphState.Stopped:
                    m_play.Start();
                    break;

                case DxPlay.GraphState.Paused:
                    m_play.Start();
                    break;

                case DxPlay.GraphState.Running:
                    m_play.Pause();
                    break;
            }
        }

        DxPlay.GraphState getState()
        {
            if (m_play == null)
                return DxPlay.GraphState.Uninitialized;
            else
                return m_play.getState();
        }

        /// <summary>
        /// Any state other than Running resumes playback, so one button toggles between pause and
        /// play.
        /// </summary>
        private void btnPause_Click(object sender, EventArgs e)
        {
            if (getState() != DxPlay.GraphState.Running)
                m_play.Start();
            else
                m_play.Pause();
        }

        /// <summary>
        /// Both outputs are reset first, so any failure leaves -1 and 0 x 0. The loop pumps window
        /// messages until the probe instance leaves Uninitialized, and the exception is swallowed
        /// so an unreadable file shows as unsupported instead of crashing the form.
        /// </summary>
        void getClipDurationAndSize(string fileName, ref double duration, ref Size frameSize)
        {
            duration = -1;
            frameSize.Width = 0;
            frameSize.Height = 0;
            DxPlay video = null;

            try
            {
                video = new DxPlay(fileName);
                while (video.getState() == DxPlay.GraphState.Uninitialized)
                    Application.DoEvents();
                duration = video.getDuration();
                frameSize = video.getVideoSize();

            }
            catch
            {

            }
            finally
            {
                // The probe instance is disposed on both success and failure, so it never outlives
                // this call.
                if (video != null)
                    video.Dispose();
                video = null;
            }
        }

        /// <summary>
        /// The graph is stopped before it is disposed.
        /// </summary>
        private void formPlayback_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (m_play != null)
            {
                m_play.Stop();
                m_play.Dispose();
                m_play = null;
            }

        }


        string doubleToTimeString(double time)
        {
            // TimeSpan ticks are 100 ns, so seconds times 10,000,000 gives ticks; 3723.5 s is
            // formatted as "01:02:03.500".
            TimeSpan ts = new TimeSpan((Int64)(time * 10000 * 1000));
            return String.Format("{0,2:D2}:{1,2:D2}:{2,2:D2}.{3,3:D3}",
                ts.Hours, ts.Minutes, ts.Seconds, ts.Milliseconds);
        }


        private void trackClipPosition_Scroll(object sender, EventArgs e)
        {
            if (m_play == null)
                return;

            // The track bar holds milliseconds, so a value of 2500 seeks to 2.5 s.
            double position = trackClipPosition.Value / 1000.0;

            m_play.SetCurrentPosition(position);

            // The label shows the position read back from the player, not the position that was
            // requested.
            txtClipPosition.Text = doubleToTimeString(m_play.GetCurrentPosition());
        }


    }
}
