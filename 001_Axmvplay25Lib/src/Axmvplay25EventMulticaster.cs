/*
 * Implements the player's COM event interface and keeps the control passed in at construction.
 */
using System.Windows.Forms;
using System.Runtime.InteropServices;

namespace Axmvplay25Lib
{
	/// <summary>
	/// No generated class interface, so COM sees only the implemented event interface.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	public class Axmvplay25EventMulticaster : mvplay25Lib._Dmvplay2Events
	{
		private Axmvplay25 parent;

		public Axmvplay25EventMulticaster(Axmvplay25 parent)
		{
			this.parent = parent;
		}
	}
}
