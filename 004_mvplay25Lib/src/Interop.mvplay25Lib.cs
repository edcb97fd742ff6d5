/*
 * Declares a hidden COM event sink class and an internal provider that wraps a COM object's
 * IConnectionPointContainer. The constructor only casts and stores the container; Init later asks
 * it for the connection point matching a fixed interface id and starts an empty list of sink
 * helpers.
 */
using System;
using System.Collections;
using System.Security;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
namespace mvplay25Lib {
	//
	// Type mvplay25Lib._Dmvplay2Events_SinkHelper
	//
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public sealed class _Dmvplay2Events_SinkHelper : _Dmvplay2Events {
		public int m_dwCookie;
		internal _Dmvplay2Events_SinkHelper() {
			this.m_dwCookie = 0;
			return;
		}
	}
	//
	// Type mvplay25Lib._Dmvplay2Events_EventProvider
	//
	internal sealed partial class _Dmvplay2Events_EventProvider : IDisposable, _Dmvplay2Events_Event {
		private IConnectionPointContainer m_ConnectionPointContainer;
		private ArrayList m_aEventSinkHelpers;
		private IConnectionPoint m_ConnectionPoint;
		private void Init() {
			IConnectionPoint connectionPoint = null;
			Guid riid = new Guid(new byte[] { 176, 108, 104, 210, 45, 136, 128, 73, 186, 199, 249, 218, 221, 209, 46, 176 });
			m_ConnectionPointContainer.FindConnectionPoint(ref riid, out connectionPoint);
			this.m_ConnectionPoint = connectionPoint;
			// Each call to Init replaces the list, dropping any helpers held before.
			this.m_aEventSinkHelpers = new ArrayList();
		}
		public _Dmvplay2Events_EventProvider(object connectionPointContainer) {
			// The cast throws InvalidCastException when the object does not implement
			// IConnectionPointContainer.
			this.m_ConnectionPointContainer = (IConnectionPointContainer)connectionPointContainer;
		}
		public void Dispose() {
			this.Finalize();
			// Suppressing finalization afterwards keeps the garbage collector from running the
			// same cleanup again.
			GC.SuppressFinalize(this);
		}
	}
}
