using System;
using System.Runtime.InteropServices;

namespace DordaTra
{
    /// <summary>
    /// The interfaces the coclasses of this assembly name. No part calls their members through them
    /// (the parts reach the object model late-bound), so they declare none of their own.
    /// </summary>
    public interface IDalraRelApp { }

    public interface DalraRel : IDalraRelApp { }

    public interface IModelBookDispatch { }

    [ComEventInterface(typeof(DModelBookEvents), typeof(DModelBookEvents_EventProvider))]
    public interface DModelBookEvents_Event { }

    public interface ModelBook : IModelBookDispatch, DModelBookEvents_Event { }

    public interface IPageDispatch { }

    [ComEventInterface(typeof(DPageEvents), typeof(DPageEvents_EventProvider))]
    public interface DPageEvents_Event { }

    public interface Page : IPageDispatch, DPageEvents_Event { }

    public interface CBOMMaster : BOMMasterNode { }

    public interface CrossSectionData : IXSectionData { }

    sealed partial class DModelBookEvents_EventProvider
    {
        // The explicit cleanup Dispose calls: unadvises every sink and releases the connection point.
        void Finalize()
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint != null)
                {
                    foreach (DModelBookEvents_SinkHelper helper in m_aEventSinkHelpers)
                        m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                    m_ConnectionPoint = null;
                    m_aEventSinkHelpers = null;
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
    }

    sealed partial class DPageEvents_EventProvider
    {
        // The explicit cleanup Dispose calls: unadvises every sink and releases the connection point.
        void Finalize()
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint != null)
                {
                    foreach (DPageEvents_SinkHelper helper in m_aEventSinkHelpers)
                        m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                    m_ConnectionPoint = null;
                    m_aEventSinkHelpers = null;
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
    }
}
