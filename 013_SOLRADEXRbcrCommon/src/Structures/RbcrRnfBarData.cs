/*
 * Loads a reinforcing bar's stored data or builds a new bar from given values, and answers
 * position queries on its geometry. RbcrRnfBarData(Int32) opens the stored object through Data,
 * which runs SetValues, SetCoverData, SetHookValues, SetGeometry and SetAdditional in that order
 * before closing the editor and calling SetBoundary. The query methods work on the shared Points
 * array and PointsArc list and report failure by returning false and setting RbcrError.Code
 * instead of throwing. The abstract RbcrRnfBarEntity builds a bar from steel, diameter label and
 * points, and lets callers edit hook angles and covers.
 */
using Autodesk.SOLRADEX.Reinforcement;
using System;
using System.Collections.Generic;
using System.Reflection;
using SOLRADEX.RbcrCommon.Main;
using SOLRADEX.RbcrCommon.Types;


namespace SOLRADEX.RbcrCommon.Structures
{
	/// <summary>
	/// Clase para guardar la los datos de una barra. Sólo guardará la geometría, si hay más de un tramo se supone el diámetro, la protección y el recubrimiento constantes.
	/// </summary>
	public class RbcrRnfBarData : RbcrRnfEntity
	{
		// Constantes de la clase.
		protected const Int32 ObjDefaultHookAngle = 135;


		// Atributos de la clase.
		protected string ObjSteel;
		/// <summary>
		/// Nominal diameter, read from the same parameter as ObjDiameterLabel but as a number.
		/// </summary>
		protected double ObjDiameter;
		/// <summary>
		/// Real diameter; this is the value used for geometric offsets in GetOnSegmentPosition and
		/// GetOnCirclePosition.
		/// </summary>
		protected double ObjDiameterReal;
		protected string ObjDiameterLabel;
		
		/// <summary>
		/// Read in SetValues and set by SetCover(double); its sign picks the radius adjustment in
		/// GetOnCirclePosition, and SetCover(double[]) compares each entry against it.
		/// </summary>
		protected double ObjCover;		// Protección del último segmento de la barra.
		protected double ObjCoverBeg;	// Protección del principio de la barra.
		protected double ObjCoverEnd;	// Protección del final de la barra.
		protected Boolean ObjHaveCoverBeg;	// ¿Tiene protección el principio de la barra?
		protected Boolean ObjHaveCoverEnd;	// ¿Tiene protección el final de la barra?
		/// <summary>
		/// Sized by ObjNodesNum when loaded and by Points.Count when built, and indexed by segment
		/// index.
		/// </summary>
		protected double[] ObjCoverSegment;	// Protección de cada segmento de la barra.
		protected Boolean[] ObjHaveCoverSegment;	// ¿Tiene protección cada segmento de la barra?
		/// <summary>
		/// Hook angles are kept in whole degrees; SetHookValues rounds the stored radian values.
		/// </summary>
		protected Int32 ObjHookAngleBegInt;
		protected Int32 ObjHookAngleEndInt;
		protected double ObjHookLengthBeg;
		protected double ObjHookLengthEnd;
		/// <summary>
		/// Number of RBCR_ATT_RNF_AGN attributes: 1 selects round geometry, more gives one polyline
		/// node per attribute.
		/// </summary>
		protected Int32 ObjNodesNum;
		/// <summary>
		/// After loading, the points are in global coordinates, converted with ObjLcsMatrix.
		/// </summary>
		protected RbcrPointArray ObjPoints;
		protected SortedList<Int32, RbcrPoint> ObjPointsArc;	// Clave=índice del segmento que inicia, Valor=punto de control de circunferencia o elipse.
		protected double ObjLap;	// Solape.
		protected ERbcrBar ObjBarType;
		protected Boolean ObjIsRound;	// Si es una barra circular o de estribo (caso en el que se guardan los arcos).
		/// <summary>
		/// Local coordinate system of the bar; a unit matrix from the parameterless constructor,
		/// replaced by SetGeometry when loading.
		/// </summary>
		protected RbcrMatrixUcs ObjLcsMatrix;
		protected RbcrVector ObjLcsVector;
		protected RbcrPoint ObjLcsOrigin;


		/// <summary>
		/// Starts from a unit matrix, so ToGlobal and ToLocal change nothing until a real system is
		/// set; the RbcrRnfBarEntity building constructors run this implicitly.
		/// </summary>
		public RbcrRnfBarData()
		{
			this.ObjLcsMatrix = new RbcrMatrixUcs();
			this.ObjLcsMatrix.SetUnitary();
		}

		/// <summary>
		/// This constructor does not chain to the parameterless one, so ObjLcsMatrix stays null
		/// until SetGeometry builds it inside Data.
		/// </summary>
		public RbcrRnfBarData(Int32 idval)
		{
			if (!Data(idval))
			{
				// The exception carries whichever error code the failed loading step left in
				// RbcrError.Code.
				throw new RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.ErrorCreatingObject(), RbcrError.Code);
			}
		}


		// Properties

		public String Steel
		{
			get {
				return ObjSteel;
			}
		}

		public double Diameter
		{
			get {
				return ObjDiameter;
			}
		}
		
		public double DiameterReal
		{
			get {
				return ObjDiameterReal;
			}
		}

		public String DiameterLabel
		{
			get {
				return ObjDiameterLabel;
			}
		}
		
		public RbcrPointArray Points
		{
			get {
				return ObjPoints;
			}
		}
		
		public SortedList<Int32, RbcrPoint> PointsArc
		{
			get {
				return ObjPointsArc;
			}
		}
		
		public double[] CoverSegment
		{
			get {
				return ObjCoverSegment;
			}
		}
		
		public double CoverBeg
		{
			get {
				return ObjCoverBeg;
			}
		}
		
		public double CoverEnd
		{
			get {
				return ObjCoverEnd;
			}
		}
		
		public Boolean[] HaveCoverSegment
		{
			get {
				return ObjHaveCoverSegment;
			}
		}
		
		public Boolean HaveCoverBeg
		{
			get {
				return ObjHaveCoverBeg;
			}
		}
		
		public Boolean HaveCoverEnd
		{
			get {
				return ObjHaveCoverEnd;
			}
		}

		public double Cover
		{
			get {
				return ObjCover;
			}
		}

		public double Lap
		{
			get {
				return ObjLap;
			}
		}

		public ERbcrBar BarType
		{
			get {
				return ObjBarType;
			}
		}

		public double HookStartRad
		{
			get {
				// Converts the stored whole-degree angle, e.g. 135 gives about 2.356 radians.
				return RbcrGeom.DegToRad(ObjHookAngleBegInt);
			}
		}

		public double HookEndRad
		{
			get {
				return RbcrGeom.DegToRad(ObjHookAngleEndInt);
			}
		}

		public Int32 HookStart
		{
			get {
				return ObjHookAngleBegInt;
			}
		}

		public Int32 HookEnd
		{
			get {
				return ObjHookAngleEndInt;
			}
		}

		public double HookStartLength
		{
			get {
				return ObjHookLengthBeg;
			}
		}

		public double HookEndLength
		{
			get {
				return ObjHookLengthEnd;
			}
		}

		public Boolean IsRound
		{
			get {
				return ObjIsRound;
			}
		}


		// Métodos públicos

		/// <summary>
		/// No se puede dibujar una barra genérica.
		/// </summary>
		/// <returns></returns>
		public override Boolean Draw()
		{
			// A generic bar has nothing to draw, so this always reports failure.
			return false;
		}

		/// <summary>
		/// Segment idx joins points idx and idx+1, so valid indices run from 0 to Points.Count-2;
		/// with 5 points, 0 to 3 pass, and with fewer than 2 points every index fails.
		/// </summary>
		protected Boolean VerifySegmentIndex(Int32 idx)
		{
			if (this.Points == null)
			{
				RbcrError.Code = ERbcrErrorCode.ObjNotCreated;
				return false;
			}
			if (idx < 0 || idx > this.Points.Count-2)
			{
				RbcrError.Code = ERbcrErrorCode.IndexOutOfRange;
				return false;
			}

			return true;
		}
		
		public Boolean GetSegment(Int32 idx, out RbcrSegment seg)
		{
			// seg stays null on every failure path, so callers must check the return value before
			// using it.
			seg = null;

			if (!this.VerifySegmentIndex(idx))
			{
				return false;
			}

			try
			{
				seg = new RbcrSegment(this.Points[idx], this.Points[idx+1]);
				return (null != (Rbcr3DItem)seg);
			}
			catch
			{
				RbcrError.Code = ERbcrErrorCode.CanNotCreateObject;
				return false;
			}
		}

		/// <summary>
		/// Obtiene una posición de la barra a lo largo de un segmento.
		/// </summary>
		/// <param name="idx">Índice del segmento por el que se desea situar define como posición 0.</param>
		/// <param name="position">Tanto por uno de posición a lo largo.</param>
		/// <param name="pt">[out]Punto en planta a calcular.</param>
		/// <returns></returns>
		public Boolean GetOnSegmentPosition(Int32 idx, double position, out RbcrPoint pt)
		{
			pt = null;

			if (!VerifySegmentIndex(idx))
			{
				return false;
			}

			// Clamps the fraction to the segment, e.g. 1.3 becomes 1 and -0.2 becomes 0.
			position = Math.Max(position, 0);
			position = Math.Min(position, 1);

			try {
				RbcrSegment seg;
				if (GetSegment(idx, out seg))
				{
					// Linear position along the segment; for a segment from (0,0) to (10,0) and
					// position 0.25 this gives (2.5,0) before the offset.
					pt = seg.Start + position*seg.asVector();
					// With cover on the segment, the point moves by that cover along the segment's
					// XY normal; without it, it moves half the real diameter the other way, e.g. 8
					// for DiameterReal 16.
					if(HaveCoverSegment[idx])
					{
						pt += CoverSegment[idx]*seg.NormalOnPlane(RbcrPlane.XY);
					}
					else
					{
						pt -= 0.5*DiameterReal*seg.NormalOnPlane(RbcrPlane.XY);
					}
				}

				// If GetSegment failed, pt is still null and this returns false.
				return (null != (Rbcr3DItem)pt);
			}
			catch
			{
				RbcrError.Code = ERbcrErrorCode.CanNotCreateObject;
				return false;
			}
		}

		public Boolean GetSegmentAngle(Int32 idx, out double angle)
		{
			angle = 0;

			if (!VerifySegmentIndex(idx))
			{
				return false;
			}

			try
			{
				RbcrSegment seg;
				if (GetSegment(idx, out seg))
				{
					// Angle of the segment in the XY plane as returned by AngleXY.
					angle = seg.AngleXY();
					return true;
				}
				else
				{
					return false;
				}
			}
			catch
			{
				RbcrError.Code = ERbcrErrorCode.CanNotCalculate;
				return false;
			}
		}
		/// <summary>
		/// Obtiene la posición de la barra en la curva circular o elíptica, en función de la protección.
		/// </summary>
		/// <param name="angle">Ángulo respecto al eje global X, sólo se calcula en la componente X-Y. Las componentes X e Y son relativas al centro de la curva.</param>
		/// <param name="pt">[out]Punto en planta a calcular.</param>
		/// <returns></returns>
		public Boolean GetOnCirclePosition(double angle, out RbcrPoint pt)
		{
			pt = null;
			try {
				// Only bars loaded with a single node are round, since only SetRoundGeometry sets
				// this flag; others return false without setting an error code.
				if (this.IsRound)
				{
					// Centro de la circunferencia.
					RbcrPoint center;
					// The center comes from the three points stored by SetRoundGeometry, and the
					// radius is the distance from the first of them.
					if (RbcrGeom.CircleCenter(Points, out center))
					{
						// Radio de la circunferencia.
						double radio = new RbcrSegment(this.Points[0], center).Len;
						// Ajuste del radio en función del signo de la protección, si hubiera.
						if (Cover > 0)
						{
							radio -= Cover;
						}
						else if (Cover < 0)
						{
							radio += DiameterReal - Cover;
						}

						// The angle is taken in radians from the global X axis, and the point
						// keeps the center's Z.
						pt = center + radio*(new RbcrVector(Math.Cos(angle),Math.Sin(angle),0));
					}

					return (null != (Rbcr3DItem)pt);
				}
				else
				{
					return false;
				}
			}
			catch
			{
				RbcrError.Code = ERbcrErrorCode.CanNotCalculate;
				return false;
			}
		}

		public Boolean IsArcwise(Int32 idx)
		{
			// A bar with no arc list has no curved segments, so this gives false instead of
			// failing.
			if(null == this.ObjPointsArc)
			{
				return false;
			}
			return this.ObjPointsArc.ContainsKey(idx);
		}

		public Boolean AddArcPoint(Int32 idx, RbcrPoint pt)
		{
			// The null check comes before the index check, so a null point is reported as
			// ParameterNull even for a bad index.
			if (null == (Rbcr3DItem)pt)
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}
			if (!this.VerifySegmentIndex(idx))
			{
				return false;
			}

			try
			{
				if(null == this.ObjPointsArc) {
					this.ObjPointsArc = new SortedList<Int32, RbcrPoint>();
				}
				// SortedList.Add throws on a duplicate key, so any existing control point for this
				// segment is removed first and the new one replaces it.
				if (this.ObjPointsArc.ContainsKey(idx))
				{
					this.ObjPointsArc.Remove(idx);
				}
				this.ObjPointsArc.Add(idx, pt);
				return true;
			}
			catch
			{
				RbcrError.Code = ERbcrErrorCode.CanNotSetValue;
				return false;
			}
		}

		public Boolean DeleteArcPoint(Int32 idx)
		{
			try
			{
				// The index is checked even for deletion, so an out-of-range index fails while a
				// valid index with no arc point counts as success.
				if (!this.VerifySegmentIndex(idx))
				{
					return false;
				}
				
				if(null == this.ObjPointsArc) {
					return true;
				}
				
				if (this.ObjPointsArc.ContainsKey(idx))
				{
					this.ObjPointsArc.Remove(idx);
				}
				return true;
			}
			catch
			{
				RbcrError.Code = ERbcrErrorCode.CanNotSetValue;
				return false;
			}
		}

		/// <summary>
		/// Moves every polyline and arc point between local and global coordinates in place;
		/// calling it twice in the same direction applies the transform twice.
		/// </summary>
		protected Boolean TransformPoints(Boolean toGlobal)
		{
			if (null == this.ObjLcsMatrix)
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			try {
				// Puntos del polyline.
				if (null != this.Points)
				{
					for (Int32 n=0; n<this.Points.Count; n++)
					{
						// Polyline points are replaced by the converted objects.
						this.Points[n] = (toGlobal?this.ObjLcsMatrix.ToGlobal(this.Points[n]):this.ObjLcsMatrix.ToLocal(this.Points[n]));
					}
				}

				if (null != this.PointsArc)
				{
					foreach(Int32 idx in this.PointsArc.Keys)
					{
						// Arc points are updated through Set instead of assigning through the
						// list's indexer, because an indexer write bumps the SortedList version
						// and would break the enumeration of Keys.
						this.PointsArc[idx].Set(toGlobal?this.ObjLcsMatrix.ToGlobal(this.PointsArc[idx]):this.ObjLcsMatrix.ToLocal(this.PointsArc[idx]));
					}
				}

				return true;
			}
			catch
			{
				RbcrError.Code = ERbcrErrorCode.CanNotCalculate;
				return false;
			}
		}

		// Métodos privados

		private Boolean Data(Int32 objid)
		{
			// An id of zero is rejected before any database access.
			if (0 == objid)
			{
				RbcrError.Code = ERbcrErrorCode.ParameterZero;
				return false;
			}

			Autodesk.SOLRADEX.Reinforcement.eRBCR_OBJ rnftype;
			if (! this.GetTypeFromObjId(objid, out rnftype))
			{
				return false;
			}

			IRbcrDotDbEditor oedit = null;

			try {
				if (this.OpenInRbcrEd(out oedit, rnftype, objid, false))
				{
					// Identity fields are set as soon as the editor opens, even if a later step
					// fails.
					this.ObjId		= objid;
					this.ObjRnfType	= rnftype;
					this.ObjIsDrawn	= true;

					IRbcrDotData odata = oedit.GetData();

					// The &= operator does not short-circuit, so all five steps run even after one
					// fails; the result is false if any failed and the error code is the last one
					// set. The order matters: SetValues supplies ObjNodesNum and the bar type used
					// by SetCoverData, and SetGeometry builds the matrix SetAdditional needs to
					// convert points.
					Boolean ret = true;
					ret &= this.SetValues(odata);
					ret &= this.SetCoverData(odata);
					ret &= this.SetHookValues(odata);
					ret &= this.SetGeometry(odata);
					ret &= this.SetAdditional(odata);
					
					// The editor is closed before SetBoundary runs, so that step works only on
					// fields already filled.
					oedit.Close();

					ret &= this.SetBoundary();

					return ret;
				}

				RbcrError.Code = ERbcrErrorCode.CanNotReadObjectData;
				return false;
			}
			catch
			{
				// Any exception after opening still closes the editor before reporting the error.
				if (null != oedit)
				{
					oedit.Close();
				}

				RbcrError.Code = ERbcrErrorCode.CanNotReadObjectData;
				return false;
			}
		}

		private Boolean SetValues(IRbcrDotData odata)
		{
			if(null == (Object)odata) {
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			try
			{
				// The node count is the number of RBCR_ATT_RNF_AGN attributes, which decides round
				// versus polyline geometry later.
				this.ObjNodesNum = odata.GetAttributeNumber(eRBCR_ATT.RBCR_ATT_RNF_AGN);

				IRbcrDotAttribute atype = odata.GetAttribute(eRBCR_ATT.RBCR_ATT_RNF_TYPE, -1);

				// The integer bar code is turned into ERbcrBar by parsing its decimal text.
				this.ObjBarType	= (ERbcrBar)Enum.Parse(typeof(ERbcrBar), atype.GetLongValue((Int32)eRBCR_PAR.RBCR_PAR_RNF_TYPE,-1).ToString());
				this.ObjCover	= atype.GetDoubleValue( (Int32) eRBCR_PAR.RBCR_PAR_RNF_PROT, -1);

				atype = odata.GetAttribute(eRBCR_ATT.RBCR_ATT_RNF_NORM, -1);

				this.ObjSteel			= atype.GetStringValue((Int32)eRBCR_PAR.RBCR_PAR_RNF_NOR, -1);
				this.ObjDiameterLabel	= atype.GetStringValue((Int32)eRBCR_PAR.RBCR_PAR_RNF_DIAM_T, -1);
				this.ObjDiameter		= atype.GetDoubleValue((Int32)eRBCR_PAR.RBCR_PAR_RNF_DIAM_T, -1);
				this.ObjDiameterReal	= atype.GetDoubleValue((Int32)eRBCR_PAR.RBCR_PAR_RNF_DIAM_R, -1);

				return true;
			}
			catch
			{
				RbcrError.Code = ERbcrErrorCode.CanNotReadObjectData;
				return false;
			}
		}

		private Boolean SetHookValues(IRbcrDotData odata)
		{
			if(null == (Object)odata) {
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			try
			{
				IRbcrDotAttribute natt = odata.GetAttribute(eRBCR_ATT.RBCR_ATT_RNF_GL, -1);
				
				Double anenrad	= natt.GetDoubleValue((Int32)eRBCR_PAR.RBCR_PAR_RNF_GAC, -1);
				Double aextrad	= natt.GetDoubleValue((Int32)eRBCR_PAR.RBCR_PAR_RNF_GAC_C, -1);
				
				// Radians to whole degrees, e.g. 2.356 rad gives 134.99, rounded to 135.
				this.ObjHookAngleBegInt = (Int32)Math.Round(anenrad*180/Math.PI, 0);
				this.ObjHookAngleEndInt = (Int32)Math.Round(aextrad*180/Math.PI, 0);
				
				this.ObjHookLengthBeg = natt.GetDoubleValue((Int32)eRBCR_PAR.RBCR_PAR_RNF_GL, -1);
				this.ObjHookLengthEnd = natt.GetDoubleValue((Int32)eRBCR_PAR.RBCR_PAR_RNF_GL_C, -1);

				return true;
			}
			catch
			{
				RbcrError.Code = ERbcrErrorCode.CanNotReadObjectData;
				return false;
			}
		}

		/// <summary>
		/// Obtiene la geometría de una barra circular.
		/// </summary>
		/// <param name="odata"></param>
		/// <returns></returns>
		private Boolean SetRoundGeometry(IRbcrDotData odata)
		{
			if(null == (Object)odata) {
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			try
			{
				// A round bar stores three points in its only node attribute; they are converted
				// to global and later define the circle in GetOnCirclePosition.
				this.ObjPoints = new RbcrPointArray();

				IRbcrDotAttribute natt = odata.GetAttribute(eRBCR_ATT.RBCR_ATT_RNF_AGN, 0);
				this.ObjPoints.Add(this.ObjLcsMatrix.ToGlobal(new RbcrPoint(natt.GetPoint3dValue((Int32)eRBCR_PAR.RBCR_PAR_RNF_YO, -1))));
				this.ObjPoints.Add(this.ObjLcsMatrix.ToGlobal(new RbcrPoint(natt.GetPoint3dValue((Int32)eRBCR_PAR.RBCR_PAR_RNF_YI, -1))));
				this.ObjPoints.Add(this.ObjLcsMatrix.ToGlobal(new RbcrPoint(natt.GetPoint3dValue((Int32)eRBCR_PAR.RBCR_PAR_RNF_XO, -1))));

				try
				{
					IRbcrDotAttribute atypes;

					// The lap is optional: if the attribute cannot be read, the lap is left at 0
					// and loading continues.
					atypes = odata.GetAttribute(eRBCR_ATT.RBCR_ATT_RNF_LAP, -1);
					this.ObjLap = atypes.GetDoubleValue((Int32)eRBCR_PAR.RBCR_PAR_RNF_SOLAPE, -1);
				}
				catch
				{
					this.ObjLap = 0;
				}

				this.ObjIsRound = true;

				return true;
			}
			catch
			{
				RbcrError.Code = ERbcrErrorCode.CanNotReadObjectData;
				return false;
			}
		}

		private Boolean SetCoverData(IRbcrDotData odata)
		{
			if(null == (Object)odata) {
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			// At least one node is needed, because the begin and end covers are read from the
			// first and last node attributes.
			if (this.ObjNodesNum < 1)
			{
				RbcrError.Code = ERbcrErrorCode.IndexOutOfRange;
				return false;
			}

			try {
				this.ObjCoverSegment = new double[this.ObjNodesNum];
				this.ObjHaveCoverSegment = new bool[this.ObjNodesNum];

				// Only Bar, Stirrup and Spring types are accepted; any other type fails here,
				// which makes Data fail too.
				if(this.ObjBarType == ERbcrBar.Bar ||
				   this.ObjBarType == ERbcrBar.Stirrup ||
				   this.ObjBarType == ERbcrBar.Spring)
				{
					IRbcrDotAttribute natt;
					for (int n=0; n<this.ObjNodesNum; n++)
					{
						natt = odata.GetAttribute(eRBCR_ATT.RBCR_ATT_RNF_AGN, n);
						this.ObjCoverSegment[n] = natt.GetDoubleValue((Int32)eRBCR_PAR.RBCR_PAR_RNF_COV_PROT, -1);
						// The flag is true only when the stored value is exactly 1.
						this.ObjHaveCoverSegment[n] = (1 == natt.GetLongValue((Int32)eRBCR_PAR.RBCR_PAR_RNF_COV_L, -1));
					}
					
					// Begin cover comes from the first node and end cover from the last, both with
					// the _I parameters; with one node both read the same attribute.
					natt = odata.GetAttribute(eRBCR_ATT.RBCR_ATT_RNF_AGN, 0);
					this.ObjCoverBeg = natt.GetDoubleValue((Int32)eRBCR_PAR.RBCR_PAR_RNF_COV_PROT_I, -1);
					this.ObjHaveCoverBeg = (1 == natt.GetLongValue((Int32)eRBCR_PAR.RBCR_PAR_RNF_COV_L_I, -1));
					
					natt = odata.GetAttribute(eRBCR_ATT.RBCR_ATT_RNF_AGN, this.ObjNodesNum-1);
					this.ObjCoverEnd = natt.GetDoubleValue((Int32)eRBCR_PAR.RBCR_PAR_RNF_COV_PROT_I, -1);
					this.ObjHaveCoverEnd = (1 == natt.GetLongValue((Int32)eRBCR_PAR.RBCR_PAR_RNF_COV_L_I, -1));

					return true;
				}
				else
				{
					RbcrError.Code = ERbcrErrorCode.WrongTypeOfObject;
					return false;
				}
			}
			catch
			{
				RbcrError.Code = ERbcrErrorCode.CanNotReadObjectData;
				return false;
			}
		}

		private Boolean SetGeometry(IRbcrDotData odata)
		{
			if(null == (Object)odata) {
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			try
			{
				IRbcrDotAttribute natt = odata.GetAttribute(eRBCR_ATT.RBCR_ATT_RNF_YT, -1);

				// The local X axis is the vector from the origin of coordinates to the P30 point,
				// Y is the negated XY normal of that vector, and Z is the global Z axis.
				this.ObjLcsOrigin = new RbcrPoint(natt.GetPoint3dValue((Int32)eRBCR_PAR.RBCR_PAR_PFG_03A5_PI, -1));
				this.ObjLcsVector = new RbcrVector(RbcrPoint.Zero, new RbcrPoint(natt.GetPoint3dValue((Int32)eRBCR_PAR.RBCR_PAR_PFG_03A5_P30, -1)));
				this.ObjLcsMatrix = new RbcrMatrixUcs(this.ObjLcsOrigin, this.ObjLcsVector, -this.ObjLcsVector.NormalOnPlane(RbcrPlane.XY), RbcrVector.VersorZ);
				
				return ((null != (RbcrMatrix)this.ObjLcsMatrix) && (null != (Rbcr3DItem)this.ObjLcsOrigin) && (null != (Rbcr3DItem)this.ObjLcsVector));
			}
			catch
			{
				RbcrError.Code = ERbcrErrorCode.CanNotCalculate;
				return false;
			}
		}
		
		private Boolean SetLocalLines(IRbcrDotData odata)
		{
			if(null == (Object)odata) {
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			if (this.ObjNodesNum < 1)
			{
				RbcrError.Code = ERbcrErrorCode.IndexOutOfRange;
				return false;
			}

			try {
				// Both lists are rebuilt from scratch, so reloading drops any arc points added
				// earlier.
				this.ObjPoints = new RbcrPointArray();
				this.ObjPointsArc = new SortedList<Int32, RbcrPoint>();

				for (int n=0; n<this.ObjNodesNum; n++)
				{
					IRbcrDotAttribute natt = odata.GetAttribute(eRBCR_ATT.RBCR_ATT_RNF_AGN, n);
					this.ObjPoints.Add(this.ObjLcsMatrix.ToGlobal(new RbcrPoint(natt.GetPoint3dValue((Int32)eRBCR_PAR.RBCR_PAR_RNF_YO, -1))));
					Int32 lval = natt.GetLongValue((Int32)eRBCR_PAR.RBCR_PAR_RNF_ARC, -1);
					// An arc control point is stored, keyed by node index, only when the node's
					// arc flag equals 1.
					if (1 == lval)
					{
						this.ObjPointsArc.Add(n, this.ObjLcsMatrix.ToGlobal(new RbcrPoint(natt.GetPoint3dValue((Int32)eRBCR_PAR.RBCR_PAR_RNF_YI, -1))));
					}
				}

				return true;
			}
			catch
			{
				RbcrError.Code = ERbcrErrorCode.CanNotReadObjectData;
				return false;
			}
		}

		private Boolean SetAdditional(IRbcrDotData odata)
		{
			if(null == (Object)odata) {
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			if (this.ObjNodesNum < 1)
			{
				RbcrError.Code = ERbcrErrorCode.IndexOutOfRange;
				return false;
			}

			try
			{
				// One node means a circular bar; two or more are read as a polyline.
				if (1 == this.ObjNodesNum)
				{
					return this.SetRoundGeometry(odata);
				}
				else
				{
					return this.SetLocalLines(odata);
				}
			}
			catch
			{
				RbcrError.Code = ERbcrErrorCode.CanNotReadObjectData;
				return false;
			}
		}
	}


	/// <summary>
	/// Barra genérica (clase abstracta para no poder instanciar).
	/// </summary>
	public abstract class RbcrRnfBarEntity: RbcrRnfBarData
	{
		/// <summary>
		/// Constructor con todos los datos para crear la barra.
		/// </summary>
		/// <param name="btype"></param>
		/// <param name="steel"></param>
		/// <param name="diam"></param>
		/// <param name="pts"></param>
		public RbcrRnfBarEntity(ERbcrBar btype, String steel, String diam, RbcrPointArray pts) : this(btype, steel, diam, pts, null)
		{
		}

		/// <summary>
		/// Builds the bar through RnfBar and throws with the resulting error code; the
		/// four-argument constructor comes here with no curve points.
		/// </summary>
		public RbcrRnfBarEntity(ERbcrBar btype, String steel, String diam, RbcrPointArray pts, SortedList<Int32, RbcrPoint> crvpts)
		{
			if (!this.RnfBar(btype, steel, diam, pts, crvpts))
			{
				throw new RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.ErrorCreatingObject(), RbcrError.Code);
			}
		}

		/// <summary>
		/// Constructor a partir de un Id de barra.
		/// </summary>
		/// <param name="barid"></param>
		public RbcrRnfBarEntity(Int32 barid): base(barid)
		{
		}


		// Propiedades

		private Boolean ObjOneCover = true;
		/// <summary>
		/// ¿Aplica el mismo recubrimiento a todos los tramos de la barra?
		/// </summary>
		public Boolean OneCover
		{
			get {
				return ObjOneCover;
			}
		}

		/// <summary>
		/// Hides the base read-only HookStart with a settable one over the same field, so
		/// HookStartRad follows changes; hook lengths are not recomputed until SetHooksLength runs.
		/// </summary>
		public Int32 HookStart
		{
			get {
				return ObjHookAngleBegInt;
			}
			set {
				ObjHookAngleBegInt = value;
			}
		}

		public Int32 HookEnd
		{
			get {
				return ObjHookAngleEndInt;
			}
			set {
				ObjHookAngleEndInt = value;
			}
		}

		// Métodos privados

		private Boolean RnfBar(ERbcrBar btype, String steel, String diam, RbcrPointArray pts, SortedList<Int32, RbcrPoint> crvpts)
		{
			// Steel, diameter and points are all required; a missing curve list is allowed.
			if (null == steel || null == diam || null == pts)
			{
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}
			// String == compares contents, so this rejects empty steel or diameter text.
			if("" == steel || "" == diam)
			{
				RbcrError.Code = ERbcrErrorCode.ParameterZero;
				return false;
			}

			try
			{
				this.ObjRnfType = Autodesk.SOLRADEX.Reinforcement.eRBCR_OBJ.RBCR_EXT_RNF_BAR;

				this.ObjBarType			= btype;
				this.ObjDiameterLabel	= diam;
				this.ObjSteel			= steel;

				IRbcrDotBarNormRecordData rcur;
				// Diameters come from the bar table for this steel and label; if no record is
				// found they stay 0 and the bar is still created.
				if(RbcrData.Bars.GetRecord(Steel, DiameterLabel, out rcur))
				{
					this.ObjDiameter		= rcur.Diameter;
					this.ObjDiameterReal	= rcur.DiameterReal;
				}
				
				// Both hooks start at the class default angle of 135 degrees.
				this.ObjHookAngleBegInt = ObjDefaultHookAngle;
				this.ObjHookAngleEndInt = ObjDefaultHookAngle;

				this.ObjPoints = new RbcrPointArray(pts);
				
				this.ObjPointsArc = new SortedList<Int32, RbcrPoint>();
				if (null != crvpts)
				{
					for (int n=0; n<crvpts.Count; n++)
					{
						// Copies each curve point under its own segment key; keys cannot repeat
						// since the source is also a SortedList.
						this.ObjPointsArc.Add(crvpts.Keys[n], crvpts.Values[n]);
					}
				}

				// Cover arrays get one slot per point, all zero with no cover, and OneCover is
				// cleared until SetCover(double) sets a uniform value.
				this.ObjCoverSegment = new double[this.Points.Count];
				this.ObjHaveCoverSegment = new bool[this.Points.Count];
				
				this.ObjOneCover = false;

				return true;
			}
			catch
			{
				RbcrError.Code = ERbcrErrorCode.CanNotCreateObject;
				return false;
			}
		}

		/// <summary>
		/// Obtiene el cálculo de los ganchos que se mostrarán en pantalla.
		/// </summary>
		protected Boolean SetHooksLength()
		{
			Boolean ret;
			try
			{
				// Looks up the begin hook length by steel, diameter label, angle text and whether
				// the bar is a stirrup, writing straight into the field.
				ret =  RbcrData.Bars.GetHookLength(this.Steel, this.DiameterLabel, this.HookStart.ToString(), this.ObjBarType==ERbcrBar.Stirrup, out this.ObjHookLengthBeg);
				// Equal angles reuse the begin length and skip a second lookup.
				if (this.HookStart == this.HookEnd)
				{
					this.ObjHookLengthEnd = this.ObjHookLengthBeg;
				}
				else
				{
					ret &= RbcrData.Bars.GetHookLength(this.Steel, this.DiameterLabel, this.HookEnd.ToString(), this.ObjBarType==ERbcrBar.Stirrup, out this.ObjHookLengthEnd);
				}
			}
			catch
			{
				ret = false;
			}

			return ret;
		}

		/// <summary>
		/// Modifica el recubrimiento de todos los tramos de la barra.
		/// </summary>
		/// <param name="cov"></param>
		/// <returns></returns>
		public Boolean SetCover(double cov)
		{
			try
			{
				// Sets one cover for every segment and both ends, turning all cover flags on; if
				// the arrays are missing the exception is caught and false is returned.
				this.ObjOneCover = true;
				this.ObjCover = cov;
				for (int n=0; n<this.ObjCoverSegment.Length; n++)
				{
					this.ObjCoverSegment[n] = cov;
					this.ObjHaveCoverSegment[n] = true;
				}

				this.SetCoverBeg(cov);
				this.SetCoverEnd(cov);

				return true;
			}
			catch
			{
				return false;
			}
		}

		/// <summary>
		/// Establece si todos los tramos de la barra estarán en blanco.
		/// </summary>
		/// <param name="have"></param>
		/// <returns></returns>
		public Boolean SetHaveCover(Boolean have)
		{
			try
			{
				// Sets the same flag on every segment and both ends, leaving the cover values
				// untouched.
				for (int n=0; n<this.ObjHaveCoverSegment.Length; n++)
				{
					this.ObjHaveCoverSegment[n] = have;
				}

				this.ObjHaveCoverBeg = have;
				this.ObjHaveCoverEnd = have;
				
				return true;
			}
			catch
			{
				return false;
			}
		}

		/// <summary>
		/// Modifica la protección de la barra (un valor para cada tramo).
		/// </summary>
		/// <param name="covarr"></param>
		/// <returns></returns>
		public Boolean SetCover(double[] covarr)
		{
			try
			{
				if (null == covarr)
				{
					RbcrError.Code = ERbcrErrorCode.ParameterNull;
					return false;
				}

				// Missing arrays are created from the point count before copying.
				if (null == this.ObjCoverSegment)
				{
					this.ObjCoverSegment = new double[this.Points.Count];
				}
				if (null == this.ObjHaveCoverSegment)
				{
					this.ObjHaveCoverSegment = new bool[this.Points.Count];
				}

				int n;
				// Copies as many entries as both arrays hold; extra values on either side are
				// ignored.
				for (n=0; n<covarr.Length && n<this.ObjCoverSegment.Length;n++)
				{
					// OneCover is cleared when any entry differs from Cover by more than
					// EpsylonPoint, e.g. Cover 30 with entries 30, 30, 25; this method never sets
					// it back to true.
					if (Math.Abs(covarr[n] - this.Cover) > RbcrGeom.EpsylonPoint)
					{
						this.ObjOneCover = false;
					}
					this.ObjCoverSegment[n] = covarr[n];
					this.ObjHaveCoverSegment[n] = true;
				}

				return true;
			}
			catch
			{
				return false;
			}
		}

		public Boolean SetCover(Int32 idx, double cov)
		{
			try
			{
				// Only segment indices pass, so the last array slot (index Points.Count-1) cannot
				// be set here; OneCover is not updated.
				if (!this.VerifySegmentIndex(idx))
				{
					return false;
				}

				this.ObjCoverSegment[idx] = cov;
				this.ObjHaveCoverSegment[idx] = true;

				return true;
			}
			catch
			{
				return false;
			}
		}

		/// <summary>
		/// Establece que un tramo de la barra va en blanco.
		/// </summary>
		/// <param name="have"></param>
		/// <returns></returns>
		public Boolean SetHaveCover(Int32 idx, Boolean have)
		{
			try
			{
				if (!this.VerifySegmentIndex(idx))
				{
					return false;
				}

				// Changes only the flag; the stored cover value for the segment is kept.
				this.ObjHaveCoverSegment[idx] = have;

				return true;
			}
			catch
			{
				return false;
			}
		}

		/// <summary>
		/// Asigna la protección al inicio de la barra.
		/// </summary>
		/// <param name="cov"></param>
		/// <returns></returns>
		public Boolean SetCoverBeg(double cov)
		{
			try
			{
				// Setting a begin cover also turns the begin cover flag on.
				this.ObjCoverBeg = cov;
				this.ObjHaveCoverBeg = true;

				return true;
			}
			catch
			{
				return false;
			}
		}

		/// <summary>
		/// Establece si el inicio de la barra lleva protección.
		/// </summary>
		/// <param name="have"></param>
		/// <returns></returns>
		public Boolean SetHaveCoverBeg(Boolean have)
		{
			try
			{
				// Changes only the flag, keeping the stored begin cover value.
				this.ObjHaveCoverBeg = have;
				
				return true;
			}
			catch
			{
				return false;
			}
		}


		/// <summary>
		/// Asigna la protección al final de la barra.
		/// </summary>
		/// <param name="cov"></param>
		/// <returns></returns>
		public Boolean SetCoverEnd(double cov)
		{
			try
			{
				// Setting an end cover also turns the end cover flag on.
				this.ObjCoverEnd = cov;
				this.ObjHaveCoverEnd = true;

				return true;
			}
			catch
			{
				return false;
			}
		}

		/// <summary>
		/// Establece si el final de la barra lleva protección.
		/// </summary>
		/// <param name="have"></param>
		/// <returns></returns>
		public Boolean SetHaveCoverEnd(Boolean have)
		{
			try
			{
				// Changes only the flag, keeping the stored end cover value.
				this.ObjHaveCoverEnd = have;
				
				return true;
			}
			catch
			{
				return false;
			}
		}
	}
}
