/*
 * Builds the solid for the foundation block under a steel column base. When the element is active,
 * it takes the lower plate's length and width from the connection's anchors and the foot thickness
 * `tg` from the column data. It then lofts a trapezoid solid from a rectangle widened by `tg` on
 * every side at level 0 up to a rectangle of the plate's own size at height `tg`. The material
 * lookup returns either the foot's material name or a fixed short label.
 */
using FoundationPlateConnections;
using SteelConnections;
using System.Windows.Forms;
using ConnectionBase;
using REX.Common.Geometry;
using REX.Common.Revit.Steel.Connections;

namespace FoundationPlateConnections
{
    class FoundationPlate : ConnectElementBase, IConnectElement
    {
       
        public bool isActive;
        public FoundationPlate(SteelColumnConnection conn) : base(conn) {

            materialName = "Material - fundation";
        }
        public double GetLevel()
        {
            return 0;
        }
        public REX.DSteelConnColumnB.Data.FootParams Foot
        {
            get
            {
                return connection.ColumnData.Foot;
            }
        }
        public REXSolid GetSolid()
        {
            // `isActive` is a public field that defaults to false, so callers get null until it is
            // set and must handle that.
            if (!isActive)
            {
                return null;
            }
            double tg = Foot.tg;
            REXxyz dir1 = new REXxyz(1,0,0);
            REXxyz dir2 = new REXxyz(0, 1, 0);
            REXxyz dir3 = new REXxyz(0, 0, 1);
            double ly_down = 0.5 * connection.Anchors.DownPlate().length;
            double lz_down = 0.5 * connection.Anchors.DownPlate().width;
            // Example: plate length 400, width 300 and `tg` 50 give `ly_down` 200 and `lz_down`
            // 150, a corner at (-250, -200, 0) and a lower rectangle of 500 × 400.
            REXxyz ptLeft = new REXxyz(-ly_down-tg, -lz_down-tg, GetLevel());
            double len1 =  connection.Anchors.DownPlate().length + 2 * tg;
            double wth1 = connection.Anchors.DownPlate().width + 2 * tg;
            //实际的板子
            RectanglePlate lower = new RectanglePlate(dir1, dir2, dir3, ptLeft, len1, wth1, 0);
            // With the same numbers, the upper rectangle sits at z = 50 with corner (-200, -150)
            // and size 400 × 300, so each side slopes inward by `tg` over a height of `tg`.
            ptLeft = new REXxyz(-ly_down, -lz_down, GetLevel() + tg);
            len1 = connection.Anchors.DownPlate().length;
            wth1 = connection.Anchors.DownPlate().width;
            //为了显示方便，虚拟一个底板
            RectanglePlate upper = new RectanglePlate(dir1, dir2, dir3, ptLeft, len1, wth1, 0);
            TrapezoidPlate ground = new TrapezoidPlate(lower, upper);
            return ground.GetSolid();
        }

        public override string GetMaterial(bool bShort)
        {
            // The long form comes from the foot data; the short form is the label set in the
            // constructor.
            if (!bShort)
            {
                return Foot.materialName;
            }
            else
            {
                return materialName;
            }
        }
    }
}
