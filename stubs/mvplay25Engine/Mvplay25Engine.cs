// Stand-in for the mvplay25 video engine, the ActiveX renderer and device host behind the control
// Axmvplay25 (no COM, ActiveX, GPU or video card here). It implements _Dmvplay2 in memory, written
// from the program's calls: signs with their layers and sections as they are added and named, the
// current and the next clip of each layer with its options and state (opened, played, paused,
// stopped, closed), renderers (program windows, NDI outputs) and brightness. A clip's position runs
// with the clock while it plays, over a duration from the appSetting "mvplay25.ClipSeconds" (10 s
// when unset); loops, autoclose and rewind apply when it runs out. It draws nothing, reads no media
// (it only checks that a clip's file is there) and finds no capture or Decklink device, so the
// program takes its no-card path. Members the program never calls throw NotSupportedException.
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Globalization;
using System.IO;
using System.Linq;
using mvplay25Lib;

namespace mvplay25Engine
{
    /// <summary>Clip states as getCurrentClipStatus and getNextClipStatus report them.</summary>
    public enum ClipState : short { None = -1, Uninitialized = 0, Initializing = 1, Ready = 2, Stopped = 3, Paused = 4, Running = 5, Error = 6 }

    public class Clip
    {
        public string FileName = "";
        public ClipState State;
        /// <summary>Seconds; 0 for a still (bitmap, HTML page), which does not run out.</summary>
        public double Duration;
        /// <summary>Plays before the clip ends; 0 loops for ever.</summary>
        public int Loops;
        public bool AudioEnabled, AutoStart, AutoClose, Rewind;
        public int ResizeOption, NumTiles;
        public string Transition = "", EasingCurve = "";
        public double TransitionDuration;
        /// <summary>Set by openClipTimeOnTarget: the clip goes on air at this time.</summary>
        public DateTime? StartAt;
        /// <summary>Not null while the clip is an HTML page: the last data sent by updateHTML.</summary>
        public string HtmlData;
        internal double played;
        internal DateTime since;

        internal Clip Copy() => (Clip)MemberwiseClone();
    }

    public class Section
    {
        public string Name = "", EasingCurve = "";
        /// <summary>Left, top, width, height.</summary>
        public int[] InRect, OutRect;
        public byte[] BkColor;
    }

    public class Layer
    {
        public string Name;
        public readonly List<Section> Sections = new List<Section>();
        public Clip Current, Next;
        /// <summary>The options, resize, transition and curve set for the next clip opened.</summary>
        public readonly Clip NextOptions = new Clip();
    }

    public class Sign
    {
        public string Name = "";
        public int Width, Height, FpsNominator, FpsDenominator;
        public bool Preview;
        public readonly List<Layer> Layers = new List<Layer>();
        public byte[] BkColor, ColorMask;
        public float Brightness = 1;
        public long Window;
        public short Renderer = -1;
    }

    public class Renderer
    {
        public string Kind, Name;
        public long Window;
        public int Width, Height;
        public byte[] BkColor;
    }

    /// <summary>One openClip, openClipTimeOnTarget or openHTML call, kept in the order made.</summary>
    public class Opening
    {
        public short Sign, Layer;
        public string FileName;
    }

    public class Mvplay25Engine : _Dmvplay2
    {
        const string Transitions = "Cut,Crossfade", EasingCurves = "Linear,InCubic";

        public readonly List<Sign> Signs = new List<Sign>();
        public readonly List<Renderer> Renderers = new List<Renderer>();
        public readonly List<Opening> Opened = new List<Opening>();
        public double ClipSeconds = double.TryParse(ConfigurationManager.AppSettings["mvplay25.ClipSeconds"], NumberStyles.Float, CultureInfo.InvariantCulture, out var s) ? s : 10;
        public Func<DateTime> Clock = () => DateTime.Now;

        Sign S(short sign) => sign >= 0 && sign < Signs.Count ? Signs[sign] : null;

        Layer L(short sign, short layer)
        {
            var s = S(sign);
            if (s == null || layer < 0 || layer >= s.Layers.Count) return null;
            Advance(s.Layers[layer]);
            return s.Layers[layer];
        }

        Section Sec(short sign, short layer, short section)
        {
            var l = L(sign, layer);
            return l != null && section >= 0 && section < l.Sections.Count ? l.Sections[section] : null;
        }

        // Brings a layer up to the clock: a next clip that is due goes on air, and the current
        // clip's running time is counted against its loops.
        void Advance(Layer l)
        {
            var now = Clock();
            var n = l.Next;
            if (n != null && n.State == ClipState.Ready && n.AutoStart && (n.StartAt == null || now >= n.StartAt)) TakeNext(l);
            var c = l.Current;
            if (c == null || c.State != ClipState.Running || c.Duration <= 0) return;
            c.played += (now - c.since).TotalSeconds;
            c.since = now;
            if (c.Loops > 0 && c.played >= c.Duration * c.Loops)
            {
                c.played = c.Rewind ? 0 : c.Duration * c.Loops;
                c.State = ClipState.Stopped;
                if (c.AutoClose) l.Current = null;
            }
        }

        void TakeNext(Layer l)
        {
            l.Current = l.Next;
            l.Next = null;
            l.Current.State = ClipState.Running;
            var now = Clock();
            l.Current.since = l.Current.StartAt < now ? l.Current.StartAt.Value : now;
        }

        static double Position(Clip c) => c.Duration <= 0 ? 0 : c.Loops > 0 && c.played >= c.Duration * c.Loops ? c.Duration : c.played % c.Duration;

        static bool Has(string list, string name) => name != null && list.Split(',').Contains(name, StringComparer.OrdinalIgnoreCase);

        Clip Still(Layer l, string name)
        {
            var c = l.NextOptions.Copy();
            c.FileName = name;
            c.Duration = 0;
            c.State = ClipState.Running;
            c.since = Clock();
            return c;
        }

        bool Open(short sign, short layer, string fileName, DateTime? startAt)
        {
            var l = L(sign, layer);
            if (l == null) return false;
            Opened.Add(new Opening { Sign = sign, Layer = layer, FileName = fileName });
            var c = l.NextOptions.Copy();
            c.FileName = fileName;
            c.Duration = ClipSeconds;
            c.StartAt = startAt;
            c.AutoStart |= startAt != null;
            c.State = File.Exists(fileName) ? ClipState.Ready : ClipState.Error;
            l.Next = c;
            Advance(l);
            return c.State != ClipState.Error;
        }

        short AddRenderer(string kind, string name, long hWnd, int width, int height)
        {
            Renderers.Add(new Renderer { Kind = kind, Name = name, Window = hWnd, Width = width, Height = height });
            return (short)(Renderers.Count - 1);
        }

        // Signs, layers, sections

        public short AddSign(uint Width, uint Height)
        {
            Signs.Add(new Sign { Width = (int)Width, Height = (int)Height });
            return (short)(Signs.Count - 1);
        }

        public short AddPreviewSign(uint Width, uint Height)
        {
            Signs.Add(new Sign { Width = (int)Width, Height = (int)Height, Preview = true });
            return (short)(Signs.Count - 1);
        }

        public int getSignCount() => Signs.Count(x => !x.Preview);
        public int getPreviewSignCount() => Signs.Count(x => x.Preview);

        public bool setSignName(short signIndex, string signName)
        {
            var s = S(signIndex);
            if (s == null) return false;
            s.Name = signName;
            return true;
        }

        public string getSignName(short signIndex) => S(signIndex)?.Name ?? "";

        public bool getSignSize(short signIndex, ref int Width, ref int Height)
        {
            var s = S(signIndex);
            if (s == null) return false;
            Width = s.Width;
            Height = s.Height;
            return true;
        }

        public short AddLayer(short signIndex, string layerName)
        {
            var s = S(signIndex);
            if (s == null) return -1;
            s.Layers.Add(new Layer { Name = layerName });
            return (short)(s.Layers.Count - 1);
        }

        public short AddSection(short signIndex, short layerIndex, int inRectLeft, int inRectTop, int inRectWidth, int inRectHeight, int outRectLeft, int outRectTop, int outRectWidth, int outRectHeight)
        {
            var l = L(signIndex, layerIndex);
            if (l == null) return -1;
            l.Sections.Add(new Section { InRect = new[] { inRectLeft, inRectTop, inRectWidth, inRectHeight }, OutRect = new[] { outRectLeft, outRectTop, outRectWidth, outRectHeight } });
            return (short)(l.Sections.Count - 1);
        }

        public short getNumSections(short signIndex, short layerIndex) => (short)(L(signIndex, layerIndex)?.Sections.Count ?? -1);

        static bool GetRect(int[] r, ref int left, ref int top, ref int Width, ref int Height)
        {
            if (r == null) return false;
            left = r[0];
            top = r[1];
            Width = r[2];
            Height = r[3];
            return true;
        }

        public bool getSectionInRect(short signIndex, short layerIndex, short sectionIndex, ref int left, ref int top, ref int Width, ref int Height) => GetRect(Sec(signIndex, layerIndex, sectionIndex)?.InRect, ref left, ref top, ref Width, ref Height);

        public bool getSectionOutRect(short signIndex, short layerIndex, short sectionIndex, ref int left, ref int top, ref int Width, ref int Height) => GetRect(Sec(signIndex, layerIndex, sectionIndex)?.OutRect, ref left, ref top, ref Width, ref Height);

        public bool setSectionOutRect(short signIndex, short layerIndex, short sectionIndex, int left, int top, int Width, int Height)
        {
            var x = Sec(signIndex, layerIndex, sectionIndex);
            if (x == null) return false;
            x.OutRect = new[] { left, top, Width, Height };
            return true;
        }

        // Nothing is drawn, so the move ends at once where it would end after the duration.
        public bool moveSectionOutRect(short signIndex, short layerIndex, short sectionIndex, int left, int top, int Width, int Height, double duration) => setSectionOutRect(signIndex, layerIndex, sectionIndex, left, top, Width, Height);

        public bool setSectionName(short signIndex, short layerIndex, short sectionIndex, string sectionName)
        {
            var x = Sec(signIndex, layerIndex, sectionIndex);
            if (x == null) return false;
            x.Name = sectionName;
            return true;
        }

        public bool setSectionBkColor(short signIndex, short layerIndex, short sectionIndex, byte bkRed, byte bkGreen, byte bkBlue, byte bkAlpha)
        {
            var x = Sec(signIndex, layerIndex, sectionIndex);
            if (x == null) return false;
            x.BkColor = new[] { bkRed, bkGreen, bkBlue, bkAlpha };
            return true;
        }

        public bool setSectionEasingCurve(short signIndex, short layerIndex, short sectionIndex, string name, double amplitude, double period, double overshoot)
        {
            var x = Sec(signIndex, layerIndex, sectionIndex);
            if (x == null || !Has(EasingCurves, name)) return false;
            x.EasingCurve = name;
            return true;
        }

        // Sign look

        public bool setSignBkColor(short signIndex, byte bkRed, byte bkGreen, byte bkBlue, byte bkAlpha)
        {
            var s = S(signIndex);
            if (s == null) return false;
            s.BkColor = new[] { bkRed, bkGreen, bkBlue, bkAlpha };
            return true;
        }

        public void setSignColorMask(short signIndex, byte red, byte green, byte blue, byte alpha)
        {
            var s = S(signIndex);
            if (s != null) s.ColorMask = new[] { red, green, blue, alpha };
        }

        public bool setSignBrightness(short signIndex, float brighness)
        {
            var s = S(signIndex);
            if (s == null) return false;
            s.Brightness = brighness;
            return true;
        }

        // Nothing is drawn, so the fade ends at once on its brightness.
        public bool fadeSignBrightness(short signIndex, float brightness, float duration) => setSignBrightness(signIndex, brightness);

        public bool SetTimerFrameRate(short signIndex, int nominator, int denominator)
        {
            var s = S(signIndex);
            if (s == null || denominator == 0) return false;
            s.FpsNominator = nominator;
            s.FpsDenominator = denominator;
            return true;
        }

        // Outputs and devices: program windows and NDI outputs are kept; there is no Decklink card
        // and no capture device.

        public short AddProgramWindow(long hWnd, bool vsync) => AddRenderer("window", "", hWnd, 0, 0);
        public short AddProgramWindow2(long hWnd, bool useVsync, double frameRate) => AddRenderer("window", "", hWnd, 0, 0);
        public short AddProgramWindow3(long hWnd, bool useVsync, int fpsNominator, int fpsDenominator) => AddRenderer("window", "", hWnd, 0, 0);
        public short AddNdiVideoOut(long hWnd, string outputName, int Width, int Height, int fpsNominator, int fpsDenominator, bool alphaKeyOut) => AddRenderer("ndi", outputName, hWnd, Width, Height);
        public short AddDecklinkVideoOut(long hWnd, string deviceName, int capabilityId, bool alphaKeyOut) => -1;
        public short AddDecklinkVideoOutKeyer(long hWnd, string deviceName, int capabilityId, bool isExternal) => -1;
        public int getDecklinkVideoOutResolution(string deviceName, int capabilityId, ref int Width, ref int Height, ref long frameDuration, ref long timeScale, ref string displayName) => 0;
        public short GetNumCaptureDevices() => 0;
        public bool GetCaptureDeviceName(short index, ref string friendlyName) => false;
        public bool openVideoDevice2(short signIndex, short layerIndex, string deviceName, bool deinterlace, short deinterlaceMethod, int capabilityId) => false;
        public string getVideoSignalFormat(short signIndex, short layerIndex) => "";

        public short setSignProgramWindow(short signIndex, long hWnd)
        {
            var s = S(signIndex);
            if (s == null) return -1;
            s.Window = hWnd;
            return 0;
        }

        public short setSignVideoOutRenderer(short signIndex, short rendererIndex)
        {
            var s = S(signIndex);
            if (s == null || rendererIndex < 0 || rendererIndex >= Renderers.Count) return -1;
            s.Renderer = rendererIndex;
            return rendererIndex;
        }

        public bool setRendererBkColor(short rendererIndex, byte red, byte green, byte blue, byte alpha)
        {
            if (rendererIndex < 0 || rendererIndex >= Renderers.Count) return false;
            Renderers[rendererIndex].BkColor = new[] { red, green, blue, alpha };
            return true;
        }

        public string getAvailableTransitions() => Transitions;
        public string getAvailableEasingCurves() => EasingCurves;

        // Clips

        public bool openClip(short signIndex, short layerIndex, string fileName) => Open(signIndex, layerIndex, fileName, null);

        public short openClipTimeOnTarget(short signIndex, short layerIndex, string fileName, DateTime dateTime, long timeOutMs, short option) => (short)(Open(signIndex, layerIndex, fileName, dateTime) ? 1 : 0);

        public bool playNextClip(short signIndex, short layerIndex)
        {
            var l = L(signIndex, layerIndex);
            if (l?.Next == null || l.Next.State != ClipState.Ready) return false;
            TakeNext(l);
            return true;
        }

        public bool playClip(short signIndex, short layerIndex)
        {
            var c = L(signIndex, layerIndex)?.Current;
            if (c == null || c.State == ClipState.Error) return false;
            if (c.Loops > 0 && c.played >= c.Duration * c.Loops) c.played = 0;
            c.State = ClipState.Running;
            c.since = Clock();
            return true;
        }

        public bool pauseClip(short signIndex, short layerIndex)
        {
            var c = L(signIndex, layerIndex)?.Current;
            if (c == null || (c.State != ClipState.Running && c.State != ClipState.Paused)) return false;
            c.State = ClipState.Paused;
            return true;
        }

        public bool stopClip(short signIndex, short layerIndex)
        {
            var c = L(signIndex, layerIndex)?.Current;
            if (c == null) return false;
            c.State = ClipState.Stopped;
            c.played = 0;
            return true;
        }

        public bool closeClip(short signIndex, short layerIndex)
        {
            var l = L(signIndex, layerIndex);
            if (l == null) return false;
            l.Current = null;
            return true;
        }

        public short getCurrentClipStatus(short signIndex, short layerIndex) => (short)(L(signIndex, layerIndex)?.Current?.State ?? ClipState.None);
        public short getNextClipStatus(short signIndex, short layerIndex) => (short)(L(signIndex, layerIndex)?.Next?.State ?? ClipState.None);
        public string getClipFileName(short signIndex, short layerIndex) => L(signIndex, layerIndex)?.Current?.FileName ?? "";
        public string getNextClipFileName(short signIndex, short layerIndex) => L(signIndex, layerIndex)?.Next?.FileName ?? "";

        Clip Pick(short signIndex, short layerIndex, bool program)
        {
            var l = L(signIndex, layerIndex);
            return program ? l?.Current : l?.Next;
        }

        public double getClipPosition(short signIndex, short layerIndex, bool program)
        {
            var c = Pick(signIndex, layerIndex, program);
            return c == null ? -1 : Position(c);
        }

        public double getClipDuration(short signIndex, short layerIndex, bool program) => Pick(signIndex, layerIndex, program)?.Duration ?? -1;

        public bool setClipPosition(short signIndex, short layerIndex, double position, bool program)
        {
            var c = Pick(signIndex, layerIndex, program);
            if (c == null || c.Duration <= 0 || position < 0 || position > c.Duration) return false;
            c.played += position - Position(c);
            return true;
        }

        static void SetOptions(Clip c, bool audio_enabled, int loops, bool autostart, bool autoclose, bool rewind)
        {
            c.AudioEnabled = audio_enabled;
            c.Loops = loops;
            c.AutoStart = autostart;
            c.AutoClose = autoclose;
            c.Rewind = rewind;
        }

        public void setClipOptions(short signIndex, short layerIndex, bool audio_enabled, int loops, bool autostart, bool autoclose, bool rewind)
        {
            var c = L(signIndex, layerIndex)?.Current;
            if (c != null) SetOptions(c, audio_enabled, loops, autostart, autoclose, rewind);
        }

        public bool setNextClipOptions(short signIndex, short layerIndex, bool audio_enabled, int loops, bool autostart, bool autoclose, bool rewind)
        {
            var l = L(signIndex, layerIndex);
            if (l == null) return false;
            SetOptions(l.NextOptions, audio_enabled, loops, autostart, autoclose, rewind);
            return true;
        }

        public int getClipNumLoops(short signIndex, short layerIndex) => L(signIndex, layerIndex)?.Current?.Loops ?? -1;

        public bool setClipNumLoops(short signIndex, short layerIndex, int loops)
        {
            var c = L(signIndex, layerIndex)?.Current;
            if (c == null) return false;
            c.Loops = loops;
            return true;
        }

        static bool SetResize(Clip c, int resizeOption, int numTiles)
        {
            if (c == null) return false;
            c.ResizeOption = resizeOption;
            c.NumTiles = numTiles;
            return true;
        }

        public bool setClipResizeOption(short signIndex, short layerIndex, int resizeOption, int numTiles) => SetResize(L(signIndex, layerIndex)?.Current, resizeOption, numTiles);
        public bool setNextClipResizeOption(short signIndex, short layerIndex, int resizeOption, int numTiles) => SetResize(L(signIndex, layerIndex)?.NextOptions, resizeOption, numTiles);

        public bool setNextClipTransition(short signIndex, short layerIndex, string name, double duration)
        {
            var l = L(signIndex, layerIndex);
            if (l == null || !Has(Transitions, name)) return false;
            l.NextOptions.Transition = name;
            l.NextOptions.TransitionDuration = duration;
            return true;
        }

        public bool setNextClipEasingCurve(short signIndex, short layerIndex, string name, double amplitude, double period, double overshoot)
        {
            var l = L(signIndex, layerIndex);
            if (l == null || !Has(EasingCurves, name)) return false;
            l.NextOptions.EasingCurve = name;
            return true;
        }

        // A bitmap goes on air at once as the layer's clip "__BITMAP__"; a zero handle clears the layer.
        public bool setBitmap(short signIndex, short layerIndex, long hBitmap)
        {
            var l = L(signIndex, layerIndex);
            if (l == null) return false;
            l.Current = hBitmap == 0 ? null : Still(l, "__BITMAP__");
            return true;
        }

        public bool setNextBitmap(short signIndex, short layerIndex, long hBitmap) => setBitmap(signIndex, layerIndex, hBitmap);

        // HTML pages are kept as the layer's clip, named by their address.

        public bool openHTML(short signIndex, short layerIndex, string url)
        {
            var l = L(signIndex, layerIndex);
            if (l == null) return false;
            Opened.Add(new Opening { Sign = signIndex, Layer = layerIndex, FileName = url });
            l.Current = Still(l, url);
            l.Current.HtmlData = "";
            return true;
        }

        public bool closeHTML(short signIndex, short layerIndex)
        {
            var l = L(signIndex, layerIndex);
            if (l?.Current?.HtmlData == null) return false;
            l.Current = null;
            return true;
        }

        public bool updateHTML(short signIndex, short layerIndex, string json)
        {
            var c = L(signIndex, layerIndex)?.Current;
            if (c?.HtmlData == null) return false;
            c.HtmlData = json;
            return true;
        }

        // Not called by the program.

        static Exception Unused() => new NotSupportedException("The program does not call this member of the engine.");

        void _Dmvplay2.AboutBox() => throw Unused();
        int _Dmvplay2.SetPreviewCOntrol(object control) => throw Unused();
        short _Dmvplay2.getNumLayers(short signIndex) => throw Unused();
        string _Dmvplay2.getLayerName(short signIndex, short layerIndex) => throw Unused();
        bool _Dmvplay2.setSectionInRect(short signIndex, short layerIndex, short sectionIndex, int left, int top, int Width, int Height) => throw Unused();
        int _Dmvplay2.getNextClipNumLoops(short signIndex, short layerIndex) => throw Unused();
        bool _Dmvplay2.setNextClipNumLoops(short signIndex, short layerIndex, int loops) => throw Unused();
        bool _Dmvplay2.showBitmap(short signIndex, short layerIndex, int appear_effect, int disappear_effect, double appear_duration, double hold_duration, double disappear_duration) => throw Unused();
        bool _Dmvplay2.hideBitmap(short signIndex, short layerIndex) => throw Unused();
        bool _Dmvplay2.setLayerName(short signIndex, short layerIndex, string layerName) => throw Unused();
        bool _Dmvplay2.openVideoDevice(short signIndex, short layerIndex, string deviceName) => throw Unused();
        string _Dmvplay2.getSectionName(short signIndex, short layerIndex, short sectionIndex) => throw Unused();
        bool _Dmvplay2.setLayerAlpha(short signIndex, short layerIndex, byte alpha) => throw Unused();
        bool _Dmvplay2.setVideoDeviceDeinterlace(short devideIndex, bool enabled, short method) => throw Unused();
        bool _Dmvplay2.setLayerBkColor(short signIndex, short layerIndex, byte bkRed, byte bkGreen, byte bkBlue, byte bkAlpha) => throw Unused();
        bool _Dmvplay2.SetEffectProgress(short signIndex, short layerIndex, float progress) => throw Unused();
        void _Dmvplay2.setLoggingType(short type) => throw Unused();
        short _Dmvplay2.AddDecklinkVideoOut2(long hWnd, string deviceName, int capabilityId, bool alphaKeyOut, bool sdiAudioOut, string sdiAudioOptions) => throw Unused();
        bool _Dmvplay2.setNextClipPositions(short signIndex, short layerIndex, double start, double end, double loop_start, double loop_end) => throw Unused();
        bool _Dmvplay2.endClipLooping(short signIndex, short layerIndex) => throw Unused();
        bool _Dmvplay2.setPreviewWindowDevice(short signIndex, short layerIndex, string deviceName, bool isInput) => throw Unused();
    }
}
