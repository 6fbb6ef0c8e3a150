// Stand-in for the COM server library of the detailing host (RBCTCOMSERVERLib): its steel object editor
// as the COM object the server hands out. Its callers free it with Marshal.ReleaseComObject, which takes
// runtime-callable wrappers only, so the editor is a COM interface (IRbCSDbEditor, ComServer.cs) and each
// editor a COM object in unmanaged memory whose function table calls the in-memory editor below; the
// caller gets it through Marshal.GetObjectForIUnknown, as it gets any COM object.
using System;
using System.Runtime.InteropServices;
using Autodesk.SOLRADEX.StandIn;

namespace RBCTCOMSERVERLib
{
    /// <summary>Opens (SetId) or starts (Create) a steel object; Accept keeps it and gives its id.</summary>
    internal class RbCSDbEditor
    {
        private readonly DrawingDatabase db;
        private readonly eRbCSObjectType type;
        private DrawingEntity entity;
        internal RbCSDbEditor(DrawingDatabase db, eRbCSObjectType type) { this.db = db; this.type = type; }

        public void SetId(int id) { entity = db.Get(id); }

        public void Create()
        {
            string n = type.ToString().ToUpperInvariant();
            entity = db.Add(type.ToString(), n.Contains("PROFILE") ? "RbCSMdlProfile" : n.Contains("PLATE") ? "RbCSMdlPlate" : "RbCSMdl" + type);
            entity.Data.Name = type.ToString();
        }

        public IRbCSData GetData()
        {
            if (entity == null) throw new COMException("No steel object is open");
            return new IRbCSData(entity.Data);
        }

        public int Accept() { return entity == null ? 0 : entity.Id; }
        public void Erase() { if (entity != null) db.Remove(entity.Id); }
        public void Close() { }

        /// <summary>
        /// The editor as the server hands it out: a COM object (a pointer to its function table, then
        /// its reference count and a handle of this editor) wrapped for the caller.
        /// </summary>
        internal IRbCSDbEditor ToCom()
        {
            IntPtr unknown = Marshal.AllocHGlobal(3 * IntPtr.Size);
            Marshal.WriteIntPtr(unknown, 0, Table);
            Marshal.WriteIntPtr(unknown, IntPtr.Size, new IntPtr(1));
            Marshal.WriteIntPtr(unknown, 2 * IntPtr.Size, GCHandle.ToIntPtr(GCHandle.Alloc(this)));
            IRbCSDbEditor editor = (IRbCSDbEditor)Marshal.GetObjectForIUnknown(unknown);
            Marshal.Release(unknown); // the wrapper holds the object now
            return editor;
        }

        // ---- the function table: IUnknown, then IRbCSDbEditor's methods in their order ----------

        private const int S_OK = 0, E_NOINTERFACE = unchecked((int)0x80004002), E_FAIL = unchecked((int)0x80004005);
        private static readonly Guid IID_IUnknown = new Guid("00000000-0000-0000-C000-000000000046");

        [UnmanagedFunctionPointer(CallingConvention.StdCall)] private delegate int QueryInterfaceCall(IntPtr self, ref Guid iid, out IntPtr result);
        [UnmanagedFunctionPointer(CallingConvention.StdCall)] private delegate int SelfCall(IntPtr self);
        [UnmanagedFunctionPointer(CallingConvention.StdCall)] private delegate int IntCall(IntPtr self, int value);
        [UnmanagedFunctionPointer(CallingConvention.StdCall)] private delegate int IntResultCall(IntPtr self, out int result);
        [UnmanagedFunctionPointer(CallingConvention.StdCall)] private delegate int ObjectResultCall(IntPtr self, out IntPtr result);

        // kept here so that the table's entries stay alive
        private static readonly Delegate[] Calls =
        {
            new QueryInterfaceCall(QueryInterface),
            new SelfCall(AddRef),
            new SelfCall(Release),
            new IntCall((self, id) => Call(self, e => e.SetId(id))),
            new SelfCall(self => Call(self, e => e.Create())),
            new ObjectResultCall(GetData),
            new IntResultCall(Accept),
            new SelfCall(self => Call(self, e => e.Erase())),
            new SelfCall(self => Call(self, e => e.Close())),
        };

        private static readonly IntPtr Table = MakeTable();

        private static IntPtr MakeTable()
        {
            IntPtr table = Marshal.AllocHGlobal(Calls.Length * IntPtr.Size);
            for (int i = 0; i < Calls.Length; i++)
                Marshal.WriteIntPtr(table, i * IntPtr.Size, Marshal.GetFunctionPointerForDelegate(Calls[i]));
            return table;
        }

        private static RbCSDbEditor Of(IntPtr self) { return (RbCSDbEditor)GCHandle.FromIntPtr(Marshal.ReadIntPtr(self, 2 * IntPtr.Size)).Target; }

        private static int QueryInterface(IntPtr self, ref Guid iid, out IntPtr result)
        {
            result = IntPtr.Zero;
            if (iid != IID_IUnknown && iid != typeof(IRbCSDbEditor).GUID)
                return E_NOINTERFACE;
            AddRef(self);
            result = self;
            return S_OK;
        }

        private static int AddRef(IntPtr self)
        {
            int count = Marshal.ReadIntPtr(self, IntPtr.Size).ToInt32() + 1;
            Marshal.WriteIntPtr(self, IntPtr.Size, new IntPtr(count));
            return count;
        }

        private static int Release(IntPtr self)
        {
            int count = Marshal.ReadIntPtr(self, IntPtr.Size).ToInt32() - 1;
            Marshal.WriteIntPtr(self, IntPtr.Size, new IntPtr(count));
            if (count == 0)
            {
                GCHandle.FromIntPtr(Marshal.ReadIntPtr(self, 2 * IntPtr.Size)).Free();
                Marshal.FreeHGlobal(self);
            }
            return count;
        }

        /// <summary>A method of the editor; a failure is the COM server's failure code.</summary>
        private static int Call(IntPtr self, Action<RbCSDbEditor> method)
        {
            try { method(Of(self)); return S_OK; }
            catch (Exception) { return E_FAIL; }
        }

        private static int GetData(IntPtr self, out IntPtr result)
        {
            IRbCSData data = null;
            int hr = Call(self, e => data = e.GetData());
            result = data == null ? IntPtr.Zero : Marshal.GetIUnknownForObject(data);
            return hr;
        }

        private static int Accept(IntPtr self, out int result)
        {
            int id = 0;
            int hr = Call(self, e => id = e.Accept());
            result = id;
            return hr;
        }
    }
}
