/*
 * Holds the data objects that carry steel-model values (a common base with a processor link,
 * connectors, matrix-placed parts, bolts, grates and automatic welds), together with part of the
 * processor that reads model data for them. The data classes mostly wrap internal fields in plain
 * accessors, so code in this assembly, such as the processor, can set values that outside callers
 * only read. Update and GetWay need SetProcess to have supplied the processor first. The processor
 * methods here open a steel editor for an object id, read attributes, then close and dispose it,
 * and each time they overwrite the shared SteelEditor, pData and SteelAttribute fields.
 * DetectPartType uses IsValidId, ReadConnectionType and CountCreatedParts to set a profile's
 * PartType code, BuildSegmentPlanes turns profile plates into boundary-plane sets, and
 * AlignPolylineDirection reverses fitted polyline machinings to match their CourseVector.
 */
using System.Drawing.Drawing2D;
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Autodesk.SOLRADEX.Root;
using Autodesk.SOLRADEX.Steel;

namespace SOLRADEX.GardeTro.RBCSParts {
    /// <summary>
    /// Common base for every data object in this file; it holds the processor that exchanges the
    /// object's values with the model. SetProcess must run before Update, because Process starts
    /// out null and Update calls straight through it.
    /// </summary>
    public abstract class RbcsDataObject {
        protected RbcsSOLRADEXProcessor Process;

        protected RbcsDataObject() {
        }

        /// <summary>
        /// Hands this object and the ToCad flag to the processor's ProcessObject; what the flag
        /// selects is decided there, not in this class.
        /// </summary>
        public void Update(bool ToCad) {
            Process.ProcessObject(this, ToCad);
        }

        /// <summary>
        /// Stores the processor reference; a later call replaces it, and passing null makes the
        /// next Update throw a NullReferenceException.
        /// </summary>
        public void SetProcess(RbcsSOLRADEXProcessor Prc) {
            Process = Prc;
        }
    }
    /// <summary>
    /// Base for connection-type objects such as bolts. ConnectorNumber is fixed by the constructor
    /// and exposed read-only as IDConnector, IndexNumber can be set only by code in this assembly,
    /// and ConnectionNumber is the one field that callers may change, through IDConn.
    /// </summary>
    public abstract class RbcsConnector : RbcsDataObject {
        internal int ConnectorNumber;
        internal long IndexNumber;
        internal int ConnectionNumber;

        /// <summary>
        /// Leaves ConnectorNumber at 0, a value that the processor's IsValidId rejects as an id.
        /// </summary>
        public RbcsConnector() {
        }

        public RbcsConnector(int ConnectorID) {
            ConnectorNumber = ConnectorID;
        }

        public int IDConnector { get { return ConnectorNumber; } }
        public long Index { get { return IndexNumber; } }
        public int IDConn {
            get { return ConnectionNumber; }
            set { ConnectionNumber = value; }
        }
    }
    /// <summary>
    /// Base for parts placed by a transformation matrix. Origin, Normal and Direction are not
    /// stored separately: they read and write the point, Z vector and X vector of PlacementMatrix,
    /// so assigning Matrix changes all three at once.
    /// </summary>
    public abstract class RbcsBasePart : RbcsDataObject {
        /// <summary>Возвращает дескриптор (индекс в базе) детали.</summary>
        public int IDPart { get { return PartId; } }
        /// <summary>Возвращает индекс детали.</summary>
        public long Index { get { return PartIndex; } }

        /// <summary>Возвращает или устанавливает трансформационную матрицу.</summary>
        public SOLRADEX.GardeTro.RBCSGeometry.Matrix Matrix {
            get { return PlacementMatrix; }
            set { PlacementMatrix = value; }
        }
        /// <summary>Возвращает или устанавливает материал детали.</summary>
        public string Material {
            get { return MaterialName; }
            set { MaterialName = value; }
        }
        /// <summary>Возвращает масштабный коэффициент.</summary>
        public double ScaleFactor { get { return ScaleFactorValue; } }

        /// <summary>Возвращает или устанавливает дескриптор (индекс в базе) соединения</summary>
        public int IDConn {
            get { return ConnectorId; }
            set { ConnectorId = value; }
        }
        /// <summary>Возвращает или устанавливает точку приложения объекта.</summary>
        public SOLRADEX.GardeTro.RBCSGeometry.Point3d Origin {
            get { return PlacementMatrix.mPoint; }
            set { PlacementMatrix.mPoint = value; }
        }
        /// <summary>Возвращает или устанавливает вектор нормали объекта.</summary>
        public SOLRADEX.GardeTro.RBCSGeometry.Vector3d Normal {
            get { return PlacementMatrix.ZVector; }
            set { PlacementMatrix.ZVector = value; }
        }
        /// <summary>Возвращает или устанавливает вектор ориентации объекта.</summary>
        public SOLRADEX.GardeTro.RBCSGeometry.Vector3d Direction {
            get { return PlacementMatrix.XVector; }
            set { PlacementMatrix.XVector = value; }
        }

        /// <summary>
        /// Internal so that code in this assembly can set values that IDPart, Index and ScaleFactor
        /// expose read-only to outside callers.
        /// </summary>
        internal int PartId;
        internal long PartIndex;
        internal string MaterialName;
        internal double ScaleFactorValue;
        internal bool IsDirty;
        internal SOLRADEX.GardeTro.RBCSGeometry.Point3d OriginPoint;
        internal SOLRADEX.GardeTro.RBCSGeometry.Point3d AuxPoint;
        internal SOLRADEX.GardeTro.RBCSGeometry.Matrix PlacementMatrix;
        internal int ConnectorId;

        /// <summary>
        /// Creates an empty placement matrix so that Origin, Normal and Direction work on a new
        /// part right away.
        /// </summary>
        public RbcsBasePart() {
            PlacementMatrix = new SOLRADEX.GardeTro.RBCSGeometry.Matrix();
            IsDirty = false;
        }

        /// <summary>
        /// Unlike the parameterless constructor, this one creates no placement matrix, so Matrix
        /// must be assigned before Origin, Normal or Direction are used.
        /// </summary>
        public RbcsBasePart(int PartID) {
            PartId = PartID;
            IsDirty = false;
        }
    }

    public class RbcsAutoWeld:RbcsWeld {
        internal WeldAutoWay AutoWay = new WeldAutoWay();
        public RbcsAutoWeld() { }
        public RbcsAutoWeld(int WeldID) : base(WeldID) { }

        /// <summary>
        /// Asks the processor to read this weld, then returns whatever AutoWay holds afterwards.
        /// The processor call has to come first because the field is returned as it stands after
        /// ReadAutoWeld, and like Update it needs SetProcess to have been called.
        /// </summary>
        public WeldAutoWay GetWay() {
            Process.ReadAutoWeld(this);
            return AutoWay;
        }
    }
    /// <summary>
    /// Bolt or bolt-pattern data in which each public property is a plain accessor over an internal
    /// field, with no validation or range checks. Drill length, required chunk and thread lengths,
    /// bolt status and the inlet point have getters only, and the lists have no setters, so outside
    /// callers can neither replace the lists nor set those values; code in this assembly can,
    /// through the internal fields.
    /// </summary>
    public class RbcsBolt:RbcsConnector {
        internal double DiameterValue;
        internal double ExactLengthValue;
        internal double ThreadLengthValue;
        internal double PitchValue;
        internal double Nut1DepthValue;
        internal double Nut2DepthValue;
        internal double HeadWashThickValue;
        internal double NutWashThickValue;
        internal double WasherThickValue;
        internal double WasherThickDefaultValue;
        internal double DrillLengthValue;
        internal double ReqChunkLengthValue;
        internal double ReqTreadLengthValue;
        internal double DrillDiamValue;
        internal double DrillSlotValue;
        internal double DrillSlotAngleValue;

        internal double MapRadiusValue;
        internal double MapAngleValue;
        internal double MapDistRowValue;
        internal double MapDistColValue;
        internal double MapOffsetXValue;
        internal double MapOffsetYValue;
        internal double MapStartBoltAngleValue;

        internal int MarkValue;
        internal int AutoLengthValue;
        internal int PathVerifyValue;
        internal int IsNut1Value;
        internal int IsNut2Value;
        internal int NumOfHeadWashValue;
        internal int NumOfNutsWashValue;
        internal int BoltStatusValue;
        internal int IsSlottedValue;
        internal int BottomFlangeValue;
        internal int TopFlangeValue;
        internal int InOutHeadTailValue;
        internal int MapTypeValue;
        internal int MapRowsValue;
        internal int MapColsValue;
        internal int MapNumValue;
        internal int MapAutofillValue;
        internal int MapRefPosValue;

        internal string GradeText;
        internal string DescriptionText;
        internal string BoltStandardText;
        internal string NutStandardText;
        internal string WasherStandardText;
        internal string ClamRangeStandardText;

        /// <summary>
        /// Each list is created together with the bolt, so the list properties do not return null
        /// unless assembly code reassigns the field.
        /// </summary>
        internal RbcsCollection<double> DiameterItems = new RbcsCollection<double>();
        internal RbcsCollection<double> CustHoleDiamItems = new RbcsCollection<double>();
        internal RbcsCollection<double> SlottingDistItems = new RbcsCollection<double>();
        internal RbcsCollection<double> RotationOfSlotItems = new RbcsCollection<double>();
        internal RbcsCollection<double> MapIrregDistRowItems = new RbcsCollection<double>();
        internal RbcsCollection<double> MapIrregDistColItems = new RbcsCollection<double>();
        internal RbcsCollection<int> UsageOfIndItems = new RbcsCollection<int>();
        internal RbcsCollection<int> PartIndItems = new RbcsCollection<int>();
        internal RbcsCollection<int> UseSlotedHoleItems = new RbcsCollection<int>();
        internal RbcsCollection<string> GradeListItems = new RbcsCollection<string>();

        /// <summary>
        /// RbcsConnector has no placement matrix, so Origin, Normal and Direction are kept in
        /// separate fields and setting one never changes another.
        /// </summary>
        internal SOLRADEX.GardeTro.RBCSGeometry.Point3d OriginPoint;
        internal SOLRADEX.GardeTro.RBCSGeometry.Point3d InletPointValue;

        /// <summary>
        /// Private, unlike the origin and inlet fields, so even code in this assembly must go
        /// through Normal and Direction to change these vectors.
        /// </summary>
        private SOLRADEX.GardeTro.RBCSGeometry.Vector3d NormalVector;
        private SOLRADEX.GardeTro.RBCSGeometry.Vector3d DirectionVector;


        internal RbcsCollection<int> BoltedPartsItems = new RbcsCollection<int>();

        public SOLRADEX.GardeTro.RBCSGeometry.Point3d Origin{
            get {
                return OriginPoint;
            }
            set {
                OriginPoint = value;
            }
        }
        public SOLRADEX.GardeTro.RBCSGeometry.Vector3d Normal {
            get {
                return NormalVector;
            }
            set { NormalVector = value; }
        }
        public SOLRADEX.GardeTro.RBCSGeometry.Vector3d Direction {
            get {
                return DirectionVector;
            }
            set { DirectionVector = value; }
        }

        public double Diameter {
            get {
                return DiameterValue;
            }
            set {
                DiameterValue = value;
            }
        }
        public double ExactLength {
            get {
                return ExactLengthValue;
            }
            set {
                ExactLengthValue = value;
            }
        }
        public double ThreadLength {
            get {
                return ThreadLengthValue;
            }
            set {
                ThreadLengthValue = value;
            }
        }
        public double Pitch {
            get {
                return PitchValue;
            }
            set {
                PitchValue = value;
            }
        }
        public double Nut1Depth {
            get {
                return Nut1DepthValue;
            }
            set {
                Nut1DepthValue = value;
            }
        }
        public double Nut2Depth {
            get {
                return Nut2DepthValue;
            }
            set {
                Nut2DepthValue = value;
            }
        }
        public double HeadWashThick {
            get {
                return HeadWashThickValue;
            }
            set {
                HeadWashThickValue = value;
            }
        }
        public double NutWashThick {
            get {
                return NutWashThickValue;
            }
            set {
                NutWashThickValue = value;
            }
        }
        public double WasherThick {
            get {
                return WasherThickValue;
            }
            set {
                WasherThickValue = value;
            }
        }
        public double WasherThickDefault {
            get {
                return WasherThickDefaultValue;
            }
            set {
                WasherThickDefaultValue = value;
            }
        }
        /// <summary>
        /// No setter: only code in this assembly can set DrillLengthValue, and the same holds for
        /// ReqChunkLength and ReqTreadLength below.
        /// </summary>
        public double DrillLength {
            get {
                return DrillLengthValue;
            }
        }
        public double ReqChunkLength {
            get {
                return ReqChunkLengthValue;
            }
        }
        public double ReqTreadLength {
            get {
                return ReqTreadLengthValue;
            }
        }
        public double DrillDiam {
            get {
                return DrillDiamValue;
            }
            set {
                DrillDiamValue = value;
            }
        }
        public double DrillSlotVal {
            get {
                return DrillSlotValue;
            }
            set {
                DrillSlotValue = value;
            }
        }
        public double DrillSlotAngle {
            get {
                return DrillSlotAngleValue;
            }
            set {
                DrillSlotAngleValue = value;
            }
        }
        public double MapDistRow {
            get {
                return MapDistRowValue;
            }
            set {
                MapDistRowValue = value;
            }
        }
        public double MapDistCol {
            get {
                return MapDistColValue;
            }
            set {
                MapDistColValue = value;
            }
        }       
        public double MapRadius {
            get {
                return MapRadiusValue;
            }
            set {
                MapRadiusValue = value;
            }
        }
        public double MapAngle {
            get {
                return MapAngleValue;
            }
            set {
                MapAngleValue = value;
            }
        }
        public double MapOffsetX {
            get {
                return MapOffsetXValue;
            }
            set {
                MapOffsetXValue = value;
            }
        }
        public double MapOffsetY {
            get {
                return MapOffsetYValue;
            }
            set {
                MapOffsetYValue = value;
            }
        }
        public double MapStartBoltAngle {
            get {
                return MapStartBoltAngleValue;
            }
            set {
                MapStartBoltAngleValue = value;
            }
        }
        
        public RbcsCollection<double> DiameterList {
            get {
                return DiameterItems;
            }
        }
        public RbcsCollection<double> CustHoleDiam {
            get {
                return CustHoleDiamItems;
            }
        }
        public RbcsCollection<double> SlottingDist {
            get {
                return SlottingDistItems;
            }
        }
        public RbcsCollection<double> RotationOfSlot {
            get {
                return RotationOfSlotItems;
            }
        }
        public RbcsCollection<double> MapIrregDistRow {
            get {
                return MapIrregDistRowItems;
            }
        }
        public RbcsCollection<double> MapIrregDistCol {
            get {
                return MapIrregDistColItems;
            }
        }

        public int Mark {
            get {
                return MarkValue;
            }
            set {
                MarkValue = value;
            }
        }
        public int AutoLength {
            get {
                return AutoLengthValue;
            }
            set {
                AutoLengthValue = value;
            }
        }
        public int PathVerify {
            get {
                return PathVerifyValue;
            }
            set {
                PathVerifyValue = value;
            }
        }
        public int IsNut1 {
            get {
                return IsNut1Value;
            }
            set {
                IsNut1Value = value;
            }
        }
        public int IsNut2 {
            get {
                return IsNut2Value;
            }
            set {
                IsNut2Value = value;
            }
        }
        public int NumOfHeadWash {
            get {
                return NumOfHeadWashValue;
            }
            set {
                NumOfHeadWashValue = value;
            }
        }
        public int NumOfNutsWash {
            get {
                return NumOfNutsWashValue;
            }
            set {
                NumOfNutsWashValue = value;
            }
        }
        /// <summary>
        /// Read-only to outside callers, like DrillLength.
        /// </summary>
        public int BoltStatus {
            get {
                return BoltStatusValue;
            }
        }
        public int IsSlotted {
            get {
                return IsSlottedValue;
            }
            set { IsSlottedValue = value; }
        }
        /// <summary>
        /// Also written by In_Out_Head_Tail. Setting BottomFlange or TopFlange directly afterwards
        /// leaves In_Out_Head_Tail unchanged, so the stored code and the two flags can disagree.
        /// </summary>
        public int BottomFlange {
            get {
                return BottomFlangeValue;
            }
            set {
                BottomFlangeValue = value;
            }
        }
        public int TopFlange {
            get {
                return TopFlangeValue;
            }
            set {
                TopFlangeValue = value;
            }
        }
        /// <summary>
        /// Acts as a two-bit code in which bit 0 sets TopFlange and bit 1 sets BottomFlange: 2
        /// gives TopFlange 0 and BottomFlange 1, and 3 gives both 1.
        /// </summary>
        public int In_Out_Head_Tail {
            get {
                return InOutHeadTailValue;
            }
            set {
                InOutHeadTailValue = value;
                // Values outside 0 to 3 are stored but leave both flange flags as they were.
                switch(InOutHeadTailValue) {
                    case 0:
                        TopFlangeValue = 0;
                        BottomFlangeValue = 0;
                        break;
                    case 1:
                        TopFlangeValue = 1;
                        BottomFlangeValue = 0;
                        break;
                    case 2:
                        TopFlangeValue = 0;
                        BottomFlangeValue = 1;
                        break;
                    case 3:
                        TopFlangeValue = 1;
                        BottomFlangeValue = 1;
                        break;
                }
            }
        }
        public int MapType {
            get {
                return MapTypeValue;
            }
            set {
                MapTypeValue = value;
            }
        }
        public int MapRows {
            get {
                return MapRowsValue;
            }
            set {
                MapRowsValue = value;
            }
        }
        public int MapCols {
            get {
                return MapColsValue;
            }
            set {
                MapColsValue = value;
            }
        }
        public int MapNum {
            get {
                return MapNumValue;
            }
            set {
                MapNumValue = value;
            }
        }
        public int MapAutofill {
            get {
                return MapAutofillValue;
            }
            set {
                MapAutofillValue = value;
            }
        }
        public int MapRefPos {
            get {
                return MapRefPosValue;
            }
            set {
                MapRefPosValue = value;
            }
        }

        public RbcsCollection<int> UsageOfInd {
            get {
                return UsageOfIndItems;
            }
        }
        public RbcsCollection<int> PartInd {
            get {
                return PartIndItems;
            }
        }
        public RbcsCollection<int> UseSlotedHole {
            get {
                return UseSlotedHoleItems;
            }
        }

        public string Grade {
            get {
                return GradeText;
            }
            set {
                GradeText = value;
            }
        }
        public string Description {
            get {
                return DescriptionText;
            }
            set {
                DescriptionText = value;
            }
        }
        public string BoltStandard {
            get {
                return BoltStandardText;
            }
            set {
                BoltStandardText = value;
            }
        }
        public string NutStandard {
            get {
                return NutStandardText;
            }
            set {
                NutStandardText = value;
            }
        }
        public string WasherStandard {
            get {
                return WasherStandardText;
            }
            set {
                WasherStandardText = value;
            }
        }
        public string ClamRangeStandard {
            get {
                return ClamRangeStandardText;
            }
            set {
                ClamRangeStandardText = value;
            }
        }
        public RbcsCollection<string> GradeList {
            get {
                return GradeListItems;
            }
        }
        
        /// <summary>
        /// Read-only; only code in this assembly can set the inlet point, and the same applies to
        /// the BoltedParts list instance below.
        /// </summary>
        public SOLRADEX.GardeTro.RBCSGeometry.Point3d InletPoint {
            get {
                return InletPointValue;
            }
        }
        public RbcsCollection<int> BoltedParts {
            get {
                return BoltedPartsItems;
            }
        }

        /// <summary>
        /// Leaves ConnectorNumber at 0; the other constructor passes BoltID to RbcsConnector as the
        /// connector id.
        /// </summary>
        public RbcsBolt() { }
        public RbcsBolt(int BoltID) : base(BoltID) { }
    }
    /// <summary>
    /// Plate that adds a carrying angle, a unit weight and a description; its ids and placement
    /// come from RbcsPlate.
    /// </summary>
    public class RbcsGrate : RbcsPlate {
        internal double CarryAngleValue;
        internal double UnitWeightValue;
        internal string DescriptionText;
        public RbcsGrate() { }
        public RbcsGrate(int GrateID) : base(GrateID) { }
        public double CarryAngle {
            get { return CarryAngleValue; }
            set { CarryAngleValue = value; }
        }
        public double UnitWeight {
            get { return UnitWeightValue; }
            set { UnitWeightValue = value; }
        }
        public string Description {
            get { return DescriptionText; }
            set { DescriptionText = value; }
        }
    }
    public partial class RbcsSOLRADEXProcessor {
        /// <summary>
        /// Appends horizontal and vertical boundary-plane sets to the profile. For any part type
        /// other than 26 or 27, the profile's own HPlanes and VPlanes are added once, as one set
        /// each. For 26 and 27, one set of four H planes and one set of four V planes is added per
        /// segment.
        /// </summary>
        private void BuildSegmentPlanes(ref RbcsProfile profile) {
            // Any exception ends the method silently. Sets already added for earlier segments stay
            // on the profile, so a failure can leave fewer sets than NumOfSegments.
            try {
                // The & evaluates both comparisons; the branch is taken unless PartType is 26 or
                // 27.
                if(!(profile.PartType == 26) & !(profile.PartType == 27)) {
                    profile.AddHPlaneSet(profile.HPlanes);
                    profile.AddVPlaneSet(profile.VPlanes);
                } else {
                    // The profile holds its plates in blocks of NumOfSegments: Get(segment) gives
                    // the plate for the first H pair and Get(NumOfSegments + segment) the plate
                    // for the second, so with 3 segments, segment 1 uses plates 1 and 4.
                    for(int segment = 0; segment < profile.NumOfSegments; segment++) {
                        RbcsCollection<SOLRADEX.GardeTro.RBCSGeometry.Plane> hPlanes = new RbcsCollection<SOLRADEX.GardeTro.RBCSGeometry.Plane>();
                        RbcsCollection<SOLRADEX.GardeTro.RBCSGeometry.Plane> vPlanes = new RbcsCollection<SOLRADEX.GardeTro.RBCSGeometry.Plane>();
                        // FlagList entries 0 to 2 are cast to bool. When an entry is true, the
                        // matching pair is taken from the profile's shared HPlanes or VPlanes
                        // instead of being built from a plate.
                        if(!(bool)FlagList[0]) {
                            RbcsPlate plate = new RbcsPlate();
                            plate = (RbcsPlate) profile.Get(segment);
                            SOLRADEX.GardeTro.RBCSGeometry.Point3d firstPoint = new SOLRADEX.GardeTro.RBCSGeometry.Point3d(plate.Matrix.mPoint);
                            SOLRADEX.GardeTro.RBCSGeometry.Point3d secondPoint = new SOLRADEX.GardeTro.RBCSGeometry.Point3d(firstPoint);
                            SOLRADEX.GardeTro.RBCSGeometry.Vector3d firstNormal = new SOLRADEX.GardeTro.RBCSGeometry.Vector3d(plate.Matrix.ZVector);
                            SOLRADEX.GardeTro.RBCSGeometry.Vector3d secondNormal = new SOLRADEX.GardeTro.RBCSGeometry.Vector3d(firstNormal);
                            // The two planes sit half a thickness on either side of the plate's
                            // matrix point along its Z vector. With Thick 10, the first lies at
                            // offset -5 with the inverted normal and the second at +5 with the
                            // original normal.
                            firstPoint.Move(firstNormal * (-1 * plate.Thick / 2));
                            // Invert is called only after the point has been moved, so the move
                            // still uses the original Z direction.
                            firstNormal.Invert();
                            hPlanes.Add(new SOLRADEX.GardeTro.RBCSGeometry.Plane(firstPoint, firstNormal));
                            secondPoint.Move(secondNormal * (plate.Thick / 2));
                            hPlanes.Add(new SOLRADEX.GardeTro.RBCSGeometry.Plane(secondPoint, secondNormal));
                        } else {
                            // Needs HPlanes to hold at least two planes.
                            hPlanes.Add(profile.HPlanes[0]);
                            hPlanes.Add(profile.HPlanes[1]);
                        }
                        if(!(bool)FlagList[1]) {
                            RbcsPlate plate = new RbcsPlate();
                            plate = (RbcsPlate) profile.Get((int)profile.NumOfSegments + segment);
                            SOLRADEX.GardeTro.RBCSGeometry.Point3d firstPoint = new SOLRADEX.GardeTro.RBCSGeometry.Point3d(plate.Matrix.mPoint);
                            SOLRADEX.GardeTro.RBCSGeometry.Point3d secondPoint = new SOLRADEX.GardeTro.RBCSGeometry.Point3d(firstPoint);
                            SOLRADEX.GardeTro.RBCSGeometry.Vector3d firstNormal = new SOLRADEX.GardeTro.RBCSGeometry.Vector3d(plate.Matrix.ZVector);
                            SOLRADEX.GardeTro.RBCSGeometry.Vector3d secondNormal = new SOLRADEX.GardeTro.RBCSGeometry.Vector3d(firstNormal);
                            // Builds the same two faces as the first pair, but in the opposite
                            // order: the +Thick/2 face with the original normal first, then the
                            // -Thick/2 face with the normal inverted after its move.
                            firstPoint.Move(firstNormal * (plate.Thick / 2));
                            hPlanes.Add(new SOLRADEX.GardeTro.RBCSGeometry.Plane(firstPoint, firstNormal));
                            secondPoint.Move(secondNormal * (-1 * plate.Thick / 2));
                            secondNormal.Invert();
                            hPlanes.Add(new SOLRADEX.GardeTro.RBCSGeometry.Plane(secondPoint, secondNormal));
                        } else {
                            // Needs HPlanes to hold at least four planes; a shorter list throws,
                            // and the catch swallows it.
                            hPlanes.Add(profile.HPlanes[2]);
                            hPlanes.Add(profile.HPlanes[3]);
                        }
                        // Each H set holds four planes, in this order: two from the first source,
                        // then two from the second.
                        profile.AddHPlaneSet(hPlanes);
                        // Every V set starts with VPlanes[0] and VPlanes[3], so the profile's
                        // VPlanes must hold at least four planes for any 26 or 27 profile.
                        vPlanes.Add(profile.VPlanes[0]);
                        vPlanes.Add(profile.VPlanes[3]);
                        // The middle pair is again built from the plate at NumOfSegments +
                        // segment, in the same order as the first H pair.
                        if(!(bool)FlagList[2]) {
                            RbcsPlate plate = new RbcsPlate();
                            plate = (RbcsPlate) profile.Get((int)profile.NumOfSegments + segment);
                            SOLRADEX.GardeTro.RBCSGeometry.Point3d firstPoint = new SOLRADEX.GardeTro.RBCSGeometry.Point3d(plate.Matrix.mPoint);
                            SOLRADEX.GardeTro.RBCSGeometry.Point3d secondPoint = new SOLRADEX.GardeTro.RBCSGeometry.Point3d(firstPoint);
                            SOLRADEX.GardeTro.RBCSGeometry.Vector3d firstNormal = new SOLRADEX.GardeTro.RBCSGeometry.Vector3d(plate.Matrix.ZVector);
                            SOLRADEX.GardeTro.RBCSGeometry.Vector3d secondNormal = new SOLRADEX.GardeTro.RBCSGeometry.Vector3d(firstNormal);
                            firstPoint.Move(firstNormal * (-1 * plate.Thick / 2));
                            firstNormal.Invert();
                            vPlanes.Add(new SOLRADEX.GardeTro.RBCSGeometry.Plane(firstPoint, firstNormal));
                            secondPoint.Move(secondNormal * (plate.Thick / 2));
                            vPlanes.Add(new SOLRADEX.GardeTro.RBCSGeometry.Plane(secondPoint, secondNormal));
                        } else {
                            // The shared case yields a V set of VPlanes 0, 3, 1, 2 in that order.
                            vPlanes.Add(profile.VPlanes[1]);
                            vPlanes.Add(profile.VPlanes[2]);
                        }
                        profile.AddVPlaneSet(vPlanes);
                    }
                }
            } catch(Exception) {
            }
        }
        /// <summary>
        /// Rejects exactly 0, -1 and -2 and accepts every other value, so -3 counts as valid.
        /// DetectPartType applies it both before and after resolving the representor id.
        /// </summary>
        private bool IsValidId(int id) {
            bool valid = false;
            if(id == 0 || id == -1 || id == -2) {
                valid = false;
            } else {
                valid = true;
            }
            return valid;
        }
        /// <summary>
        /// Reads the type string of a connection and drops its first character, so a stored value
        /// of "XProComp" comes back as "ProComp".
        /// </summary>
        private string ReadConnectionType(int connectionId) {
            string connectionType = "";
            try {
                // SteelEditor, pData and SteelAttribute are processor fields, so this call
                // overwrites whatever a caller had stored there. DetectPartType opens a fresh
                // editor for each of its own reads, so those reads are not affected.
                SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.OBJ_ISCONNECTOR, eRBCS_EDITOR.RBCS_ST_BASE);
                SteelEditor.SetId(connectionId);
                pData = SteelEditor.GetData();
                SteelAttribute = pData.GetAttribute("RBCS_CONNECTION_A_GENERAL", -1);
                connectionType = SteelAttribute.GetStringValue("RBCS_CONNECTION_P_TYPE", -1);
                // Remove(0, 1) throws on an empty value; the catch then returns the exception
                // message as the type, so callers end up searching that message text.
                connectionType = connectionType.Remove(0, 1);
                SteelEditor.Close();
                ((IDisposable)SteelEditor).Dispose();
            } catch(Exception ex) {
                // A failure returns the exception message, which becomes "none" only if that
                // message is itself empty.
                connectionType = ex.Message;
            }
            // An empty string arrives here only from a one-character stored value or from an empty
            // exception message; both are reported as "none".
            if(connectionType == "") {
                connectionType = "none";
            }
            return connectionType;
        }
        /// <summary>
        /// Returns the number of entries in the connection's created-parts parameter, as reported
        /// by GetParamNum. There is no catch, so a failure while opening or reading the connection
        /// propagates to DetectPartType, which passes it on.
        /// </summary>
        private long CountCreatedParts(int connectionId) {
            long count = 0;
            SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.OBJ_ISCONNECTOR, eRBCS_EDITOR.RBCS_ST_BASE);
            SteelEditor.SetId(connectionId);
            pData = SteelEditor.GetData();
            SteelAttribute = pData.GetAttribute("RBCS_CONNECTION_A_PARTS", -1);
            count = SteelAttribute.GetParamNum("RBCS_CONNECTION_P_CREATED");
            SteelAttribute = null;
            SteelEditor.Close();
            ((IDisposable)SteelEditor).Dispose();
            return count;
        }
        /// <summary>
        /// Classifies a profile data object by the model object behind its id and stores a PartType
        /// code. The codes are -2 for not classified, -1 for a plate while stateFlag is set, 0 for
        /// a straight profile and 1 for a curved or multi-point one; 2, 4, 24, 27, 29 and
        /// component-based codes come from connection types. PartId is rewritten to the representor
        /// id, or to the matched connection id when a connection decided the type. The object must
        /// be an RbcsProfile, or the casts throw InvalidCastException.
        /// </summary>
        private void DetectPartType(ref RbcsDataObject dataObject) {
            string typeIndex = "";
            string specialText = "";
            int ownConnection = 0;
            int partId = ((RbcsProfile) dataObject).IDPart;
            ((RbcsProfile) dataObject).PartType = -2;
            // An invalid original id returns before any model access, leaving PartId unchanged.
            if(!IsValidId(partId)) {
                return;
            }
            IRbcsDotTools tools = m_rcad.GetSteelTools();
            // The id is replaced by its representor. If that comes back as 0, -1 or -2, the method
            // also returns, with PartId still holding the original id.
            partId = tools.getRepresentorId(partId);
            if(!IsValidId(partId)) {
                return;
            }
            IRbctDotAcadObject acadObject;
            IRbctDotAcadDocument document = m_acad.ActiveDocument;
            // The object's ObjectName picks the branch; only the three names below can classify,
            // and anything else stays -2.
            acadObject = document.ObjectIdToObject(partId);
            long pointCount = 0, connectionCount = 0;
            double bulge = 0;
            int connectionId = 0;
            switch(acadObject.ObjectName) {
                case "RbCSMdlProfile":
                    SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.OBJ_PROF_3D, eRBCS_EDITOR.RBCS_ST_BASE);
                    SteelEditor.SetId(partId);
                    pData = SteelEditor.GetData();
                    SteelAttribute = pData.GetAttribute("RBCS_PART_A_GENERAL", -1);
                    // Only the number of connection ids is read here; each id is then read in its
                    // own editor session inside the loop.
                    connectionCount = SteelAttribute.GetParamNum("RBCS_PRF_P_CONN_ID");
                    SteelEditor.Close();
                    ((IDisposable)SteelEditor).Dispose();
                    // When stateFlag is set, the connection search is skipped and the type comes
                    // from the geometry alone.
                    if(!stateFlag) {
                        for(int index = 0; index < connectionCount; index++) {
                            SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.OBJ_PROF_3D, eRBCS_EDITOR.RBCS_ST_BASE);
                            SteelEditor.SetId(partId);
                            pData = SteelEditor.GetData();
                            SteelAttribute = pData.GetAttribute("RBCS_PART_A_GENERAL", -1);
                            connectionId = SteelAttribute.GetObjectIdValue("RBCS_P_CONN_ID", index);
                            SteelEditor.Close();
                            ((IDisposable)SteelEditor).Dispose();
                            // ownConnection starts at 0 and takes getDOId's result unless that
                            // result is -1; a connection equal to it is skipped.
                            if(tools.getDOId(ownConnection) != -1) {
                                ownConnection = tools.getDOId(ownConnection);
                            }
                            if(ownConnection != connectionId) {
                                // IndexOf(..., 1) > 0 accepts only a match that starts at index 1
                                // or later, so a type string beginning with the searched text does
                                // not match. A match reads component index n from string attribute
                                // 1 and sets 6 + 2n, so n = 3 gives 12. A non-numeric value makes
                                // Int32.Parse throw, and nothing here catches it.
                                if(ReadConnectionType(connectionId).IndexOf("ProComp", 1) > 0) {
                                    GetStringAttribute(connectionId, 1, ref typeIndex);
                                    ((RbcsProfile) dataObject).PartType = 6 + 2 * Int32.Parse(typeIndex);
                                    // This break leaves the for loop, not the switch, so
                                    // connectionId keeps the matched id and is written to PartId
                                    // at the end.
                                    break;
                                } else if(ReadConnectionType(connectionId).IndexOf("ProSpeCBeam") > 0) {
                                    GetStringAttribute(connectionId, 1, ref specialText);
                                    ((RbcsProfile) dataObject).PartType = 29;
                                    break;
                                }
                            }
                            // Cleared on a miss, so a loop with no match ends with connectionId 0
                            // and PartId falls back to the representor id.
                            connectionId = 0;
                        }
                    }
                    // A connection has already decided the type, so the geometry test is skipped.
                    if(((RbcsProfile) dataObject).PartType != -2) {
                        break;
                    }
                    SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.OBJ_PROF_3D, eRBCS_EDITOR.RBCS_ST_BASE);
                    SteelEditor.SetId(partId);
                    pData = SteelEditor.GetData();
                    SteelAttribute = pData.GetAttribute("RBCS_PRF_A_GEN", -1);
                    pointCount = SteelAttribute.GetParamNum("RBCS_PRF_P_POINT");
                    bulge = SteelAttribute.GetDoubleValue("RBCS_PRF_P_BULGE", 0);
                    SteelEditor.Close();
                    ((IDisposable)SteelEditor).Dispose();
                    // Only the bulge at index 0 is read. Two points with zero bulge give a
                    // straight profile (0), and more points or a non-zero bulge give 1; for
                    // example, 2 points with bulge 0.5 give 1. Fewer than two points with zero
                    // bulge leave -2.
                    if(pointCount == 2 && bulge == 0) {
                        ((RbcsProfile) dataObject).PartType = 0;
                    } else if(pointCount > 2 || bulge != 0) {
                        ((RbcsProfile) dataObject).PartType = 1;
                    }
                    break;
                case "RbCSMdlPlate":
                    SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.OBJ_PLATE_3D, eRBCS_EDITOR.RBCS_ST_BASE);
                    SteelEditor.SetId(partId);
                    pData = SteelEditor.GetData();
                    SteelAttribute = pData.GetAttribute("RBCS_PART_A_GENERAL", -1);
                    connectionCount = SteelAttribute.GetParamNum("RBCS_PRF_P_CONN_ID");
                    SteelEditor.Close();
                    ((IDisposable)SteelEditor).Dispose();
                    // Plates have no geometry fallback: if no connection matches, PartType stays
                    // -2, and with stateFlag set the plate gets -1.
                    if(!stateFlag) {
                        for(int index = 0; index < connectionCount; index++) {
                            SteelEditor = ServiceT.CreateSteelEditor(eRBCS_OBJ.OBJ_PLATE_3D, eRBCS_EDITOR.RBCS_ST_BASE);
                            SteelEditor.SetId(partId);
                            pData = SteelEditor.GetData();
                            SteelAttribute = pData.GetAttribute("RBCS_PART_A_GENERAL", -1);
                            connectionId = SteelAttribute.GetObjectIdValue("RBCS_P_CONN_ID", index);
                            SteelEditor.Close();
                            ((IDisposable)SteelEditor).Dispose();
                            if(tools.getDOId(ownConnection) != -1) {
                                ownConnection = tools.getDOId(ownConnection);
                            }
                            if(ownConnection != connectionId) {
                                // Each test calls ReadConnectionType again, which opens a new
                                // editor session per test. PrsBeam2 must be tested before PrsBeam,
                                // because any string that contains PrsBeam2 also contains PrsBeam
                                // and would otherwise get 4 or 24.
                                if(ReadConnectionType(connectionId).IndexOf("PrsColumn") > 0) {
                                    ((RbcsProfile) dataObject).PartType = 2;
                                    break;
                                } else if(ReadConnectionType(connectionId).IndexOf("PrsBeam2") > 0) {
                                    ((RbcsProfile) dataObject).PartType = 27;
                                    break;
                                } else if(ReadConnectionType(connectionId).IndexOf("PrsBeam") > 0) {
                                    // Gives 24 only when the connection reports exactly two
                                    // created parts; any other count gives 4.
                                    if(CountCreatedParts(connectionId) == 2)
                                        ((RbcsProfile) dataObject).PartType = 24;
                                    else
                                        ((RbcsProfile) dataObject).PartType = 4;
                                    break;
                                } else if(ReadConnectionType(connectionId).IndexOf("ProComp", 1) > 0) {
                                    GetStringAttribute(connectionId, 1, ref typeIndex);
                                    ((RbcsProfile) dataObject).PartType = 6 + 2 * Int32.Parse(typeIndex);
                                    break;
                                } else if(ReadConnectionType(connectionId).IndexOf("ProSpeCBeam") > 0) {
                                    GetStringAttribute(connectionId, 1, ref specialText);
                                    ((RbcsProfile) dataObject).PartType = 29;
                                    break;
                                }
                            }
                            connectionId = 0;
                        }
                    } else {
                        ((RbcsProfile) dataObject).PartType = -1;
                    }
                    break;
                case "RbCSMdlConnection":
                    // Here the object is itself a connection, so partId is tested directly and
                    // connectionId stays 0, which leaves PartId as the representor id.
                    if(ReadConnectionType(partId).IndexOf("PrsColumn") > 0) {
                        ((RbcsProfile) dataObject).PartType = 2;
                    } else if(ReadConnectionType(partId).IndexOf("PrsBeam2") > 0) {
                        ((RbcsProfile) dataObject).PartType = 27;
                    } else if(ReadConnectionType(partId).IndexOf("PrsBeam") > 0) {
                        if(CountCreatedParts(partId) == 2)
                            ((RbcsProfile) dataObject).PartType = 24;
                        else
                            ((RbcsProfile) dataObject).PartType = 4;
                    } else if(ReadConnectionType(partId).IndexOf("ProComp", 1) > 0) {
                        // Connections get 6 + 2(n - 1) + 1 = 5 + 2n, one below the 6 + 2n given to
                        // parts of the same component: n = 3 gives 11 here and 12 for its parts.
                        GetStringAttribute(partId, 1, ref typeIndex);
                        ((RbcsProfile) dataObject).PartType = 6 + 2 * (Int32.Parse(typeIndex) - 1) + 1;
                    } else if(ReadConnectionType(partId).IndexOf("ProSpeCBeam") > 0) {
                        GetStringAttribute(partId, 1, ref specialText);
                        ((RbcsProfile) dataObject).PartType = 29;
                    }
                    break;
                default:
                    ((RbcsProfile) dataObject).PartType = -2;
                    break;
            }
            // PartId gets the matched connection id when a loop broke on a match; otherwise it
            // gets the resolved representor id.
            if(connectionId == 0) {
                ((RbcsProfile) dataObject).PartId = partId;
            } else {
                ((RbcsProfile) dataObject).PartId = connectionId;
            }
            // Clears the shared pData and SteelAttribute fields, so later readers must fetch them
            // again.
            acadObject = null;
            pData = null;
            SteelAttribute = null;
            tools = null;
        }
        /// <summary>
        /// Returns true only when the id's representor is a model plate object. Unlike
        /// DetectPartType, it does not screen the id with IsValidId first; whatever the tools
        /// return for such ids is used, and any exception gives false.
        /// </summary>
        private bool IsPlate(int id) {
            bool isPlate = false;
            IRbcsDotTools tools = m_rcad.GetSteelTools();
            IRbctDotAcadObject acadObject;
            IRbctDotAcadDocument document = m_acad.ActiveDocument;
            int objectId = id;
            try {
                objectId = tools.getRepresentorId(objectId);
                acadObject = document.ObjectIdToObject(objectId);
                tools = null;
                document = null;
                switch(acadObject.ObjectName) {
                    case "RbCSMdlPlate":
                        acadObject = null;
                        isPlate = true;
                        break;
                    default:
                        acadObject = null;
                        isPlate = false;
                        break;
                }
            } catch(Exception) {
                acadObject = null;
                isPlate = false;
            }
            return isPlate;
        }
        /// <summary>
        /// Makes a fitted polyline machining run the way its CourseVector asks. If the side vector
        /// of the first-to-last chord, taken in the machining's frame, points more than 90 degrees
        /// away from CourseVector, the points are reversed and the bulges are negated to match.
        /// Nothing changes when CourseVector is null, when there is at most one point, or when the
        /// first and last points compare equal, as for a closed contour.
        /// </summary>
        private void AlignPolylineDirection(ref SOLRADEX.GardeTro.RBCSMachinings.RbcsFitPLineMachining machining) {
            RbcsCollection<SOLRADEX.GardeTro.RBCSGeometry.Point3d> points = new RbcsCollection<SOLRADEX.GardeTro.RBCSGeometry.Point3d>(machining.StartPoint);
            RbcsCollection<double> bulges = new RbcsCollection<double>(machining.Bulge);
            RbcsCollection<SOLRADEX.GardeTro.RBCSGeometry.Point3d> reversedPoints = new RbcsCollection<SOLRADEX.GardeTro.RBCSGeometry.Point3d>();
            RbcsCollection<double> reversedBulges = new RbcsCollection<double>();
            // Equal end points would give a zero chord, for which the angle test would have no
            // meaning.
            if(machining.CourseVector != null && points.Count > 1 && points[0].CompareTo(points[points.Count - 1]) != 0) {
                SOLRADEX.GardeTro.RBCSGeometry.Vector3d chord = new SOLRADEX.GardeTro.RBCSGeometry.Vector3d(points[0], points[points.Count - 1]);
                // The frame uses Origin as its point, Direction as X, Normal's product with
                // Direction as Y and Normal as Z, and the chord is transformed by this frame
                // before the side test.
                SOLRADEX.GardeTro.RBCSGeometry.Matrix transform = new SOLRADEX.GardeTro.RBCSGeometry.Matrix(machining.Origin, machining.Direction, machining.Normal.ProdVector(machining.Direction), machining.Normal);
                chord.TransformBy(transform);
                // side is Normal's ProdVector with the transformed chord, and it is what gets
                // compared with CourseVector.
                SOLRADEX.GardeTro.RBCSGeometry.Vector3d side = machining.Normal.ProdVector(chord);
                // An angle above π/2 triggers the reversal; an angle of exactly 90 degrees keeps
                // the current order.
                if(side.AngleBy(machining.CourseVector) > Math.PI / 2) {
                    // Reversing P0,P1,P2 with bulges b0,b1,b2 gives P2,P1,P0 with bulges -b1,-b0,0.
                    // The bulge list always ends up with one entry per point, and missing bulges
                    // become 0.
                    for(int index = points.Count - 1; index >= 0; index--) {
                        reversedPoints.Add(points[index]);
                        // Bulges are read only for indices below the last point, so the original
                        // last bulge is never copied.
                        if(index < points.Count - 1) {
                            if(bulges.Count > index) {
                                reversedBulges.Add(-bulges[index]);
                            } else {
                                reversedBulges.Add(0);
                            }
                        }
                    }
                    reversedBulges.Add(0);
                    // Bulge and StartPoint are replaced only on reversal, and together, so the two
                    // lists stay paired point for point.
                    machining.Bulge = reversedBulges;
                    machining.StartPoint = reversedPoints;
                }
            }
        }
    }

}
