/*
 * Builds AutoCAD drawing objects from the program's geometry types: lines, polylines, rectangles,
 * single and multi-line text, and a hatched lean-concrete profile with a toothed base, along with
 * a common base class and a rebar distribution zone record. Each constructor hands its input to a
 * private setup method. On bad input that method sets the shared RbcrError.Code and returns false,
 * and the constructor then throws with that code. Draw adds the object to the active document's
 * model space through the static Model property, treats a null result or an object ID of 0 as
 * failure, and stores the ID. Composite entities draw child objects and then compute a boundary
 * from the children's IDs. Text style creation and the insert-under and update-after-creating
 * defaults are static, so they are shared by every instance.
 */
#region Using directives

using System;

#endregion

namespace SOLRADEX.RbcrCommon.Structures
{
	#region RbcrAcadLeanConcrete

	/// <summary>
	/// Lean-concrete profile under a segment: a trapezoid offset by the thickness along the
	/// segment's in-plane normal, with randomly toothed base edge, drawn as a polyline and a hatch
	/// over the same point list.
	/// </summary>
	public class RbcrAcadLeanConcrete : RbcrAcadEntity
	{
		#region Constructors

		/// <summary>
		/// Throws if the segment is null, if it is shorter than EpsylonPoint, or if the thickness
		/// is below EpsylonPoint; setlc reports all three as ParameterNull.
		/// </summary>
		public RbcrAcadLeanConcrete(Types.RbcrSegment seg, double thick)
		{
			if (!setlc(seg, thick))
				throw new Main.RbcrException(
					System.Reflection.MethodInfo.GetCurrentMethod(),
					RbcrTxt.CouldNotBeInitialized(),
					Main.RbcrError.Code);
		}

		#endregion

		#region Variables

		double m_Thickness = 0;
		double m_TeethHeight = 0;
		/// <summary>
		/// Number of points placed along the base edge between its two ends.
		/// </summary>
		int m_NumberOfVertices = 51;
		/// <summary>
		/// Angle in degrees of each side edge; its tangent times the thickness widens the base
		/// beyond each end of the segment.
		/// </summary>
		int m_MidAngle = 30;

		Types.RbcrSegment m_Segment;
		RbcrAcadPolyline m_ObjAcadPolyLine;
		RbcrAcadHatch m_ObjAcadHatch;

		#endregion

		#region Properties

		public double Thickness
		{
			get { return m_Thickness; }
			set
			{
				// Non-positive values are silently ignored and the previous thickness is kept.
				if (value > 0)
					m_Thickness = value;
			}
		}

		/// <summary>
		/// Height of the synthetic teeth
		/// </summary>
		public double TeethHeight
		{
			get { return m_TeethHeight; }
			set
			{
				// Values at or below EpsylonPoint are ignored; while the height stays 0,
				// setpointsarray uses thickness / 5 as the tooth amplitude instead.
				if (value > Main.RbcrGeom.EpsylonPoint)
					m_TeethHeight = value;
			}
		}

		/// <summary>
		/// Number of synthetic teeth
		/// </summary>
		public int VerticesNumber
		{
			get { return m_NumberOfVertices; }
			set
			{
				if (value > 0)
					m_NumberOfVertices = value;
			}
		}

		public int SideAngle
		{
			get { return m_MidAngle; }
			set { m_MidAngle = value; }
		}

		#endregion

		#region Private

		bool setlc(Types.RbcrSegment seg, double thick)
		{
			try
			{
				if (null == seg)
				{
					Main.RbcrError.Code = Main.ERbcrErrorCode.ParameterNull;
					return false;
				}

				if (seg.Len < Main.RbcrGeom.EpsylonPoint ||
					thick < Main.RbcrGeom.EpsylonPoint)
				{
					Main.RbcrError.Code = Main.ERbcrErrorCode.ParameterNull;
					return false;
				}

				m_Segment = new Types.RbcrSegment(seg);
				m_Thickness = thick;

				return true;
			}
			catch
			{
				return false;
			}
		}

		/// <summary>
		/// Point order: left base, segment start, segment end, right base, then VerticesNumber
		/// points walking back from right base to left base, then left base again. Example: segment
		/// (0,0)-(10,0), thickness 2, angle 30 gives dL ≈ 1.155, a base length of about 12.31 and
		/// HStep ≈ 0.241 for 51 steps.
		/// </summary>
		bool setpointsarray(out Types.RbcrPointArray points)
		{
			points = null;
			try
			{
				Types.RbcrVector vI = m_Segment.asVector().Unit();
				Types.RbcrVector vJ = vI.NormalOnPlane
					(Types.RbcrPlane.XY);

				double dL = Math.Tan(Main.RbcrGeom.DegToRad(m_MidAngle)) * m_Thickness; // delta along I

				points = new Types.RbcrPointArray();
				Types.RbcrPoint ptB = m_Segment.Start - vI * dL + vJ * m_Thickness;

				points.Add(ptB); // left base point
				points.Add(m_Segment.Start); // top-left point
				points.Add(m_Segment.End); // top-right point
				Types.RbcrPoint ptRB = m_Segment.End + vI * dL + vJ * m_Thickness;
				points.Add(ptRB); // right-base point

				// Reuses vI as the direction from the right base point back to the left one, so
				// the teeth run opposite to the segment.
				vI = new Types.RbcrVector(ptRB, ptB);

				double HStep = vI.Len / m_NumberOfVertices;
				vI = vI.Unit();

				// The amplitude is half the teeth height, or a fifth of the thickness when no
				// height is set. With thickness 2 that gives 0.4.
				double height = m_TeethHeight >= Main.RbcrGeom.EpsylonPoint ? 
					m_TeethHeight / 2 : m_Thickness / 5;

				// A new generator is created on every call, so each Draw produces a different
				// tooth pattern.
				System.Random rand = new System.Random();

				for (int i = 0; i < m_NumberOfVertices; i++)
				{
					// The step index starts at i + 1, so the final step (i = VerticesNumber - 1)
					// lands exactly on the left base point.
					Types.RbcrPoint curr = ptRB + (i + 1) * HStep * vI;

					// The last point is left undisplaced so the base edge ends on the corner. The
					// other points alternate: even indexes move along +vJ and odd along -vJ, each
					// by a random amount in [0, height) with a resolution of 1/100000. For
					// example, height 0.4 calls Next(40000).
					if (i < m_NumberOfVertices - 1)
						curr += (i % 2 == 0 ? 1 : -1) * 
						((rand.Next((int)(100000 * height))) / 100000.0) * vJ;

					points.Add(curr);
				}

				points.Add(ptB); // closing point
				return true;
			}
			catch
			{
				// Any exception during point generation is reported as CanNotCalculate rather than
				// thrown.
				Main.RbcrError.Code = Main.ERbcrErrorCode.CanNotCalculate;
				return false;
			}
		}

		#endregion

		#region Methods

		/// <summary>
		/// Returns false if points cannot be built. The polyline and hatch share the point array
		/// and this entity's Color. ObjIsDrawn is the AND of both child draws, and success requires
		/// both child IDs to be nonzero.
		/// </summary>
		public override bool Draw()
		{
			try
			{
				Types.RbcrPointArray points;
				if (!setpointsarray(out points))
					return false;

				m_ObjAcadPolyLine = new RbcrAcadPolyline(points);
				m_ObjAcadPolyLine.Color = Color;

				ObjIsDrawn = m_ObjAcadPolyLine.Draw();

				m_ObjAcadHatch = new RbcrAcadHatch(points);
				m_ObjAcadHatch.Color = Color;

				ObjIsDrawn &= m_ObjAcadHatch.Draw();

				// Must run after both children are drawn because it reads their IDs; its result
				// does not affect the return value.
				SetBoundary();

				return m_ObjAcadPolyLine.Id != 0 && m_ObjAcadHatch.Id != 0;
			}
			catch (System.Exception exc)
			{
				throw new Main.RbcrException(
					System.Reflection.MethodInfo.GetCurrentMethod(),
					exc,
					Main.ERbcrErrorCode.CanNotDraw);
			}
		}

		protected override bool SetBoundary()
		{
			try
			{
				// The boundary covers the outline and the hatch together; if Draw has not run the
				// fields are null, the exception is caught and false is returned.
				int[] arId = { m_ObjAcadPolyLine.Id, m_ObjAcadHatch.Id };
				return Main.RbcrSys.Boundary.GetBoundary(
					arId, out ObjBoundary);
			}
			catch
			{
				return false;
			}
		}

		#endregion
	}

	#endregion

	#region RbcrAcadLine

	/// <summary>
	/// Straight segment between two points, added to model space as a single line.
	/// </summary>
	public class RbcrAcadLine : RbcrAcadEntity
	{
		#region Constructors

		public RbcrAcadLine(
			Types.RbcrPoint start,
			Types.RbcrPoint end)
		{
			// Only null points are rejected; coincident points still build a zero-length segment.
			if (!setup(start, end))
				throw new Main.RbcrException(
					System.Reflection.MethodInfo.GetCurrentMethod(),
					RbcrTxt.CouldNotBeInitialized(),
					Main.RbcrError.Code);

			ObjAcad = ERbcrAcadObject.Line;
		}

		#endregion

		#region Variables

		Types.RbcrSegment m_Segment;

		#endregion

		#region Properties

		/// <summary>
		/// Length of line segment
		/// </summary>
		public double Length
		{
			get
			{
				// Returns 0 when no segment is stored.
				if (null == m_Segment)
					return 0;
				else
					return m_Segment.Len;
			}
		}

		#endregion

		#region Private

		bool setup(Types.RbcrPoint start, Types.RbcrPoint end)
		{
			#region Check Params

			if (null == start ||
				null == end)
			{
				Main.RbcrError.Code = Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			#endregion

			m_Segment = new Types.RbcrSegment(start, end);
			return true;
		}

		#endregion

		#region Methods

		/// <summary>
		/// Finalizes the construction of segment
		/// </summary>
		/// <returns>
		/// True if construction was successful, otherwise false.</returns>
		public override bool Draw()
		{
			try
			{
				// A null result or object ID 0 means AutoCAD did not create the line, and the
				// method returns false without throwing. Other exceptions, including a null Model,
				// are wrapped as CanNotDraw.
				Autodesk.SOLRADEX.Root.IRbctDotAcadLine drawnLine;

				drawnLine = RbcrBaseEntity.Model.AddLine
					(m_Segment.Start.asArray(),
					m_Segment.End.asArray());

				if (null == drawnLine)
					return false;
				if (drawnLine.ObjectID == 0)
					return false;

				// Entity parameters are applied before the ID is recorded, and Finalize runs last,
				// once ObjId is set.
				UpdateEntityWithParameters(drawnLine);
				ObjId = drawnLine.ObjectID;
				Finalize();

				return true;
			}
			catch (System.Exception exc)
			{
				throw new Main.RbcrException(
					System.Reflection.MethodInfo.GetCurrentMethod(),
					exc,
					Main.ERbcrErrorCode.CanNotDraw);
			}
		}

		#endregion
	}

	#endregion

	#region RbcrAcadPolyline

	/// <summary>
	/// Open or closed polyline through a point array; whether it closes depends only on whether the
	/// last point repeats the first.
	/// </summary>
	public class RbcrAcadPolyline : RbcrAcadEntity
	{
		#region Constructors

		public RbcrAcadPolyline(Types.RbcrPointArray pts)
		{
			if (!setup(pts))
				throw new Main.RbcrException(
					System.Reflection.MethodInfo.GetCurrentMethod(),
					RbcrTxt.CouldNotBeInitialized(),
					Main.RbcrError.Code);

			ObjAcad = ERbcrAcadObject.Polyline;
		}

		#endregion

		#region Variables

		protected Types.RbcrPointArray ObjPoints;

		#endregion

		#region Properties

		public Types.RbcrPointArray Points
		{
			get { return ObjPoints; }
			set { ObjPoints = new Types.RbcrPointArray(value); }
		}

		#endregion

		#region Private

		bool setup(Types.RbcrPointArray pts)
		{
			#region Check Params

			// Only null is rejected, so an empty array passes; RbcrAcadRectangle relies on this to
			// call this constructor with an empty array.
			if (null == pts)
			{
				Main.RbcrError.Code = Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			#endregion

			ObjPoints = new Types.RbcrPointArray(pts);
				return true;
		}

		#endregion

		#region Methods

		/// <summary>
		/// Same contract as the line's Draw: null or ID 0 returns false, and exceptions are
		/// rethrown as CanNotDraw.
		/// </summary>
		public override bool Draw()
		{
			try
			{
				Autodesk.SOLRADEX.Root.IRbctDotAcadPolyline drawedobj;
				drawedobj = RbcrBaseEntity.Model.AddPolyline(
					ObjPoints.asArray());

				if (null == drawedobj)
					return false;
				if (drawedobj.ObjectID == 0)
					return false;

				UpdateEntityWithParameters(drawedobj);

				ObjId = drawedobj.ObjectID;
				Finalize();

				return true;
			}
			catch (System.Exception exc)
			{
				throw new Main.RbcrException(
					System.Reflection.MethodInfo.GetCurrentMethod(),
					exc,
					Main.ERbcrErrorCode.CanNotDraw);
			}
		}

		#endregion
	}

	#endregion

	#region RbcrAcadRectangle

	/// <summary>
	/// Axis-aligned rectangle in XY, stored as a five-point polyline whose last point repeats the
	/// first.
	/// </summary>
	public class RbcrAcadRectangle : RbcrAcadPolyline
	{
		#region Constructors

		public RbcrAcadRectangle(
			Types.RbcrPoint lowerleft, Types.RbcrPoint upperright)
			: base(new Types.RbcrPointArray())
		{
			// Runs after the base constructor, replacing its empty point array with the
			// rectangle's corners.
			if (!setup(lowerleft, upperright))
				throw new Main.RbcrException(
					System.Reflection.MethodInfo.GetCurrentMethod(),
					RbcrTxt.CouldNotBeInitialized(),
					Main.RbcrError.Code);
		}

		#endregion

		#region Private

		bool setup(Types.RbcrPoint lowerleft, Types.RbcrPoint upperright)
		{
			#region Check Params

			if (null == lowerleft ||
				null == upperright)
			{
				Main.RbcrError.Code = Main.ERbcrErrorCode.ParameterNull;
				return false;
			}
			#endregion

			try
			{
				ObjPoints = new Types.RbcrPointArray();
				ObjPoints.Add(lowerleft);
				// Example: corners (0,0) and (4,3) give (0,0), (0,3), (4,3), (4,0), (0,0). Swapped
				// corners still yield a closed rectangle because only Y differences are offset.
				ObjPoints.Add(lowerleft +
					new Types.RbcrVector(0, upperright.Y - lowerleft.Y, 0));
				ObjPoints.Add(upperright);
				ObjPoints.Add(upperright -
					new Types.RbcrVector(0, upperright.Y - lowerleft.Y, 0));
				ObjPoints.Add(lowerleft);

				return true;
			}
			catch
			{
				Main.RbcrError.Code = 
					Main.ERbcrErrorCode.CanNotCreateObject;
				return false;
			}
		}

		#endregion
	}

	#endregion

	#region RbcrAcadText

	public class RbcrAcadText : RbcrAcadEntity
	{
		#region Constructors

		public RbcrAcadText(string text, Types.RbcrPoint insertpoint)
		{
			if (!setText(text, insertpoint))
				throw new Main.RbcrException(
					System.Reflection.MethodInfo.GetCurrentMethod(),
					RbcrTxt.CouldNotBeInitialized(),
					Main.RbcrError.Code);

			// Places text on the rcTEXT layer and sets the default size to 3 in or 75 mm,
			// converted to the work units of the current unit preference.
			Layer = Autodesk.SOLRADEX.Root.eRBCT_RCADLAYER.rcTEXT;

			if (Main.RbcrPref.Units.isImperial)
				ObjSize = Main.RbcrConvert.FromTo(
					TextSizeImperial,
					Main.ERbcrUnit.IN, Main.RbcrPref.Units.Work);
			else
				ObjSize = Main.RbcrConvert.FromTo(
				TextSize,
				Main.ERbcrUnit.MM, Main.RbcrPref.Units.Work);
		}

		public RbcrAcadText(string text, Types.RbcrPoint insertpoint, double txtsize)
			: this(text, insertpoint)
		{
			// Overrides the default size from the chained constructor by writing the field
			// directly, so the positivity check in Size is not applied.
			ObjSize = txtsize;
		}

		#endregion

		#region Members

		/// <summary>
		/// Read by RbcrAcadTextMulti. When true, the first line is raised so the block's last line
		/// sits at the insert point.
		/// </summary>
		public static bool InsertUnder = true;
		/// <summary>
		/// Stays true until SetTextStyle has run once; it is shared by every text instance, so the
		/// style is created at most once per session unless reset.
		/// </summary>
		protected static bool CreateDefaultTextStyle = true;
		protected static Autodesk.SOLRADEX.Root.IRbctDotAcadTextStyle ObjTextStyle = null;

		internal static double TextSize = 75; // default text size in millimeters
		internal static double TextSizeImperial = 3; // default text size in inches

		protected string ObjText = "";
		protected Types.RbcrPoint ObjInsertPoint;
		protected double ObjSize;
		protected Autodesk.SOLRADEX.Root.eRBCT_ACALIGMENT ObjAlignment =
			Autodesk.SOLRADEX.Root.eRBCT_ACALIGMENT.acAlignBottomLeft;

		#endregion

		#region Constants

		const string RCADTEXTSTYLE = "RCAD_STYLE"; // text styles

		#endregion

		#region Properties

		public Autodesk.SOLRADEX.Root.eRBCT_ACALIGMENT Alignment
		{
			get { return ObjAlignment; }
			set { ObjAlignment = value; }
		}

		public string Text
		{
			get { return ObjText; }
			set { ObjText = value; }
		}

		public double Size
		{
			get { return ObjSize; }
			set
			{
				if (value > 0)
					ObjSize = value;
			}
		}

		public Types.RbcrPoint InsertPoint
		{
			get { return new Types.RbcrPoint(ObjInsertPoint); }
			set
			{
				// A null value is ignored and the previous insert point is kept.
				if (null != value)
					ObjInsertPoint = new Types.RbcrPoint(value);
			}
		}

		#endregion

		#region Methods

		/// <summary>
		/// Creates drawing text style, and assign font type to it
		/// </summary>
		/// <param name="font">Font type</param>
		public static void SetTextStyle(string font)
		{
			// Looks up the named style first. Any exception from the lookup is swallowed, and a
			// null result leads to creating the style.
			try
			{
				Autodesk.SOLRADEX.Root.IRbctDotAcadTextStyles
					txtstyles = Main.RbcrSys.AutoCAD.ActiveDocument.TextStyles;

				// Trying to get the style
				if (null != txtstyles)
					ObjTextStyle = txtstyles.Item(RCADTEXTSTYLE);
			}
			catch { }

			// The font is applied only when a new style is created; if the named style already
			// exists, the font argument is not applied.
			if (null == ObjTextStyle)
			{
				// No style exists, creating new. It's up to acad check if such style
				// already exist

				ObjTextStyle = Main.RbcrSys.AutoCAD.ActiveDocument.TextStyles.Add(RCADTEXTSTYLE);
				ObjTextStyle.SetFont(font, false, false, 0, 0);
			}

			CreateDefaultTextStyle = false;
		}

		/// <summary>
		/// Predefine textstyle and size
		/// </summary>
		/// <param name="text">Text string</param>
		/// <param name="insertpoint">Pointer value to insertpoint</param>
		/// <returns>True if construction wa successful, else false</returns>
		bool setText(string text, Types.RbcrPoint insertpoint)
		{
			#region Params Check

			// Rejects null only; an empty string is accepted, which RbcrAcadTextMulti uses when it
			// calls this constructor.
			if (null == text ||
				null == insertpoint)
			{
				Main.RbcrError.Code = Main.ERbcrErrorCode.ParameterNull;
				return false;
			}

			#endregion

			ObjText = text;
			ObjInsertPoint = new Types.RbcrPoint(insertpoint);
			ObjAcad = ERbcrAcadObject.Text;

			return true;
		}

		/// <summary>
		/// Assemble RbcrText
		/// </summary>
		/// <returns>True if construction successful, otherwise false.</returns>
		public override bool Draw()
		{
			try
			{
				// Lazily creates the shared text style with Arial on the first Draw of any text.
				if (CreateDefaultTextStyle)
					SetTextStyle("Arial");

				Autodesk.SOLRADEX.Root.IRbctDotAcadText drawnText;
				drawnText = RbcrBaseEntity.Model.AddText(Text, InsertPoint.asArray(), Size);

				if (null == drawnText)
					return false;
				if (drawnText.ObjectID == 0)
					return false;

				// The alignment point is set to the same insert point, and Update applies the
				// alignment, color and layer changes made after AddText.
				drawnText.Alignment = Alignment;
				drawnText.TextAlignmentPoint = InsertPoint.asArray();
				drawnText.Color = Color;
				drawnText.Layer = Main.RbcrSys.RbctService.GetLayerName(Layer);
				drawnText.Update();

				ObjId = drawnText.ObjectID;
				Finalize();

				return true;
			}
			catch (System.Exception exc)
			{
				throw new Main.RbcrException(
					System.Reflection.MethodInfo.GetCurrentMethod(),
					exc,
					Main.ERbcrErrorCode.CanNotDraw);
			}
		}

		#endregion
	}

	#endregion

	#region RbcrAcadTextMulti

	/// <summary>
	/// Several text lines drawn as separate text entities stacked vertically; the inherited single
	/// text stays empty and is never drawn.
	/// </summary>
	public class RbcrAcadTextMulti : RbcrAcadText
	{
		#region Constructors

		public RbcrAcadTextMulti(string[] text, Types.RbcrPoint insertpoint)
			: base(string.Empty, insertpoint)
		{
			// A null array is rejected with ParameterNull; an empty array is accepted and draws
			// nothing.
			if (!set(text))
				throw new Main.RbcrException(
					System.Reflection.MethodInfo.GetCurrentMethod(),
					RbcrTxt.CouldNotBeInitialized(),
					Main.RbcrError.Code);
		}

		/// <summary>
		/// The height passes through Size, so a non-positive height is ignored and the unit-based
		/// default remains.
		/// </summary>
		public RbcrAcadTextMulti(
			string[] text, Types.RbcrPoint insertpoint, double height)
			: this(text, insertpoint) { Size = height; }

		#endregion

		#region Variables

		string[] m_Text;
		RbcrAcadText[] m_AcadText;

		#endregion

		#region Private

		bool set(string[] text)
		{
			#region Check Params

			try
			{
				if (null == text)
				{
					Main.RbcrError.Code = Main.ERbcrErrorCode.ParameterNull;
					return false;
				}
				m_Text = new string[text.Length];
				text.CopyTo(m_Text, 0);

				return true;
			}
			catch { return false; }

			#endregion
		}

		#endregion

		#region Methods

		/// <summary>
		/// Assemble RbcrText
		/// </summary>
		/// <returns>True if construction successful, otherwise false.</returns>
		public override bool Draw()
		{
			try
			{
				if (RbcrAcadText.CreateDefaultTextStyle)
					RbcrAcadText.SetTextStyle("Arial");

				// Line pitch is twice the text size. Example: three lines at size 75 with
				// InsertUnder set are placed at Y+300, Y+150 and Y.
				double dHeight = Size * 2; // height of the interline

				Types.RbcrPoint ptInsert = new Types.RbcrPoint(InsertPoint);
				if (RbcrAcadText.InsertUnder)
					ptInsert.Y += (m_Text.Length - 1) * dHeight;

				m_AcadText = new RbcrAcadText[m_Text.Length];

				for (int i = 0; i < m_Text.Length; i++)
				{
					// Each line becomes its own RbcrAcadText using the explicit-size constructor
					// and copying this object's alignment, color, layer and area. The child Draw
					// results are ignored, and this object's own Id is never set.
					m_AcadText[i] = new RbcrAcadText(m_Text[i],
						ptInsert, Size);

					m_AcadText[i].Alignment = Alignment;
					m_AcadText[i].Color = Color;
					m_AcadText[i].Layer = Layer;
					m_AcadText[i].Area = Area;
					m_AcadText[i].Draw();

					ptInsert.Y -= dHeight;

				}

				ObjIsDrawn = true;
				return SetBoundary();
			}
			catch (System.Exception exc)
			{
				throw new Main.RbcrException(
					System.Reflection.MethodInfo.GetCurrentMethod(),
					exc,
					Main.ERbcrErrorCode.CanNotDraw);
			}
		}

		/// <summary>
		/// Returns false before Draw has created the children; otherwise the boundary is computed
		/// from the IDs of all line entities.
		/// </summary>
		protected override bool SetBoundary()
		{
			if (null == m_AcadText)
				return false;

			try
			{
				int[] arId = new int[m_AcadText.Length];
				for (int i = 0; i < arId.Length; i++)
					arId[i] = m_AcadText[i].Id;

				return Main.RbcrSys.Boundary.GetBoundary(
					arId, out ObjBoundary);
			}
			catch
			{
				return false;
			}
		}

		#endregion
	}

	#endregion

	#region RbcrBaseEntity

	/// <summary>
	/// Base AutoCAD entity for drawing RCAD is not designed to support AutoCAD entity with various properties
	/// </summary>
	public abstract class RbcrBaseEntity
	{
		#region Constructors

		protected internal RbcrBaseEntity()
		{
			// Copies the static default at construction, so SetUpdateAfterCreating affects only
			// entities created after it is called.
			m_DrawAfter = DrawAfterCreating;
		}

		#endregion

		#region Variables

		protected int ObjId; // id of drawn entity
		static bool DrawAfterCreating = false; // update entity after creation
		bool m_DrawAfter; // context entity
		int m_CoefMultiplier = DEFAULTZCOEFMLT; // multiplier for a Z-Coefficient

		#endregion

		#region Constants

		/// <summary>
		/// Default Z-coefficient multiplier
		/// </summary>
		const int DEFAULTZCOEFMLT = 1;

		#endregion

		#region Internal

		/// <summary>
		/// Preparing of application to the drawing task - the set of parameters,
		/// that make entities look in required manner
		/// </summary>
		internal static bool Prepare()
		{
			// Returns false without AutoCAD. Otherwise it loads each of the two ISO linetypes from
			// acad.lin only if no linetype of that name exists yet, and any exception yields
			// false.
			if (null == Main.RbcrSys.AutoCAD)
				return false;

			try
			{
				// Load corresponding linetypes
				if (!LoadLine(ERbcrAcadLine.ACAD_ISO10W100))
					Main.RbcrSys.AutoCAD.ActiveDocument.LineTypes.Load(
						ERbcrAcadLine.ACAD_ISO10W100.ToString(),
						"acad.lin");

				if (!LoadLine(ERbcrAcadLine.ACAD_ISO03W100))
					Main.RbcrSys.AutoCAD.ActiveDocument.LineTypes.Load(
						ERbcrAcadLine.ACAD_ISO03W100.ToString(),
						"acad.lin");

				return true;
			}
			catch
			{
				return false;
			}
		}

		/// <summary>
		/// Checks if Line with specified name is loaded
		/// </summary>
		/// <param name="lin">Name of specified entity</param>
		/// <returns>TRUE if succeeded, otherwise FALSE.</returns>
		static bool LoadLine(ERbcrAcadLine lin)
		{
			// Throws when AutoCAD is unavailable. It only searches the document's linetypes for a
			// name equal to the enum member's name and loads nothing itself.
			if (null == Main.RbcrSys.AutoCAD)
				throw new Main.RbcrException(
					System.Reflection.MethodInfo.GetCurrentMethod(),
					RbcrTxt.ErrAcadNull,
					Main.RbcrError.Code);

			for (int i = 0; i < Main.RbcrSys.AutoCAD.ActiveDocument.LineTypes.Count; i++)
				if (Main.RbcrSys.AutoCAD.ActiveDocument.LineTypes.Item(i).Name ==
					lin.ToString())
					return true;
			return false;
		}

		#endregion

		#region Static

		public static void SetUpdateAfterCreating(bool update)
		{
			DrawAfterCreating = update;
		}

		protected virtual void Update()
		{
			// Refreshes the AutoCAD display only when this instance's update flag is set.
			if (UpdateAfterCreating)
				Main.RbcrSys.AutoCAD.Update();
		}

		#endregion

		#region Properties

		public bool UpdateAfterCreating
		{
			get { return m_DrawAfter; }
			set { m_DrawAfter = value; }
		}

		/// <summary>
		/// The multiplier for the Z-coefficient value
		/// </summary>
		public int PositionMultiplier
		{
			get { return m_CoefMultiplier; }
			// Zero or negative values reset the multiplier to 1.
			set { m_CoefMultiplier = (value > 0 ? value : DEFAULTZCOEFMLT); }
		}

		protected static Autodesk.SOLRADEX.Root.IRbctDotAcadModelSpace Model
		{
			get
			{
				// Returns null if AutoCAD or its active document cannot be reached. The Draw
				// methods then fail on the null, and their catch blocks rethrow the error as
				// CanNotDraw.
				try { return Main.RbcrSys.AutoCAD.ActiveDocument.ModelSpace; }
				catch { return null; }
			}
		}

		/// <summary>
		/// Stays 0 until a successful Draw stores the AutoCAD object ID; the Draw methods treat 0
		/// as "not created".
		/// </summary>
		public int Id { get { return ObjId; } }

		#endregion
	}

	#endregion

	/// <summary>
	/// Distribution zone of rebars
	/// </summary>
	public struct RbcrDistributionZone
	{
		/// <summary>
		/// Position where the zone ends.
		/// </summary>
		public double End; // end of the zone
		public int Number; // number of pieces in zone
		public double Space; // spacing

		// Hook offsets, arbitrary for different types of hooks
		public double OffsetBeg;
		public double OffsetEnd;
	}
}
