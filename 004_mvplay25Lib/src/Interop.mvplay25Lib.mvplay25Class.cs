/*
 * Exposes a registered COM media-playback component to managed code as a class whose members have
 * no bodies and forward every call to the native object by dispatch ID. Content is addressed by a
 * nested index path: a sign is created with a pixel size, layers are added to a sign, and sections
 * are added to a layer, so most members take signIndex, then layerIndex, then sectionIndex.
 * Because adding a layer needs a sign index and adding a section needs both, creation has to run
 * sign, then layer, then section. Clips, bitmaps and capture devices are opened onto a sign and
 * layer, and many settings come in pairs where the plain form targets the current item and a Next
 * form targets the item queued after it. Output targets such as program windows, Decklink and NDI
 * outputs are added by separate calls that take a window handle. Constructing the class creates
 * the COM object, which throws a COMException if the component is not registered.
 */
namespace mvplay25Lib
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// Runtime-callable wrapper: ComImport means every extern member below is dispatched to the
    /// registered COM object with this GUID, so the GUID and DispIds must match the registered
    /// component exactly or calls bind to the wrong member or fail.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("68A2147E-ED1C-4718-B109-EE1E55056EF1")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(((short)(0)))]
    [System.Runtime.InteropServices.ComSourceInterfacesAttribute("mvplay25Lib._Dmvplay2Events\0\0")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(34)))]
    public partial class mvplay25Class : _Dmvplay2, mvplay25, _Dmvplay2Events_Event
    {
        
        /// <summary>
        /// PreserveSig applies to every member here: a failing HRESULT is not turned into an
        /// exception, so callers must check the returned bool, index or string for failure.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(-552)]
        public virtual extern  void AboutBox();

        /// <summary>
        /// The control is marshaled as a raw IUnknown pointer, so it must be an object COM can
        /// expose that way. The unusual capitalisation must stay, because the class member has to
        /// match the _Dmvplay2 member it implements by name.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        public virtual extern int SetPreviewCOntrol([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IUnknown)] object control);

        /// <summary>
        /// Width and Height are unsigned, so negative sizes cannot be passed. Only a short comes
        /// back, and every other member takes signIndex as a short, so sign indices above 32767
        /// cannot be addressed.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        public virtual extern short AddSign(uint Width, uint Height);

        /// <summary>
        /// After the owning sign and layer come two rectangles in the same left, top, width, height
        /// order: the first four ints are the in rectangle and the last four the out rectangle. For
        /// example, an in area of 1920×1080 at 0,0 placed at 960,0 with size 960×540 is passed as
        /// 0,0,1920,1080,960,0,960,540.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        public virtual extern short AddSection(short signIndex, short layerIndex, int inRectLeft, int inRectTop, int inRectWidth, int inRectHeight, int outRectLeft, int outRectTop, int outRectWidth, int outRectHeight);

        /// <summary>
        /// The sign index must already exist, so AddSign has to run first. The name crosses as a
        /// BSTR and can be read back with getLayerName or changed with setLayerName.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        public virtual extern short AddLayer(short signIndex, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string layerName);

        /// <summary>
        /// Counts the layers of a single sign. It is used together with getLayerName when listing a
        /// sign's layers.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        public virtual extern short getNumLayers(short signIndex);

        /// <summary>
        /// The returned BSTR is converted into a new managed string by the marshaler, so the caller
        /// gets an ordinary string and frees nothing by hand.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string getLayerName(short signIndex, short layerIndex);

        /// <summary>
        /// Failure shows up only as a false result. The name is sent as a BSTR and is read back by
        /// getSignName.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(8)]
        public virtual extern bool setSignName(short signIndex, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string signName);

        /// <summary>
        /// Takes only the sign index, because names are held per sign. Layers and sections have
        /// their own name getters.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(9)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string getSignName(short signIndex);

        /// <summary>
        /// Returns an int while sign indices are shorts, so a count above 32767 cannot be walked
        /// with the other members. Preview signs are counted separately by getPreviewSignCount.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(10)]
        public virtual extern int getSignCount();

        /// <summary>
        /// Width and Height are ref ints that the component fills in. C# requires them to be
        /// assigned before the call, and the bool result should be checked before their values are
        /// used. They come back as int, although AddSign took them as uint.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(11)]
        public virtual extern bool getSignSize(short signIndex, ref int Width, ref int Height);

        /// <summary>
        /// Needs both the sign and layer indices, because sections belong to a layer and not
        /// directly to a sign.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(12)]
        public virtual extern short getNumSections(short signIndex, short layerIndex);

        /// <summary>
        /// The four ref ints come back in the same left, top, width, height order as the first
        /// rectangle given to AddSection.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(13)]
        public virtual extern bool getSectionInRect(short signIndex, short layerIndex, short sectionIndex, ref int left, ref int top, ref int Width, ref int Height);

        /// <summary>
        /// Mirrors getSectionInRect for the second, out rectangle of AddSection, with the same
        /// order of the four ref values.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(14)]
        public virtual extern bool getSectionOutRect(short signIndex, short layerIndex, short sectionIndex, ref int left, ref int top, ref int Width, ref int Height);

        /// <summary>
        /// Takes the rectangle by value in left, top, width, height order. For example,
        /// 0,0,1280,720 selects the top-left 1280×720 area as the in rectangle.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(15)]
        public virtual extern bool setSectionInRect(short signIndex, short layerIndex, short sectionIndex, int left, int top, int Width, int Height);

        /// <summary>
        /// Applies the out rectangle directly. moveSectionOutRect takes the same four values plus a
        /// duration.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(16)]
        public virtual extern bool setSectionOutRect(short signIndex, short layerIndex, short sectionIndex, int left, int top, int Width, int Height);

        /// <summary>
        /// The file name crosses as a BSTR. The same sign and layer pair then addresses the clip in
        /// playClip, pauseClip, stopClip and closeClip.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(17)]
        public virtual extern bool openClip(short signIndex, short layerIndex, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string fileName);

        /// <summary>
        /// The window handle is a 64-bit long here, so a managed IntPtr such as a form's Handle
        /// must be passed as Handle.ToInt64(). The bool is marshaled as a COM boolean by default.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(18)]
        public virtual extern short AddProgramWindow(long hWnd, bool vsync);

        /// <summary>
        /// Identifies the window by its handle rather than by the short returned from
        /// AddProgramWindow, so the caller must keep the handle value.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(19)]
        public virtual extern short setSignProgramWindow(short signIndex, long hWnd);

        /// <summary>
        /// Works on the clip that openClip placed on this sign and layer. The bool is the only
        /// report of whether it started.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(20)]
        public virtual extern bool playClip(short signIndex, short layerIndex);

        /// <summary>
        /// Uses the same sign and layer address as playClip. A false result is the only sign of
        /// failure.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(21)]
        public virtual extern bool pauseClip(short signIndex, short layerIndex);

        /// <summary>
        /// Shares the address scheme of the other transport calls. Like them, it returns a bool
        /// rather than throwing.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(22)]
        public virtual extern bool stopClip(short signIndex, short layerIndex);

        /// <summary>
        /// Closes the layer's clip. The open, play, pause and stop calls all address it by the same
        /// sign and layer pair.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(23)]
        public virtual extern bool closeClip(short signIndex, short layerIndex);

        /// <summary>
        /// The program flag selects which of two readings is returned for the same layer.
        /// setClipPosition and getClipDuration take the same flag, so pass the same value when
        /// combining them. For example, a position of 12.5 with a duration of 50 gives a progress
        /// fraction of 0.25.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(24)]
        public virtual extern double getClipPosition(short signIndex, short layerIndex, bool program);

        /// <summary>
        /// The position is a double in the same units that getClipPosition returns for the same
        /// program flag.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(25)]
        public virtual extern bool setClipPosition(short signIndex, short layerIndex, double position, bool program);

        /// <summary>
        /// Returns void, so unlike setNextClipOptions there is no success flag. The five settings
        /// are positional: audio_enabled, loops, autostart, autoclose, rewind. The four bools are
        /// easy to swap by mistake.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(26)]
        public virtual extern void setClipOptions(short signIndex, short layerIndex, bool audio_enabled, int loops, bool autostart, bool autoclose, bool rewind);

        /// <summary>
        /// Has the same parameter list and order as setClipOptions but targets the next clip and
        /// returns a bool.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(27)]
        public virtual extern bool setNextClipOptions(short signIndex, short layerIndex, bool audio_enabled, int loops, bool autostart, bool autoclose, bool rewind);

        /// <summary>
        /// Read with the same program flag as getClipPosition so that both values refer to the same
        /// reading.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(28)]
        public virtual extern double getClipDuration(short signIndex, short layerIndex, bool program);

        /// <summary>
        /// Only the handle's numeric value crosses the call as a 64-bit long. For example, a handle
        /// from Bitmap.GetHbitmap() is passed with ToInt64(), and marshaling neither copies nor
        /// frees the bitmap.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(29)]
        public virtual extern bool setBitmap(short signIndex, short layerIndex, long hBitmap);

        /// <summary>
        /// Returns the current clip's file name as a new managed string converted from the BSTR.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(30)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string getClipFileName(short signIndex, short layerIndex);

        /// <summary>
        /// The Next counterpart of getClipFileName, reporting the file queued after the current
        /// clip.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(31)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string getNextClipFileName(short signIndex, short layerIndex);

        /// <summary>
        /// Each channel is a byte, so values run 0 to 255. Channel order is red, green, blue,
        /// alpha; for example, 255,0,0,255 gives red with the highest alpha value.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(32)]
        public virtual extern bool setSignBkColor(short signIndex, byte bkRed, byte bkGreen, byte bkBlue, byte bkAlpha);

        /// <summary>
        /// Reads the loop count of the current clip as an int, the same type that setClipNumLoops
        /// takes.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(33)]
        public virtual extern int getClipNumLoops(short signIndex, short layerIndex);

        /// <summary>
        /// The Next counterpart of getClipNumLoops, for the queued clip.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(34)]
        public virtual extern int getNextClipNumLoops(short signIndex, short layerIndex);

        /// <summary>
        /// Returns a bool, unlike setClipOptions, which also carries loops but reports nothing.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(35)]
        public virtual extern bool setClipNumLoops(short signIndex, short layerIndex, int loops);

        /// <summary>
        /// Changes only the loop count of the queued clip, without resending the other options of
        /// setNextClipOptions.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(36)]
        public virtual extern bool setNextClipNumLoops(short signIndex, short layerIndex, int loops);

        /// <summary>
        /// The appear and disappear effects are plain ints. The three double durations follow in
        /// time order: appear, hold, disappear. For example, 0.5, 3.0 and 0.5 add up to 4.0 in
        /// total.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(37)]
        public virtual extern bool showBitmap(short signIndex, short layerIndex, int appear_effect, int disappear_effect, double appear_duration, double hold_duration, double disappear_duration);

        /// <summary>
        /// Takes only the sign and layer, so no durations are given here, unlike showBitmap.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(38)]
        public virtual extern bool hideBitmap(short signIndex, short layerIndex);

        /// <summary>
        /// resizeOption and numTiles are both plain ints passed through unchanged.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(39)]
        public virtual extern bool setClipResizeOption(short signIndex, short layerIndex, int resizeOption, int numTiles);

        /// <summary>
        /// The Next counterpart of setClipResizeOption, with the same two int settings.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(40)]
        public virtual extern bool setNextClipResizeOption(short signIndex, short layerIndex, int resizeOption, int numTiles);

        /// <summary>
        /// Renames an existing layer. The name crosses as a BSTR, as it does in AddLayer.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(41)]
        public virtual extern bool setLayerName(short signIndex, short layerIndex, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string layerName);

        /// <summary>
        /// Returns a short count of capture devices. GetCaptureDeviceName takes an index of the
        /// same type.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(42)]
        public virtual extern short GetNumCaptureDevices();

        /// <summary>
        /// friendlyName is a ref BSTR, so the variable must be assigned before the call. On return
        /// it holds the new string the component wrote; check the bool result first.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(43)]
        public virtual extern bool GetCaptureDeviceName(short index, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string friendlyName);

        /// <summary>
        /// The device is chosen by a name string, not by the index used in GetCaptureDeviceName,
        /// and is opened onto a sign and layer like a clip.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(44)]
        public virtual extern bool openVideoDevice(short signIndex, short layerIndex, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string deviceName);

        /// <summary>
        /// Addresses a section by its full path of sign, layer and section index.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(45)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string getSectionName(short signIndex, short layerIndex, short sectionIndex);

        /// <summary>
        /// The name is sent as a BSTR and read back with getSectionName using the same three
        /// indices.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(46)]
        public virtual extern bool setSectionName(short signIndex, short layerIndex, short sectionIndex, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string sectionName);

        /// <summary>
        /// Extends openVideoDevice with deinterlace settings and a capabilityId, all passed through
        /// as given.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(47)]
        public virtual extern bool openVideoDevice2(short signIndex, short layerIndex, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string deviceName, bool deinterlace, short deinterlaceMethod, int capabilityId);

        /// <summary>
        /// Alpha is a byte, so it runs from 0 to 255; for example, 128 is roughly halfway.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(48)]
        public virtual extern bool setLayerAlpha(short signIndex, short layerIndex, byte alpha);

        /// <summary>
        /// Addresses a device by a short index rather than by sign and layer, so it is not tied to
        /// any layer.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(49)]
        public virtual extern bool setVideoDeviceDeinterlace(short devideIndex, bool enabled, short method);

        /// <summary>
        /// Uses the same red, green, blue, alpha byte order as setSignBkColor, but applies to one
        /// layer.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(50)]
        public virtual extern bool setLayerBkColor(short signIndex, short layerIndex, byte bkRed, byte bkGreen, byte bkBlue, byte bkAlpha);

        /// <summary>
        /// Same channel order again, addressed down to a single section.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(51)]
        public virtual extern bool setSectionBkColor(short signIndex, short layerIndex, short sectionIndex, byte bkRed, byte bkGreen, byte bkBlue, byte bkAlpha);

        /// <summary>
        /// The window handle is a 64-bit long, as in AddProgramWindow. A short comes back.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(52)]
        public virtual extern short AddDecklinkVideoOut(long hWnd, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string deviceName, int capabilityId, bool alphaKeyOut);

        /// <summary>
        /// Takes a short rendererIndex next to the sign index and returns a short.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(53)]
        public virtual extern short setSignVideoOutRenderer(short signIndex, short rendererIndex);

        /// <summary>
        /// The six ref parameters are all filled by the component, and each must be assigned before
        /// the call. frameDuration and timeScale come back as two 64-bit integers, so a frame rate
        /// can be kept as an exact ratio rather than a rounded double.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(54)]
        public virtual extern int getDecklinkVideoOutResolution([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string deviceName, int capabilityId, ref int Width, ref int Height, ref long frameDuration, ref long timeScale, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string displayName);

        /// <summary>
        /// Progress is a single-precision float, unlike the double durations used elsewhere.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(55)]
        public virtual extern bool SetEffectProgress(short signIndex, short layerIndex, float progress);

        /// <summary>
        /// Returns a single string. The name passed to setNextClipTransition is a string of the
        /// same kind.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(56)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string getAvailableTransitions();

        /// <summary>
        /// Sets the transition by name, with a double duration, for the clip queued next.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(57)]
        public virtual extern bool setNextClipTransition(short signIndex, short layerIndex, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string name, double duration);

        /// <summary>
        /// Like getAvailableTransitions, it returns one string for the caller to read.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(58)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string getAvailableEasingCurves();

        /// <summary>
        /// amplitude, period and overshoot are all doubles and positional, so their order must be
        /// kept.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(59)]
        public virtual extern bool setNextClipEasingCurve(short signIndex, short layerIndex, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string name, double amplitude, double period, double overshoot);

        /// <summary>
        /// The Next counterpart of setBitmap. The handle again crosses only as a 64-bit value.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(60)]
        public virtual extern bool setNextBitmap(short signIndex, short layerIndex, long hBitmap);

        /// <summary>
        /// Takes the same name and three curve values as setNextClipEasingCurve, addressed to one
        /// section.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(61)]
        public virtual extern bool setSectionEasingCurve(short signIndex, short layerIndex, short sectionIndex, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string name, double amplitude, double period, double overshoot);

        /// <summary>
        /// Same rectangle order as setSectionOutRect plus a double duration.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(62)]
        public virtual extern bool moveSectionOutRect(short signIndex, short layerIndex, short sectionIndex, int left, int top, int Width, int Height, double duration);

        /// <summary>
        /// Integer numerator and denominator keep rates exact. For example, 30000/1001 gives about
        /// 29.97, and 50/1 gives 50.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(63)]
        public virtual extern bool SetTimerFrameRate(short signIndex, int nominator, int denominator);

        /// <summary>
        /// Returns void, so there is no success report. The channel order is red, green, blue,
        /// alpha.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(64)]
        public virtual extern void setSignColorMask(short signIndex, byte red, byte green, byte blue, byte alpha);

        /// <summary>
        /// Brightness is a float. fadeSignBrightness takes the same value plus a duration.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(65)]
        public virtual extern bool setSignBrightness(short signIndex, float brighness);

        /// <summary>
        /// Starts the clip queued by the Next-form calls on this sign and layer.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(66)]
        public virtual extern bool playNextClip(short signIndex, short layerIndex);

        /// <summary>
        /// Returns a short status code for the current clip, passed through unchanged.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(67)]
        public virtual extern short getCurrentClipStatus(short signIndex, short layerIndex);

        /// <summary>
        /// The Next counterpart of getCurrentClipStatus, using the same short type.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(68)]
        public virtual extern short getNextClipStatus(short signIndex, short layerIndex);

        /// <summary>
        /// Both the target brightness and the duration are floats.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(69)]
        public virtual extern bool fadeSignBrightness(short signIndex, float brightness, float duration);

        /// <summary>
        /// Takes no sign index, so it applies to the whole component instance.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(70)]
        public virtual extern void setLoggingType(short type);

        /// <summary>
        /// Extends AddDecklinkVideoOut with an SDI audio flag and an options string sent as a BSTR.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(71)]
        public virtual extern short AddDecklinkVideoOut2(long hWnd, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string deviceName, int capabilityId, bool alphaKeyOut, bool sdiAudioOut, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string sdiAudioOptions);

        /// <summary>
        /// Returns the format as a new managed string for the given sign and layer.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(72)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string getVideoSignalFormat(short signIndex, short layerIndex);

        /// <summary>
        /// Adds a double frame rate to the parameters of AddProgramWindow.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(73)]
        public virtual extern short AddProgramWindow2(long hWnd, bool useVsync, double frameRate);

        /// <summary>
        /// Gives the frame rate as an integer ratio; for example, 60000/1001 gives about 59.94
        /// without rounding.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(74)]
        public virtual extern short AddProgramWindow3(long hWnd, bool useVsync, int fpsNominator, int fpsDenominator);

        /// <summary>
        /// Sizes are unsigned, as in AddSign. Preview signs are counted by getPreviewSignCount
        /// rather than getSignCount.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(75)]
        public virtual extern short AddPreviewSign(uint Width, uint Height);

        /// <summary>
        /// Returns an int count kept separate from getSignCount.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(76)]
        public virtual extern int getPreviewSignCount();

        /// <summary>
        /// The four doubles are positional: start, end, loop_start, loop_end.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(77)]
        public virtual extern bool setNextClipPositions(short signIndex, short layerIndex, double start, double end, double loop_start, double loop_end);

        /// <summary>
        /// Needs only the sign and layer; no position values are passed.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(78)]
        public virtual extern bool endClipLooping(short signIndex, short layerIndex);

        /// <summary>
        /// Takes the handle as a 64-bit long, the same as the other Decklink adders.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(79)]
        public virtual extern short AddDecklinkVideoOutKeyer(long hWnd, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string deviceName, int capabilityId, bool isExternal);

        /// <summary>
        /// Width and Height are signed ints here, unlike AddSign. The frame rate is an integer
        /// ratio, for example 25/1.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(80)]
        public virtual extern short AddNdiVideoOut(long hWnd, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string outputName, int Width, int Height, int fpsNominator, int fpsDenominator, bool alphaKeyOut);

        /// <summary>
        /// Addressed by a renderer index rather than a sign, with the usual red, green, blue, alpha
        /// byte order.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(81)]
        public virtual extern bool setRendererBkColor(short rendererIndex, byte red, byte green, byte blue, byte alpha);

        /// <summary>
        /// The isInput flag tells the component how to treat deviceName.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(82)]
        public virtual extern bool setPreviewWindowDevice(short signIndex, short layerIndex, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string deviceName, bool isInput);

        /// <summary>
        /// The DateTime is marshaled as an OLE Automation DATE, which does not carry DateTime.Kind,
        /// so the caller must settle whether it means local or UTC time. timeOutMs is a 64-bit
        /// value. Unlike openClip, it returns a short instead of a bool.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(83)]
        public virtual extern short openClipTimeOnTarget(short signIndex, short layerIndex, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string fileName, System.DateTime dateTime, long timeOutMs, short option);
    }
}
