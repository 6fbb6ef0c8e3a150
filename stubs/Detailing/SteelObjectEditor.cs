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

        /// <summary>The material of the open object when it was opened.</summary>
        private string material;

        public void SetId(int id) { entity = db.Get(id); material = entity == null ? null : MaterialOf("RBCS_PRF_A_DEFINE"); }

        public void Create()
        {
            string n = type.ToString().ToUpperInvariant();
            entity = db.Add(type.ToString(), n.Contains("PROFILE") ? "RbCSMdlProfile" : n.Contains("PLATE") ? "RbCSMdlPlate" : "RbCSMdl" + type);
            entity.Data.Name = type.ToString();
            material = null;
        }

        private string MaterialOf(string attribute) { return entity.Data.Attribute(attribute).Get<string>("RBCS_P_MAT_NAME"); }

        /// <summary>
        /// What the host makes of a profile it keeps: one material (the one written in this edit under
        /// either the GENERAL or the DEFINE attribute), its axis points (RBCS_PRF_A_GEN: a straight
        /// profile's origin and its end along its direction for its length, a bent one's resolution
        /// points and bulges) and its section's extents from the drawing's catalogue (an I or box
        /// section's half width and half height, where the catalogue gives its h and b).
        /// </summary>
        private void KeepProfile()
        {
            ValueBag general = entity.Data.Attribute("RBCS_PART_A_GENERAL"), define = entity.Data.Attribute("RBCS_PRF_A_DEFINE");
            string g = MaterialOf("RBCS_PART_A_GENERAL"), written = g != null && g != material ? g : MaterialOf("RBCS_PRF_A_DEFINE") ?? g;
            if (written != null)
            {
                general.Set("RBCS_P_MAT_NAME", written);
                define.Set("RBCS_P_MAT_NAME", written);
            }
            material = written;

            ValueBag gen = entity.Data.Attribute("RBCS_PRF_A_GEN");
            double[] origin = define.Get("RBCS_REP_DEFINE_P_ORIGIN") as double[], direction = define.Get("RBCS_REP_DEFINE_P_DIRECTION") as double[];
            if (define.Count("RBCS_PART_MP_RESPOINT") == 2)
            {
                gen.SetCount("RBCS_PRF_P_POINT", 0);
                for (int i = 0; i < 2; i++)
                {
                    gen.Set("RBCS_PRF_P_POINT", define.Get("RBCS_PART_MP_RESPOINT", i), i);
                    gen.Set("RBCS_PRF_P_BULGE", define.Get<double>("RBCS_PART_MP_RESDOUBLE", i), i);
                }
            }
            else if (origin != null && direction != null)
            {
                double length = define.Get<double>("RBCS_PRF_P_LENGTH");
                gen.SetCount("RBCS_PRF_P_POINT", 0);
                gen.Set("RBCS_PRF_P_POINT", origin.Clone(), 0);
                gen.Set("RBCS_PRF_P_POINT", new[] { origin[0] + direction[0] * length, origin[1] + direction[1] * length, origin[2] + direction[2] * length }, 1);
                gen.Set("RBCS_PRF_P_BULGE", 0.0, 0);
                gen.Set("RBCS_PRF_P_BULGE", 0.0, 1);
            }

            string section = (entity.Data.Attribute("RBCS_PRF_A_SEC").Get<string>("RBCS_PRF_P_SEC_TYPE") ?? "").Replace(" ", "");
            string[] entry = db.Sections.Find(e => e.Length > 4 && e[1].Replace(" ", "") == section);
            if (entry != null)
            {
                double h = double.Parse(entry[3], System.Globalization.CultureInfo.InvariantCulture), b = double.Parse(entry[4], System.Globalization.CultureInfo.InvariantCulture);
                define.Set("RBCS_PRF_P_VY", b / 2);
                define.Set("RBCS_PRF_P_VPY", b / 2);
                define.Set("RBCS_PRF_P_VZ", h / 2);
                define.Set("RBCS_PRF_P_VPZ", h / 2);
            }
        }

        public IRbCSData GetData()
        {
            if (entity == null) throw new COMException("No steel object is open");
            return new IRbCSData(entity.Data);
        }

        public int Accept()
        {
            if (entity == null)
                return 0;
            if (entity.ObjectName == "RbCSMdlProfile")
                KeepProfile();
            return entity.Id;
        }
        public void Erase() { if (entity != null) db.Remove(entity.Id); }
        public void Close() { }

        /// <summary>The editor as the server hands it out: a COM object (ComObjects.cs) wrapped for the caller.</summary>
        internal IRbCSDbEditor ToCom() { return ComObjects.Wrap<IRbCSDbEditor>(this); }
    }
}
