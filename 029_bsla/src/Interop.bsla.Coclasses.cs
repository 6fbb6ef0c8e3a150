using System;
using System.Runtime.InteropServices;

// The coclass interfaces of the RC slab library that the wrapper classes name: the analysis program
// hands out a slab as RCSlab, its wizard as RCSlabWizard, and the events through _IRCSlabEvents_Event.

namespace bsla
{
    [ComImport]
    [Guid("9D5A301F-3046-11D3-B0A4-0080C86BDF8D")]
    [CoClass(typeof(RCSlabClass))]
    public interface RCSlab : IRCSlab, _IRCSlabEvents_Event
    {
    }

    [ComImport]
    [Guid("073088D6-B2F5-41B8-9A76-3CB2987D4787")]
    [CoClass(typeof(RCSlabWizardClass))]
    public interface RCSlabWizard : IRCSlabWizard
    {
    }

    [ComEventInterface(typeof(_IRCSlabEvents), typeof(_IRCSlabEvents_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ComVisible(false)]
    public interface _IRCSlabEvents_Event
    {
        event _IRCSlabEvents_GeometryModifiedEventHandler GeometryModified;
        event _IRCSlabEvents_LoadsModifiedEventHandler LoadsModified;
        event _IRCSlabEvents_ReinforcementModifiedEventHandler ReinforcementModified;
        event _IRCSlabEvents_ResultsModifiedEventHandler ResultsModified;
    }
}

namespace bsla
{
    // The other half of the event provider: the interface's events handed to the add_/remove_
    // methods, and the Finalize that Dispose runs, which unadvises every sink that is left.
    sealed internal partial class _IRCSlabEvents_EventProvider
    {
        event _IRCSlabEvents_GeometryModifiedEventHandler _IRCSlabEvents_Event.GeometryModified { add { add_GeometryModified(value); } remove { remove_GeometryModified(value); } }
        event _IRCSlabEvents_LoadsModifiedEventHandler _IRCSlabEvents_Event.LoadsModified { add { add_LoadsModified(value); } remove { remove_LoadsModified(value); } }
        event _IRCSlabEvents_ReinforcementModifiedEventHandler _IRCSlabEvents_Event.ReinforcementModified { add { add_ReinforcementModified(value); } remove { remove_ReinforcementModified(value); } }
        event _IRCSlabEvents_ResultsModifiedEventHandler _IRCSlabEvents_Event.ResultsModified { add { add_ResultsModified(value); } remove { remove_ResultsModified(value); } }

        private new void Finalize()
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    return;
                foreach (_IRCSlabEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                m_aEventSinkHelpers.Clear();
                Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
            }
        }
    }
}
