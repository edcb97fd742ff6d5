/*
 * Pulls still frames out of a media file on a background thread through DxPlay: either a series of
 * evenly spaced frames or one frame at a percentage of the duration. ExtractFrames or ExtractFrame
 * stores the file name and mode in fields, sets busy and starts a worker running DoExtract. The
 * worker opens a player, seeks to each mark, takes a snapshot, optionally scales it, and appends
 * it to the shared frames list. Progress, errors and completion are raised as events on that
 * worker thread, and callers then read bitmaps with getFrameCount and getFrame.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Threading;
using DxPlay;

namespace ObraVia
{
    public class mrFrameExtractor
    {
         public delegate void mrFrameExtractedEvent(object sender, int index, double position, double duration);
        public delegate void mrFrameExtractionCompletedEvent(object sender);
        public delegate void mrFrameExtractionErrorEvent(object sender, int index, string errorMessage);
        public event mrFrameExtractedEvent FrameExtracted;
        public event mrFrameExtractionCompletedEvent FrameExtractionFinished;
        public event mrFrameExtractionErrorEvent FrameExtractionError;
        double position_percent = 0;
        bool cancel = false;
        bool busy = false;
        string fileName;
        /// <summary>
        /// Number of evenly spaced frames to take; 0 switches DoExtract to single-frame mode at
        /// position_percent.
        /// </summary>
        int num_frames = 11;
        Thread m_worker = null;
        ArrayList frames = new ArrayList();
        /// <summary>
        /// With max_height, 0 means no limit on that side; when both are positive, thumbnails get
        /// exactly this size, whatever the aspect ratio.
        /// </summary>
        int max_width;
        int max_height;
        string errorMsg = "";
        DxPlay.DxPlay player = null;
        bool m_preserveAlpha = false;
        public mrFrameExtractor()
        {
        }
        public bool preserveAlpha
        {
            get
            {
                return m_preserveAlpha;
            }
            set
            {
                m_preserveAlpha = value;
            }
        }
        /// <summary>
        /// Negative widths are rejected and leave the old value; 0 turns the limit off.
        /// </summary>
        public bool setFrameMaxWidth(int width)
        {
            if (width < 0)
                return false;
            max_width = width;
            return true;
        }
        public bool setFrameMaxHeight(int height)
        {
            if (height < 0)
                return false;
            max_height = height;
            return true;
        }
        public string getErrorMessage()
        {
            return errorMsg;
        }
        public int getFrameMaxWidth()
        {
            return max_width;
        }
        public int getFrameMaxHeight()
        {
            return max_height;
        }
        /// <summary>
        /// Releases the stored bitmaps, aborts any running worker and disposes the player the
        /// worker may still hold.
        /// </summary>
        public void Dispose()
        {
            clearFrames();
            if (null != m_worker)
            {
                m_worker.Abort();
                m_worker = null;
            }
            if (player != null)
            {
                player.Dispose();
                player = null;
            }
        }
        /// <summary>
        /// Disposes each stored bitmap before emptying the list, so bitmaps earlier returned by
        /// getFrame can no longer be used.
        /// </summary>
        public void clearFrames()
        {
            for (int x = 0; x < frames.Count; x++)
            {
                if (frames[x] != null)
                    ((Bitmap)frames[x]).Dispose();
            }
            frames.Clear();
        }
        /// <summary>
        /// Worker body: resets state, opens a new player, takes the frames and always ends by
        /// clearing busy and raising FrameExtractionFinished, also after errors.
        /// </summary>
        void DoExtract()
        {
            cancel = false;
            clearFrames();
            errorMsg = "";
            int x = 0;
            try
            {
                if (player != null)
                {
                    player.Dispose();
                    player = null;
                }
            }
            catch (Exception ex)
            {
                errorMsg = ex.Message;
                if (FrameExtractionError != null)
                    FrameExtractionError(this, x, errorMsg);
            }
            try
            {
                //get duration
                player = new DxPlay.DxPlay(new System.Windows.Forms.Control(), fileName, false);
                player.preserveAlpha = m_preserveAlpha;
                player.Start();
                player.Pause();
                double duration = player.getDuration();
                double time_per_frame = player.getAvgTimePerFrame();
                int num_frames_in_media = 0;
                // Example: a 10 s file at 0.04 s per frame gives 250 frames; a frame time of 0
                // leaves this at 0.
                if (time_per_frame > 0)
                    num_frames_in_media = (int)Math.Floor(duration / time_per_frame);
                // With num_frames 0 the condition stays true, and the break at the end of the body
                // stops after one frame.
                for (; x < num_frames || (num_frames == 0); x++)
                {
                    if (cancel)
                        break;

                    double mark = 0;
                    if (num_frames == 0)
                        mark = (duration * position_percent) / 100;
                    else
                    {
                        double frame_percent = 0;
                        // Example with 11 frames: x = 5 gives 5/10 = 0.5, the middle of the file;
                        // x = 10 gives 1.0, a mark equal to the duration. One frame gives 0, the
                        // start.
                        if (num_frames > 1)
                            frame_percent = (double)x / (double)(num_frames - 1);
                        mark = duration * frame_percent;
                    }

                    if (mark >= duration)
                    {
                        // Marks at or past the end move back two frames: 250 frames at 0.04 s give
                        // 248 × 0.04 = 9.92 s. With a frame time of 0 this gives 0.
                        mark = ((double)num_frames_in_media - 2) * time_per_frame;
                    }

                    if (mark < 0)
                        mark = 0;
                    bool ret = player.SetCurrentPosition(mark);
                    player.GetCurrentPosition();

                    // If the seek failed at or past the end, it tries again 0.05 s before the
                    // duration, not below 0.
                    if (ret == false && mark >=duration)
                    {
                        if (mark >= duration)
                            mark = duration - 0.05;

                        if (mark < 0)
                            mark = 0;
                        player.SetCurrentPosition(mark);
                    }

                    Bitmap bmp = null;
                    try { bmp = player.getSnapShotFrame(); }
                    catch (Exception ex)
                    {
                        errorMsg = ex.Message;
                        if (FrameExtractionError != null)
                            FrameExtractionError(this, x, errorMsg);
                        break;
                    }

                    // A null snapshot ends the loop, so frames keeps only the frames taken before
                    // it.
                    if (bmp == null)
                    {
                        if (FrameExtractionError != null)
                            FrameExtractionError(this, x, "Get Shap Shot failed!");
                        break;
                    }

                    // Example: 640×480 gives 1.333; a max width of 320 then gives a height of
                    // (int)(320 / 1.333) = 240.
                    double ar = 1;
                    if (bmp.Height > 0)
                        ar = (double)bmp.Width / (double)bmp.Height;

                    if ((max_width > 0) && (max_height > 0))
                    {
                        Bitmap b = (Bitmap)bmp.GetThumbnailImage(max_width, max_height, null, new IntPtr());
                        frames.Add(b);
                    }
                    else if (max_width > 0)
                    {
                        int new_height = (int)(max_width / ar);
                        Bitmap b = (Bitmap)bmp.GetThumbnailImage(max_width, new_height, null, new IntPtr());
                        frames.Add(b);
                    }
                    else if (max_height > 0)
                    {
                        int new_width = (int)(max_height * ar);
                        Bitmap b = (Bitmap)bmp.GetThumbnailImage(new_width, max_height, null, new IntPtr());
                        frames.Add(b);
                    }
                    else
                        frames.Add(bmp);

                    // The full-size snapshot is disposed only when a thumbnail replaced it;
                    // otherwise it is the bitmap stored in frames.
                    if ((max_width > 0) || (max_height > 0))
                        bmp.Dispose();

                    //fire event
                    if (FrameExtracted != null)
                        FrameExtracted(this, x, mark, duration);

                    if (num_frames == 0)
                        break;
                }
                // Errors thrown anywhere in the try block are reported with the index of the frame
                // being worked on.
                player.Stop();
            }
            catch (Exception ex)
            {
                errorMsg = ex.Message;
                if (FrameExtractionError != null)
                    FrameExtractionError(this, x, errorMsg);
            }
            finally
            {
                if (player != null)
                {
                    player.Dispose();
                    player = null;
                }
            }
            busy = false;
            if (FrameExtractionFinished != null)
                FrameExtractionFinished(this);
        }
        public int getFrameCount()
        {
            return frames.Count;
        }
        /// <summary>
        /// An index at or past the count returns a new 1×1 bitmap instead of failing; a negative
        /// index reaches ArrayList, which throws.
        /// </summary>
        public Bitmap getFrame(int index)
        {
            if (index < frames.Count)
                return (Bitmap)frames[index];
            return new Bitmap(1, 1);
        }
        /// <summary>
        /// Returns false without changing anything while a run is active; otherwise returns at once
        /// and results arrive through events. Passing 0 takes one frame at the last
        /// position_percent set.
        /// </summary>
        public bool ExtractFrames(string fileName, int numFrames)
        {
            if (busy) return false;
            this.fileName = fileName;
            num_frames = numFrames;
            busy = true;
            disposeWorkerThread();
            m_worker = new Thread(DoExtract);
            m_worker.Name = "Frame Extractor Thread";
            m_worker.Start();
            return true;
        }

        /// <summary>
        /// Skips the abort when called on the worker itself, so the thread does not abort itself.
        /// </summary>
        public void disposeWorkerThread()
        {
            if (null != m_worker)
            {
                if (m_worker != Thread.CurrentThread)
                    m_worker.Abort();
                m_worker = null;
            }
        }

        /// <summary>
        /// Single-frame mode: positionPercent is a percentage of the duration, and the worker runs
        /// at below-normal priority.
        /// </summary>
        public bool ExtractFrame(string fileName, int positionPercent)
        {
            if (busy) return false;
            this.fileName = fileName;
            num_frames = 0;
            position_percent = positionPercent;
            busy = true;
            disposeWorkerThread();
            m_worker = new Thread(DoExtract);
            m_worker.Name = "Frame Extractor Thread";
            m_worker.Priority = ThreadPriority.BelowNormal;
            m_worker.Start();
            return true;
        }
        public bool isBusy()
        {
            return busy;
        }
    }
}
