/*
 * Wraps a COM server for managed callers: the interfaces and coclasses forward each call by
 * dispatch id to the COM object, and an event provider turns the server's connection-point
 * notifications into ordinary .NET events. When a handler is added, the provider finds the
 * connection point on the container it was built with, if it is not already connected. It then
 * creates a fresh sink helper holding just that one delegate, advises it, and keeps it with its
 * cookie in a list. The server calls the sink's notification methods, and each sink forwards only
 * to the delegate it holds. Removing a handler unadvises its sink, and removing the last one
 * releases the connection point so the next add starts over.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Security.Permissions;

//
// This file contains helper classes that provide the sink implementation
// for each event interface implemented by the managed wrapper.
//


namespace bsla
{
    // Helper class containing Invoke methods for each event.
	[System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
	[System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class _IRCSlabEvents_SinkHelper : _IRCSlabEvents
    {
        /// <summary>
        /// Holds the handler this sink forwards GeometryModified to. The provider sets one of the
        /// four delegate fields per sink, so the other three stay null and their notifications are
        /// ignored on this sink.
        /// </summary>
        public _IRCSlabEvents_GeometryModifiedEventHandler m_GeometryModifiedDelegate;
        public _IRCSlabEvents_LoadsModifiedEventHandler m_LoadsModifiedDelegate;
        public _IRCSlabEvents_ReinforcementModifiedEventHandler m_ReinforcementModifiedDelegate;
        public _IRCSlabEvents_ResultsModifiedEventHandler m_ResultsModifiedDelegate;
        /// <summary>
        /// Cookie returned by IConnectionPoint.Advise for this sink, passed back to Unadvise when
        /// the matching handler is removed; zero until the provider stores it after Advise.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// Reached when the server raises dispid 1 on this sink; the null check makes it a no-op on
        /// sinks that were advised for one of the other three events.
        /// </summary>
        public void GeometryModified()
        {
            if (m_GeometryModifiedDelegate != null)
                m_GeometryModifiedDelegate();
        }

        /// <summary>
        /// Dispid 2; like GeometryModified, it does nothing unless this sink was created for a
        /// LoadsModified handler.
        /// </summary>
        public void LoadsModified()
        {
            if (m_LoadsModifiedDelegate != null)
                m_LoadsModifiedDelegate();
        }

        /// <summary>
        /// Dispid 3; does nothing unless this sink was created for a ReinforcementModified handler.
        /// </summary>
        public void ReinforcementModified()
        {
            if (m_ReinforcementModifiedDelegate != null)
                m_ReinforcementModifiedDelegate();
        }

        /// <summary>
        /// Dispid 4; does nothing unless this sink was created for a ResultsModified handler.
        /// </summary>
        public void ResultsModified()
        {
            if (m_ResultsModifiedDelegate != null)
                m_ResultsModifiedDelegate();
        }

        /// <summary>
        /// Internal, so sinks are created only inside this assembly; each starts with no cookie and
        /// no delegates, and the provider fills in both right after Advise.
        /// </summary>
        internal _IRCSlabEvents_SinkHelper()
        {
            m_dwCookie = 0;
            m_GeometryModifiedDelegate = null;
            m_LoadsModifiedDelegate = null;
            m_ReinforcementModifiedDelegate = null;
            m_ResultsModifiedDelegate = null;
        }
    };


    // EventProvider class that allows the caller to hook/unhook events using delegates
    // rather than using the advise/unadvise mechanism explicitly.
    sealed internal partial class _IRCSlabEvents_EventProvider : _IRCSlabEvents_Event, System.IDisposable
    {
        /// <summary>
        /// Set once by the constructor and kept for the provider's lifetime; Init queries it again
        /// whenever the previous connection point was released.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// One sink per added handler, in the order added; null before the first add and again
        /// after the last handler is removed.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null also serves as the "not connected" flag that makes each add method call Init first.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Requires m_ConnectionPointContainer to be set. Looks up the connection point for the
        /// interface id below and starts a new empty sink list, replacing any earlier one.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint pCP = null;
            Guid IID_I_RC_SLAB_EVENTS = new Guid(new byte[] { 82, 118, 30, 46, 181, 173, 205, 65, 178, 221, 6, 240, 197, 131, 220, 79 });
            // FindConnectionPoint reports failure as an HRESULT that interop turns into an
            // exception, so a container without this connection point makes the first add throw
            // while m_ConnectionPoint stays null.
            m_ConnectionPointContainer.FindConnectionPoint(ref IID_I_RC_SLAB_EVENTS, out pCP);
            m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)pCP;
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        /// <summary>
        /// Every call advises a new sink, even when the same handler is already attached, so a
        /// delegate added twice runs twice per notification and needs two removals.
        /// </summary>
        public void add_GeometryModified(_IRCSlabEvents_GeometryModifiedEventHandler Handler)
        {
            lock(this)
            {
                if (m_ConnectionPoint == null)
                    Init();

                _IRCSlabEvents_SinkHelper SinkHelper = new _IRCSlabEvents_SinkHelper();
                int dwCookie = 0;
                // Advise runs before the sink is stored, so if it throws, the list is left
                // unchanged and nothing has to be undone.
                m_ConnectionPoint.Advise(SinkHelper, out dwCookie);
                SinkHelper.m_dwCookie = dwCookie;
                SinkHelper.m_GeometryModifiedDelegate = Handler;
                m_aEventSinkHelpers.Add(SinkHelper);
            }
        }

        /// <summary>
        /// Unadvises and drops the first sink whose GeometryModified delegate equals Handler. An
        /// unknown handler, or a provider with no sinks, is ignored without error.
        /// </summary>
        public void remove_GeometryModified(_IRCSlabEvents_GeometryModifiedEventHandler Handler)
        {
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int nCount = m_aEventSinkHelpers.Count;
                    // Looping up to the count taken before removal works because the loop breaks
                    // right after the single RemoveAt.
                    for (int i = 0; i < nCount; i++)
                    {
                        _IRCSlabEvents_SinkHelper SinkHelper = ((_IRCSlabEvents_SinkHelper)m_aEventSinkHelpers[i]);
                        // Delegate equality compares method and target, so a newly built delegate
                        // for the same method on the same instance still matches the stored one.
                        if (SinkHelper.m_GeometryModifiedDelegate != null && SinkHelper.m_GeometryModifiedDelegate.Equals(Handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(SinkHelper.m_dwCookie);

                            // Release the connection point and set it to null if the number of delegates left is zero.
                            if (nCount == 1)
                            {
                                // nCount is the count taken before RemoveAt, so 1 means the list
                                // is now empty. For example, with two handlers added, the first
                                // removal sees nCount 2 and keeps the connection, and the second
                                // sees 1 and releases it.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Clearing both fields returns the provider to its starting state,
                                // so the next add runs Init again against the container.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Same advise pattern as add_GeometryModified, but the handler goes into the LoadsModified
        /// slot, so only dispid 2 notifications reach it.
        /// </summary>
        public void add_LoadsModified(_IRCSlabEvents_LoadsModifiedEventHandler Handler)
        {
            lock(this)
            {
                if (m_ConnectionPoint == null)
                    Init();

                _IRCSlabEvents_SinkHelper SinkHelper = new _IRCSlabEvents_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(SinkHelper, out dwCookie);
                SinkHelper.m_dwCookie = dwCookie;
                SinkHelper.m_LoadsModifiedDelegate = Handler;
                m_aEventSinkHelpers.Add(SinkHelper);
            }
        }

        /// <summary>
        /// Matches on the LoadsModified slot only, so a LoadsModified handler that equals a
        /// delegate added for another event never removes that other sink.
        /// </summary>
        public void remove_LoadsModified(_IRCSlabEvents_LoadsModifiedEventHandler Handler)
        {
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int nCount = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < nCount; i++)
                    {
                        _IRCSlabEvents_SinkHelper SinkHelper = ((_IRCSlabEvents_SinkHelper)m_aEventSinkHelpers[i]);
                        if (SinkHelper.m_LoadsModifiedDelegate != null && SinkHelper.m_LoadsModifiedDelegate.Equals(Handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(SinkHelper.m_dwCookie);

                            // Release the connection point and set it to null if the number of delegates left is zero.
                            if (nCount == 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Same pattern, storing the handler in the ReinforcementModified slot so it responds only
        /// to dispid 3.
        /// </summary>
        public void add_ReinforcementModified(_IRCSlabEvents_ReinforcementModifiedEventHandler Handler)
        {
            lock(this)
            {
                if (m_ConnectionPoint == null)
                    Init();

                _IRCSlabEvents_SinkHelper SinkHelper = new _IRCSlabEvents_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(SinkHelper, out dwCookie);
                SinkHelper.m_dwCookie = dwCookie;
                SinkHelper.m_ReinforcementModifiedDelegate = Handler;
                m_aEventSinkHelpers.Add(SinkHelper);
            }
        }

        /// <summary>
        /// Removes the first sink whose ReinforcementModified delegate equals Handler, releasing
        /// the connection point when it was the last sink of any kind.
        /// </summary>
        public void remove_ReinforcementModified(_IRCSlabEvents_ReinforcementModifiedEventHandler Handler)
        {
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int nCount = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < nCount; i++)
                    {
                        _IRCSlabEvents_SinkHelper SinkHelper = ((_IRCSlabEvents_SinkHelper)m_aEventSinkHelpers[i]);
                        if (SinkHelper.m_ReinforcementModifiedDelegate != null && SinkHelper.m_ReinforcementModifiedDelegate.Equals(Handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(SinkHelper.m_dwCookie);

                            // Release the connection point and set it to null if the number of delegates left is zero.
                            if (nCount == 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Same pattern, storing the handler in the ResultsModified slot so it responds only to
        /// dispid 4.
        /// </summary>
        public void add_ResultsModified(_IRCSlabEvents_ResultsModifiedEventHandler Handler)
        {
            lock(this)
            {
                if (m_ConnectionPoint == null)
                    Init();

                _IRCSlabEvents_SinkHelper SinkHelper = new _IRCSlabEvents_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(SinkHelper, out dwCookie);
                SinkHelper.m_dwCookie = dwCookie;
                SinkHelper.m_ResultsModifiedDelegate = Handler;
                m_aEventSinkHelpers.Add(SinkHelper);
            }
        }

        /// <summary>
        /// Removes the first sink whose ResultsModified delegate equals Handler; as in the other
        /// removers, the release check counts sinks for all four events together.
        /// </summary>
        public void remove_ResultsModified(_IRCSlabEvents_ResultsModifiedEventHandler Handler)
        {
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int nCount = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < nCount; i++)
                    {
                        _IRCSlabEvents_SinkHelper SinkHelper = ((_IRCSlabEvents_SinkHelper)m_aEventSinkHelpers[i]);
                        if (SinkHelper.m_ResultsModifiedDelegate != null && SinkHelper.m_ResultsModifiedDelegate.Equals(Handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(SinkHelper.m_dwCookie);

                            // Release the connection point and set it to null if the number of delegates left is zero.
                            if (nCount == 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// The cast queries the COM object for IConnectionPointContainer and throws
        /// InvalidCastException if it is not supported; no connection is made until the first
        /// handler is added.
        /// </summary>
        public _IRCSlabEvents_EventProvider(Object ConnectionPointContainer)
        {
            m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)ConnectionPointContainer;
        }
        /// <summary>
        /// Runs the provider's Finalize cleanup directly, then suppresses finalization so the
        /// garbage collector does not run it a second time.
        /// </summary>
        public void Dispose() 
        {     
            Finalize(); 
            GC.SuppressFinalize(this); 
        }
    };


    /// <summary>
    /// Dual interface whose DispId attributes fix the dispatch id used for each call; InternalCall
    /// means the bodies are supplied by the runtime's COM interop, not by managed code.
    /// </summary>
    [ComImport]
    [Guid("9D5A301F-3046-11D3-B0A4-0080C86BDF8D")]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    public interface IRCSlab
    {
        /// <summary>
        /// Strings cross as BSTRs and bMakeNote as a COM boolean; how nMode is interpreted is left
        /// entirely to the server.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(5)]
        void RunCalculations([In] int nMode, [In] [MarshalAs(UnmanagedType.BStr)] string strOutputFile, [In] bool bMakeNote);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(7)]
        void ImportFromStructure();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(11)]
        void ImportDDC([In] [MarshalAs(UnmanagedType.BStr)] string @file);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(12)]
        void ExportDDC([In] [MarshalAs(UnmanagedType.BStr)] string @file);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(13)]
        void Save();

        /// <summary>
        /// The result comes from the server; selText is passed through as a BSTR without any checks
        /// on the managed side.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(14)]
        bool CreateFromObjects([In] [MarshalAs(UnmanagedType.BStr)] string selText);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(15)]
        void Activate();

        /// <summary>
        /// Returns a COM interface pointer, which the runtime wraps so the caller sees it as
        /// RCSlabWizard.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(16)]
        [return: MarshalAs(UnmanagedType.Interface)]
        RCSlabWizard StartWizard();
    }

    /// <summary>
    /// Values start at 1, so default(IRCSlabRnfSegment), which is 0, names no member.
    /// </summary>
    public enum IRCSlabRnfSegment : int
    {
        I_RC_SLAB_SINGLE = 1,
        I_RC_SLAB_ENTIRE = 2,
    }

    /// <summary>
    /// I_RC_SLAB_BAR_NET (3) equals the bitwise OR of the other two values (1 | 2), though the enum
    /// carries no Flags attribute.
    /// </summary>
    public enum IRCSlabRnfType : int
    {
        I_RC_SLAB_BAR_ONLY = 1,
        I_RC_SLAB_NET_ONLY = 2,
        I_RC_SLAB_BAR_NET = 3,
    }

    /// <summary>
    /// Passed by value to AddWallSupport; as an int-based enum it crosses to COM as a 32-bit
    /// integer.
    /// </summary>
    public enum IRCSlabSupportType : int
    {
        I_RC_SLAB_SUPPORT_PINNED = 1,
        I_RC_SLAB_SUPPORT_FIXED = 2,
    }

    /// <summary>
    /// Dual interface for the object returned by StartWizard; its DispIds skip 2, so dispatch ids
    /// here are not consecutive.
    /// </summary>
    [ComImport]
    [Guid("073088D6-B2F5-41B8-9A76-3CB2987D4787")]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    public interface IRCSlabWizard
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1)]
        bool Finish();

        /// <summary>
        /// Coordinates are passed to the server as doubles without any conversion or range checks
        /// on the managed side.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(3)]
        void AddSlabNode([In] double x, [In] double y);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(4)]
        void AddOpening();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(5)]
        void AddOpeningNode([In] double x, [In] double y);

        /// <summary>
        /// All five values, including alpha, go to the server unchanged; any units or angle
        /// convention are set by the server.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(6)]
        void AddColumnSupport([In] double x, [In] double y, [In] double b, [In] double h, [In] double alpha);

        /// <summary>
        /// The last argument uses IRCSlabSupportType, so callers pass 1 or 2 for the named cases.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(7)]
        void AddWallSupport([In] double x1, [In] double y1, [In] double x2, [In] double y2, [In] double Thickness, [In] IRCSlabSupportType type);
    }

    /// <summary>
    /// ComSourceInterfaces lists _IRCSlabEvents as this class's outgoing interface; the list format
    /// ends with a double null.
    /// </summary>
    [ComImport]
    [ComSourceInterfaces("bsla._IRCSlabEvents\0\0")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("9D5A3020-3046-11D3-B0A4-0080C86BDF8D")]
    public class RCSlabClass : IRCSlab, RCSlab, _IRCSlabEvents_Event
    {
        /// <summary>
        /// Each extern member here carries the same DispId as its IRCSlab counterpart, so the call
        /// reaches the same server method either way.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(5)]
        public virtual extern void RunCalculations([In] int nMode, [In] [MarshalAs(UnmanagedType.BStr)] string strOutputFile, [In] bool bMakeNote);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(7)]
        public virtual extern void ImportFromStructure();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(11)]
        public virtual extern void ImportDDC([In] [MarshalAs(UnmanagedType.BStr)] string @file);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(12)]
        public virtual extern void ExportDDC([In] [MarshalAs(UnmanagedType.BStr)] string @file);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(13)]
        public virtual extern void Save();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(14)]
        public virtual extern bool CreateFromObjects([In] [MarshalAs(UnmanagedType.BStr)] string selText);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(15)]
        public virtual extern void Activate();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(16)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RCSlabWizard StartWizard();

        /// <summary>
        /// Extern events: their add and remove accessors have no managed body here and are provided
        /// by the runtime's COM interop for this class.
        /// </summary>
        public virtual extern event _IRCSlabEvents_GeometryModifiedEventHandler GeometryModified;
        public virtual extern event _IRCSlabEvents_LoadsModifiedEventHandler LoadsModified;
        public virtual extern event _IRCSlabEvents_ReinforcementModifiedEventHandler ReinforcementModified;
        public virtual extern event _IRCSlabEvents_ResultsModifiedEventHandler ResultsModified;
    }

    /// <summary>
    /// Creatable coclass for the wizard; unlike RCSlabClass it declares no source interface, so it
    /// raises no events.
    /// </summary>
    [ComImport]
    [Guid("E33DA84B-BF1B-4365-BB48-EFE217AB398E")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    public class RCSlabWizardClass : IRCSlabWizard, RCSlabWizard
    {
        /// <summary>
        /// Returns the server's bool result; the managed side does not check it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1)]
        public virtual extern bool Finish();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(3)]
        public virtual extern void AddSlabNode([In] double x, [In] double y);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(4)]
        public virtual extern void AddOpening();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(5)]
        public virtual extern void AddOpeningNode([In] double x, [In] double y);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(6)]
        public virtual extern void AddColumnSupport([In] double x, [In] double y, [In] double b, [In] double h, [In] double alpha);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(7)]
        public virtual extern void AddWallSupport([In] double x1, [In] double y1, [In] double x2, [In] double y2, [In] double Thickness, [In] IRCSlabSupportType type);
    }

    /// <summary>
    /// Dispatch-only source interface: the server raises each event through IDispatch with dispids
    /// 1 to 4, and that is how calls reach the matching sink helper methods.
    /// </summary>
    [ComImport]
    [Guid("2E1E7652-ADB5-41CD-B2DD-06F0C583DC4F")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _IRCSlabEvents
    {
        /// <summary>
        /// Dispid 1, the id the server uses to reach a sink's GeometryModified method.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1)]
        void GeometryModified();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(2)]
        void LoadsModified();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(3)]
        void ReinforcementModified();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(4)]
        void ResultsModified();
    }

    /// <summary>
    /// Parameterless, like the notifications it receives. ComVisible(false) keeps these delegate
    /// types out of what COM sees.
    /// </summary>
    [ComVisible(false)]
    public delegate void _IRCSlabEvents_GeometryModifiedEventHandler();

    [ComVisible(false)]
    public delegate void _IRCSlabEvents_LoadsModifiedEventHandler();

    [ComVisible(false)]
    public delegate void _IRCSlabEvents_ReinforcementModifiedEventHandler();

    [ComVisible(false)]
    public delegate void _IRCSlabEvents_ResultsModifiedEventHandler();
}
