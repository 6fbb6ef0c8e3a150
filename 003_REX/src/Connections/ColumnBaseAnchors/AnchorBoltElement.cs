/*
 * Computes the level where the anchors start and builds a compound solid for a rectangular grid of
 * anchor positions centred on the origin. GetSolid walks one quadrant of the grid using the anchor
 * settings' row and column counts and spacings. It mirrors each position across the x axis, the y
 * axis or both, and passes every position to BuildAnchorSolid. BuildAnchorSolid joins the anchor
 * solid from connection.Holes with per-bolt plates from connection.Cleats and connection.Gussets.
 * All dimensions and parts come from the connection object given to the constructor.
 */
using REX.Common.Geometry;
using static REX.DSteelConnColumnB.Data;
using g = REX.Common.Geometry;

namespace Connections.ColumnBaseAnchors
{
    class AnchorBoltElement : ConnectionBase.ConnectElementBase, REX.Common.Revit.Steel.Connections.IConnectElement
    {
        public AnchorBoltElement(SteelConnections.SteelColumnConnection conn) : base(conn) { }


        /// <summary>
        /// Reads the anchor parameters on every call, so GetSolid always sees the current counts
        /// and spacings.
        /// </summary>
        public AnchorParams AnchorSettings() { return connection.ColumnData.Anchors; }

        /// <summary>
        /// Starts at the anchor elevation plus the lower plate thickness. When a base stiffener
        /// type is set and an upper plate exists, the level moves to the top of the upper plate,
        /// which is the plate top height plus its thickness.
        /// </summary>
        public double GetBaseLevel()
        {
            double z = connection.Anchors.GetElevation() + connection.Anchors.DownPlate().thick;
            if (connection.ColumnData.BaseStiffTypes.stiffType != BaseStiffTypesParams.StiffTypes.none)
            {
                if (connection.Checks.GetIsUpperPlate())
                    z = connection.Checks.GetPlateTopHeight() + connection.Checks.GetUpPlate().thick;
            }
            return z;
        }

        /// <summary>
        /// Joins up to three parts at one position: the anchor solid oriented by xVec, yVec and the
        /// pad plate normal, then the cleat plate and the gusset plate, each given its part's
        /// default material. Parts that come back null are skipped, so the result may be an empty
        /// compound but is not null.
        /// </summary>
        REXSolid BuildAnchorSolid(REXxyz boltPos, REXxyz xVec, REXxyz yVec, REXxyz padPlateNormal)
        {
            REXCompoundSolid compound = new REXCompoundSolid();
            REXSolid anchorSolid = connection.Holes.BuildAnchorSolid(boltPos, xVec, yVec, padPlateNormal);
            if (anchorSolid != null)
                compound.AddSolid(anchorSolid);
            anchorSolid = connection.Cleats.BuildPlateSolid(boltPos);
            if (anchorSolid != null)
            {
                anchorSolid.SetMaterial(connection.Cleats.GetMaterial(true));
                compound.AddSolid(anchorSolid);
            }
            anchorSolid = connection.Gussets.BuildPlateSolid(boltPos);
            if (anchorSolid != null)
            {
                anchorSolid.SetMaterial(connection.Gussets.GetMaterial(true));
                compound.AddSolid(anchorSolid);
            }
            return compound;
        }
        public REXSolid GetSolid()
        {
            REXCompoundSolid compound = new REXCompoundSolid();

            int rows = AnchorSettings().Bolts.rows;
            int cols = AnchorSettings().Bolts.cols;
            // With no rows or no columns there is nothing to place, and null is returned instead
            // of an empty compound.
            if (rows == 0 || cols == 0)
                return null;
            double dx0 = 0.5 * AnchorSettings().Bolts.spacingH;
            double dy0 = 0.5 * AnchorSettings().Bolts.spacingV;
            double dx = 0;
            double startX = 0;
            // An even count has no bolt on the centre line, so the first column sits half a
            // spacing off the axis; an odd count starts on the axis at x = 0. Example: cols = 2
            // and spacingH = 200 give dx = 100, so the pair lands at x = 100 and x = -100.
            if ((cols & 1) == 0)
            {
                dx = dx0;
                startX = dx0;
            }
            // Rows follow the same rule: an even row count starts half a vertical spacing off the
            // axis, and an odd count starts at y = 0.
            double padY = 0;
            if ((rows & 1) == 0)
                padY = dy0;
            double z = GetBaseLevel();
            for (int irow = 0; irow < rows; irow++)
            {
                // A row off the x axis also has a mirror row at -y, which is produced in the same
                // pass.
                bool do2 = !g.REXGeomUtilityBase.IsZero(padY);
                for (int icol = 0; icol < cols; icol++)
                {
                    // yVec and the downward pad plate normal stay fixed. Only xVec flips, so that
                    // it points away from the axis for bolts on the negative x side.
                    REXxyz yxzPos = new REXxyz(dx, padY, z);
                    REXxyz xVec = new REXxyz(1.0, 0.0);
                    REXxyz yVec = new REXxyz(0.0, 1.0);
                    REXxyz padPlateNormal = new REXxyz(0.0, 0.0, -1.0);
                    REXSolid anchorSolid = null;
                    // The counters advance by two for each mirrored pair, so this test holds only
                    // in the outermost row pair or column pair, and inner grid positions get no
                    // solid. Example: rows = 3 puts the centre row at irow 0, where 3 - 0 > 2, so
                    // it is built only in outer columns; the ±y pair is at irow 1, where 3 - 1 =
                    // 2, so it is built.
                    bool do1 = rows - irow <= 2 || cols - icol <= 2;
                    if (do1)
                    {
                        anchorSolid = BuildAnchorSolid(yxzPos, xVec, yVec, padPlateNormal);
                        if (anchorSolid != null)
                            compound.AddSolid(anchorSolid);
                    }
                    // An off-axis column adds its mirror at -x and, for an off-axis row, the two
                    // -y positions, giving (dx, y), (-dx, y), (-dx, -y) and (dx, -y). Example:
                    // rows = cols = 2 with spacings 200 and 100 builds (±100, ±50).
                    if (!g.REXGeomUtilityBase.IsZero(dx))
                    {
                        yxzPos.x = -yxzPos.x;
                        xVec = new REXxyz(-1.0, 0.0);
                        if (do1)
                        {
                            anchorSolid = BuildAnchorSolid(yxzPos, xVec, yVec, padPlateNormal);
                            if (anchorSolid != null)
                                compound.AddSolid(anchorSolid);
                        }
                        if (do2)
                        {
                            yxzPos.y = -yxzPos.y;
                            if (do1)
                            {
                                anchorSolid = BuildAnchorSolid(yxzPos, xVec, yVec, padPlateNormal);
                                if (anchorSolid != null)
                                    compound.AddSolid(anchorSolid);
                            }
                            yxzPos.x = -yxzPos.x;
                            xVec = new REXxyz(1.0, 0.0);
                            if (do1)
                            {
                                anchorSolid = BuildAnchorSolid(yxzPos, xVec, yVec, padPlateNormal);
                                if (anchorSolid != null)
                                    compound.AddSolid(anchorSolid);
                            }
                        }
                        // Counts the mirrored column, so that icol matches the number of columns
                        // already placed.
                        icol++;
                    }
                    else if (do2)
                    {
                        // A column on the y axis has no x mirror, so only the -y copy is added.
                        yxzPos.y = -yxzPos.y;
                        if (do1)
                        {
                            anchorSolid = BuildAnchorSolid(yxzPos, xVec, yVec, padPlateNormal);
                            if (anchorSolid != null)
                                compound.AddSolid(anchorSolid);
                        }
                    }

                    dx += AnchorSettings().Bolts.spacingH;
                }
                // Counts the mirrored row, in the same way as for columns.
                if (do2)
                    irow++;

                padY += AnchorSettings().Bolts.spacingV;
                // Each new row restarts at the first column offset worked out above.
                dx = startX;
            }
            return compound;
        }


    }
}
