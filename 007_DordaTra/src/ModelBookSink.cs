/*
 * Forwards events from a COM source to .NET delegates through the connection-point protocol. On
 * the first handler added, the provider gets one connection point from the source's container.
 * Each add makes a new sink helper that holds the delegate, advises it and stores the returned
 * cookie. Each remove finds the helper by delegate and unadvises it by that cookie. When the last
 * helper goes, the connection point is released. Add and remove calls lock the provider instance,
 * so they run one at a time.
 */
using System;
using System.Runtime.InteropServices;

namespace DordaTra
{
	/// <summary>
	/// Sink handed to the connection point. The source calls it through the event interface, and
	/// the provider fills one delegate per instance. ClassInterfaceType.None means COM sees only
	/// the implemented interface.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public sealed class DModelBookEvents_SinkHelper: DModelBookEvents
	{
		/// <summary>
		/// Cookie returned by Advise for this helper; Unadvise needs it to drop exactly this sink.
		/// </summary>
		public int m_dwCookie;
		public DModelBookEvents_CloseEventHandler m_CloseDelegate;
		public DModelBookEvents_OpenEventHandler m_OpenDelegate;
		public DModelBookEvents_saveEventHandler m_saveDelegate;

		/// <summary>
		/// The source calls every advised helper, so helpers made for Open or save skip this call.
		/// Cancel is passed by reference, so a value the handler sets flows back to the source.
		/// </summary>
		public void Close(ref bool Cancel)
		{
			if(m_CloseDelegate != null)
				m_CloseDelegate(ref Cancel);
		}

		public void Open()
		{
			if(m_OpenDelegate != null)
				m_OpenDelegate();
		}

		public void save()
		{
			if(m_saveDelegate != null)
				m_saveDelegate();
		}


		internal DModelBookEvents_SinkHelper()
		{
			m_dwCookie = 0;
			m_CloseDelegate = null;
			m_OpenDelegate = null;
			m_saveDelegate = null;
		}
	};

	sealed partial class DModelBookEvents_EventProvider: DModelBookEvents_Event, IDisposable
	{
		System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
		/// <summary>
		/// Advised helpers in add order. This is null before the first add and after the last
		/// remove.
		/// </summary>
		System.Collections.ArrayList m_aEventSinkHelpers;
		System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

		/// <summary>
		/// Runs lazily from an add when no connection point is held. It fetches the connection
		/// point for the interface named by the GUID below and starts an empty list.
		/// </summary>
		private void Init()
		{
			System.Runtime.InteropServices.ComTypes.IConnectionPoint tmp = null;
			Guid g = new Guid(new byte[]{0x8, 0x50, 0xe0, 0x3d, 0x2d, 0x92, 0xcf, 0x11, 0xac, 0x2e, 0x0, 0xa0, 0x24, 0x58, 0x1e, 0x5c});
			m_ConnectionPointContainer.FindConnectionPoint(ref g, out tmp);
			m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint) tmp;
			m_aEventSinkHelpers = new System.Collections.ArrayList(); 
		}

		public void add_Close(DModelBookEvents_CloseEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
					Init();
		
				DModelBookEvents_SinkHelper helper = new DModelBookEvents_SinkHelper();
				int cookie = 0;
				// Advise runs before the helper is listed, so if it throws, nothing is added and
				// the finally block still releases the lock.
				m_ConnectionPoint.Advise(helper, out cookie);
				helper.m_dwCookie = cookie;
				helper.m_CloseDelegate = h;
				m_aEventSinkHelpers.Add(helper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Removes only the first helper whose Close delegate equals h (same target and method).
		/// Adding one delegate twice therefore needs two removes. With no list or no match, nothing
		/// happens.
		/// </summary>
		public void remove_Close(DModelBookEvents_CloseEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_aEventSinkHelpers != null)
				{
					int size = m_aEventSinkHelpers.Count;
					for(int index = 0 ; index < size ; index++)
					{
						DModelBookEvents_SinkHelper helper = (DModelBookEvents_SinkHelper) m_aEventSinkHelpers[index];
						if(helper.m_CloseDelegate != null && helper.m_CloseDelegate.Equals(h))
						{
							m_aEventSinkHelpers.RemoveAt(index);
							m_ConnectionPoint.Unadvise(helper.m_dwCookie);
							// size is the count before RemoveAt, so 1 means the list just emptied.
							// Both fields are reset so the next add calls Init again.
							if(size <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		public void add_Open(DModelBookEvents_OpenEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
					Init();
		
				DModelBookEvents_SinkHelper helper = new DModelBookEvents_SinkHelper();
				int cookie = 0;
				m_ConnectionPoint.Advise(helper, out cookie);
				helper.m_dwCookie = cookie;
				helper.m_OpenDelegate = h;
				m_aEventSinkHelpers.Add(helper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		public void remove_Open(DModelBookEvents_OpenEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_aEventSinkHelpers != null)
				{
					int size = m_aEventSinkHelpers.Count;
					for(int index = 0 ; index < size ; index++)
					{
						DModelBookEvents_SinkHelper helper = (DModelBookEvents_SinkHelper) m_aEventSinkHelpers[index];
						if(helper.m_OpenDelegate != null && helper.m_OpenDelegate.Equals(h))
						{
							m_aEventSinkHelpers.RemoveAt(index);
							m_ConnectionPoint.Unadvise(helper.m_dwCookie);
							if(size <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		public void add_save(DModelBookEvents_saveEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
					Init();
		
				DModelBookEvents_SinkHelper helper = new DModelBookEvents_SinkHelper();
				int cookie = 0;
				m_ConnectionPoint.Advise(helper, out cookie);
				helper.m_dwCookie = cookie;
				helper.m_saveDelegate = h;
				m_aEventSinkHelpers.Add(helper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		public void remove_save(DModelBookEvents_saveEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_aEventSinkHelpers != null)
				{
					int size = m_aEventSinkHelpers.Count;
					for(int index = 0 ; index < size ; index++)
					{
						DModelBookEvents_SinkHelper helper = (DModelBookEvents_SinkHelper) m_aEventSinkHelpers[index];
						if(helper.m_saveDelegate != null && helper.m_saveDelegate.Equals(h))
						{
							m_aEventSinkHelpers.RemoveAt(index);
							m_ConnectionPoint.Unadvise(helper.m_dwCookie);
							if(size <= 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}


		/// <summary>
		/// The container must cast to IConnectionPointContainer or this throws. No connection is
		/// made until a handler is added.
		/// </summary>
		public DModelBookEvents_EventProvider(object container) 
		{
			m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer) container;		  
		}

		/// <summary>
		/// Runs the class's Finalize method, then tells the garbage collector not to finalize this
		/// instance again.
		/// </summary>
		public void Dispose()
		{
			Finalize();
			GC.SuppressFinalize(this);
		}
	};
}
