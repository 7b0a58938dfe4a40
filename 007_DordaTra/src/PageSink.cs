/*
 * Connects .NET delegates to the ten events of a COM page event interface through the
 * connection-point protocol. The provider gets one connection point from the source's container on
 * the first subscription and keeps a list of sink helpers. Every subscription gets its own helper
 * and its own Advise cookie, and that helper fills only the delegate slot for its event. When the
 * source raises an event, it calls the matching method on every advised helper, and only helpers
 * with that slot set pass the call on. Removing the last helper releases the connection point, so
 * the next subscription starts afresh.
 */
using System;
using System.Runtime.InteropServices;

namespace DordaTra
{
	/// <summary>
	/// Sink exposed to the page event source. No class interface is generated, so COM sees only the
	/// implemented event interface, and the type is hidden from type library browsers.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public sealed class DPageEvents_SinkHelper: DPageEvents
	{
		/// <summary>
		/// Advise cookie for this helper's connection, kept so that Unadvise drops just this sink.
		/// </summary>
		public int m_dwCookie;
		/// <summary>
		/// One slot per event. The provider assigns one slot per helper and leaves the rest null,
		/// so events the helper was not made for are ignored.
		/// </summary>
		public DPageEvents_CloseEventHandler m_CloseDelegate;
		public DPageEvents_OpenEventHandler m_OpenDelegate;
		public DPageEvents_saveEventHandler m_saveDelegate;
		public DPageEvents_OnSelectionEventHandler m_OnSelectionDelegate;
		public DPageEvents_OnMButtonDblClickEventHandler m_OnMButtonDblClickDelegate;
		public DPageEvents_OnLButtonClickEventHandler m_OnLButtonClickDelegate;
		public DPageEvents_OnRButtonClickEventHandler m_OnRButtonClickDelegate;
		public DPageEvents_OnLButtonDblClickEventHandler m_OnLButtonDblClickDelegate;
		public DPageEvents_BeforeDropToSceneEventHandler m_BeforeDropToSceneDelegate;
		public DPageEvents_AfterDropToSceneEventHandler m_AfterDropToSceneDelegate;

		/// <summary>
		/// Close is the only event here that returns a value: the handler's result goes back to the
		/// source.
		/// </summary>
		public bool Close()
		{
			if(m_CloseDelegate != null)
				return m_CloseDelegate();
			// With no Close handler on this helper the answer is false. For example, a helper made
			// for OnSelection answers false to every Close.
			return false;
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

		/// <summary>
		/// Called on every helper when the source reports a selection. A helper made for another
		/// event has this slot null and returns at once.
		/// </summary>
		public void OnSelection()
		{
			if(m_OnSelectionDelegate != null)
				m_OnSelectionDelegate();
		}

		public void OnMButtonDblClick()
		{
			if(m_OnMButtonDblClickDelegate != null)
				m_OnMButtonDblClickDelegate();
		}

		public void OnLButtonClick()
		{
			if(m_OnLButtonClickDelegate != null)
				m_OnLButtonClickDelegate();
		}

		public void OnRButtonClick()
		{
			if(m_OnRButtonClickDelegate != null)
				m_OnRButtonClickDelegate();
		}

		public void OnLButtonDblClick()
		{
			if(m_OnLButtonDblClickDelegate != null)
				m_OnLButtonDblClickDelegate();
		}

		/// <summary>
		/// BeforeDropToScene and AfterDropToScene are separate calls, each checked only against its
		/// own slot.
		/// </summary>
		public void BeforeDropToScene()
		{
			if(m_BeforeDropToSceneDelegate != null)
				m_BeforeDropToSceneDelegate();
		}

		public void AfterDropToScene()
		{
			if(m_AfterDropToSceneDelegate != null)
				m_AfterDropToSceneDelegate();
		}


		/// <summary>
		/// Every slot starts null and the cookie at zero. Until the provider sets a slot after
		/// Advise, incoming events are dropped by the null checks.
		/// </summary>
		internal DPageEvents_SinkHelper()
		{
			m_dwCookie = 0;
			m_CloseDelegate = null;
			m_OpenDelegate = null;
			m_saveDelegate = null;
			m_OnSelectionDelegate = null;
			m_OnMButtonDblClickDelegate = null;
			m_OnLButtonClickDelegate = null;
			m_OnRButtonClickDelegate = null;
			m_OnLButtonDblClickDelegate = null;
			m_BeforeDropToSceneDelegate = null;
			m_AfterDropToSceneDelegate = null;
		}
	};

    sealed partial class DPageEvents_EventProvider : DPageEvents_Event, IDisposable
	{
		/// <summary>
		/// Container from the constructor; only Init consults it.
		/// </summary>
		System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
		/// <summary>
		/// Advised helpers in subscription order. This is null until the first add and again after
		/// the last helper is removed, which remove methods treat as nothing to do.
		/// </summary>
		System.Collections.ArrayList m_aEventSinkHelpers;
		/// <summary>
		/// Shared by all subscriptions. Null means Init must run before the next Advise.
		/// </summary>
		System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

		/// <summary>
		/// Finds the connection point for the page event interface named by the GUID below and
		/// creates a fresh helper list. Any failure from FindConnectionPoint propagates to the add
		/// method that called it.
		/// </summary>
		private void Init()
		{
            System.Runtime.InteropServices.ComTypes.IConnectionPoint tmp = null;
			Guid g = new Guid(new byte[]{0x4, 0x50, 0xe0, 0x3d, 0x2d, 0x92, 0xcf, 0x11, 0xac, 0x2e, 0x0, 0xa0, 0x24, 0x58, 0x1e, 0x5c});
			m_ConnectionPointContainer.FindConnectionPoint(ref g, out tmp);
			m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint) tmp;
			m_aEventSinkHelpers = new System.Collections.ArrayList(); 
		}

		/// <summary>
		/// Every add and remove locks the provider instance, so a concurrent add and remove cannot
		/// see a half-initialised connection point or list.
		/// </summary>
		public void add_Close(DPageEvents_CloseEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
					Init();
		
				DPageEvents_SinkHelper helper = new DPageEvents_SinkHelper();
				int cookie = 0;
				// Storing the cookie from Advise on the helper is what lets remove_Close undo this
				// connection later.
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
		/// Walks the list from the front and removes only the first helper whose Close slot equals
		/// h (same target and same method). Later duplicates stay connected until further calls
		/// remove them.
		/// </summary>
		public void remove_Close(DPageEvents_CloseEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_aEventSinkHelpers != null)
				{
					int size = m_aEventSinkHelpers.Count;
					for(int index = 0 ; index < size ; index++)
					{
						DPageEvents_SinkHelper helper = (DPageEvents_SinkHelper) m_aEventSinkHelpers[index];
						if(helper.m_CloseDelegate != null && helper.m_CloseDelegate.Equals(h))
						{
							m_aEventSinkHelpers.RemoveAt(index);
							m_ConnectionPoint.Unadvise(helper.m_dwCookie);
							// size holds the count taken before RemoveAt, so 1 means this was the
							// last helper. With three helpers, for example, this branch is skipped
							// and the connection point stays.
							if(size <= 1)
							{
								// Releasing the connection point and nulling both fields makes the
								// next add rerun Init and build a new list.
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							// Stops after one removal. This also keeps the loop from indexing past
							// the end of the list, which just shrank by one.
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

		public void add_Open(DPageEvents_OpenEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
					Init();
		
				DPageEvents_SinkHelper helper = new DPageEvents_SinkHelper();
				int cookie = 0;
				// If Advise throws, the helper is never listed and the finally block still exits
				// the monitor.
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

		public void remove_Open(DPageEvents_OpenEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_aEventSinkHelpers != null)
				{
					int size = m_aEventSinkHelpers.Count;
					for(int index = 0 ; index < size ; index++)
					{
						DPageEvents_SinkHelper helper = (DPageEvents_SinkHelper) m_aEventSinkHelpers[index];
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

		public void add_save(DPageEvents_saveEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
					Init();
		
				DPageEvents_SinkHelper helper = new DPageEvents_SinkHelper();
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

		public void remove_save(DPageEvents_saveEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_aEventSinkHelpers != null)
				{
					int size = m_aEventSinkHelpers.Count;
					for(int index = 0 ; index < size ; index++)
					{
						DPageEvents_SinkHelper helper = (DPageEvents_SinkHelper) m_aEventSinkHelpers[index];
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
		/// An OnSelection helper is advised on the same shared connection point as every other
		/// event's helpers.
		/// </summary>
		public void add_OnSelection(DPageEvents_OnSelectionEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
					Init();
		
				DPageEvents_SinkHelper helper = new DPageEvents_SinkHelper();
				int cookie = 0;
				m_ConnectionPoint.Advise(helper, out cookie);
				helper.m_dwCookie = cookie;
				helper.m_OnSelectionDelegate = h;
				m_aEventSinkHelpers.Add(helper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		public void remove_OnSelection(DPageEvents_OnSelectionEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_aEventSinkHelpers != null)
				{
					int size = m_aEventSinkHelpers.Count;
					for(int index = 0 ; index < size ; index++)
					{
						DPageEvents_SinkHelper helper = (DPageEvents_SinkHelper) m_aEventSinkHelpers[index];
						// Only helpers with a non-null OnSelection slot can match. A delegate
						// registered for a different event is never removed here, even if it is
						// the same object.
						if(helper.m_OnSelectionDelegate != null && helper.m_OnSelectionDelegate.Equals(h))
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

		public void add_OnMButtonDblClick(DPageEvents_OnMButtonDblClickEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
					Init();
		
				DPageEvents_SinkHelper helper = new DPageEvents_SinkHelper();
				int cookie = 0;
				m_ConnectionPoint.Advise(helper, out cookie);
				helper.m_dwCookie = cookie;
				helper.m_OnMButtonDblClickDelegate = h;
				m_aEventSinkHelpers.Add(helper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		public void remove_OnMButtonDblClick(DPageEvents_OnMButtonDblClickEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_aEventSinkHelpers != null)
				{
					int size = m_aEventSinkHelpers.Count;
					for(int index = 0 ; index < size ; index++)
					{
						DPageEvents_SinkHelper helper = (DPageEvents_SinkHelper) m_aEventSinkHelpers[index];
						if(helper.m_OnMButtonDblClickDelegate != null && helper.m_OnMButtonDblClickDelegate.Equals(h))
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
		/// Subscribing the same left-click delegate twice creates two helpers and two cookies. The
		/// delegate then runs twice per click and needs two removes.
		/// </summary>
		public void add_OnLButtonClick(DPageEvents_OnLButtonClickEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
					Init();
		
				DPageEvents_SinkHelper helper = new DPageEvents_SinkHelper();
				int cookie = 0;
				m_ConnectionPoint.Advise(helper, out cookie);
				helper.m_dwCookie = cookie;
				helper.m_OnLButtonClickDelegate = h;
				m_aEventSinkHelpers.Add(helper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		public void remove_OnLButtonClick(DPageEvents_OnLButtonClickEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_aEventSinkHelpers != null)
				{
					int size = m_aEventSinkHelpers.Count;
					for(int index = 0 ; index < size ; index++)
					{
						DPageEvents_SinkHelper helper = (DPageEvents_SinkHelper) m_aEventSinkHelpers[index];
						if(helper.m_OnLButtonClickDelegate != null && helper.m_OnLButtonClickDelegate.Equals(h))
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

		public void add_OnRButtonClick(DPageEvents_OnRButtonClickEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
					Init();
		
				DPageEvents_SinkHelper helper = new DPageEvents_SinkHelper();
				int cookie = 0;
				m_ConnectionPoint.Advise(helper, out cookie);
				helper.m_dwCookie = cookie;
				helper.m_OnRButtonClickDelegate = h;
				m_aEventSinkHelpers.Add(helper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// If h was never added, the loop runs to the end without a match and nothing changes.
		/// </summary>
		public void remove_OnRButtonClick(DPageEvents_OnRButtonClickEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_aEventSinkHelpers != null)
				{
					int size = m_aEventSinkHelpers.Count;
					for(int index = 0 ; index < size ; index++)
					{
						DPageEvents_SinkHelper helper = (DPageEvents_SinkHelper) m_aEventSinkHelpers[index];
						if(helper.m_OnRButtonClickDelegate != null && helper.m_OnRButtonClickDelegate.Equals(h))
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

		public void add_OnLButtonDblClick(DPageEvents_OnLButtonDblClickEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
					Init();
		
				DPageEvents_SinkHelper helper = new DPageEvents_SinkHelper();
				int cookie = 0;
				m_ConnectionPoint.Advise(helper, out cookie);
				helper.m_dwCookie = cookie;
				helper.m_OnLButtonDblClickDelegate = h;
				m_aEventSinkHelpers.Add(helper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		public void remove_OnLButtonDblClick(DPageEvents_OnLButtonDblClickEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_aEventSinkHelpers != null)
				{
					int size = m_aEventSinkHelpers.Count;
					for(int index = 0 ; index < size ; index++)
					{
						DPageEvents_SinkHelper helper = (DPageEvents_SinkHelper) m_aEventSinkHelpers[index];
						if(helper.m_OnLButtonDblClickDelegate != null && helper.m_OnLButtonDblClickDelegate.Equals(h))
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
		/// While a connection point is held, a new handler reuses it; only the list and the
		/// source's set of advised sinks grow by one.
		/// </summary>
		public void add_BeforeDropToScene(DPageEvents_BeforeDropToSceneEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
					Init();
		
				DPageEvents_SinkHelper helper = new DPageEvents_SinkHelper();
				int cookie = 0;
				m_ConnectionPoint.Advise(helper, out cookie);
				helper.m_dwCookie = cookie;
				helper.m_BeforeDropToSceneDelegate = h;
				m_aEventSinkHelpers.Add(helper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		public void remove_BeforeDropToScene(DPageEvents_BeforeDropToSceneEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_aEventSinkHelpers != null)
				{
					int size = m_aEventSinkHelpers.Count;
					for(int index = 0 ; index < size ; index++)
					{
						DPageEvents_SinkHelper helper = (DPageEvents_SinkHelper) m_aEventSinkHelpers[index];
						if(helper.m_BeforeDropToSceneDelegate != null && helper.m_BeforeDropToSceneDelegate.Equals(h))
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

		public void add_AfterDropToScene(DPageEvents_AfterDropToSceneEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
					Init();
		
				DPageEvents_SinkHelper helper = new DPageEvents_SinkHelper();
				int cookie = 0;
				m_ConnectionPoint.Advise(helper, out cookie);
				helper.m_dwCookie = cookie;
				helper.m_AfterDropToSceneDelegate = h;
				m_aEventSinkHelpers.Add(helper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// After the last helper is removed here, a remove call for any event finds a null list and
		/// returns without touching the released connection point.
		/// </summary>
		public void remove_AfterDropToScene(DPageEvents_AfterDropToSceneEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_aEventSinkHelpers != null)
				{
					int size = m_aEventSinkHelpers.Count;
					for(int index = 0 ; index < size ; index++)
					{
						DPageEvents_SinkHelper helper = (DPageEvents_SinkHelper) m_aEventSinkHelpers[index];
						if(helper.m_AfterDropToSceneDelegate != null && helper.m_AfterDropToSceneDelegate.Equals(h))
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
		/// Only casts and stores the container. An object that does not implement
		/// IConnectionPointContainer throws here, and no COM connection is made until the first
		/// add.
		/// </summary>
		public DPageEvents_EventProvider(object container) 
		{
			m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer) container;		  
		}

		/// <summary>
		/// Calls the class's Finalize method, then asks the garbage collector to skip finalization
		/// for this instance.
		/// </summary>
		public void Dispose()
		{
			Finalize();
			GC.SuppressFinalize(this);
		}
	};
}
