using System;
using System.Collections.Generic;
using REX.Common.Geometry;

using static REX.DSteelConnB2CEP.Data;
using Autodesk.Revit.DB;
using ComponentModels;
using ConnectionContracts;

namespace SteelConnectionModels
{
	internal class BeamConnectionPart : RevitSteelConnectionElement
	{
		public Autodesk.Revit.DB.FamilyInstance BeamInstance;
		public List<REXxyz> ContourPoints;
		public double Thickness;
		public bool IsSecondary, IsMirrored;
		/// <summary>
		/// Whether the analysis rejects a beam end too far from the column; the factory turns it
		/// off before it measures the gap.
		/// </summary>
		public bool CheckLength;

		public BeamConnectionPart(StiffenedConnection conn) : base(conn) { }

		/// <summary>
		/// Returns beam parameters from connection data.
		/// </summary>
		public BeamParams Beam
		{
			get { return Connection.Data.Beam; }
			set { Connection.Data.Beam = value; }
		}

		/// <summary>
		/// Returns beam height normal to its axis.
		/// </summary>
		public double EffectiveHeight()
		{
			// Vertical section height projected along the sloped beam; for h = 300 and a 60° angle
			// this gives 600.
			return Beam.Section.Dimens.h / Math.Cos(GetBeamAngle());
		}

		/// <summary>
		/// Returns the coordinate of the front or back beam face.
		/// </summary>
		/// <param name="front"></param>
		/// <returns></returns>
		public double GetFlangeFace(bool front)
		{
			double height = EffectiveHeight();

			if (front)
				return Connection.FrontPlateBuilder.GetBaseOffset() - height / 2;	// left, front
			
			return Connection.FrontPlateBuilder.GetBaseOffset() + height / 2;		// right, back
		}

		/// <summary>
		/// Returns the rotation angle of the beam.
		/// </summary>
		public double GetBeamAngle()
		{
			return Beam.angle;
		}

		/// <summary>
		/// Returns the local x axis.
		/// </summary>
		public REXxyz LocalXAxis()
		{
			double[] tempPt2 = new double[3];
			tempPt2[0] = 1;

			// Rotates the unit vector (1,0) by the beam angle; the flat x and y map to z and x of
			// the result.
			double[] ptLocal = REXGeomUtilityBase.TransofrmSinglePtFlat2Local(tempPt2, GetBeamAngle());

			return new REXxyz(ptLocal[1], 0, ptLocal[0]);
		}

		/// <summary>
		/// Returns the local y axis.
		/// </summary>
		public REXxyz LocalYAxis()
		{
			double[] tempPt = new double[3];
			tempPt[1] = 1;

			double[] ptLocal = REXGeomUtilityBase.TransofrmSinglePtFlat2Local(tempPt, GetBeamAngle());

			return new REXxyz(ptLocal[1], 0, ptLocal[0]);
		}

		/// <summary>
		/// Returns material of flange or web.
		/// </summary>
		/// <param name="flange">Flange(true) or web(false)</param>
		public override string GetMaterial(bool flange)
		{
			return flange ? Connection.BeamMaterial : Beam.Section.materialName;
		}

		/// <summary>
		/// Returns the plate offset including the correction for the beam angle.
		/// </summary>
		public double GetFlangeOffset()
		{
			double thickness2 = Thickness;
			if (IsMirrored)
				thickness2 = -thickness2;

			// Extra offset of half the height times the slope tangent; for h = 300 and 45° it adds
			// 150.
			double correctOffset = Beam.Section.Dimens.h * Math.Tan(Math.Abs(GetBeamAngle())) / 2;

			return thickness2 + correctOffset;

		}

		public override REXSolid GetSolid()
		{
			REXxyz dirUp = LocalXAxis();
			REXxyz mPt = dirUp * Thickness;
			dirUp = -dirUp;
			REXxyz dir = LocalYAxis();

			double plateThickness = GetFlangeOffset();

			// When the local x axis is vertical, the start point and extrusion direction are
			// flipped so the plate grows from the other side.
			if (Math.Abs(Math.Abs(dirUp.z) - 1) < REXGeomUtilityBase.Epsilon)
			{
				mPt = dirUp * (plateThickness - Thickness);
				dirUp = -dirUp;
			}


			REXExtrusion plateExtrusion = new REXExtrusion(plateThickness, false);
			// With near-zero thickness the extrusion is returned without a contour, so callers get
			// incomplete geometry.
			if (Thickness < REXGeomUtilityBase.Epsilon)
			{
				// the extrusion isn't created -> incomplete geometry
				return plateExtrusion;
			}
			else
			{
				plateExtrusion.StartContour(mPt, ContourPoints[0], new REXxyz(0, 1, 0), dir, dirUp);
				// The contour is closed by returning to the first point; it needs at least one
				// point.
				for (int i = 1; i < ContourPoints.Count; i++)
					plateExtrusion.LineTo(ContourPoints[i]);

				plateExtrusion.LineTo(ContourPoints[0]);
			}
			plateExtrusion.Material = GetMaterial(true);

			// Widens the beam box by the plate offset on each face and takes twice the flange
			// width each way so it surely spans the plate.
			double x1 = GetFlangeFace(true), x2 = GetFlangeFace(false);
			x1 -= plateThickness;
			x2 += plateThickness;
			double y1 = Beam.Section.Dimens.b * 2;
			double thickness2 = 2 * plateThickness;

			REXExtrusion beamExtrusion = new REXExtrusion(thickness2, true);
			// The box extrusion is started relative to the plate extrusion and depth-wise centred
			// on it.
			beamExtrusion.StartContour(new REXxyz(0, 0, -thickness2), new REXxyz(x1, -y1, 0), plateExtrusion, new REXxyz(1, 0, 0), new REXxyz(0, 1, 0), new REXxyz(0, 0, 1));
			beamExtrusion.LineTo(new REXxyz(x1, y1));
			beamExtrusion.LineTo(new REXxyz(x2, y1));
			beamExtrusion.LineTo(new REXxyz(x2, -y1));
			beamExtrusion.LineTo(new REXxyz(x1, -y1));

			REXCompoundSolid returnSolid = new REXCompoundSolid();
			returnSolid.AddSolid(plateExtrusion);
			returnSolid.AddSolid(beamExtrusion);

			return returnSolid;
		}
	}
}
