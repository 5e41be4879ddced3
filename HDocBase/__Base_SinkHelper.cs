/*
 * Receives the component's outgoing __Base calls: BackgroundProcessing invokes the stored delegate
 * when one is set and otherwise does nothing, and m_dwCookie starts at zero.
 */
using System.Runtime.InteropServices;

namespace HDocBase
{
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public sealed class __Base_SinkHelper : __Base
	{
		public int m_dwCookie;
		public __Base_BackgroundProcessingEventHandler m_BackgroundProcessingDelegate;

		public void BackgroundProcessing()
		{
			if (m_BackgroundProcessingDelegate != null) m_BackgroundProcessingDelegate();
			return;
		}

		internal __Base_SinkHelper()
		{
			m_dwCookie = 0;
			m_BackgroundProcessingDelegate = null;
		}
	}
}
