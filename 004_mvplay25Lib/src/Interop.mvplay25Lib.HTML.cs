using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace mvplay25Lib
{
    /// <summary>
    /// The HTML layer calls that the program makes (frmEMPTY) and the rest of the interface does not
    /// declare. Their DispIds are not in the declarations at hand; they take the numbers after the
    /// last one (83).
    /// </summary>
    public partial interface _Dmvplay2
    {
        [DispId(84)]
        [return: MarshalAs(UnmanagedType.VariantBool)]
        [MethodImpl(MethodImplOptions.PreserveSig)]
        bool openHTML([MarshalAs(UnmanagedType.I2)] short signIndex, [MarshalAs(UnmanagedType.I2)] short layerIndex, [MarshalAs(UnmanagedType.BStr)] string url);

        [DispId(85)]
        [return: MarshalAs(UnmanagedType.VariantBool)]
        [MethodImpl(MethodImplOptions.PreserveSig)]
        bool closeHTML([MarshalAs(UnmanagedType.I2)] short signIndex, [MarshalAs(UnmanagedType.I2)] short layerIndex);

        [DispId(86)]
        [return: MarshalAs(UnmanagedType.VariantBool)]
        [MethodImpl(MethodImplOptions.PreserveSig)]
        bool updateHTML([MarshalAs(UnmanagedType.I2)] short signIndex, [MarshalAs(UnmanagedType.I2)] short layerIndex, [MarshalAs(UnmanagedType.BStr)] string json);
    }

    public partial class mvplay25Class
    {
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(84)]
        public virtual extern bool openHTML(short signIndex, short layerIndex, [MarshalAs(UnmanagedType.BStr)] string url);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(85)]
        public virtual extern bool closeHTML(short signIndex, short layerIndex);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(86)]
        public virtual extern bool updateHTML(short signIndex, short layerIndex, [MarshalAs(UnmanagedType.BStr)] string json);
    }
}
