// Stand-in for the parts of the detailing host's COM server library (RBCTCOMSERVERLib) that the column
// reinforcement module (010) calls: element editor open modes, column end points, the description-style
// open mode, polylines and hatches of the model space and the object type of a reinforcement entity.
using System;
using Autodesk.SOLRADEX.StandIn;

namespace RBCTCOMSERVERLib
{
    public enum RBCR_EDIT_OPEN_MODE
    {
        RBCR_EDIT_OPEN_MODE_NONE,
        RBCR_EDIT_OPEN_MODE_INSERT_MODE,
    }

    public enum RBCR_COLUMN_END_POINTS
    {
        RBCR_COLUMN_START_PT,
        RBCR_COLUMN_END_PT,
    }

    public enum EOpenMode
    {
        eForRead,
    }

    public partial class IRbctAcadModelSpace
    {
        /// <summary>Adds a polyline through the points given as a flat X, Y, Z array.</summary>
        public IRbctAcadEntity AddPolyline(object points)
        {
            DrawingEntity e = doc.Db.Add("AcDbPolyline", "AcDbPolyline");
            AddPoints(e, points);
            return new IRbctAcadEntity(doc, e);
        }

        /// <summary>Adds a hatch inside the closed outline given as a flat X, Y, Z array.</summary>
        public IRbctAcadEntity AddHatch(object points, double scale)
        {
            DrawingEntity e = doc.Db.Add("AcDbHatch", "AcDbHatch");
            AddPoints(e, points);
            e.Values["Scale"] = scale;
            return new IRbctAcadEntity(doc, e);
        }

        private static void AddPoints(DrawingEntity e, object points)
        {
            double[] xyz = points as double[];
            if (xyz == null) return;
            for (int i = 0; i + 2 < xyz.Length; i += 3)
                e.Points.Add(new[] { xyz[i], xyz[i + 1], xyz[i + 2] });
        }
    }

    public partial class IRbctRbcrRcadEntity
    {
        /// <summary>The reinforcement object type of the entity, from the kind it was made with.</summary>
        public ERbcrObjectType ObjectType()
        {
            ERbcrObjectType type;
            return Enum.TryParse(Entity.Kind, out type) ? type : default(ERbcrObjectType);
        }
    }
}
