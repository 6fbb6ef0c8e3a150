// Stand-in for the COM server library of the detailing host (RBCTCOMSERVERLib): its steel object editor
// as the COM object the server hands out. Its callers free it with Marshal.ReleaseComObject, which takes
// runtime-callable wrappers only, so the editor is a COM interface (IRbCSDbEditor, ComServer.cs) and each
// editor a COM object whose function table calls the in-memory editor below (ComObjects.cs).
using System;
using System.Runtime.InteropServices;
using Autodesk.SOLRADEX.StandIn;

namespace RBCTCOMSERVERLib
{
    /// <summary>Opens (SetId) or starts (Create) a steel object; Accept keeps it and gives its id.</summary>
    internal class RbCSDbEditor : IRbCSDbEditor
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

        /// <summary>The editor as the server hands it out: a COM object (ComObjects.cs) wrapped for the caller.</summary>
        internal IRbCSDbEditor ToCom() { return ComObjects.Wrap<IRbCSDbEditor>(this); }
    }
}
