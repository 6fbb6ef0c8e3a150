/*
 * Builds the stiffener plate solids of a steel column base connection, reading every dimension
 * from the connection's ColumnData. GetSolid turns the configured type code into one, two or three
 * calls to the top, web and four-side builders. Each builder places two or four plates by reusing
 * and mutating one start point and axis set, passing them to BuildStiffenerSolid, which extrudes a
 * single plate outline. All plates start at the height returned by CalcXms, and the results are
 * merged into compound solids.
 */
using REX.Common.Revit.Steel.Connections; // IConnectElement
using G3D	= REX.Common.Geometry;
using static REX.DSteelConnColumnB.Data;

namespace SteelConnectionStiffeners
{
    internal sealed class RibCollector : ConnectionBase.ConnectElementBase, IConnectElement
	{
        public RibCollector(SteelConnections.SteelColumnConnection conn)
            : base(conn)
		{
			// GetMaterial returns this name when asked for the fabrication material.
			this.materialName = "Material - stiff simple";
		}

		#region simple/complex stiffeners

        public StiffParams SimpleStiff
		{
			get { return base.connection.ColumnData.Stiffeners.simpleStiff; }
		}


        public ComplexStiff ComplexStiff
		{
			get { return base.connection.ColumnData.Stiffeners.complexStiff; }
			set { base.connection.ColumnData.Stiffeners.complexStiff = value; }
		}

		/// <summary>
		/// This and the next two properties switch between the complex and simple parameter sets on
		/// the same stiffType flag, so all three always come from one set.
		/// </summary>
		public double StiffHeight
		{
			get
			{
                if (base.connection.ColumnData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.complex)
					return this.ComplexStiff.height;
				else
					return this.SimpleStiff.height;
			}
		}

		public double StiffLength
		{
			get
			{
                if (base.connection.ColumnData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.complex)
					return this.ComplexStiff.length;
				else
					return this.SimpleStiff.length;
			}
		}

		public double StiffThickness
		{
			get
			{
                if (base.connection.ColumnData.BaseStiffTypes.stiffType == BaseStiffTypesParams.StiffTypes.complex)
					return this.ComplexStiff.thickStiff;
				else
					return this.SimpleStiff.thick;
			}
		}

		#endregion

		/// <summary>
		/// Base height shared by every plate: anchor elevation plus the lower plate's thickness,
		/// e.g. 0.50 + 0.02 gives 0.52.
		/// </summary>
		public double CalcXms()
		{
			return base.connection.Anchors.GetElevation()
				+ base.connection.Anchors.DownPlate().thick;
		}

		#region functions

		/// <summary>
		/// Draws a plate outline in the u-v plane from ss and extrudes it by StiffThickness.
		/// Callers mutate the same ss, u, v, w objects between calls, so new REXxyz instances are
		/// built from them first. c is the outward width and h the height.
		/// </summary>
		internal G3D.REXSolid BuildStiffenerSolid(
			G3D.REXxyz ss,
			G3D.REXxyz u,
			G3D.REXxyz v,
			G3D.REXxyz w,
			double c ,
			double h)
		{
            G3D.REXxyz u2 = new G3D.REXxyz(u);
            G3D.REXxyz v2 = new G3D.REXxyz(v);
            G3D.REXxyz w2 = new G3D.REXxyz(w);

			G3D.REXxyz ss2 = new G3D.REXxyz(ss);

            G3D.REXExtrusion xtr = new G3D.REXExtrusion(
				this.StiffThickness,
				false);
			xtr.StartContour(ss2, new G3D.REXxyz(),
				u2, v2, w2);
			xtr.LineToX(c);
            // With an upper plate the outline is a plain c-by-h rectangle; otherwise the top
            // corner is cut using the simple stiffener's cutVertical and cutHorizontal values.
            if (base.connection.Checks.GetIsUpperPlate() == true)
			{
				xtr.LineToY(h);
				xtr.LineToX(-c);
			}
			else
			{
				xtr.LineToY(this.SimpleStiff.cutVertical);
                xtr.LineTo(new G3D.REXxyz(this.SimpleStiff.cutHorizontal, h));
                xtr.LineToX(-this.SimpleStiff.cutHorizontal);
			}
			xtr.LineToY(-h);

			return xtr;
		}

		/// <summary>
		/// Two plates on the column faces at x = +d and x = -d, each projecting hSt beyond the
		/// face. For example, StiffLength 400 and column depth 200 give d = 100 and hSt = 100.
		/// </summary>
		internal G3D.REXSolid BuildTopStiffeners()
		{
            double d = 0.5 * base.connection.ColumnData.Column.Dimens.h;
			double tSt = 0.5 * this.SimpleStiff.thick;

			G3D.REXCompoundSolid sld = new G3D.REXCompoundSolid();

			G3D.REXxyz ss = new G3D.REXxyz(d, -tSt, this.CalcXms());
			G3D.REXxyz u = new G3D.REXxyz(1, 0);
			G3D.REXxyz v = new G3D.REXxyz(0, 0, 1);
			G3D.REXxyz w = new G3D.REXxyz(0, 1, 0);
			double hSt = 0.5 * (this.StiffLength
                            - base.connection.ColumnData.Column.Dimens.h);
			double hC = this.StiffHeight;

			G3D.REXSolid tmp = this.BuildStiffenerSolid(ss, u, v, w, hSt, hC);
			if (tmp != null)
				sld.AddSolid(tmp);

			// Flipping u.x mirrors the outline so the second plate projects toward -x from the
			// opposite face.
			ss.x = -d;
			ss.y = -tSt;
			u.x = -u.x;

			tmp = this.BuildStiffenerSolid(ss, u, v, w, hSt, hC);
			if (tmp != null)
				sld.AddSolid(tmp);

			return sld;
		}

		/// <summary>
		/// Two plates on either side of the web, running along +y and -y over hSt. For example,
		/// width 300 and web thickness 10 give hSt = 145. The first plate starts at x = +d and
		/// extrudes along -x; the second starts at -d and extrudes along +x, so both are centred on
		/// x = 0.
		/// </summary>
		internal G3D.REXSolid BuildWebStiffeners()
		{
            double d = 0.5 * this.StiffThickness;
            double tSt = 0.5 * base.connection.ColumnData.Column.Dimens.tw;
            double hSt = 0.5 * (this.SimpleStiff.width - base.connection.ColumnData.Column.Dimens.tw);
			double hC = this.StiffHeight;

			G3D.REXCompoundSolid sld = new G3D.REXCompoundSolid();

			G3D.REXxyz ss = new G3D.REXxyz(d, tSt, this.CalcXms());
			G3D.REXxyz u = new G3D.REXxyz(0, 1, 0);
			G3D.REXxyz v = new G3D.REXxyz(0, 0, 1);
			G3D.REXxyz w = new G3D.REXxyz(-1, 0, 0);

			G3D.REXSolid tmp = this.BuildStiffenerSolid(ss, u, v, w, hSt, hC);
			if (tmp != null)
				sld.AddSolid(tmp);

			// u.y and w.x are negated together so that the second plate mirrors the first through
			// the origin.
			ss.x = -d;
			ss.y = -tSt;
			u.y = -u.y;
			w.x = -w.x;

			tmp = this.BuildStiffenerSolid(ss, u, v, w, hSt, hC);
			if (tmp != null)
				sld.AddSolid(tmp);

			return sld;
		}

		/// <summary>
		/// Four plates at the corners (±d, ±bf), each running along ±y by wSt. For example, width
		/// 400 and flange width 200 give wSt = 100. The w direction is set so that plates at +d
		/// extrude toward -x and plates at -d toward +x.
		/// </summary>
		internal G3D.REXSolid BuildFourSideStiffeners()
		{
            double d = 0.5 * base.connection.ColumnData.Column.Dimens.h;
            double bf = 0.5 * base.connection.ColumnData.Column.Dimens.bf;
			double wSt = 0.5 * (this.SimpleStiff.width - base.connection.ColumnData.Column.Dimens.bf);
			double wC = this.StiffHeight;

			G3D.REXCompoundSolid sld = new G3D.REXCompoundSolid();

			G3D.REXxyz ss = new G3D.REXxyz(d, bf, this.CalcXms());
			G3D.REXxyz u = new G3D.REXxyz(0, 1, 0);
			G3D.REXxyz v = new G3D.REXxyz(0, 0, 1);
			G3D.REXxyz w = new G3D.REXxyz(-1, 0, 0);

			G3D.REXSolid tmp = this.BuildStiffenerSolid(ss, u, v, w, wSt, wC);
			if (tmp != null)
				sld.AddSolid(tmp);

			ss.x = -d;
			w.x = 1;

			tmp = this.BuildStiffenerSolid(ss, u, v, w, wSt, wC);
			if (tmp != null)
				sld.AddSolid(tmp);

			// Only y and u change here; ss.x = -d and w.x = 1 carry over from the previous plate,
			// which gives the (-d, -bf) corner.
			ss.y = -bf;
			u.y = -1;

			tmp = this.BuildStiffenerSolid(ss, u, v, w, wSt, wC);
			if (tmp != null)
				sld.AddSolid(tmp);

			// The last corner (d, -bf) keeps u.y = -1 from the step before.
			ss.x = d;
			w.x = -1;

			tmp = this.BuildStiffenerSolid(ss, u, v, w, wSt, wC);
			if (tmp != null)
				sld.AddSolid(tmp);

			return sld;
		}

		#endregion

        /// <summary>
        /// PINNED bases use the simple stiffener's subType; other bases use pinnComplStiffType.
        /// Either value is matched against the PinnComplStiffTypes codes, and "none" builds all
        /// three sets.
        /// </summary>
        public G3D.REXSolid GetSolid()
        {
            G3D.REXCompoundSolid sld = new G3D.REXCompoundSolid();

            int stiffType = base.connection.ColumnData.Global.columnBaseType == ColumnBaseType.PINNED 
                            ? (int)this.SimpleStiff.subType : (int)base.connection.ColumnData.BaseStiffTypes.pinnComplStiffType;
            switch (stiffType)
            {
                case (int)BaseStiffTypesParams.PinnComplStiffTypes.LRdiag:
                    sld.AddSolid(BuildTopStiffeners());
                    break;
                case (int)BaseStiffTypesParams.PinnComplStiffTypes.Ldiag:
                    sld.AddSolid(BuildWebStiffeners());
                    break;
                case (int)BaseStiffTypesParams.PinnComplStiffTypes.Rdiag:
                    sld.AddSolid(BuildFourSideStiffeners());
                    break;
                case (int)BaseStiffTypesParams.PinnComplStiffTypes.LRI:
                    sld.AddSolid(BuildTopStiffeners());
                    sld.AddSolid(BuildWebStiffeners());
                    break;
                case (int)BaseStiffTypesParams.PinnComplStiffTypes.RI:
                    sld.AddSolid(BuildTopStiffeners());
                    sld.AddSolid(BuildFourSideStiffeners());
                    break;
                case (int)BaseStiffTypesParams.PinnComplStiffTypes.LI:
                    sld.AddSolid(BuildWebStiffeners());
                    sld.AddSolid(BuildFourSideStiffeners());
                    break;
                case (int)BaseStiffTypesParams.PinnComplStiffTypes.none:
                    sld.AddSolid(BuildTopStiffeners());
                    sld.AddSolid(BuildWebStiffeners());
                    sld.AddSolid(BuildFourSideStiffeners());
                    break;
                default:
                    // An unmatched code returns the clearances solid instead of any stiffener
                    // plates.
                    return base.connection.Clearances.GetSolid();
            }

            return sld;
        }


        /// <summary>
        /// fabr false defers to the connection's Labels; true returns the name set in the
        /// constructor.
        /// </summary>
        public override string GetMaterial(bool fabr)
		{
			if (fabr == false)
				return base.connection.Labels.GetMaterial(fabr);
			else
				return this.materialName;
		}
	}
}
