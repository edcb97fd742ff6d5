using System.Runtime.InteropServices;
using System.Threading;

namespace mvplay25Lib
{
    /// <summary>
    /// The control's event dispinterface (the connection point that the event provider looks up by
    /// this GUID). It declares no events: the sink helper and the control's event multicaster
    /// implement it with no members, and the program handles no event of the control.
    /// </summary>
    [ComImport]
    [Guid("D2686CB0-882D-4980-BAC7-F9DADDD12EB0")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface _Dmvplay2Events
    {
    }

    /// <summary>
    /// The .NET event side of _Dmvplay2Events; its add/remove calls go through
    /// _Dmvplay2Events_EventProvider.
    /// </summary>
    [ComEventInterface(typeof(_Dmvplay2Events), typeof(_Dmvplay2Events_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface _Dmvplay2Events_Event
    {
    }

    /// <summary>
    /// The coclass interface: the default interface _Dmvplay2 with the events, made with
    /// mvplay25Class.
    /// </summary>
    [ComImport]
    [Guid("4937F212-5257-4A16-8853-2649D47FA888")]
    [CoClass(typeof(mvplay25Class))]
    public interface mvplay25 : _Dmvplay2, _Dmvplay2Events_Event
    {
    }

    internal sealed partial class _Dmvplay2Events_EventProvider
    {
        /// <summary>
        /// Unadvises every sink still registered and releases the connection point.
        /// </summary>
#pragma warning disable CS0465 // Dispose calls this Finalize by name.
        public void Finalize()
        {
            Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint != null)
                {
                    foreach (_Dmvplay2Events_SinkHelper sink in m_aEventSinkHelpers)
                        m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                    m_aEventSinkHelpers.Clear();
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                    m_ConnectionPoint = null;
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }
#pragma warning restore CS0465
    }
}
