/*
 * Declares user32 window functions through P/Invoke, with nested enums, flags and a callback
 * delegate typed after the Win32 constants they stand for. The nested WinEvent class installs an
 * accessibility event hook over a range of event types. It turns each native callback into a .NET
 * Handler event carrying an EventArgs snapshot, and removes the hook on Dispose. The callback
 * delegate is held in a field for the hook's lifetime because user32 keeps only a pointer to it.
 * Handlers are added and removed under a lock on the WinEvent instance, and all of them are
 * dropped on Dispose.
 */
using System;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Text;

namespace REX.Bridges.Common.Extension.Revit
{
    // http://pinvoke.net/default.aspx/user32.showwindow
    // http://msdn.microsoft.com/en-us/library/windows/desktop/dd145167(v=vs.85).aspx
    
    [Obsolete]
    public abstract class User32
    {
        /// <summary>
        /// Private, so looking up windows by class or title is available only inside this class;
        /// SetLastError lets a failure code be read through Marshal.GetLastWin32Error.
        /// </summary>
        [DllImport("user32.dll", SetLastError = true)]
        static extern IntPtr FindWindow(string className, string windowName);
        
        /// <summary>
        /// The caller supplies a StringBuilder with room for classNameLength characters; the return
        /// value is the number of characters copied, or zero on failure.
        /// </summary>
        [DllImport("user32.dll", CharSet = CharSet.Auto)]
        public static extern int GetClassName(IntPtr handle, StringBuilder className, int classNameLength);

        [DllImport("user32.dll", ExactSpelling = true, CharSet = CharSet.Auto)]
        public static extern IntPtr GetParent(IntPtr handle);

        /// <summary>
        /// Size the buffer from GetWindowTextLength plus one for the terminating null and pass that
        /// capacity as windowTextLength; text longer than the buffer is cut off.
        /// </summary>
        [DllImport("user32.dll", CharSet = CharSet.Auto)]
        public static extern int GetWindowText(IntPtr handle, StringBuilder windowText, int windowTextLength);
        
        [DllImport("user32.dll", SetLastError = true, CharSet = CharSet.Auto)]
        public static extern int GetWindowTextLength(IntPtr handle);

        /// <summary>
        /// The enums and flags marshal as their underlying integer types, and zero for both
        /// processId and threadId asks for events from every process and thread.
        /// </summary>
        [DllImport("user32.dll")]
        public static extern IntPtr SetWinEventHook(Enums.WinEvent minEvent, Enums.WinEvent maxEvent, IntPtr hmodWinEventProc, Delegates.WinEvent lpfnWinEventProc, uint processId, uint threadId, Flags.WinEvent flags);

        /// <summary>
        /// Returns whether the window was visible before the call, not whether the call succeeded.
        /// </summary>
        [DllImport("user32.dll")]
        public static extern bool ShowWindow(IntPtr handle, Enums.ShowWindow showWindow);

        /// <summary>
        /// Takes the handle returned by SetWinEventHook; WinEvent.Dispose calls it at most once per
        /// hook.
        /// </summary>
        [DllImport("user32.dll")]
        public static extern bool UnhookWinEvent(IntPtr winEventHook);

        /// <summary>
        /// A private constructor on an abstract class means no instance and no outside subclass can
        /// exist; the nested holder types below follow the same pattern and serve only as
        /// containers.
        /// </summary>
        private User32()
        {}

        #region Delegates
        public abstract class Delegates
        {
            private Delegates() {}

            /// <summary>
            /// Must match the native callback signature parameter for parameter, since
            /// SetWinEventHook hands it to user32 as a function pointer.
            /// </summary>
            public delegate void WinEvent(
                IntPtr winEventHook, 
                Enums.WinEvent eventType, 
                IntPtr handle, 
                Enums.ObjectId objectId, 
                int childId, 
                uint eventThread, 
                int eventTime);
        }
        #endregion

        #region Enums
        public abstract class Enums
        {
            private Enums() {}
            
            /// <summary>
            /// Stored as uint, so the negative Win32 object identifiers appear in two's complement:
            /// for example -1 is 0xFFFFFFFF and -4 is 0xFFFFFFFC.
            /// </summary>
            public enum ObjectId : uint
            {
                Alert       = 0xFFFFFFF6u,
                Caret       = 0xFFFFFFF8u,
                Client      = 0xFFFFFFFCu,
                Cursor      = 0xFFFFFFF7u,
                HScroll     = 0xFFFFFFFAu,
                NativeOM    = 0xFFFFFFF0u,
                Menu        = 0xFFFFFFFDu,
                QueryClassNameIDX = 0xFFFFFFF4u,
                SizeGrip    = 0xFFFFFFF9u,
                Sound       = 0xFFFFFFF5u,
                SysMenu     = 0xFFFFFFFFu,
                TitleBar    = 0xFFFFFFFEu,
                VScroll     = 0xFFFFFFFBu,
                Window      = 0x00000000u,
            }
            
            /// <summary>
            /// Maximize and ShowMaximized share the value 3, so converting 3 back to a name can
            /// give either one.
            /// </summary>
            public enum ShowWindow
            {
                Hide            = 0,
                Normal          = 1,
                ShowMinimized   = 2,
                Maximize        = 3,
                ShowMaximized   = 3,
                ShowNoActivate  = 4,
                Show            = 5,
                Minimize        = 6,
                ShowMinNoActive = 7,
                ShowNA          = 8,
                Restore         = 9,
                ShowDefault     = 10,
                ForceMinimize   = 11
            }    

            /// <summary>
            /// Min and Max bound the whole range the hook accepts, and the SystemMin to ObjectMax
            /// pairs bound the system, console and object blocks. Several names share a value, such
            /// as Min, SystemMin and SystemSound at 1, and ObjectMin and ObjectCreate at 0x8000.
            /// </summary>
            public enum WinEvent : uint
            {
                Min                  = 0x00000001,
                Max                  = 0x7FFFFFFF,
                SystemMin            = 0x0001,
                SystemMax            = 0x3FFF,
                ConsoleMin           = 0x4000,
                ConsoleMax           = 0x7FFF,
                ObjectMin            = 0x8000,
                ObjectMax            = 0xFFFF,
                SystemSound          = 0x0001,
                SystemAlert          = 0x0002,
                SystemForeground     = 0x0003,
                SystemMenuStart      = 0x0004,
                SystemMenuEnd        = 0x0005,
                SystemMenuPopupStart = 0x0006,
                SystemMenuPopupEnd   = 0x0007,
                SystemCaptureStart   = 0x0008,
                SystemCaptureEnd     = 0x0009,
                SystemMoveSizeStart  = 0x000A,
                SystemMoveSizeEnd    = 0x000B,
                SystemContextHelpStart = 0x000C,
                SystemContextHelpEnd = 0x000D,
                SystemDragDropStart  = 0x000E,
                SystemDragDropEnd    = 0x000F,
                SystemDialogStart    = 0x0010,
                SystemDialogEnd      = 0x0011,
                SystemScrollingStart = 0x0012,
                SystemScrollingEnd   = 0x0013,
                SystemSwitchStart    = 0x0014,
                SystemSwitchEnd      = 0x0015,
                SystemMinimizeStart  = 0x0016,
                SystemMinimizeEnd    = 0x0017,
                SystemDesktopSwitch  = 0x0020,
                ConsoleCaret         = 0x4001,
                ConsoleUpdateRergion = 0x4002,
                ConsoleUpdateSimple  = 0x4003,
                ConsoleUpdateScroll  = 0x4004,
                ConsoleLayout        = 0x4005,
                ConsoleStartApplication = 0x4006,
                ConsoleEndApplication   = 0x4007,
                ObjectCreate         = 0x8000,
                ObjectDestroy        = 0x8001,
                ObjectShow           = 0x8002,
                ObjectHide           = 0x8003,
                ObjectReorder        = 0x8004,
                ObjectFocus          = 0x8005,
                ObjectSelection      = 0x8006,
                ObjectSelectionAdd   = 0x8007,
                ObjectSelectionRemove = 0x8008,
                ObjectSelectionWithin = 0x8009,
                ObjectStateChange    = 0x800A,
                ObjectLocationChange = 0x800B,
                ObjectNameChange     = 0x800C,
                ObjectDescriptionChange = 0x800D,
                ObjectValueChange    = 0x800E,
                ObjectParentChange   = 0x800F,
                ObjectHelpChange     = 0x8010,
                ObjectDefActionChange = 0x8011,
                ObjectAcceleratorChange = 0x8012,
                ObjectInvoked        = 0x8013,
                ObjectTextSelectionChanged = 0x8014,
                ObjectContentScrolled = 0x8015,
            }
        }
        #endregion
        
        #region Flags
        public abstract class Flags 
        {
            private Flags() {}

            /// <summary>
            /// These are the Win32 WINEVENT_* values; OutOfContext is zero and the others are
            /// single bits.
            /// </summary>
            public enum WinEvent
            {
                InContext       = 4,
                OutOfContext    = 0,
                SkipOwnProcess  = 2,
                SkipOwnThread   = 1,
            }
        }
        #endregion
            
        #region WinEvent
        /// <summary>
        /// Each instance owns one hook handle, and only Dispose releases it.
        /// </summary>
        public sealed class WinEvent : IDisposable
        {
            /// <summary>
            /// Not used by the hook call below, which passes Flags.WinEvent.OutOfContext.
            /// </summary>
            const uint WINEVENT_OUTOFCONTEXT = 0x00000000;
            
            /// <summary>
            /// An immutable snapshot of one callback; the hook handle and the event thread id are
            /// not carried over.
            /// </summary>
            public class EventArgs : System.EventArgs
            {
                public EventArgs(
                    Enums.WinEvent eventType, 
                    IntPtr handle, 
                    Enums.ObjectId objectId, 
                    int childId, 
                    TimeSpan eventTime)
                {
                    _eventType= eventType;
                     _handle  = handle;
                     _objectId= objectId;
                     _childId = childId;
                     _eventTime = eventTime;
                }
                
                #region Properties
                public virtual TimeSpan EventTime
                {
                    get
                    {
                        return _eventTime;
                    }
                }
                
                public virtual Enums.WinEvent EventType
                {
                    get
                    {
                        return _eventType;
                    }
                }
                
                public virtual IntPtr Handle
                {
                    get
                    {
                        return _handle;
                    }
                } 
                
                public virtual Enums.ObjectId ObjectId
                {
                    get
                    {
                        return _objectId;
                    }
                }
                
                public virtual int ChildId
                {
                    get
                    {
                        return _childId;
                    }
                }
                #endregion

                #region Variables
                TimeSpan _eventTime;
                Enums.WinEvent _eventType;
                IntPtr _handle;
                Enums.ObjectId _objectId;
                int _childId;
                #endregion
            }
            
            #region Construction
            /// <summary>
            /// Passing the same value as both bounds hooks exactly one event type, for example
            /// ObjectFocus alone.
            /// </summary>
            public WinEvent(Enums.WinEvent eventType) : this(eventType, eventType)
            {
            }

            /// <summary>
            /// The delegate is stored in a field before the hook is set, so the garbage collector
            /// cannot reclaim it while user32 holds a pointer to it.
            /// </summary>
            public WinEvent(Enums.WinEvent minEvent, Enums.WinEvent maxEvent)
            {
                // Need to JIT the call so we can successfully handle a failure
                // to root a delegate.
                _processDelegate = this.OnWinEvent;

                // With the out-of-context flag and no module handle, the callback runs on the thread
                // that set the hook, so that thread needs a message loop for events to arrive.
                _eventHook = User32.SetWinEventHook(minEvent, maxEvent, IntPtr.Zero, _processDelegate, 0, 0, Flags.WinEvent.OutOfContext);

                // A zero handle means user32 refused the hook; throwing here leaves no instance
                // behind and so no hook to remove.
                if (IntPtr.Zero == _eventHook)
                {
                    throw new Win32Exception();
                }

                // Keeps the delegate reachable at least until the hook call has returned; after
                // that, the _processDelegate field keeps it alive as long as this instance lives.
                GC.KeepAlive(_processDelegate);
            }
            #endregion

            #region Methods
            public void Dispose()
            {
                // Calling Dispose twice does nothing the second time, because IsDisposed is
                // already set.
                Dispose(true);
                GC.SuppressFinalize(this);
            }
            
            void Dispose(bool disposing)
            {
                if (!this.IsDisposed)
                {
                    if (IntPtr.Zero != _eventHook)
                    {
                        User32.UnhookWinEvent(_eventHook);
                    }

                    // Clearing the handle, the delegate and the handler list means no event is
                    // raised after disposal and the hook is never removed twice.
                    _eventHook = IntPtr.Zero;
                    _processDelegate= null;
                    _eventHandler = null;
                    _isDisposed = true;
                }
            }
            
            void OnWinEvent(
                IntPtr winEventHook, 
                Enums.WinEvent eventType, 
                IntPtr handle, 
                Enums.ObjectId objectId, 
                int childId, 
                uint eventThread, 
                int eventTime)
            {
                // user32 reports the event time in milliseconds, so 1500 becomes a TimeSpan of 1.5
                // seconds.
                TimeSpan time = new TimeSpan(0, 0, 0, 0, eventTime);
                // Reading the delegate into a local once means a handler removed on another thread
                // between the null check and the call cannot leave a null to invoke.
                var handler = _eventHandler;
                if (null != handler) 
                {
                    handler(this, new EventArgs(eventType, handle, objectId, childId, time));
                }
            }

            #endregion
            
            #region Events
            #region Handler
            public event EventHandler<EventArgs> Handler
            {
                // Synchronized locks on this instance, so adds and removes from different threads
                // do not lose each other's changes; OnWinEvent reads the field without taking that
                // lock.
                [MethodImpl(MethodImplOptions.Synchronized)]
                add
                {
                    _eventHandler += value;
                }

                [MethodImpl(MethodImplOptions.Synchronized)]
                remove
                {
                    _eventHandler -= value;
                }
            }
            #endregion
            #endregion
            
            #region Properties
            public bool IsDisposed
            { 
                get { return _isDisposed; }
            }
            #endregion
            
            #region Variables
            /// <summary>
            /// The combined multicast delegate behind the Handler event; it is null when no one is
            /// subscribed.
            /// </summary>
            EventHandler<EventArgs> _eventHandler;
            Delegates.WinEvent _processDelegate;
            IntPtr _eventHook;
            bool _isDisposed;
            #endregion
        }
        #endregion
    }
}
