// Axmvplay25: the wrapper of the mvplay25 video-engine control, which the designers create (frmUI.mvp).
// No ActiveX control can be hosted here (there is no COM, and Mono's AxHost cannot host one), so this
// is a plain Control, not an AxHost: it gets its engine object from the engine stand-in
// (stubs/mvplay25Engine, Mvplay25Engine) and forwards to it each _Dmvplay2 member the program calls.
// Calls are made one at a time, as the control's single apartment would take them.
using System.ComponentModel;
using System.Windows.Forms;

namespace Axmvplay25Lib
{
	[DesignTimeVisible(true)]
	public class Axmvplay25 : Control, ISupportInitialize
	{
		/// <summary>
		/// The engine object behind every forwarding member, created once in the constructor and
		/// not reassigned in this class. Each forwarding member also locks on it, so calls made
		/// through this control from different threads run one at a time.
		/// </summary>
		private mvplay25Lib._Dmvplay2 ocx;
		/// <summary>
		/// Set by CreateSink and cleared by DetachSink. No other member of this class reads it.
		/// </summary>
		private Axmvplay25EventMulticaster eventMulticaster;
		/// <summary>
		/// Only OcxState reads and writes this field. Nothing here passes it to the engine, so a
		/// value loaded from designer resources changes no engine setting.
		/// </summary>
		private AxHost.State ocxState;

		/// <summary>
		/// Builds a control that already has its engine, so any forwarding member can be called as
		/// soon as construction ends.
		/// </summary>
		public Axmvplay25()
		{
			// The engine must exist before anything can call a forwarding member: each one locks
			// on ocx, and lock throws on a null object.
			ocx = new mvplay25Engine.Mvplay25Engine();
			// CreateSink is virtual and is called from the constructor. A derived override
			// therefore runs before the derived class's own constructor body, and before its field
			// initialisers have been applied.
			CreateSink();
		}

		/// <summary>
		/// The layer order that the program builds on each sign; modGlobals._3DLayers takes its values from here.
		/// Values run 0 to 7 in declaration order, so inserting a member shifts every later value.
		/// </summary>
		public enum E3DLayers : short
		{
			/// <summary>
			/// CanvasWallpaper is 0 and each later member adds one, so LIVE is 1 and FG_ClipLayer
			/// is 7. The underlying type is short, so a member cast to short can be passed as a
			/// layerIndex argument.
			/// </summary>
			CanvasWallpaper = 0,
			LIVE,
			BG_ClipLayer,
			BG_BugIntro,
			BG_Bug,
			FG_BugIntro,
			FG_Bug,
			FG_ClipLayer
		}

		/// <summary>
		/// The persisted control state from the designer's resources; the engine stand-in has none to load.
		/// </summary>
		[Browsable(false)]
		public AxHost.State OcxState
		{
			// Returns whatever was last stored, null included. No copy is taken.
			get { return ocxState; }
			// Accepts any value, null included, without checking it.
			set { ocxState = value; }
		}

		/// <summary>
		/// The designer calls BeginInit and EndInit around its property assignments. Both are
		/// empty, so nothing is deferred until EndInit, and properties take effect as each is set.
		/// </summary>
		public void BeginInit()
		{
		}

		public void EndInit()
		{
		}

		/// <summary>
		/// The engine object behind the control.
		/// </summary>
		public object GetOcx()
		{
			// Returns the engine as a plain object; callers cast it to reach the interface. Calls
			// made through that reference skip the lock the forwarding members take, so they can
			// overlap with calls made through the control.
			return ocx;
		}

		/// <summary>
		/// The event interface _Dmvplay2Events declares no events, so the multicaster is made and nothing is connected to it.
		/// </summary>
		protected virtual void CreateSink()
		{
			// The multicaster receives this control.
			eventMulticaster = new Axmvplay25EventMulticaster(this);
		}

		protected virtual void DetachSink()
		{
			// Dropping the reference is all there is to undo, since CreateSink connected nothing.
			eventMulticaster = null;
		}

		protected override void Dispose(bool disposing)
		{
			// The sink is detached only on an explicit Dispose, not during finalisation. The
			// engine object in ocx is not released or disposed here.
			if (disposing)
				DetachSink();
			// The base Control is disposed last, after this class has cleared its own state.
			base.Dispose(disposing);
		}

		/// <summary>
		/// The forwarding members share one pattern: lock on ocx, pass every argument through
		/// unchanged, and return the engine's result as it comes back. Nothing is checked, caught
		/// or translated on the way.
		/// </summary>
		public virtual short AddSign(uint Width, uint Height) { lock (ocx) return ocx.AddSign(Width, Height); }
		public virtual short AddSection(short signIndex, short layerIndex, int inRectLeft, int inRectTop, int inRectWidth, int inRectHeight, int outRectLeft, int outRectTop, int outRectWidth, int outRectHeight) { lock (ocx) return ocx.AddSection(signIndex, layerIndex, inRectLeft, inRectTop, inRectWidth, inRectHeight, outRectLeft, outRectTop, outRectWidth, outRectHeight); }
		public virtual short AddLayer(short signIndex, string layerName) { lock (ocx) return ocx.AddLayer(signIndex, layerName); }
		public virtual bool setSignName(short signIndex, string signName) { lock (ocx) return ocx.setSignName(signIndex, signName); }
		public virtual string getSignName(short signIndex) { lock (ocx) return ocx.getSignName(signIndex); }
		public virtual int getSignCount() { lock (ocx) return ocx.getSignCount(); }
		/// <summary>
		/// Width and Height are passed by reference. Whatever the engine writes is visible to the
		/// caller after the lock is released.
		/// </summary>
		public virtual bool getSignSize(short signIndex, ref int Width, ref int Height) { lock (ocx) return ocx.getSignSize(signIndex, ref Width, ref Height); }
		public virtual short getNumSections(short signIndex, short layerIndex) { lock (ocx) return ocx.getNumSections(signIndex, layerIndex); }
		/// <summary>
		/// The four ref arguments are forwarded as they are, so the caller's own variables receive
		/// the engine's left, top, width and height.
		/// </summary>
		public virtual bool getSectionInRect(short signIndex, short layerIndex, short sectionIndex, ref int left, ref int top, ref int Width, ref int Height) { lock (ocx) return ocx.getSectionInRect(signIndex, layerIndex, sectionIndex, ref left, ref top, ref Width, ref Height); }
		public virtual bool getSectionOutRect(short signIndex, short layerIndex, short sectionIndex, ref int left, ref int top, ref int Width, ref int Height) { lock (ocx) return ocx.getSectionOutRect(signIndex, layerIndex, sectionIndex, ref left, ref top, ref Width, ref Height); }
		public virtual bool setSectionOutRect(short signIndex, short layerIndex, short sectionIndex, int left, int top, int Width, int Height) { lock (ocx) return ocx.setSectionOutRect(signIndex, layerIndex, sectionIndex, left, top, Width, Height); }
		public virtual bool openClip(short signIndex, short layerIndex, string fileName) { lock (ocx) return ocx.openClip(signIndex, layerIndex, fileName); }
		/// <summary>
		/// The window handle is forwarded as a 64-bit long, exactly as the caller gave it.
		/// </summary>
		public virtual short AddProgramWindow(long hWnd, bool vsync) { lock (ocx) return ocx.AddProgramWindow(hWnd, vsync); }
		public virtual short setSignProgramWindow(short signIndex, long hWnd) { lock (ocx) return ocx.setSignProgramWindow(signIndex, hWnd); }
		public virtual bool playClip(short signIndex, short layerIndex) { lock (ocx) return ocx.playClip(signIndex, layerIndex); }
		public virtual bool pauseClip(short signIndex, short layerIndex) { lock (ocx) return ocx.pauseClip(signIndex, layerIndex); }
		public virtual bool stopClip(short signIndex, short layerIndex) { lock (ocx) return ocx.stopClip(signIndex, layerIndex); }
		public virtual bool closeClip(short signIndex, short layerIndex) { lock (ocx) return ocx.closeClip(signIndex, layerIndex); }
		/// <summary>
		/// The program flag is forwarded unchanged, so it selects the same position here as it does
		/// in setClipPosition and getClipDuration.
		/// </summary>
		public virtual double getClipPosition(short signIndex, short layerIndex, bool program) { lock (ocx) return ocx.getClipPosition(signIndex, layerIndex, program); }
		public virtual bool setClipPosition(short signIndex, short layerIndex, double position, bool program) { lock (ocx) return ocx.setClipPosition(signIndex, layerIndex, position, program); }
		/// <summary>
		/// The engine call returns nothing, so this member returns void and gives the caller no
		/// success flag.
		/// </summary>
		public virtual void setClipOptions(short signIndex, short layerIndex, bool audio_enabled, int loops, bool autostart, bool autoclose, bool rewind) { lock (ocx) ocx.setClipOptions(signIndex, layerIndex, audio_enabled, loops, autostart, autoclose, rewind); }
		/// <summary>
		/// Same seven arguments as setClipOptions. Unlike setClipOptions, the engine's bool result
		/// is returned to the caller.
		/// </summary>
		public virtual bool setNextClipOptions(short signIndex, short layerIndex, bool audio_enabled, int loops, bool autostart, bool autoclose, bool rewind) { lock (ocx) return ocx.setNextClipOptions(signIndex, layerIndex, audio_enabled, loops, autostart, autoclose, rewind); }
		public virtual double getClipDuration(short signIndex, short layerIndex, bool program) { lock (ocx) return ocx.getClipDuration(signIndex, layerIndex, program); }
		public virtual bool setBitmap(short signIndex, short layerIndex, long hBitmap) { lock (ocx) return ocx.setBitmap(signIndex, layerIndex, hBitmap); }
		public virtual string getClipFileName(short signIndex, short layerIndex) { lock (ocx) return ocx.getClipFileName(signIndex, layerIndex); }
		public virtual string getNextClipFileName(short signIndex, short layerIndex) { lock (ocx) return ocx.getNextClipFileName(signIndex, layerIndex); }
		public virtual bool setSignBkColor(short signIndex, byte bkRed, byte bkGreen, byte bkBlue, byte bkAlpha) { lock (ocx) return ocx.setSignBkColor(signIndex, bkRed, bkGreen, bkBlue, bkAlpha); }
		public virtual int getClipNumLoops(short signIndex, short layerIndex) { lock (ocx) return ocx.getClipNumLoops(signIndex, layerIndex); }
		public virtual bool setClipNumLoops(short signIndex, short layerIndex, int loops) { lock (ocx) return ocx.setClipNumLoops(signIndex, layerIndex, loops); }
		public virtual bool setClipResizeOption(short signIndex, short layerIndex, int resizeOption, int numTiles) { lock (ocx) return ocx.setClipResizeOption(signIndex, layerIndex, resizeOption, numTiles); }
		public virtual bool setNextClipResizeOption(short signIndex, short layerIndex, int resizeOption, int numTiles) { lock (ocx) return ocx.setNextClipResizeOption(signIndex, layerIndex, resizeOption, numTiles); }
		/// <summary>
		/// The count returned here bounds the index given to GetCaptureDeviceName.
		/// </summary>
		public virtual short GetNumCaptureDevices() { lock (ocx) return ocx.GetNumCaptureDevices(); }
		/// <summary>
		/// friendlyName is passed by reference, so the name the engine fills in replaces the
		/// caller's string.
		/// </summary>
		public virtual bool GetCaptureDeviceName(short index, ref string friendlyName) { lock (ocx) return ocx.GetCaptureDeviceName(index, ref friendlyName); }
		public virtual bool setSectionName(short signIndex, short layerIndex, short sectionIndex, string sectionName) { lock (ocx) return ocx.setSectionName(signIndex, layerIndex, sectionIndex, sectionName); }
		public virtual bool openVideoDevice2(short signIndex, short layerIndex, string deviceName, bool deinterlace, short deinterlaceMethod, int capabilityId) { lock (ocx) return ocx.openVideoDevice2(signIndex, layerIndex, deviceName, deinterlace, deinterlaceMethod, capabilityId); }
		public virtual bool setSectionBkColor(short signIndex, short layerIndex, short sectionIndex, byte bkRed, byte bkGreen, byte bkBlue, byte bkAlpha) { lock (ocx) return ocx.setSectionBkColor(signIndex, layerIndex, sectionIndex, bkRed, bkGreen, bkBlue, bkAlpha); }
		public virtual short AddDecklinkVideoOut(long hWnd, string deviceName, int capabilityId, bool alphaKeyOut) { lock (ocx) return ocx.AddDecklinkVideoOut(hWnd, deviceName, capabilityId, alphaKeyOut); }
		/// <summary>
		/// rendererIndex is forwarded as given. This member does not check that the index came from
		/// one of the Add…VideoOut or AddProgramWindow calls.
		/// </summary>
		public virtual short setSignVideoOutRenderer(short signIndex, short rendererIndex) { lock (ocx) return ocx.setSignVideoOutRenderer(signIndex, rendererIndex); }
		/// <summary>
		/// All five ref arguments, including displayName, are written back through the same single
		/// locked call.
		/// </summary>
		public virtual int getDecklinkVideoOutResolution(string deviceName, int capabilityId, ref int Width, ref int Height, ref long frameDuration, ref long timeScale, ref string displayName) { lock (ocx) return ocx.getDecklinkVideoOutResolution(deviceName, capabilityId, ref Width, ref Height, ref frameDuration, ref timeScale, ref displayName); }
		public virtual string getAvailableTransitions() { lock (ocx) return ocx.getAvailableTransitions(); }
		public virtual bool setNextClipTransition(short signIndex, short layerIndex, string name, double duration) { lock (ocx) return ocx.setNextClipTransition(signIndex, layerIndex, name, duration); }
		public virtual string getAvailableEasingCurves() { lock (ocx) return ocx.getAvailableEasingCurves(); }
		public virtual bool setNextClipEasingCurve(short signIndex, short layerIndex, string name, double amplitude, double period, double overshoot) { lock (ocx) return ocx.setNextClipEasingCurve(signIndex, layerIndex, name, amplitude, period, overshoot); }
		public virtual bool setNextBitmap(short signIndex, short layerIndex, long hBitmap) { lock (ocx) return ocx.setNextBitmap(signIndex, layerIndex, hBitmap); }
		public virtual bool setSectionEasingCurve(short signIndex, short layerIndex, short sectionIndex, string name, double amplitude, double period, double overshoot) { lock (ocx) return ocx.setSectionEasingCurve(signIndex, layerIndex, sectionIndex, name, amplitude, period, overshoot); }
		public virtual bool moveSectionOutRect(short signIndex, short layerIndex, short sectionIndex, int left, int top, int Width, int Height, double duration) { lock (ocx) return ocx.moveSectionOutRect(signIndex, layerIndex, sectionIndex, left, top, Width, Height, duration); }
		/// <summary>
		/// The frame rate is forwarded as a numerator and denominator pair. For example, 25 and 1
		/// give 25 frames per second.
		/// </summary>
		public virtual bool SetTimerFrameRate(short signIndex, int nominator, int denominator) { lock (ocx) return ocx.SetTimerFrameRate(signIndex, nominator, denominator); }
		/// <summary>
		/// Another void forward: the engine call returns nothing, so there is no result to pass on.
		/// </summary>
		public virtual void setSignColorMask(short signIndex, byte red, byte green, byte blue, byte alpha) { lock (ocx) ocx.setSignColorMask(signIndex, red, green, blue, alpha); }
		/// <summary>
		/// The parameter name is kept exactly as it appears on the interface member.
		/// </summary>
		public virtual bool setSignBrightness(short signIndex, float brighness) { lock (ocx) return ocx.setSignBrightness(signIndex, brighness); }
		public virtual bool playNextClip(short signIndex, short layerIndex) { lock (ocx) return ocx.playNextClip(signIndex, layerIndex); }
		public virtual short getCurrentClipStatus(short signIndex, short layerIndex) { lock (ocx) return ocx.getCurrentClipStatus(signIndex, layerIndex); }
		public virtual short getNextClipStatus(short signIndex, short layerIndex) { lock (ocx) return ocx.getNextClipStatus(signIndex, layerIndex); }
		/// <summary>
		/// Brightness and duration are single-precision floats here, where most other durations in
		/// this class are doubles.
		/// </summary>
		public virtual bool fadeSignBrightness(short signIndex, float brightness, float duration) { lock (ocx) return ocx.fadeSignBrightness(signIndex, brightness, duration); }
		public virtual string getVideoSignalFormat(short signIndex, short layerIndex) { lock (ocx) return ocx.getVideoSignalFormat(signIndex, layerIndex); }
		/// <summary>
		/// AddProgramWindow2 takes the frame rate as one double, while AddProgramWindow3 takes it
		/// as an integer ratio. For example, the ratio 30000 over 1001 is exact, but the double
		/// 29.97 is only close to it.
		/// </summary>
		public virtual short AddProgramWindow2(long hWnd, bool useVsync, double frameRate) { lock (ocx) return ocx.AddProgramWindow2(hWnd, useVsync, frameRate); }
		public virtual short AddProgramWindow3(long hWnd, bool useVsync, int fpsNominator, int fpsDenominator) { lock (ocx) return ocx.AddProgramWindow3(hWnd, useVsync, fpsNominator, fpsDenominator); }
		/// <summary>
		/// Forwards to the engine's preview-sign call, whose count is read by getPreviewSignCount
		/// rather than getSignCount.
		/// </summary>
		public virtual short AddPreviewSign(uint Width, uint Height) { lock (ocx) return ocx.AddPreviewSign(Width, Height); }
		public virtual int getPreviewSignCount() { lock (ocx) return ocx.getPreviewSignCount(); }
		public virtual short AddDecklinkVideoOutKeyer(long hWnd, string deviceName, int capabilityId, bool isExternal) { lock (ocx) return ocx.AddDecklinkVideoOutKeyer(hWnd, deviceName, capabilityId, isExternal); }
		public virtual short AddNdiVideoOut(long hWnd, string outputName, int Width, int Height, int fpsNominator, int fpsDenominator, bool alphaKeyOut) { lock (ocx) return ocx.AddNdiVideoOut(hWnd, outputName, Width, Height, fpsNominator, fpsDenominator, alphaKeyOut); }
		public virtual bool setRendererBkColor(short rendererIndex, byte red, byte green, byte blue, byte alpha) { lock (ocx) return ocx.setRendererBkColor(rendererIndex, red, green, blue, alpha); }
		/// <summary>
		/// The DateTime and the millisecond timeout are passed on unchanged; no time-zone
		/// conversion is done here. For example, a timeout of 5000 is five seconds. The result is a
		/// short code, not a bool.
		/// </summary>
		public virtual short openClipTimeOnTarget(short signIndex, short layerIndex, string fileName, System.DateTime dateTime, long timeOutMs, short option) { lock (ocx) return ocx.openClipTimeOnTarget(signIndex, layerIndex, fileName, dateTime, timeOutMs, option); }
		/// <summary>
		/// The three HTML members forward to the interface members that carry DispIds 84 to 86.
		/// </summary>
		public virtual bool openHTML(short signIndex, short layerIndex, string url) { lock (ocx) return ocx.openHTML(signIndex, layerIndex, url); }
		public virtual bool closeHTML(short signIndex, short layerIndex) { lock (ocx) return ocx.closeHTML(signIndex, layerIndex); }
		/// <summary>
		/// json is passed to the engine as the caller's string, without any parsing or checking
		/// here.
		/// </summary>
		public virtual bool updateHTML(short signIndex, short layerIndex, string json) { lock (ocx) return ocx.updateHTML(signIndex, layerIndex, json); }
	}
}
