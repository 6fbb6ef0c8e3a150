/*
 * Builds rib plates in the openings of a profile cross-section, at the place where an insert plane
 * cuts the profile. The constructor moves the plane into the profile's frame and takes plate and
 * profile objects from the caller's processor. The caller then sets the size, clearance, chamfer
 * and side properties. One call to CalculateRibCorners intersects the plane with the profile's
 * horizontal and vertical planes to get four corners per side. ApplyClearance then shifts those
 * corners for slope and clearance, and CreateRibPlates turns them into closed contours with
 * bulges, fills the plates and creates the weld records.
 */
namespace SOLRADEX.GardeTro
{
	using System;

	public class BeltelinRib
	{
		/// <summary>
		/// Id of the passed profile, used to fetch the processor's own copy of that profile.
		/// </summary>
		private int profileId;

		private RBCSParts.RbcsProfile profile;

		/// <summary>
		/// Cutting plane, held in the profile's frame after the constructor's transform. Every
		/// corner is its intersection with one H and one V plane of the profile, and GetEdgePlane
		/// reads its X, Y and Z.
		/// </summary>
		private RBCSGeometry.Plane insertPlane;

		/// <summary>
		/// CalculateRibCorners rebuilds this plane and the other base, top, bottom and web planes
		/// of both sides from the corners. The base planes pass through corner 0 with the profile's
		/// Y vector as normal, and the rest come from GetEdgePlane along one corner edge.
		/// </summary>
		private RBCSGeometry.Plane leftBasePlane;

		private RBCSGeometry.Plane leftTopPlane;

		private RBCSGeometry.Plane leftBottomPlane;

		private RBCSGeometry.Plane leftWebPlane;

		private RBCSGeometry.Plane rightBasePlane;

		private RBCSGeometry.Plane rightTopPlane;

		private RBCSGeometry.Plane rightBottomPlane;

		private RBCSGeometry.Plane rightWebPlane;

		/// <summary>
		/// Bulge written on the chamfer vertices of a contour. CalculateRibCorners sets it per
		/// SecID, and CreateRibPlates negates it for a corner whose chamfer flag is off.
		/// </summary>
		private double chamfBulge;

		/// <summary>
		/// Multiplies chamfBase to give chamfHeight, the distance chamfered corners move in
		/// CalculateRibCorners. It is 1.0 except for SecID 25, 38 and 40 with a nonzero ChamfType.
		/// </summary>
		private double heightFactor;

		/// <summary>
		/// 0, 1 or 2 picks which corners take the clearance and which contour is drawn: 0 uses both
		/// ends, 1 only corners 0 and 1, 2 only corners 2 and 3.
		/// </summary>
		private long adjust;

		/// <summary>
		/// 0 gives zero bulge on the chamfer vertices; any other value gives chamfBulge.
		/// </summary>
		private long chamfType;

		private double offset;

		private double height;

		private double width;

		private double thickness;

		private double chamfDimm;

		private bool lowerCornerChamf = true;

		private double clearance;

		/// <summary>
		/// Angle between the right web and bottom directions, set at the end of
		/// CalculateRibCorners.
		/// </summary>
		private double cornerAngle = Math.PI / 2; //90.0 degrees

		private double edgeGap;

		private double ribLength;

		private double slopeShift;

		/// <summary>
		/// The default chamfer bulge is the tangent of a quarter of this angle; at π/2 that is
		/// tan(π/8).
		/// </summary>
		private double chamfAngle = Math.PI / 2; //90.0 degrees

		private double rightHeight;

		/// <summary>
		/// Distance between right corners 0 and 1. It becomes the rib width when Width is 0.
		/// </summary>
		private double topWidth;

		private double insertAngle = Math.PI / 2; //90.0 degrees

		private string material;

		private string section;

		private bool plateRib = true;

		private bool leftRib;

		private bool rightRib = true;

		private bool upperCornerChamf = true;

		/// <summary>
		/// When true, ApplyClearance spreads the clearance over both ends and ignores adjust.
		/// </summary>
		private bool fitToObj;

		/// <summary>
		/// Scratch vectors that each GetEdgePlane call overwrites, so they hold only the last
		/// edge's values.
		/// </summary>
		private RBCSGeometry.Vector3d edgeDirection;

		private RBCSGeometry.Vector3d edgeNormal;

		private RBCSGeometry.Vector3d rightBottomDir;

		private RBCSGeometry.Vector3d rightTopDir;

		/// <summary>
		/// Unit vector built from right corners 1 and 0. Slope shifts and the adjust-2 rib width
		/// are laid along it.
		/// </summary>
		private RBCSGeometry.Vector3d topDirection = new RBCSGeometry.Vector3d();

		private RBCSGeometry.Vector3d rightWebDir;

		private RBCSGeometry.Vector3d leftWebDir;

		/// <summary>
		/// Four corners per side, in order around the opening: 0–1 share one H plane, 1–2 share one
		/// V plane, 2–3 share the other H plane, and 3–0 the other V plane. SecID 46 orders its
		/// right corners another way.
		/// </summary>
		private RBCSGeometry.Point3d[] leftPoints = new RBCSGeometry.Point3d[4];

		private RBCSGeometry.Point3d[] rightPoints = new RBCSGeometry.Point3d[4];

		private bool isSloped;

		/// <summary>
		/// Plates first come from the constructor. CreateRibPlates replaces them with new ones when
		/// PlateRib is true, and weld records name whichever plate is current.
		/// </summary>
		private RBCSParts.RbcsPlate leftPlate;

		private RBCSParts.RbcsPlate rightPlate;

		private RBCSParts.RbcsProfile leftProfile;

		private RBCSParts.RbcsProfile rightProfile;

		/// <summary>
		/// Processor built from GardeTro.Acad and GardeTro.Rcad. The parameterised constructor
		/// replaces it with the caller's, so every plate and profile then comes from that
		/// processor.
		/// </summary>
		private RBCSParts.RbcsSOLRADEXProcessor processor = new RBCSParts.RbcsSOLRADEXProcessor(GardeTro.Acad, GardeTro.Rcad);

		/// <summary>
		/// Leaves profile unset. CalculateRibCorners reads the profile's planes at once, so a rib
		/// needs the other constructor.
		/// </summary>
		public BeltelinRib()
		{
		}

		/// <summary>
		/// Works on the processor's copy of the profile fetched by id, not on the object passed in.
		/// Update(false) runs before Matrix is read, so the insert plane is moved into the
		/// profile's current frame. The plates taken here are the ones used only if PlateRib is
		/// false.
		/// </summary>
		public BeltelinRib(RBCSGeometry.Plane InsertPlane, RBCSParts.RbcsProfile Profile, RBCSParts.RbcsSOLRADEXProcessor RibProc)
		{
			this.profileId = Profile.IDPart;
			this.insertPlane = new RBCSGeometry.Plane(InsertPlane);
			this.profile = RibProc.GetProfile(this.profileId);
			this.profile.Update(false);
			this.insertPlane.TransformBy(this.profile.Matrix);
			this.processor = RibProc;
			this.leftPlate = RibProc.GetPlate();
			this.rightPlate = RibProc.GetPlate();
			this.leftProfile = RibProc.GetProfile();
			this.rightProfile = RibProc.GetProfile();
			// Geometry is built by the chain CalculateRibCorners, ApplyClearance, CreateRibPlates,
			// which the caller runs once it has set the properties (thickness, clearance, chamfer,
			// adjust, width, height, rib sides, material).
		}

		/// <summary>
		/// Returns the processor's copy of the profile, not the constructor's argument.
		/// </summary>
		public RBCSParts.RbcsProfile Part
		{
			get
			{
				return this.profile;
			}
		}

		/// <summary>
		/// When false, CreateRibPlates still builds contours but fills no plate.
		/// </summary>
		public bool PlateRib
		{
			get
			{
				return this.plateRib;
			}
			set
			{
				this.plateRib = value;
			}
		}

		public string Material
		{
			get
			{
				return this.material;
			}
			set
			{
				this.material = value;
			}

		}

		public string Section
		{
			get
			{
				return this.section;
			}
			set
			{
				this.section = value;
			}
		}

		public RBCSGeometry.Plane InsertPlane
		{
			get
			{
				return this.insertPlane;
			}
			set
			{
				this.insertPlane = value;
			}
		}

		public double Offset
		{
			get
			{
				return this.offset;
			}
			set
			{
				this.offset = value;
			}
		}

		/// <summary>
		/// The right rib is on and the left rib off by default. Each flag gates both the contour
		/// and the welds for its side.
		/// </summary>
		public bool RightRib
		{
			get
			{
				return this.rightRib;
			}
			set
			{
				this.rightRib = value;
			}
		}

		public bool LeftRib
		{
			get
			{
				return this.leftRib;
			}
			set
			{
				this.leftRib = value;
			}
		}

		/// <summary>
		/// Negative values clamp to 0, and values above 2 pass through. ApplyClearance then uses
		/// its loop defaults (corners 0–1, divisor 1), like mode 1. CreateRibPlates matches no case
		/// for them, so the contours keep their seven default entries.
		/// </summary>
		public long Adjust
		{
			get
			{
				return this.adjust;
			}
			set
			{
				if (value < 0L)
				{
					this.adjust = 0L;
				}
				else
				{
					this.adjust = value;
				}
			}
		}
		/// <summary>
		/// A zero or negative value stores 0 and also resets Adjust to 0. Modes 1 and 2 are the
		/// ones that lay out the rib by Height, so setting Height after Adjust can undo the chosen
		/// mode.
		/// </summary>
		public double Height
		{
			get
			{
				return this.height;
			}
			set
			{
				if (value <= 0.0)
				{
					this.height = 0.0;
					this.adjust = 0L;
				}
				else
				{
					this.height = value;
				}
			}
		}
		/// <summary>
		/// Negative values clamp to 0. A width of 0 tells CreateRibPlates to use topWidth.
		/// </summary>
		public double Width
		{
			get
			{
				return this.width;
			}
			set
			{
				if (value < 0.0)
				{
					this.width = 0.0;
				}
				else
				{
					this.width = value;
				}
			}
		}
		/// <summary>
		/// Not clamped. It sets the plate thickness and the slope shift in ApplyClearance.
		/// </summary>
		public double Thickness
		{
			get
			{
				return this.thickness;
			}
			set
			{
				this.thickness = value;
			}
		}
		public long ChamfType
		{
			get
			{
				return this.chamfType;
			}
			set
			{
				this.chamfType = value;
			}
		}
		/// <summary>
		/// Distance from a chamfered corner to each of the two contour points that replace it.
		/// Negative values clamp to 0.
		/// </summary>
		public double ChamfDimm
		{
			get
			{
				return this.chamfDimm;
			}
			set
			{
				if (value < 0.0)
				{
					this.chamfDimm = 0.0;
				}
				else
				{
					this.chamfDimm = value;
				}
			}
		}
		/// <summary>
		/// Negative values clamp to 0. ApplyClearance moves corners along the web by this amount,
		/// or by half of it.
		/// </summary>
		public double Clearance
		{
			get
			{
				return this.clearance;
			}
			set
			{
				if (value < 0.0)
				{
					this.clearance = 0.0;
				}
				else
				{
					this.clearance = value;
				}
			}
		}
		/// <summary>
		/// When false, the corner-1 vertex gets the negated chamferBulge, even when ChamfType is 0.
		/// </summary>
		public bool UpperCornerChamf
		{
			get
			{
				return this.upperCornerChamf;
			}
			set
			{
				this.upperCornerChamf = value;
			}
		}
		public bool LowerCornerChamf
		{
			get
			{
				return this.lowerCornerChamf;
			}
			set
			{
				this.lowerCornerChamf = value;
			}
		}
		public bool FitToObj
		{
			get
			{
				return this.fitToObj;
			}
			set
			{
				this.fitToObj = value;
			}
		}
		/// <summary>
		/// Finds the four corner points of the left and right rib openings where the cutting plane
		/// crosses the profile's horizontal and vertical planes. It also picks the chamfer bulge
		/// and the height factor from the section id. Sections with a single opening leave the left
		/// points at default positions. It then builds the plates from the properties as set.
		/// </summary>
		public void CalculateRibCorners()
		{
			double profileHeight;
			double chamfBase = 0.0;
			double chamfHeight = 0.0;
			// Absolute sum of the offsets of HPlanes 0 and 3. It only chooses the height factor
			// for SecID 38 and 40, split at 300.
			profileHeight = Math.Abs(this.profile.HPlanes[0].Offset + this.profile.HPlanes[3].Offset);
			// SecIDs 1–9 set chamfBase to half the flange width. The switch default then
			// overwrites their bulge and height factor, so only chamfBase survives.
			if ((this.profile.SecID > 0 & this.profile.SecID < 10))
			{
				this.chamfBulge = 0.414213562373095;
				this.heightFactor = 1.0;
				chamfBase = (this.profile.FlangeWidth / 2.0) * this.profile.ScaleFactor;
			}
			// Example: SecID 40, ChamfType 1, flange width 200, scale 1 and profileHeight 250 give
			// chamfBase 50 and heightFactor 0.08, so chamfHeight is 4. ChamfType 0 makes the bulge
			// 0 and the factor 1.
			switch (this.profile.SecID)
			{
				case 25:
					if (this.chamfType == 0L)
					{
						this.chamfBulge = 0.0;
						this.heightFactor = 1.0;
					}
					else
					{
						this.heightFactor = 0.14;
						this.chamfBulge = Math.Tan(0.42747476704471116);
					}
					chamfBase = (this.profile.FlangeWidth / 4.0) * this.profile.ScaleFactor;
					break;
				case 40:
					if (this.chamfType == 0L)
					{
						this.chamfBulge = 0.0;
						this.heightFactor = 1.0;
					}
					else if (profileHeight <= 300.0)
					{
						this.heightFactor = 0.08;
						this.chamfBulge = Math.Tan(0.4126394684027594);
					}
					else
					{
						this.heightFactor = 0.05;
						this.chamfBulge = Math.Tan(0.40517818585048354);
					}
					chamfBase = (this.profile.FlangeWidth / 4.0) * this.profile.ScaleFactor;
					break;
				case 38:
					if (this.chamfType == 0L)
					{
						this.chamfBulge = 0.0;
						this.heightFactor = 1.0;
					}
					else if (profileHeight <= 300.0)
					{
						this.heightFactor = 0.08;
						this.chamfBulge = Math.Tan(0.4126394684027594);
					}
					else
					{
						this.heightFactor = 0.05;
						this.chamfBulge = Math.Tan(0.40517818585048354);
					}
					chamfBase = (this.profile.FlangeWidth / 2.0) * this.profile.ScaleFactor;
					break;
				case 39:
					this.chamfBulge = Math.Tan(0.25 * this.chamfAngle);
					this.heightFactor = 1.0;
					break;
				default:
					this.chamfBulge = Math.Tan(0.25 * this.chamfAngle);
					this.heightFactor = 1.0;
					break;
			}
			// SecIDs other than 1–9, 25, 38 and 40 keep chamfBase at 0, so their chamfHeight is 0.
			chamfHeight = chamfBase * this.heightFactor;
			// Each branch picks the H and V planes that bound the openings for a SecID range. The
			// tests run in order and the first match wins, so SecID 32 takes the 32/33 branch.
			// SecIDs that match no branch, such as 4, 5 or 31, leave both arrays as they were.
			if ((this.profile.SecID < 4))
			{
				this.leftPoints[0] = new RBCSGeometry.Point3d();
				this.leftPoints[1] = new RBCSGeometry.Point3d();
				this.leftPoints[2] = new RBCSGeometry.Point3d();
				this.leftPoints[3] = new RBCSGeometry.Point3d();
				this.rightPoints[0] = this.insertPlane.IntersectPlane(this.profile.HPlanes[3], this.profile.VPlanes[3]);
				this.rightPoints[1] = this.insertPlane.IntersectPlane(this.profile.HPlanes[3], this.profile.VPlanes[2]);
				this.rightPoints[2] = this.insertPlane.IntersectPlane(this.profile.HPlanes[2], this.profile.VPlanes[2]);
				this.rightPoints[3] = this.insertPlane.IntersectPlane(this.profile.HPlanes[2], this.profile.VPlanes[3]);
			}
			else if ((this.profile.SecID > 5 && this.profile.SecID < 10))
			{
				this.leftPoints[0] = this.insertPlane.IntersectPlane(this.profile.HPlanes[1], this.profile.VPlanes[0]);
				this.leftPoints[1] = this.insertPlane.IntersectPlane(this.profile.HPlanes[1], this.profile.VPlanes[1]);
				this.leftPoints[2] = this.insertPlane.IntersectPlane(this.profile.HPlanes[0], this.profile.VPlanes[1]);
				this.leftPoints[3] = this.insertPlane.IntersectPlane(this.profile.HPlanes[0], this.profile.VPlanes[0]);
				this.rightPoints[0] = this.insertPlane.IntersectPlane(this.profile.HPlanes[2], this.profile.VPlanes[3]);
				this.rightPoints[1] = this.insertPlane.IntersectPlane(this.profile.HPlanes[2], this.profile.VPlanes[2]);
				this.rightPoints[2] = this.insertPlane.IntersectPlane(this.profile.HPlanes[1], this.profile.VPlanes[2]);
				this.rightPoints[3] = this.insertPlane.IntersectPlane(this.profile.HPlanes[1], this.profile.VPlanes[3]);
			}
			else if (((this.profile.SecID > 9 && this.profile.SecID < 25) | (
				this.profile.SecID == 30) | (this.profile.SecID == 39)))
			{
				this.leftPoints[0] = this.insertPlane.IntersectPlane(this.profile.HPlanes[2], this.profile.VPlanes[0]);
				this.leftPoints[1] = this.insertPlane.IntersectPlane(this.profile.HPlanes[2], this.profile.VPlanes[1]);
				this.leftPoints[2] = this.insertPlane.IntersectPlane(this.profile.HPlanes[1], this.profile.VPlanes[1]);
				this.leftPoints[3] = this.insertPlane.IntersectPlane(this.profile.HPlanes[1], this.profile.VPlanes[0]);
				this.rightPoints[0] = this.insertPlane.IntersectPlane(this.profile.HPlanes[2], this.profile.VPlanes[3]);
				this.rightPoints[1] = this.insertPlane.IntersectPlane(this.profile.HPlanes[2], this.profile.VPlanes[2]);
				this.rightPoints[2] = this.insertPlane.IntersectPlane(this.profile.HPlanes[1], this.profile.VPlanes[2]);
				this.rightPoints[3] = this.insertPlane.IntersectPlane(this.profile.HPlanes[1], this.profile.VPlanes[3]);
			}
			else if ((this.profile.SecID > 25 && this.profile.SecID < 30))
			{
				this.leftPoints[0] = this.insertPlane.IntersectPlane(this.profile.HPlanes[1], this.profile.VPlanes[0]);
				this.leftPoints[1] = this.insertPlane.IntersectPlane(this.profile.HPlanes[1], this.profile.VPlanes[1]);
				this.leftPoints[2] = this.insertPlane.IntersectPlane(this.profile.HPlanes[0], this.profile.VPlanes[1]);
				this.leftPoints[3] = this.insertPlane.IntersectPlane(this.profile.HPlanes[0], this.profile.VPlanes[0]);
				this.rightPoints[0] = this.insertPlane.IntersectPlane(this.profile.HPlanes[1], this.profile.VPlanes[3]);
				this.rightPoints[1] = this.insertPlane.IntersectPlane(this.profile.HPlanes[1], this.profile.VPlanes[2]);
				this.rightPoints[2] = this.insertPlane.IntersectPlane(this.profile.HPlanes[0], this.profile.VPlanes[2]);
				this.rightPoints[3] = this.insertPlane.IntersectPlane(this.profile.HPlanes[0], this.profile.VPlanes[3]);
			}
			else if ((this.profile.SecID == 32 | this.profile.SecID == 33))
			{
				this.leftPoints[0] = this.insertPlane.IntersectPlane(this.profile.HPlanes[3], this.profile.VPlanes[0]);
				this.leftPoints[1] = this.insertPlane.IntersectPlane(this.profile.HPlanes[3], this.profile.VPlanes[1]);
				this.leftPoints[2] = this.insertPlane.IntersectPlane(this.profile.HPlanes[1], this.profile.VPlanes[1]);
				this.leftPoints[3] = this.insertPlane.IntersectPlane(this.profile.HPlanes[1], this.profile.VPlanes[0]);
				this.rightPoints[0] = this.insertPlane.IntersectPlane(this.profile.HPlanes[3], this.profile.VPlanes[3]);
				this.rightPoints[1] = this.insertPlane.IntersectPlane(this.profile.HPlanes[3], this.profile.VPlanes[2]);
				this.rightPoints[2] = this.insertPlane.IntersectPlane(this.profile.HPlanes[1], this.profile.VPlanes[2]);
				this.rightPoints[3] = this.insertPlane.IntersectPlane(this.profile.HPlanes[1], this.profile.VPlanes[3]);
			}
			else if ((this.profile.SecID == 32 | this.profile.SecID == 42 | this.profile.SecID == 1004))
			{
				this.leftPoints[0] = new RBCSGeometry.Point3d();
				this.leftPoints[1] = new RBCSGeometry.Point3d();
				this.leftPoints[2] = new RBCSGeometry.Point3d();
				this.leftPoints[3] = new RBCSGeometry.Point3d();
				this.rightPoints[0] = this.insertPlane.IntersectPlane(this.profile.HPlanes[2], this.profile.VPlanes[3]);
				this.rightPoints[1] = this.insertPlane.IntersectPlane(this.profile.HPlanes[2], this.profile.VPlanes[2]);
				this.rightPoints[2] = this.insertPlane.IntersectPlane(this.profile.HPlanes[1], this.profile.VPlanes[2]);
				this.rightPoints[3] = this.insertPlane.IntersectPlane(this.profile.HPlanes[1], this.profile.VPlanes[3]);
			}
			else if ((this.profile.SecID == 38))
			{
				this.leftPoints[0] = new RBCSGeometry.Point3d();
				this.leftPoints[1] = new RBCSGeometry.Point3d();
				this.leftPoints[2] = new RBCSGeometry.Point3d();
				this.leftPoints[3] = new RBCSGeometry.Point3d();
				this.rightPoints[0] = this.insertPlane.IntersectPlane(this.profile.HPlanes[2], this.profile.VPlanes[3]);
				this.rightPoints[1] = this.insertPlane.IntersectPlane(this.profile.HPlanes[2], this.profile.VPlanes[2]);
				this.rightPoints[2] = this.insertPlane.IntersectPlane(this.profile.HPlanes[1], this.profile.VPlanes[2]);
				this.rightPoints[3] = this.insertPlane.IntersectPlane(this.profile.HPlanes[1], this.profile.VPlanes[3]);
			}
			else if ((this.profile.SecID == 46))
			{
				this.leftPoints[0] = new RBCSGeometry.Point3d();
				this.leftPoints[1] = new RBCSGeometry.Point3d();
				this.leftPoints[2] = new RBCSGeometry.Point3d();
				this.leftPoints[3] = new RBCSGeometry.Point3d();
				this.rightPoints[0] = this.insertPlane.IntersectPlane(this.profile.HPlanes[3], this.profile.VPlanes[1]);
				this.rightPoints[1] = this.insertPlane.IntersectPlane(this.profile.HPlanes[0], this.profile.VPlanes[1]);
				this.rightPoints[2] = this.insertPlane.IntersectPlane(this.profile.HPlanes[3], this.profile.VPlanes[2]);
				this.rightPoints[3] = this.insertPlane.IntersectPlane(this.profile.HPlanes[0], this.profile.VPlanes[2]);
			}
			else if ((this.profile.SecID == 25 || this.profile.SecID == 40))
			{
				this.leftPoints[0] = this.insertPlane.IntersectPlane(this.profile.HPlanes[2], this.profile.VPlanes[0]);
				this.leftPoints[1] = this.insertPlane.IntersectPlane(this.profile.HPlanes[2], this.profile.VPlanes[1]);
				this.leftPoints[2] = this.insertPlane.IntersectPlane(this.profile.HPlanes[1], this.profile.VPlanes[1]);
				this.leftPoints[3] = this.insertPlane.IntersectPlane(this.profile.HPlanes[1], this.profile.VPlanes[0]);
				this.rightPoints[0] = this.insertPlane.IntersectPlane(this.profile.HPlanes[2], this.profile.VPlanes[3]);
				this.rightPoints[1] = this.insertPlane.IntersectPlane(this.profile.HPlanes[2], this.profile.VPlanes[2]);
				this.rightPoints[2] = this.insertPlane.IntersectPlane(this.profile.HPlanes[1], this.profile.VPlanes[2]);
				this.rightPoints[3] = this.insertPlane.IntersectPlane(this.profile.HPlanes[1], this.profile.VPlanes[3]);
			}
			// Computed after the branches, so the chamfer moves below do not change topDirection
			// or topWidth.
			this.topDirection = new RBCSGeometry.Vector3d(this.rightPoints[1], this.rightPoints[0]);
			this.topDirection.unitVector();
			this.topWidth = this.rightPoints[0].DistTo(this.rightPoints[1]);
			// Runs for SecID 4 and up, except 6–24, 26–30 and 39, the ranges already handled with
			// two openings above.
			if (((this.profile.SecID >= 4) && !((this.profile.SecID > 5 && this.profile.SecID < 10) | ((this.profile.SecID > 9 && this.profile.SecID < 25) | (this.profile.SecID == 30) | (this.profile.SecID == 39)) | ((this.profile.SecID > 25 && this.profile.SecID < 30)))))
			{
				// SecID 25 matches here first, so the last inner branch acts only for 40. Corners
				// 1 and 3 move by chamfHeight along Y and Z, and two shifted copies of corner 2
				// come back through the out arguments. The new corner 2 is where the edge planes
				// through those points meet the insert plane.
				if (this.profile.SecID == 32 | this.profile.SecID == 33 | this.profile.SecID == 24 | this.profile.SecID == 25)
				{
					this.leftPoints[1].Move(this.profile.Matrix.YVector * chamfHeight);
					RBCSGeometry.Point3d insertPlanePoint;
					this.leftPoints[2].Move(this.profile.Matrix.ZVector * chamfHeight, out insertPlanePoint);
					RBCSGeometry.Point3d shiftedPoint;
					this.leftPoints[2].Move(this.profile.Matrix.YVector * (-chamfHeight), out shiftedPoint);
					this.leftPoints[3].Move(this.profile.Matrix.ZVector * (-chamfHeight));
					RBCSGeometry.Plane firstPlane = new RBCSGeometry.Plane(this.GetEdgePlane(this.leftPoints[1], shiftedPoint));
					RBCSGeometry.Plane secondPlane = this.GetEdgePlane(insertPlanePoint, this.leftPoints[3]);
					this.leftPoints[2] = this.insertPlane.IntersectPlane(firstPlane, secondPlane);
					this.rightPoints[1].Move(this.profile.Matrix.YVector * -chamfHeight);
					this.rightPoints[2].Move(this.profile.Matrix.ZVector * chamfHeight, out insertPlanePoint);
					this.rightPoints[2].Move(this.profile.Matrix.YVector * chamfHeight, out shiftedPoint);
					this.rightPoints[3].Move(this.profile.Matrix.ZVector * -chamfHeight);
					firstPlane = new RBCSGeometry.Plane(this.GetEdgePlane(this.rightPoints[1], shiftedPoint));
					secondPlane = this.GetEdgePlane(insertPlanePoint, this.rightPoints[3]);
					this.rightPoints[2] = this.insertPlane.IntersectPlane(firstPlane, secondPlane);
				}
				else if ((this.profile.SecID == 38))
				{
					// Corners 0 and 2 move up by chamfHeight along the profile's Z, and corners 1
					// and 3 move down by the same amount.
					this.rightPoints[0].Move(this.profile.Matrix.ZVector * chamfHeight);
					this.rightPoints[1].Move(this.profile.Matrix.ZVector * (-chamfHeight));
					this.rightPoints[2].Move(this.profile.Matrix.ZVector * chamfHeight);
					this.rightPoints[3].Move(this.profile.Matrix.ZVector * (-chamfHeight));
				}
				else if ((this.profile.SecID == 25 || this.profile.SecID == 40))
				{
					this.leftPoints[0].Move(this.profile.Matrix.ZVector * chamfHeight);
					this.leftPoints[1].Move(this.profile.Matrix.ZVector * (-chamfHeight));
					this.leftPoints[2].Move(this.profile.Matrix.ZVector * chamfHeight);
					this.leftPoints[3].Move(this.profile.Matrix.ZVector * (-chamfHeight));
					this.rightPoints[0].Move(this.profile.Matrix.ZVector * chamfHeight);
					this.rightPoints[1].Move(this.profile.Matrix.ZVector * (-chamfHeight));
					this.rightPoints[2].Move(this.profile.Matrix.ZVector * chamfHeight);
					this.rightPoints[3].Move(this.profile.Matrix.ZVector * (-chamfHeight));
				}
			}
			// Right-side distance from corner 0 to corner 3, taken after the chamfer moves.
			this.rightHeight = this.rightPoints[0].DistTo(this.rightPoints[3]);
			this.leftBasePlane = new RBCSGeometry.Plane(this.leftPoints[0], this.profile.Matrix.YVector);
			this.leftWebPlane = this.GetEdgePlane(this.leftPoints[1], this.leftPoints[2]);
			this.leftTopPlane = this.GetEdgePlane(this.leftPoints[1], this.leftPoints[0]);
			this.leftBottomPlane = this.GetEdgePlane(this.leftPoints[2], this.leftPoints[3]);
			this.rightBasePlane = new RBCSGeometry.Plane(this.rightPoints[0], this.profile.Matrix.YVector);
			this.rightWebPlane = this.GetEdgePlane(this.rightPoints[1], this.rightPoints[2]);
			this.rightTopPlane = this.GetEdgePlane(this.rightPoints[1], this.rightPoints[0]);
			this.rightBottomPlane = this.GetEdgePlane(this.rightPoints[2], this.rightPoints[3]);
			// Built from pairs of corners. Unlike topDirection, these vectors are not passed
			// through unitVector.
			this.leftWebDir = new RBCSGeometry.Vector3d(this.leftPoints[2], this.leftPoints[1]);
			this.rightWebDir = new RBCSGeometry.Vector3d(this.rightPoints[2], this.rightPoints[1]);
			this.rightBottomDir = new RBCSGeometry.Vector3d(this.rightPoints[3], this.rightPoints[2]);
			this.rightTopDir = new RBCSGeometry.Vector3d(this.rightPoints[0], this.rightPoints[1]);
			this.cornerAngle = this.rightWebDir.AngleBy(this.rightBottomDir);
			// ApplyClearance moves these corners in place and then builds the plates, so this call
			// finishes the rib.
			this.ApplyClearance();
		}

		/// <summary>
		/// Applies both shifts to whatever corners CalculateRibCorners left in the arrays, then
		/// calls CreateRibPlates.
		/// </summary>
		private void ApplyClearance()
		{

			if (!(this.profile.SecID == 32) & !(this.profile.SecID == 33) & this.profile.SecID > 0 | this.profile.SecID < 5 & !(this.profile.SecID == 6) & !(this.profile.SecID == 8) & !(this.profile.SecID == 9) & this.profile.SecID > 25 | this.profile.SecID < 30)
			{
				// Length of the right web between corners 1 and 2, less edgeGap taken twice or
				// once depending on SecID.
				this.ribLength = rightPoints[1].DistTo(rightPoints[2]) - this.edgeGap * 2.0;
			}
			else
			{
				this.ribLength = rightPoints[1].DistTo(rightPoints[2]) - this.edgeGap;
			}
			// Angle between the vector made from VPlanes[1]'s X, Y and Z and the insert plane.
			RBCSGeometry.Vector3d normAngleVec = new RBCSGeometry.Vector3d(this.profile.VPlanes[1].X, this.profile.VPlanes[1].Y, this.profile.VPlanes[1].Z);
			this.insertAngle = normAngleVec.AngleBy(this.insertPlane);
			// Only an exact π/2 skips the shift; any other value counts as sloped. Angles above
			// π/2 fold back, so 2π/3 becomes π/3. Example: thickness 10 at π/4 gives slopeShift 5,
			// which moves right corners +5 and left corners −5 along topDirection.
			if (this.insertAngle != Math.PI / 2) //90.0 degrees
			{
				if (this.insertAngle > Math.PI / 2)
				{
					this.insertAngle = Math.PI - this.insertAngle;
				}
				this.isSloped = true;
				this.slopeShift = this.thickness / 2.0 / Math.Tan(this.insertAngle);
				for (int i = 0; i < 4; i++)
				{
					this.rightPoints[i].Move(this.topDirection * this.slopeShift);
					this.leftPoints[i].Move(this.topDirection * (-this.slopeShift));
				}
			}
			if (this.fitToObj)
			{
				// Corners 0 and 1 move against the web vector and corners 2 and 3 with it. With
				// clearance 4, each corner moves 2 times the web vector.
				for (int i = 0; i < 4; i++)
				{
					double sign = 1.0;
					if (i < 2)
					{
						sign = -1.0;
					}
					this.rightPoints[i].Move(this.rightWebDir * (sign * (this.clearance / 2.0)));
					this.leftPoints[i].Move(this.leftWebDir * (sign * (this.clearance / 2.0)));
				}
			}
			else
			{
				int i = 0;
				int upperBound = 2;
				double divisor = 1.0;
				// With clearance 6: adjust 0 moves all four corners 3 times the web vector; adjust
				// 1 moves only corners 0 and 1, by −6 times it; adjust 2 moves only corners 2 and
				// 3, by +6 times it.
				switch (this.adjust)
				{
					case 0L:
						i = 0;
						upperBound = 4;
						divisor = 2.0;
						break;
					case 1L:
						i = 0;
						upperBound = 2;
						break;
					case 2L:
						i = 2;
						upperBound = 4;
						break;
				}
				for (int k = i; k < upperBound; k++)
				{
					double sign = 1.0;
					if (k < 2)
					{
						sign = -1.0;
					}
					this.rightPoints[k].Move(this.rightWebDir * (sign * (this.clearance / divisor)));
					this.leftPoints[k].Move(this.leftWebDir * (sign * (this.clearance / divisor)));
				}
			}
			this.CreateRibPlates();
		}

		/// <summary>
		/// Builds one closed contour per enabled side for the adjust mode. It then fills plates
		/// from the contours when PlateRib is true and creates weld records between the profile and
		/// each plate.
		/// </summary>
		private void CreateRibPlates()
		{
			RBCSGeometry.Point3d[] leftContour = new RBCSGeometry.Point3d[7];
			RBCSGeometry.Point3d[] rightContour = new RBCSGeometry.Point3d[7];
			double[] leftBulges = new double[7];
			double[] rightBulges = new double[7];
			// π minus the angle AngleBy returns between the right bottom direction and HPlanes[2].
			// Its cosine divides the width offset of the outer contour points.
			double bottomAngle = Math.PI - this.rightBottomDir.AngleBy(this.profile.HPlanes[2]);
			double ribWidth;
			double upperBulge;
			double lowerBulge;
			// ChamfType 0 zeroes both bulges. A cleared corner flag still gives the negated
			// chamfBulge: with ChamfType 0, chamfBulge 0.3 and LowerCornerChamf off, lowerBulge is
			// −0.3.
			if (this.chamfType == 0L)
			{
				upperBulge = 0.0;
				lowerBulge = 0.0;
			}
			else
			{
				upperBulge = this.chamfBulge;
				lowerBulge = this.chamfBulge;
			}
			if (!this.lowerCornerChamf)
			{
				lowerBulge = -this.chamfBulge;
			}
			if (!this.upperCornerChamf)
			{
				upperBulge = -this.chamfBulge;
			}
			// Example: with Width 50, ribWidth is 50 and the width-offset term below is 0. With
			// Width 0 and topWidth 80, the term is −80 divided by cos(bottomAngle).
			if (this.width == 0.0)
			{
				ribWidth = this.topWidth;
			}
			else
			{
				ribWidth = this.width;
			}
			switch (this.adjust)
			{
				// Seven points: the outer corner, two chamfer points around corner 1, two around
				// corner 2, the other outer corner, and the first point again to close. The upper
				// bulge sits on the first chamfer point of corner 1 and the lower bulge on the
				// first of corner 2.
				case 0L:
					if (this.leftRib)
					{
						leftContour = new RBCSGeometry.Point3d[7];
						leftBulges = new double[7];
						leftContour[0] = this.leftPoints[0];
						leftContour[0].Move(this.rightBottomDir * ((this.width - ribWidth) / Math.Cos(bottomAngle)));
						leftBulges[0] = 0.0;
						leftContour[1] = this.leftPoints[1];
						leftContour[1].Move(this.rightBottomDir * this.chamfDimm);
						leftBulges[1] = upperBulge;
						leftContour[2] = this.leftPoints[1];
						leftContour[2].Move(this.leftWebDir * (-this.chamfDimm));
						leftBulges[2] = 0.0;
						leftContour[3] = this.leftPoints[2];
						leftContour[3].Move(this.leftWebDir * this.chamfDimm);
						leftBulges[3] = lowerBulge;
						leftContour[4] = this.leftPoints[2];
						leftContour[4].Move(this.rightTopDir * this.chamfDimm);
						leftBulges[4] = 0.0;
						leftContour[5] = this.leftPoints[3];
						leftContour[5].Move(this.rightTopDir * ((this.width - ribWidth) / Math.Cos(bottomAngle)));
						leftBulges[5] = 0.0;
						leftContour[6] = leftContour[0];
						leftBulges[6] = 0.0;
					}
					if (this.rightRib)
					{
						rightContour = new RBCSGeometry.Point3d[7];
						rightBulges = new double[7];
						rightContour[0] = this.rightPoints[0];
						rightContour[0].Move(this.rightTopDir * (-(this.width - ribWidth) / Math.Cos(bottomAngle)));
						rightBulges[0] = 0.0;
						rightContour[1] = this.rightPoints[1];
						rightContour[1].Move(this.rightTopDir * (-this.chamfDimm));
						rightBulges[1] = upperBulge;
						rightContour[2] = this.rightPoints[1];
						rightContour[2].Move(this.rightWebDir * (-this.chamfDimm));
						rightBulges[2] = 0.0;
						rightContour[3] = this.rightPoints[2];
						rightContour[3].Move(this.rightWebDir * this.chamfDimm);
						rightBulges[3] = lowerBulge;
						rightContour[4] = this.rightPoints[2];
						rightContour[4].Move(this.rightBottomDir * (-this.chamfDimm));
						rightBulges[4] = 0.0;
						rightContour[5] = this.rightPoints[3];
						rightContour[5].Move(this.rightBottomDir * (-(this.width - ribWidth) / Math.Cos(bottomAngle)));
						rightBulges[5] = 0.0;
						rightContour[6] = rightContour[0];
						rightBulges[5] = 0.0;
					}
					break;
				// Six points: a rib hanging from the top only. It runs from the outer corner
				// through the corner-1 chamfer, goes Height down the web and Height down the
				// profile's Z from the first point, then closes. It has no lower chamfer.
				case 1L:
					if (this.leftRib)
					{
						leftContour = new RBCSGeometry.Point3d[6];
						leftBulges = new double[6];
						leftContour[0] = this.leftPoints[0];
						leftContour[0].Move(this.rightBottomDir * ((this.width - ribWidth) / Math.Cos(bottomAngle)));
						leftBulges[0] = 0.0;
						leftContour[1] = this.leftPoints[1];
						leftContour[1].Move(this.rightBottomDir * this.chamfDimm);
						leftBulges[1] = upperBulge;
						leftContour[2] = this.leftPoints[1];
						leftContour[2].Move(this.leftWebDir * (-this.chamfDimm));
						leftBulges[2] = 0.0;
						leftContour[3] = this.leftPoints[1];
						leftContour[3].Move(this.leftWebDir * (-this.height));
						leftBulges[3] = 0.0;
						leftContour[4] = leftContour[0];
						leftContour[4].Move(this.profile.Matrix.ZVector * (-this.height));
						leftBulges[4] = 0.0;
						leftContour[5] = leftContour[0];
						leftBulges[5] = 0.0;
					}
					if (this.rightRib)
					{
						rightContour = new RBCSGeometry.Point3d[6];
						rightBulges = new double[6];
						rightContour[0] = this.rightPoints[0];
						rightContour[0].Move(this.rightTopDir * (-(this.width - ribWidth) / Math.Cos(bottomAngle)));
						rightBulges[0] = 0.0;
						rightContour[1] = this.rightPoints[1];
						rightContour[1].Move(this.rightTopDir * (-this.chamfDimm));
						rightBulges[1] = upperBulge;
						rightContour[2] = this.rightPoints[1];
						rightContour[2].Move(this.rightWebDir * (-this.chamfDimm));
						rightBulges[2] = 0.0;
						rightContour[3] = this.rightPoints[1];
						rightContour[3].Move(this.rightWebDir * (-this.height));
						rightBulges[3] = 0.0;
						rightContour[4] = rightContour[0];
						rightContour[4].Move(this.profile.Matrix.ZVector * (-this.height));
						rightBulges[4] = 0.0;
						rightContour[5] = rightContour[0];
						rightBulges[5] = 0.0;
					}
					break;
				// Six points: a rib standing on the bottom only. It starts Height up the profile's
				// Z from the outer corner and runs ribWidth along topDirection. It then passes
				// through the corner-2 chamfer and the other outer corner, then closes.
				case 2L:
					if (this.leftRib)
					{
						leftContour = new RBCSGeometry.Point3d[6];
						leftBulges = new double[6];
						leftContour[0] = this.leftPoints[0];
						leftContour[0].Move(this.profile.Matrix.ZVector * this.height);
						leftBulges[0] = 0.0;
						leftContour[1] = leftContour[0];
						leftContour[1].Move(this.topDirection * ribWidth);
						leftBulges[1] = 0.0;
						leftContour[2] = this.leftPoints[2];
						leftContour[2].Move(this.leftWebDir * this.chamfDimm);
						leftBulges[2] = lowerBulge;
						leftContour[3] = this.leftPoints[2];
						leftContour[3].Move(this.rightTopDir * this.chamfDimm);
						leftBulges[3] = 0.0;
						leftContour[4] = this.leftPoints[3];
						leftContour[4].Move(this.rightTopDir * ((this.width - ribWidth) / Math.Cos(bottomAngle)));
						leftBulges[4] = 0.0;
						leftContour[5] = leftContour[0];
						leftBulges[5] = 0.0;
					}
					if (this.rightRib)
					{
						rightContour = new RBCSGeometry.Point3d[6];
						rightBulges = new double[6];
						// The right side starts from corner 3 rather than corner 0, and its width
						// runs the opposite way along topDirection.
						rightContour[0] = this.rightPoints[3];
						rightContour[0].Move(this.profile.Matrix.ZVector * this.height);
						rightBulges[0] = 0.0;
						rightContour[1] = rightContour[0];
						rightContour[1].Move(this.topDirection * (-ribWidth));
						rightBulges[1] = 0.0;
						rightContour[2] = this.rightPoints[2];
						rightContour[2].Move(this.rightWebDir * (-this.chamfDimm));
						rightBulges[2] = lowerBulge;
						rightContour[3] = this.rightPoints[2];
						rightContour[3].Move(this.rightBottomDir * (-this.chamfDimm));
						rightBulges[3] = 0.0;
						rightContour[4] = this.rightPoints[3];
						rightContour[4].Move(this.rightBottomDir * (-(this.width - ribWidth) / Math.Cos(bottomAngle)));
						rightBulges[4] = 0.0;
						rightContour[5] = rightContour[0];
						rightBulges[5] = 0.0;
					}
					break;
			}
			// New plates replace the constructor's ones each time this runs. A side whose flag is
			// off still gets a new, empty plate.
			if (this.PlateRib)
			{
				this.leftPlate = this.processor.GetPlate();
				this.rightPlate = this.processor.GetPlate();
				if (this.leftRib)
				{
					// Points and bulges go in with the same index order, so bulge i pairs with
					// contour point i.
					for (int i = 0; i < leftContour.Length; i++)
					{
						this.leftPlate.StartSegPoint.Add(leftContour[i]);
					}
					for (int i = 0; i < leftBulges.Length; i++)
					{
						this.leftPlate.Bulge.Add(leftBulges[i]);
					}
					// These settings are made before Update(true), so the plate is built with
					// them.
					this.leftPlate.InsertSurf = 0;
					this.leftPlate.isSubPart = 3;
					this.leftPlate.Material = this.material;
					this.leftPlate.Thick = this.thickness;
					this.leftPlate.Update(true);
				}
				if (this.rightRib)
				{
					for (int i = 0; i < rightContour.Length; i++)
					{
						this.rightPlate.StartSegPoint.Add(rightContour[i]);
					}
					for (int i = 0; i < rightBulges.Length; i++)
					{
						this.rightPlate.Bulge.Add(rightBulges[i]);
					}
					this.rightPlate.InsertSurf = 0;
					this.rightPlate.isSubPart = 3;
					this.rightPlate.Material = this.material;
					this.rightPlate.Thick = this.thickness;
					this.rightPlate.Update(true);
				}
			}
			// Weld records pair the profile as master with the side's plate as slave. Mode 0 makes
			// one upper and one lower record; modes 1 and 2 make one record each.
			if (this.leftRib)
			{
				new RBCSParts.RbcsUserWeld
				{
					MasterPart = this.profile.IDPart,
					SlavePart = this.leftPlate.IDPart
				};
				switch (this.adjust)
				{
					case 0L:
					{
						RBCSParts.RbcsUserWeld upperWeld = new RBCSParts.RbcsUserWeld();
						RBCSParts.RbcsUserWeld lowerWeld = new RBCSParts.RbcsUserWeld();
						upperWeld.MasterPart = this.profile.IDPart;
						upperWeld.SlavePart = this.leftPlate.IDPart;
						lowerWeld.MasterPart = this.profile.IDPart;
						lowerWeld.SlavePart = this.leftPlate.IDPart;
						break;
					}
					case 1L:
					{
						RBCSParts.RbcsUserWeld upperWeld = new RBCSParts.RbcsUserWeld();
						upperWeld.MasterPart = this.profile.IDPart;
						upperWeld.SlavePart = this.leftPlate.IDPart;
						break;
					}
					case 2L:
					{
						RBCSParts.RbcsUserWeld lowerWeld = new RBCSParts.RbcsUserWeld();
						lowerWeld.MasterPart = this.profile.IDPart;
						lowerWeld.SlavePart = this.leftPlate.IDPart;
						break;
					}
				}
			}
			// The right side gets an edge record plus the same per-mode upper or lower records as
			// the left.
			if (this.rightRib)
			{
				RBCSParts.RbcsUserWeld edgeWeld = new RBCSParts.RbcsUserWeld();
				edgeWeld.MasterPart = this.profile.IDPart;
				edgeWeld.SlavePart = this.rightPlate.IDPart;
				switch (this.adjust)
				{
					case 0L:
					{
						RBCSParts.RbcsUserWeld upperWeld = new RBCSParts.RbcsUserWeld();
						RBCSParts.RbcsUserWeld lowerWeld = new RBCSParts.RbcsUserWeld();
						upperWeld.MasterPart = this.profile.IDPart;
						upperWeld.SlavePart = this.rightPlate.IDPart;
						lowerWeld.MasterPart = this.profile.IDPart;
						lowerWeld.SlavePart = this.rightPlate.IDPart;
						break;
					}
					case 1L:
					{
						RBCSParts.RbcsUserWeld upperWeld = new RBCSParts.RbcsUserWeld();
						upperWeld.MasterPart = this.profile.IDPart;
						upperWeld.SlavePart = this.rightPlate.IDPart;
						break;
					}
					case 2L:
					{
						RBCSParts.RbcsUserWeld lowerWeld = new RBCSParts.RbcsUserWeld();
						lowerWeld.MasterPart = this.profile.IDPart;
						lowerWeld.SlavePart = this.rightPlate.IDPart;
						break;
					}
				}
			}
		}

		/// <summary>
		/// Returns the plane through startPoint whose normal is the cross product of the edge
		/// direction with the insert plane's X, Y and Z. That normal is perpendicular to the edge,
		/// so the plane contains the line from startPoint to endPoint.
		/// </summary>
		private RBCSGeometry.Plane GetEdgePlane(RBCSGeometry.Point3d startPoint, RBCSGeometry.Point3d endPoint)
		{
			this.edgeDirection = new RBCSGeometry.Vector3d(startPoint, endPoint);
			this.edgeDirection.unitVector();
			this.edgeNormal = new RBCSGeometry.Vector3d();
			this.edgeNormal = this.edgeDirection.ProdVector(new RBCSGeometry.Vector3d(this.insertPlane.X, this.insertPlane.Y, this.insertPlane.Z));
			return new RBCSGeometry.Plane(startPoint, this.edgeNormal);
		}
	}
}
